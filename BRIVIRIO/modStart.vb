''' <summary>
''' Start of the program: the database dialog, the program's own database, the CRM link from the
''' ini file, then the main window.
''' </summary>
Module modStart
    Public Sub Main()
        Application.EnableVisualStyles()
        If New frmDatabase().ShowDialog() <> DialogResult.OK Then Exit Sub
        If INISRead("DATABASE", "TYP", "ACCESS") = "SQL" Then
            MyConnection = New clDatabase(INISRead("SQL", "DatabaseServer"), INISRead("SQL", "DatabaseUser"), PasswortLesen(INISRead("SQL", "DatabasePassword")))
        Else
            MyConnection = New clDatabase(INISRead("ACCESS", "DatabaseFolder", Application.StartupPath & "\"))
        End If
        VerbindeCRM()
        Application.Run(New frmMain)
    End Sub

    ''' <summary>
    ''' The CRM link as frmEinstellungen saved it in [CRM]: an ODBC connection to the data source
    ''' ODBC-Name, also the utility library's shared connection, which the query builder's ID
    ''' look-up reads.
    ''' </summary>
    Public Sub VerbindeCRM()
        CRMVerbindung = NINB(INISRead("CRM", "Versenden"), True)
        CRMConn = Nothing
        If CRMVerbindung Then
            CRMConn = New Odbc.OdbcConnection("DSN=" & INISRead("CRM", "ODBC-Name") & ";UID=" & INISRead("CRM", "DatabaseUser") & ";PWD=" & INISRead("CRM", "DatabasePassword"))
            Database.DB = CRMConn
        End If
    End Sub
End Module
