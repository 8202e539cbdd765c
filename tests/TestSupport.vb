' Shared by the program's tests: the SQL Server stand-in's login (stubs/SqlServer/start.sh settings),
' temp folders, the form code's private handlers, closing the modal windows that a job opens, and a table copy.
Friend Module TestSupport
    Friend ReadOnly SqlServer As String = "127.0.0.1," & If(Environment.GetEnvironmentVariable("SQLSERVER_PORT"), "1433")
    Friend ReadOnly SqlUser As String = If(Environment.GetEnvironmentVariable("SQLSERVER_USER"), "sa")
    Friend ReadOnly SqlPassword As String = If(Environment.GetEnvironmentVariable("SQLSERVER_PASSWORD"), "sepa2026")

    Friend Function NewFolder() As String
        Dim d = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(d)
        Return d
    End Function

    ''' <summary>
    ''' A new, empty Access file (stubs/OleDb), opened through Universal4.
    ''' </summary>
    Friend Function NewAccessFile(ByVal file As String) As IDbConnection
        Dim db As IDbConnection = Nothing
        CreateObject("ADOX.Catalog").Create("Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & file)
        Assert.Equal(Database.EnumConnectionType.Access, Database.DBConnect(db, file))
        Return db
    End Function

    ''' <summary>
    ''' The program's own database (MyConnection) is at its latest version, with its two settings.
    ''' </summary>
    Friend Sub AssertCurrentVersion()
        Dim t As New DataTable
        MyConnection.SelektionAusfuehren("SELECT DBVERSION FROM systbl", t)
        Assert.Equal("1.0.0.40", Assert.Single(t.Rows)(0))
        t = New DataTable
        MyConnection.SelektionAusfuehren("SELECT Kennung FROM grundeinstellungen", t)
        Assert.Equal(2, t.Rows.Count)
    End Sub

    ''' <summary>
    ''' Universal4's DBCopy copies a small table's rows into a new table of the same columns, all or those a parameter list picks; DBTables lists both.
    ''' </summary>
    Friend Sub AssertTableCopied(ByVal db As IDbConnection)
        For Each t In {"Firmen", "FirmenKopie"}
            Database.DBExecute(db, "CREATE TABLE " & t & " (Nr INT, Name VARCHAR(100))")
        Next
        Database.DBExecute(db, "INSERT INTO Firmen VALUES (1, 'Müller & Söhne')")
        Database.DBExecute(db, "INSERT INTO Firmen VALUES (2, NULL)")
        Assert.True(Database.DBCopy(db, "Firmen", "FirmenKopie"))
        ' With a parameter list and an empty target (no row Nr 3 there yet).
        Database.DBExecute(db, "INSERT INTO Firmen VALUES (3, 'Neu')")
        Dim p As New ArrayList
        Database.DBParameterAdd(db, p, 3, "Nr", Data.DbType.Int32)
        Assert.Empty(WithDialogsClosed(Sub() Assert.True(Database.DBCopy(db, "Firmen", "FirmenKopie", p, True))))
        Assert.Subset(New HashSet(Of String)(Database.DBTables(db).Rows.Cast(Of DataRow).Select(Function(r) r("TABLE_NAME").ToString.ToLower)), New HashSet(Of String) From {"firmen", "firmenkopie"})
        Dim copy As New DataTable
        Database.DBRead(db, copy, "SELECT Nr, Name FROM FirmenKopie ORDER BY Nr")
        Assert.Equal({"1|Müller & Söhne", "2|", "3|Neu"}, copy.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)))
    End Sub

    ''' <summary>
    ''' Calls a private method of a form, as its button's handler does.
    ''' </summary>
    Friend Function CallPrivate(ByVal target As Object, ByVal name As String, ParamArray args() As Object) As Object
        Return target.GetType().GetMethod(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public).Invoke(target, args)
    End Function

    ''' <summary>
    ''' Runs the action while a timer closes each modal window it opens (message boxes, dialogs),
    ''' and returns their titles.
    ''' </summary>
    Friend Function WithDialogsClosed(ByVal action As Action) As List(Of String)
        Dim titles As New List(Of String)
        Using t As New Timer With {.Interval = 100}
            AddHandler t.Tick, Sub()
                                   For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal).ToList()
                                       titles.Add(f.Text)
                                       f.Close()
                                   Next
                               End Sub
            t.Start()
            action()
        End Using
        Return titles
    End Function
End Module
