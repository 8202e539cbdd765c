' SELDARIO_Database4 (query builder) and Universal4 (INI files, null converters, SQL text helpers).
Public Class UtilityTests
    ''' <summary>
    ''' Fixed timestamp with non-zero seconds and one-digit month, day and minute, so each format's
    ''' padding shows in the expected texts.
    ''' </summary>
    Shared ReadOnly Stamp As New Date(2024, 3, 5, 14, 5, 9)

    <Fact>
    Public Sub QueriesAreBuiltPerType()
        ' The same texts under the users' culture (de-DE: decimal comma).
        Dim before = Threading.Thread.CurrentThread.CurrentCulture
        Try
            ' Runs under the current culture and under de-DE with the same expected texts, so 2.5
            ' must come out with a point whatever the culture.
            For Each culture In {before, New Globalization.CultureInfo("de-DE")}
                Threading.Thread.CurrentThread.CurrentCulture = culture
                Dim f As New SELDARIO_Database4.DBFields
                f.Add("Name", "O'Brien")
                f.Add("Anzahl", "12", SELDARIO_Database4.DBFieldArray.DatenTyp.ZahlINT)
                f.Add("Betrag", 2.5, SELDARIO_Database4.DBFieldArray.DatenTyp.ZahlDBL)
                f.Add("Datum", Stamp, SELDARIO_Database4.DBFieldArray.DatenTyp.Datum)
                ' SQL Server form: quotes doubled, numbers bare, and the date as 'yyyyMMdd
                ' HH:mm:ss'.
                Const sqlVals = "'O''Brien', 12, 2.5, '20240305 14:05:09'"
                Assert.Equal("INSERT INTO T (Name, Anzahl, Betrag, Datum) VALUES (" & sqlVals & ")", f.CreateQuery(SELDARIO_Database4.DBFields.QueryType.INSERT, Universal4.Database.EnumConnectionType.SQLServer, "T"))
                ' The bare number 2 produces the same INSERT as the named query type. Access
                ' writes the date as #MM/dd/yyyy HH:mm:ss#.
                Assert.Equal("INSERT INTO T (Name, Anzahl, Betrag, Datum) VALUES ('O''Brien', 12, 2.5, #03/05/2024 14:05:09#)", f.CreateQuery(2, Universal4.Database.EnumConnectionType.Access, "T"))
                Assert.Equal("UPDATE T SET Name='O''Brien', Anzahl=12, Betrag=2.5, Datum='20240305 14:05:09' WHERE ID=1", f.CreateQuery(SELDARIO_Database4.DBFields.QueryType.UPDATE, Universal4.Database.EnumConnectionType.SQLServer, "T", "ID=1"))
                ' The where text is accepted with or without the WHERE keyword, and both give a
                ' single "WHERE ID=1".
                Assert.Equal("UPDATE T SET Name='O''Brien', Anzahl=12, Betrag=2.5, Datum=#03/05/2024 14:05:09# WHERE ID=1", f.CreateQuery(SELDARIO_Database4.DBFields.QueryType.UPDATE, Universal4.Database.EnumConnectionType.Access, "T", "WHERE ID=1"))
                ' DELETE turns every field into a condition and joins them with AND.
                Assert.Equal("DELETE FROM T WHERE Name='O''Brien' AND Anzahl=12 AND Betrag=2.5 AND Datum='20240305 14:05:09'", f.CreateQuery(SELDARIO_Database4.DBFields.QueryType.DELETE, Universal4.Database.EnumConnectionType.SQLServer, "T"))
                ' An unset date (before 1800) is left out of an UPDATE.
                f.Clear()
                f.Add("Name", "x")
                f.Add("Datum", Date.MinValue, SELDARIO_Database4.DBFieldArray.DatenTyp.Datum)
                f.Add("Nr", 1, SELDARIO_Database4.DBFieldArray.DatenTyp.Numeric)
                ' Date.MinValue is before 1800, so the Datum field and its comma are left out,
                ' while Nr still follows Name.
                Assert.Equal("UPDATE T SET Name='x', Nr=1 WHERE ID=1", f.CreateQuery(SELDARIO_Database4.DBFields.QueryType.UPDATE, Universal4.Database.EnumConnectionType.SQLServer, "T", "ID=1"))
            Next
        Finally
            ' Restores the thread's culture so later tests on it are unaffected.
            Threading.Thread.CurrentThread.CurrentCulture = before
        End Try
    End Sub

    ' A new Access file with one table.
    Private Shared Function NewAccessTable() As IDbConnection
        Dim db = NewAccessFile(Path.Combine(NewFolder(), "Daten.mdb"))
        ' MEMO and DATETIME columns give the type test and the date test something to check.
        Universal4.Database.DBExecute(db, "CREATE TABLE T (ID INT, Name VARCHAR(40), Notiz MEMO, Datum DATETIME)")
        Return db
    End Function

    <Fact>
    Public Sub UpdateWithAnUnsetLastDateRuns()
        Dim db = NewAccessTable()
        Universal4.Database.DBExecute(db, "INSERT INTO T (ID, Name) VALUES (21, 'alt')")
        Dim f As New SELDARIO_Database4.DBFields
        f.Add("Name", "ohne Datum")
        ' An empty string as a date is treated as unset. The update runs with no message, changes
        ' one row and writes the name.
        f.Add("Datum", "", SELDARIO_Database4.DBFieldArray.DatenTyp.Datum)
        Dim n As Integer
        Assert.Empty(WithDialogsClosed(Sub() n = Universal4.Database.DBExecute(db, f.CreateQuery(SELDARIO_Database4.DBFields.QueryType.UPDATE, Universal4.Database.EnumConnectionType.Access, "T", "ID=21"))))
        Assert.Equal(1, n)
        Assert.Equal("ohne Datum", Universal4.Database.DBGetValue(db, "T", "Name", "ID=21"))
    End Sub

    <Fact>
    Public Sub OleDbTypeAndSizeFollowTheColumnsOfAnAccessFile()
        ' DBColumns reads the table's column schema. VARCHAR(40) maps to VarChar with size 40, and
        ' MEMO maps to LongVarChar with size 0.
        Dim cols = Universal4.Database.DBColumns(NewAccessTable(), "T")
        Assert.Equal("VarChar", Universal4.Database.GetOleDbType(cols, "Name").ToString)
        Assert.Equal(40, Universal4.Database.GetOleDbSize(cols, "Name"))
        Assert.Equal("LongVarChar", Universal4.Database.GetOleDbType(cols, "Notiz").ToString)
        Assert.Equal(0, Universal4.Database.GetOleDbSize(cols, "Notiz"))
    End Sub

    <Fact>
    Public Sub MaxIdFindAndWhereAreBuilt()
        Dim f As New SELDARIO_Database4.DBFields
        f.Add("Notiz", "%Mahnung%", SELDARIO_Database4.DBFieldArray.DatenTyp.TextMemo)
        f.Add("Nr", 3, SELDARIO_Database4.DBFieldArray.DatenTyp.ZahlINT)
        ' The next ID is computed inside the INSERT as COALESCE(MAX(ID), 0) + 1, so an empty table
        ' yields 1 without a separate read.
        Assert.Equal("INSERT INTO T (ID, Notiz, Nr) SELECT COALESCE(MAX(ID), 0) + 1, '%Mahnung%', 3 FROM T", f.CreateQueryMaxID(Universal4.Database.EnumConnectionType.SQLServer, "T", "ID"))
        ' The find select compares the memo value with LIKE and the number with =.
        ' CreateWhereCondition uses = for both and begins with a space.
        Assert.Equal("SELECT ID FROM T WHERE Notiz LIKE '%Mahnung%' AND Nr = 3", f.CreateFindIDSelect(Universal4.Database.EnumConnectionType.Access, "T", "ID"))
        Assert.Equal(" WHERE Notiz='%Mahnung%' AND Nr=3", f.CreateWhereCondition(Universal4.Database.EnumConnectionType.SQLServer))
        ' Into an empty table the first row gets ID 1, the next 2.
        Dim db = NewAccessTable()
        For Each name In {"erste", "zweite"}
            f.Clear()
            f.Add("Name", name)
            ' Each statement inserts one row. On the empty table the first gets 0 + 1 = 1 and the
            ' second 1 + 1 = 2.
            Assert.Equal(1, Universal4.Database.DBExecute(db, f.CreateQueryMaxID(Universal4.Database.EnumConnectionType.Access, "T", "ID")))
        Next
        Assert.Equal(2, CInt(Universal4.Database.DBGetValue(db, "T", "ID", "Name='zweite'")))
    End Sub

    <Fact>
    Public Sub IniValuesAreWrittenAndRead()
        Dim ini = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N") & ".ini")
        Try
            ' INIWrite returns True on success. In the file, overwriting DBTypFIBU leaves a single
            ' line placed after Anzahl, and sections appear in the order first written, as "key =
            ' value".
            Assert.True(Universal4.FileIO.INIWrite(ini, "Umstellung", "DBTypFIBU", "SQL"))
            Universal4.FileIO.INIWrite(ini, "Sync", "SyncActive", True)
            Universal4.FileIO.INIWrite(ini, "Umstellung", "Anzahl", 42)
            Universal4.FileIO.INIWrite(ini, "Umstellung", "DBTypFIBU", "ACCESS")
            Assert.Equal({"[Umstellung]", "Anzahl = 42", "DBTypFIBU = ACCESS", "[Sync]", "SyncActive = True"}, File.ReadAllLines(ini))
            ' Section and key lookups ignore case. Values come back in the default's type, so 42
            ' is an Integer and True a Boolean. A key found only in another section gives the
            ' default.
            Assert.Equal("ACCESS", Universal4.FileIO.INIRead(ini, "umstellung", "dbtypfibu", ""))
            Assert.Equal(CObj(42), Universal4.FileIO.INIRead(ini, "Umstellung", "Anzahl", 0))
            Assert.Equal(CObj(True), Universal4.FileIO.INIRead(ini, "Sync", "SyncActive", False))
            Assert.Equal("-", Universal4.FileIO.INIRead(ini, "Sync", "Anzahl", "-"))
            ' INIGetSections returns section names in file order, and INIGetValues collects one
            ' key's values.
            Assert.Equal({"Umstellung", "Sync"}, Universal4.FileIO.INIGetSections(ini).Cast(Of String))
            Assert.Equal({"ACCESS"}, Universal4.FileIO.INIGetValues(ini, "DBTypFIBU").Cast(Of String))
            ' Removing a key leaves the keys that start with its name.
            Universal4.FileIO.INIWrite(ini, "Umstellung", "DBTyp", "SQL")
            ' Removing DBTyp returns True and restores the earlier file exactly, so DBTypFIBU,
            ' whose name starts with DBTyp, stays.
            Assert.True(Universal4.FileIO.INIRemoveKey(ini, "Umstellung", "DBTyp"))
            Assert.Equal({"[Umstellung]", "Anzahl = 42", "DBTypFIBU = ACCESS", "[Sync]", "SyncActive = True"}, File.ReadAllLines(ini))
        Finally
            File.Delete(ini)
        End Try
        ' Encoded config values come back in the default's type; a missing key gives the default.
        Dim app = Guid.NewGuid.ToString("N")
        ' ConfigWrite keeps the values under a folder named after app in ApplicationData, which
        ' the test deletes at its end.
        Universal4.FileIO.ConfigWrite(app, "S", "Anzahl", 42, Encrypt:=True)
        Assert.Empty(WithDialogsClosed(Sub()
                                           ' With Decrypt the stored 42 comes back as an Integer,
                                           ' matching the default 0, and a missing key gives "-".
                                           ' No dialog opens.
                                           Assert.Equal(CObj(42), Universal4.FileIO.ConfigRead(app, "S", "Anzahl", 0, Decrypt:=True))
                                           Assert.Equal("-", Universal4.FileIO.ConfigRead(app, "S", "Fehlt", "-", Decrypt:=True))
                                       End Sub))
        Directory.Delete(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), app), True)
    End Sub

    <Fact>
    Public Sub SystemInformationKeepsTheCommandLine()
        ' CommandLineParameters holds the same arguments as Environment.GetCommandLineArgs, in the
        ' same order.
        Assert.Equal(Environment.GetCommandLineArgs, Universal4.Functions.getSystemInformation.Appliction.CommandLineParameters.Cast(Of String))
    End Sub

    <Fact>
    Public Sub WeeksAroundTheTurnOfTheYearBelongToTheirYear()
        ' 1 January 2021 lies in week 53 of 2020, 30 December 2024 in week 1 of 2025; week 52 of 2022 begins 26 December 2022.
        Assert.Equal("2020/53", Universal4.Functions.KW(#1/1/2021#, True))
        ' Without the second argument KW writes week/year; with True it writes year/week. DBKW
        ' writes year and week with no separator.
        Assert.Equal("1/2025", Universal4.Functions.KW(#12/30/2024#))
        Assert.Equal("202053", Universal4.Functions.DBKW(#1/1/2021#))
        ' DateOfWeek returns the Monday that begins the given week.
        Assert.Equal(#12/26/2022#, Universal4.Functions.DateOfWeek(52, 2022))
    End Sub

    <Fact>
    Public Sub ParameterListsBeginAtTheStartIndex()
        Dim db = NewAccessTable()
        Dim l As New ArrayList
        For Each n In {"Nr", "Name"}
            ' Both parameters get value 1 and type Int32, since only their names and positions
            ' matter here.
            Universal4.Database.DBParameterAdd(db, l, 1, n, Data.DbType.Int32)
        Next
        ' Start index 1 skips Nr, so only Name appears. The where form wraps the name in square
        ' brackets.
        Assert.Equal("SET Name=?", Universal4.Database.DBParameter(l, False, 1).SetList)
        Assert.Equal("WHERE [Name]=?", Universal4.Database.DBParameter(l, True, 1).WhereList)
    End Sub

    <Fact>
    Public Sub NullConvertersGiveDefaultsOrValues()
        ' NINS gives the default for DBNull and Nothing. Otherwise it gives the value's text with
        ' the third argument appended, e.g. 12 becomes "12 Stk".
        Assert.Equal("-", Universal4.Database.NINS(DBNull.Value, "-"))
        Assert.Equal("", Universal4.Database.NINS(Nothing))
        Assert.Equal("12 Stk", Universal4.Database.NINS(12, "", " Stk"))
        Assert.Equal(7, Universal4.Database.NINI(DBNull.Value, 7))
        ' The third argument is added to the converted value: "12" plus 1 gives 13. Text that does
        ' not convert, like "abc", gives the default.
        Assert.Equal(13, Universal4.Database.NINI("12", 0, 1))
        Assert.Equal(3, Universal4.Database.NINI("abc", 3))
        Assert.Equal(0.0, Universal4.Database.NIND(Nothing))
        Assert.Equal(3.5, Universal4.Database.NIND(2.5, 0, 1))
        ' Without the second argument only True and non-zero numbers count, so 1 and -1 are true
        ' while the text "TRUE" is false. With True, "wahr" and non-zero number text also count,
        ' but "0" does not.
        Assert.True(Universal4.Database.NINB(True) And Universal4.Database.NINB(1) And Universal4.Database.NINB(-1))
        Assert.False(Universal4.Database.NINB(DBNull.Value) Or Universal4.Database.NINB(Nothing) Or Universal4.Database.NINB("TRUE"))
        Assert.True(Universal4.Database.NINB("wahr", True) And Universal4.Database.NINB("5", True))
        Assert.False(Universal4.Database.NINB("0", True))
        ' NINT gives Date.MinValue for DBNull and parses a default given as text. DateOnly drops
        ' the time part.
        Assert.Equal(Date.MinValue, Universal4.Database.NINT(DBNull.Value))
        Assert.Equal(New Date(2024, 5, 1), Universal4.Database.NINT(Nothing, "2024-05-01"))
        Assert.Equal(Stamp.Date, Universal4.Database.NINT(Stamp, Nothing, Universal4.Database.EnumTimeType.DateOnly))
    End Sub

    <Fact>
    Public Sub DatesAreWrittenPerConnectionType()
        ' The default DBDate is SQL Server's quoted yyyyMMdd. The third argument adds days, giving
        ' the following day.
        Assert.Equal("'20240305'", Universal4.Database.DBDate(Stamp))
        Assert.Equal("'20240306'", Universal4.Database.DBDate(Stamp, Universal4.Database.EnumConnectionType.SQL, 1))
        ' Access drops leading zeros, Oracle writes a TIMESTAMP literal at midnight, and MySQL
        ' uses dashed year-month-day.
        Assert.Equal("#2024/3/5#", Universal4.Database.DBDate(Stamp, Universal4.Database.EnumConnectionType.Access))
        Assert.Equal("TIMESTAMP'2024-03-05 00:00:00'", Universal4.Database.DBDate(Stamp, Universal4.Database.EnumConnectionType.Oracle))
        Assert.Equal("'2024-03-05'", Universal4.Database.DBDate(Stamp, Universal4.Database.EnumConnectionType.MySQL))
        Assert.Equal("'20240305 14:05:09'", Universal4.Database.DBDateTime(Stamp, Universal4.Database.EnumConnectionType.ADO))
        ' For DBDateTime the third argument adds minutes, so 14:05 becomes 14:35. ADO and
        ' SqlClient share the SQL Server form, OleDBAccess the Access form, and DB2 uses dashes
        ' and dots.
        Assert.Equal("'20240305 14:35:09'", Universal4.Database.DBDateTime(Stamp, Universal4.Database.EnumConnectionType.SqlClient, 30))
        Assert.Equal("#2024/3/5 14:05:09#", Universal4.Database.DBDateTime(Stamp, Universal4.Database.EnumConnectionType.OleDBAccess))
        Assert.Equal("'2024-03-05-14.05.09'", Universal4.Database.DBDateTime(Stamp, Universal4.Database.EnumConnectionType.DB2))
    End Sub

    <Fact>
    Public Sub LikePatternsAreRewrittenForSqlAndAccess()
        ' Access-style wildcards: * for any text, ? for one character and # for one digit. The
        ' lower-case "like" is rewritten as well.
        Const q = "SELECT * FROM Adr WHERE Name LIKE 'M*er?' AND PLZ like '#1*'"
        Const ansi = "SELECT * FROM Adr WHERE Name LIKE 'M%er_' AND PLZ like '[0-9]1%'"
        Assert.Equal(ansi, Universal4.Database.DBCorrectCommandString(q, Universal4.Database.EnumConnectionType.SQL))
        Assert.Equal(ansi, Universal4.Database.DBCorrectCommandString(q, Universal4.Database.EnumConnectionType.Access))
        ' Without a connection type the text comes back unchanged.
        Assert.Equal(q, Universal4.Database.DBCorrectCommandString(q))
        ' For MySQL the square brackets are removed, while the * in the LIKE pattern stays.
        Assert.Equal("SELECT Name FROM T WHERE Name LIKE 'M*'", Universal4.Database.DBCorrectCommandString("SELECT [Name] FROM T WHERE Name LIKE 'M*'", Universal4.Database.EnumConnectionType.MySQL))
    End Sub
End Class
