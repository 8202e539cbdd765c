' Stand-in for the COM class ADOX.Catalog (Microsoft ADO Ext.), which the program creates late-bound
' with CreateObject("ADOX.Catalog") to make a new Jet database file. Create makes the empty database
' file of the OleDb stand-in (a SQLite file) named by the connection string's Data Source.
Namespace Global.ADOX

    <Global.System.Runtime.InteropServices.ProgId("ADOX.Catalog")>
    Public Class Catalog

        Public Sub Create(ByVal connectString As String)
            Dim b As New Global.System.Data.Common.DbConnectionStringBuilder With {.ConnectionString = connectString}
            Dim file As String = CStr(b("Data Source")).Trim().Replace("\"c, Global.System.IO.Path.DirectorySeparatorChar)
            If Global.System.IO.File.Exists(file) Then Throw New Global.System.IO.IOException("Database already exists: " & file)
            Global.Mono.Data.Sqlite.SqliteConnection.CreateFile(file)
        End Sub

    End Class

End Namespace
