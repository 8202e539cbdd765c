' The program's own database in SQL-server mode and Universal4's SQLOLEDB connection, on the SQL Server
' stand-in (stubs/SqlServer, started by .ci/run).
Public Class SqlServerTests
    ''' <summary>
    ''' Gives a test a fresh own database. FIBSEPA is dropped over a plain SqlClient connection
    ''' first, so clDatabase is constructed on a server without it rather than on leftovers of an
    ''' earlier run.
    ''' </summary>
    Private Shared Sub NewSqlDatabase()
        Using c As New SqlClient.SqlConnection("Data Source=" & SqlServer & ";User Id=" & SqlUser & ";Password=" & SqlPassword)
            c.Open()
            ' IF EXISTS keeps the drop from failing when no FIBSEPA database exists yet, as on a
            ' first run.
            Call New SqlClient.SqlCommand("DROP DATABASE IF EXISTS FIBSEPA", c).ExecuteNonQuery()
        End Using
        ' Replaces the shared MyConnection, which AssertCurrentVersion and the tests below rely
        ' on.
        MyConnection = New clDatabase(SqlServer, SqlUser, SqlPassword)
    End Sub

    <Fact>
    Public Sub OwnDatabaseIsCreatedUpgradedAndReopened()
        NewSqlDatabase()
        Assert.Equal(enDBType.SQL, MyConnection.DBType)
        ' The saved path contains an apostrophe, so the round trip also shows that the quote
        ' survives being written to and read back from SQL Server.
        Assert.True(setGrundeinstellung(enGrundeinstellungen.Ausgabepfad, "C:\SEPA\O'Brien\"))
        MyConnection.CloseDB()

        ' A second clDatabase on the same server must reopen the existing database. The setting
        ' written before the close is still there, and the version check passes.
        MyConnection = New clDatabase(SqlServer, SqlUser, SqlPassword)
        AssertCurrentVersion()
        Assert.Equal("C:\SEPA\O'Brien\", getGrundeinstellung(enGrundeinstellungen.Ausgabepfad))
        ' A setting that was never written reads back as the empty string.
        Assert.Equal("", getGrundeinstellung(enGrundeinstellungen.Sicherungspfad))
    End Sub

    <Fact>
    Public Sub LayoutIsSavedAndReadBackAsCheckedItems()
        NewSqlDatabase()
        Dim f As New frmEinstellungen
        ' The first save checks items 0 and 4. The second unchecks 0 and checks 3, so it must
        ' replace the stored layout rather than add to it.
        f.clbLayoutVz.Items(0).CheckState = CheckState.Checked
        f.clbLayoutVz.Items(4).CheckState = CheckState.Checked
        WithDialogsClosed(Sub() CallPrivate(f, "saveData"))
        f.clbLayoutVz.Items(0).CheckState = CheckState.Unchecked
        f.clbLayoutVz.Items(3).CheckState = CheckState.Checked
        ' Only the second save's windows are checked: exactly one modal window, titled
        ' "Speichern".
        Assert.Equal({"Speichern"}, WithDialogsClosed(Sub() CallPrivate(f, "saveData")))

        f = New frmEinstellungen
        ' A new form reads the layout back. Joining the CheckState integers of the first five
        ' items gives "00011": items 3 and 4 are checked, and item 0 was cleared by the second
        ' save.
        Assert.Equal("00011", String.Concat(Enumerable.Range(0, 5).Select(Function(i) CInt(f.clbLayoutVz.Items(i).CheckState))))
    End Sub

    <Fact>
    Public Sub AccountingDatabaseIsReadAndWrittenThroughUniversal4()
        Dim db As IDbConnection = Nothing
        ' SqlClient is requested, yet SQL is returned, so the result is the type the connection
        ' ends up as, not the one asked for.
        Assert.Equal(Database.EnumConnectionType.SQL, Database.DBConnect(db, SqlServer, "FIBU", SqlUser, SqlPassword, Database.EnumConnectionType.SqlClient))
        ' Removes company 99 left by an earlier run, so the insert below affects exactly one row.
        Database.DBExecute(db, "DELETE FROM FIBFIRM WHERE FFFIRMA = 99")
        Assert.Equal(1, Database.DBExecute(db, "INSERT INTO FIBFIRM (FFFIRMA, FFNAME) VALUES (99, 'Test & Co')"))
        Dim t As New DataTable
        Assert.True(Database.DBRead(db, t, "SELECT FFFIRMA, FFNAME FROM FIBFIRM WHERE FFFIRMA = 99"))
        Assert.Equal("Test & Co", Assert.Single(t.Rows)("FFNAME"))
    End Sub

    <Fact>
    Public Sub AccountingRowIsInsertedWithParametersThroughUniversal4()
        ' DBSConnect keeps its connection inside Database, so the DBS calls below take no
        ' connection argument.
        Assert.Equal(Database.EnumConnectionType.SQL, Database.DBSConnect(SqlServer, "FIBU", SqlUser, SqlPassword, Database.EnumConnectionType.SQL))
        Database.DBSExecute("DELETE FROM FIBFIRM WHERE FFFIRMA = 98")
        Dim p As New ArrayList
        ' Parameters are collected in column order, value first and then name. The char column
        ' also gets a size of 100.
        Database.DBSParameterAdd(p, 98, "FFFIRMA", Database.GetOleDbType(Database.EnumFieldType._Integer))
        Database.DBSParameterAdd(p, "Müller & Söhne", "FFNAME", Database.GetOleDbType(Database.EnumFieldType._Char), 100)
        ' DBSInsert returns the affected-row count as text: "1" for one row.
        Assert.Equal("1", Database.DBSInsert("FIBFIRM", p))
        Assert.Equal("Müller & Söhne", Database.DBSGetValue("FIBFIRM", "FFNAME", "FFFIRMA = 98"))
    End Sub

    <Fact>
    Public Sub TableIsCopiedThroughUniversal4()
        Dim db As IDbConnection = Nothing
        Assert.Equal(Database.EnumConnectionType.SQL, Database.DBConnect(db, SqlServer, "FIBU", SqlUser, SqlPassword, Database.EnumConnectionType.SQL))
        ' Dropping both tables first lets AssertTableCopied create them anew on every run.
        Database.DBExecute(db, "DROP TABLE IF EXISTS Firmen, FirmenKopie")
        AssertTableCopied(db)
    End Sub
End Class
