' The program's own database in Access mode and Universal4 on an Access file, both through stubs/OleDb.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class AccessDatabaseTests
    <Fact>
    Public Sub OwnDatabaseIsCreatedUpgradedAndReopened()
        Dim dir = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(dir)
        ' Constructing clDatabase on an empty folder creates FIBSEPA.mdb there; the settings read
        ' next are its defaults.
        MyConnection = New clDatabase(dir & "\")
        Assert.True(File.Exists(Path.Combine(dir, "FIBSEPA.mdb")))
        Assert.Equal(Application.StartupPath & "\SEPA-Dateien\", getGrundeinstellung(enGrundeinstellungen.Ausgabepfad))
        Assert.Equal("", getGrundeinstellung(enGrundeinstellungen.Sicherungspfad))
        ' The apostrophe in the path checks that a quote in a setting is stored and read back
        ' intact after reopening.
        Assert.True(setGrundeinstellung(enGrundeinstellungen.Sicherungspfad, "C:\Daten\O'Brien\"))
        MyConnection.CloseDB()

        MyConnection = New clDatabase(dir & "\")
        AssertCurrentVersion()
        Assert.Equal("C:\Daten\O'Brien\", getGrundeinstellung(enGrundeinstellungen.Sicherungspfad))
        ' A version that cannot be written (systbl now a view) ends the upgrade instead of repeating its step.
        MyConnection.AbfrageAusfuehren("DROP TABLE systbl")
        MyConnection.AbfrageAusfuehren("CREATE VIEW systbl AS SELECT '1.0.0.35' AS DBVERSION")
        MyConnection.CloseDB()
        ' Wait returns False if the open has not ended within 60 seconds, so an upgrade loop fails
        ' the test instead of hanging the run.
        Assert.True(Task.Run(Sub() Call New clDatabase(dir & "\").CloseDB()).Wait(60000))
    End Sub

    <Fact>
    Public Sub BankCodeFileIsReadAndWrittenThroughUniversal4()
        Dim file = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N") & ".mdb")
        ' The shipped BLZtoBIC.mdb is copied to a fresh temp file, so the UPDATE below never
        ' changes the resource and every run starts from its data.
        IO.File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Resourcen", "BLZtoBIC.mdb"), file)
        Dim db As IDbConnection = Nothing
        Assert.Equal(Database.EnumConnectionType.Access, Database.DBConnect(db, file))
        Dim t As New DataTable
        Assert.True(Database.DBRead(db, t, "SELECT MAX(BIC) AS newBIC FROM BLZtoBic WHERE [Bank-leitzahl] = '37040044'"))
        Assert.Equal("COBADEFFXXX", t.Rows(0)("newBIC"))
        ' The expected 1 means exactly one row matched the bank code.
        Assert.Equal(1, Database.DBExecute(db, "UPDATE BLZtoBic SET BIC = 'TESTDEFFXXX' WHERE [Bank-leitzahl] = '37040044'"))
        Assert.Equal("TESTDEFFXXX", Database.DBGetValue(db, "BLZtoBic", "BIC", "[Bank-leitzahl] = '37040044'"))
    End Sub

    <Fact>
    Public Sub TableIsCopiedThroughUniversal4()
        AssertTableCopied(NewAccessFile(Path.Combine(NewFolder(), "Kopie.mdb")))
    End Sub
End Class
