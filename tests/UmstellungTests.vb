' The IBAN/BIC conversion (frmUmstellung) on source databases the tests write: FIBU as an Access file
' (stubs/OleDb), WWS on the SQL Server stand-in; its protocol, the protocol's PDF and the reprint.
Public Class UmstellungTests
    ''' <summary>
    ''' Path of the BLZ-to-BIC lookup file in the Resourcen folder beside the test binaries. Every
    ''' form built by NewForm points at it.
    ''' </summary>
    Private Shared ReadOnly BicFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Resourcen", "BLZtoBIC.mdb")
    ''' <summary>
    ''' Tail of the IBAN error text. The expected protocols append it after "BLZ:… KTO:…" for
    ''' accounts that get no IBAN.
    ''' </summary>
    Private Const NoIban As String = " ist keine deutsche Bankverbindung. Automatische IBAN Erstellung nur für deutsche Bankverbindungen."

    Private Shared Function NewForm() As frmUmstellung
        Dim f As New frmUmstellung
        ' The button's text is what tells the form where the lookup file is, and it is set before
        ' any connect or run.
        f.btnPfadBICMDB.Text = BicFile
        Return f
    End Function

    ' Runs a start button's handler and closes the protocol preview it shows.
    Private Shared Sub Run(f As frmUmstellung, handler As String)
        ' Handlers get Nothing as sender. Assert.Empty means no message box or modal dialog
        ' appeared during the run. The preview is not modal, so the timer leaves it open for
        ' ClosePreview.
        Assert.Empty(WithDialogsClosed(Sub() CallPrivate(f, handler, Nothing, EventArgs.Empty)))
        ClosePreview()
    End Sub

    Private Shared Sub ClosePreview()
        ' Single fails unless exactly one open form is titled "Vorschau", so each run must have
        ' shown one preview.
        Application.OpenForms.Cast(Of Form).Single(Function(x) x.Text = "Vorschau").Close()
    End Sub

    ' The run's protocol as "KDNR/pass BIC IBAN | error text", in the order shown.
    Private Shared Function Protocol(grid As DevExpress.XtraGrid.GridControl) As String()
        ' Line breaks in Fehlertext become spaces so each row compares as one string. Empty BIC
        ' and IBAN fields keep their separating blanks, e.g. "1002/1   |" followed by the error
        ' text.
        Return CType(grid.DataSource, DataTable).Rows.Cast(Of DataRow).Select(Function(r) CStr(r("KDNR") & "/" & r("DurchlaufNr") & " " & r("BIC") & " " & r("IBAN") & " |" & r("Fehlertext")).Replace(vbCrLf, " ")).ToArray
    End Function

    <Fact>
    Public Sub ConnectSavesSettingsListsCompaniesAndRefusesWrongOnes()
        Dim db As IDbConnection = Nothing
        ' Puts company 7 into the SQL FIBU database so the successful connect further down can
        ' list it.
        Database.DBConnect(db, SqlServer, "FIBU", SqlUser, SqlPassword, Database.EnumConnectionType.SQL)
        Database.DBExecute(db, "DELETE FROM FIBFIRM WHERE FFFIRMA = 7")
        Database.DBExecute(db, "INSERT INTO FIBFIRM (FFFIRMA, FFNAME) VALUES (7, 'Muster GmbH')")

        Dim f = NewForm()
        ' First, a missing Access file. The connect shows a message with an empty title, hence
        ' Contains(""), and cbFirma stays disabled.
        f.gbFIBUDBTyp.EditValue = "ACCESS"
        f.beFIBUDBServer.Text = Path.Combine(NewFolder(), "fehlt.mdb")
        Assert.Contains("", WithDialogsClosed(Sub() CallPrivate(f, "btnFIBAUTestNConnect_Click", Nothing, EventArgs.Empty)))
        Assert.False(f.cbFirma.Enabled)
        f.gbWWSDBTyp.EditValue = "SQL"
        f.beWWSDBServer.Text = SqlServer
        ' A wrong WWS password likewise ends in a message with an empty title and keeps the WWS
        ' processing group disabled.
        f.txtWWSDBPW.Text = "falsch"
        Assert.Contains("", WithDialogsClosed(Sub() CallPrivate(f, "btnWWSTestNConnect_Click", Nothing, EventArgs.Empty)))
        Assert.False(f.lcgWWSVerarbeiten.Enabled)

        f.gbFIBUDBTyp.EditValue = "SQL"
        f.beFIBUDBServer.Text = SqlServer
        f.txtFIBUDBName.Text = "FIBU"
        f.txtFIBUDBUser.Text = SqlUser
        f.txtFIBUDBPw.Text = SqlPassword
        Assert.Empty(WithDialogsClosed(Sub() CallPrivate(f, "btnFIBAUTestNConnect_Click", Nothing, EventArgs.Empty)))
        ' Companies are listed as "number|| name". Choosing one enables the FIBU processing group.
        Assert.Contains("7|| Muster GmbH", f.cbFirma.Properties.Items.Cast(Of Object).Select(Function(x) x.ToString))
        f.cbFirma.EditValue = "7|| Muster GmbH"
        Assert.True(f.lcgFibauVerarbeiten.Enabled)

        ' A new form reloads what the connects saved. That is the last FIBU values, with the
        ' server label switched to "Datenbankserver" for SQL, and also the wrong WWS password from
        ' the failed attempt.
        f = NewForm()
        Assert.Equal({"SQL", SqlServer, "FIBU", SqlUser, SqlPassword, "Datenbankserver"}, {f.gbFIBUDBTyp.EditValue, f.beFIBUDBServer.Text, f.txtFIBUDBName.Text, f.txtFIBUDBUser.Text, f.txtFIBUDBPw.Text, f.lciFIBUDBServer.Text})
        Assert.Equal({"SQL", "falsch"}, {f.gbWWSDBTyp.EditValue, f.txtWWSDBPW.Text})
    End Sub

    <Fact>
    Public Sub FibuConversionOnAccessWritesBicIbanProtocolAndPdf()
        Dim dir = NewFolder(), file = Path.Combine(dir, "fibu.mdb")
        ' Opens the program's own database in the fresh folder, separate from the SQL Server one
        ' the other tests use.
        MyConnection = New clDatabase(dir & "\")
        Dim db = NewAccessFile(file)
        ' Builds ten bank slots. Slot 1 has no suffix (FAKONTONR, FABLZ, FAIBAN, FABIC); slots 2
        ' to 10 carry their number, e.g. FABIC10.
        Dim slots = String.Join(",", Enumerable.Range(1, 10).Select(Function(i) String.Format("FAKONTONR{0} BIGINT, FABLZ{0} INT, FAIBAN{0} VARCHAR(34), FABIC{0} VARCHAR(11)", If(i = 1, "", CStr(i)))))
        Database.DBExecute(db, "CREATE TABLE FIBFIRM (FFFIRMA INT, FFNAME VARCHAR(100))")
        Database.DBExecute(db, "CREATE TABLE FIBADR (FAFIRMA INT, FAKULI INT, FANAME1 VARCHAR(100), " & slots & ")")
        Database.DBExecute(db, "INSERT INTO FIBFIRM VALUES (7, 'Muster GmbH')")
        ' Company 7's cases: 1001 with fillable slots 1 and 10; 1002 with a BLZ the lookup lacks;
        ' 1003 with a preset BIC not matching its BLZ; 1004 with a preset IBAN. Company 8 repeats
        ' 1001's slot 1 data.
        For Each v In {"7, 1001, 'Alpha', 532013000, 37040044, NULL, NULL, 648489890, 50010517", "7, 1002, 'Beta', 1234, 12345678, NULL, NULL, 0, 0",
                       "7, 1003, 'Gamma', 1234, 37040044, NULL, 'DEUTDEFFXXX', 0, 0", "7, 1004, 'Delta', 1234, 50010517, 'DE02120300000000202051', NULL, 0, 0",
                       "8, 1001, 'Andere Firma', 532013000, 37040044, NULL, NULL, 0, 0"}
            Database.DBExecute(db, "INSERT INTO FIBADR (FAFIRMA, FAKULI, FANAME1, FAKONTONR, FABLZ, FAIBAN, FABIC, FAKONTONR10, FABLZ10) VALUES (" & v & ")")
        Next

        Dim f = NewForm()
        f.gbFIBUDBTyp.EditValue = "ACCESS"
        f.beFIBUDBServer.Text = file
        Assert.Empty(WithDialogsClosed(Sub() CallPrivate(f, "btnFIBAUTestNConnect_Click", Nothing, EventArgs.Empty)))
        f.cbFirma.EditValue = "7|| Muster GmbH"
        Run(f, "btnFIBUUmstellungStarten_Click")

        Dim t As New DataTable
        Database.DBRead(db, t, "SELECT FAFIRMA, FAKULI, FABIC, FAIBAN, FABIC10, FAIBAN10 FROM FIBADR ORDER BY FAFIRMA, FAKULI")
        ' Only company 7 is written, so 8/1001 stays empty. Preset values are kept: 1003 keeps its
        ' BIC and gets no IBAN, and 1004 keeps its IBAN and gains a BIC.
        Assert.Equal({"7 1001 COBADEFFXXX DE89370400440532013000 INGDDEFFXXX DE12500105170648489890", "7 1002", "7 1003 DEUTDEFFXXX",
                      "7 1004 INGDDEFFXXX DE02120300000000202051", "8 1001"}, t.Rows.Cast(Of DataRow).Select(Function(r) String.Join(" ", r.ItemArray).Trim).ToArray)
        ' Every customer's slot 1 comes first, then 1001's slot 10. "Bereits vorhanden" marks a
        ' value that was already set. Slot 10 of 1002 to 1004 holds 0 for account and BLZ and
        ' yields no protocol row.
        Assert.Equal({"1001/1 COBADEFFXXX DE89370400440532013000 |", "1002/1   |Fehler BIC: Zur BLZ ""12345678"" konnte keine passende BIC gefunden werden. Fehler IBAN: BLZ:12345678 KTO:1234" & NoIban,
                      "1003/1 Bereits vorhanden  |Fehler BIC: Bereits eingetragene BIC ""DEUTDEFFXXX"" passt nicht zur BLZ ""37040044"". Fehler IBAN: BLZ:37040044 KTO:1234" & NoIban,
                      "1004/1 INGDDEFFXXX Bereits vorhanden |", "1001/10 INGDDEFFXXX DE12500105170648489890 |"}, Protocol(f.gcFIBUUmstellung))

        Dim pdf = Path.Combine(dir, "Protokoll.pdf")
        ' A size above 1000 bytes only shows that the export wrote a substantial file.
        f.lkProtokoll.ExportToPdf(pdf)
        Assert.True(New FileInfo(pdf).Length > 1000)
    End Sub

    <Fact>
    Public Sub WwsConversionOnSqlServerWritesBicIbanProtocolAndReprintsEarlierRun()
        ' Resets FIBSEPA as in SqlServerTests, so the protocol history the reprint offers holds
        ' only this test's runs.
        Using c As New SqlClient.SqlConnection("Data Source=" & SqlServer & ";User Id=" & SqlUser & ";Password=" & SqlPassword)
            c.Open()
            Call New SqlClient.SqlCommand("DROP DATABASE IF EXISTS FIBSEPA", c).ExecuteNonQuery()
        End Using
        MyConnection = New clDatabase(SqlServer, SqlUser, SqlPassword)
        Dim db As IDbConnection = Nothing
        Database.DBConnect(db, SqlServer, "CRM", SqlUser, SqlPassword, Database.EnumConnectionType.SQL)
        ' Clears the WWS address table. K1 to K4 mirror the FIBU cases, with slot 5 as the second
        ' slot. Empty strings, as in K1's slot 5 IBAN and SWIFT and K4's SWIFT1, are filled like
        ' NULLs.
        Database.DBExecute(db, "DELETE FROM Adressenstamm")
        For Each v In {"'K1', 'Alpha', '532013000', '37040044', NULL, NULL, '648489890', '50010517', '', ''", "'K2', 'Beta', '1234', '12345678', NULL, NULL, '0', '0', NULL, NULL",
                       "'K3', 'Gamma', '1234', '37040044', NULL, 'DEUTDEFFXXX', NULL, NULL, NULL, NULL", "'K4', 'Delta', '1234', '50010517', 'DE02120300000000202051', '', NULL, NULL, NULL, NULL"}
            Database.DBExecute(db, "INSERT INTO Adressenstamm (Kunden_Nr, Name1, Kontonummer1, Bankleitzahl1, IBAN1, SWIFT1, Kontonummer5, Bankleitzahl5, IBAN5, SWIFT5) VALUES (" & v & ")")
        Next

        Dim f = NewForm()
        f.gbWWSDBTyp.EditValue = "SQL"
        f.beWWSDBServer.Text = SqlServer
        f.txtWWSDBName.Text = "CRM"
        f.txtWWSDBUser.Text = SqlUser
        f.txtWWSDBPW.Text = SqlPassword
        Assert.Empty(WithDialogsClosed(Sub() CallPrivate(f, "btnWWSTestNConnect_Click", Nothing, EventArgs.Empty)))
        Assert.True(f.lcgWWSVerarbeiten.Enabled)
        Run(f, "btnWWSUmstellungStarten_Click")

        Dim t As New DataTable
        Database.DBRead(db, t, "SELECT Kunden_Nr, SWIFT1, IBAN1, SWIFT5, IBAN5 FROM Adressenstamm ORDER BY Kunden_Nr")
        Assert.Equal({"K1 COBADEFFXXX DE89370400440532013000 INGDDEFFXXX DE12500105170648489890", "K2", "K3 DEUTDEFFXXX", "K4 INGDDEFFXXX DE02120300000000202051"},
                     t.Rows.Cast(Of DataRow).Select(Function(r) String.Join(" ", r.ItemArray).Trim).ToArray)
        Dim first = Protocol(f.gcWWSUmstellung)
        ' Unlike the FIBU protocol, K1's slot 5 row follows K1/1 directly, so rows are grouped per
        ' customer here.
        Assert.Equal({"K1/1 COBADEFFXXX DE89370400440532013000 |", "K1/5 INGDDEFFXXX DE12500105170648489890 |",
                      "K2/1   |Fehler BIC: Zur BLZ ""12345678"" konnte keine passende BIC gefunden werden. Fehler IBAN: BLZ:12345678 KTO:1234" & NoIban,
                      "K3/1 Bereits vorhanden  |Fehler BIC: Bereits eingetragene BIC ""DEUTDEFFXXX"" passt nicht zur BLZ ""37040044"". Fehler IBAN: BLZ:37040044 KTO:1234" & NoIban,
                      "K4/1 INGDDEFFXXX Bereits vorhanden |"}, first)

        ' Keeps the first run's date. The pause of more than a second gives the second run a
        ' different date, so the reprint can pick the first run.
        Dim runDate = CDate(CType(f.gcWWSUmstellung.DataSource, DataTable).Rows(0)("puDatum"))
        Threading.Thread.Sleep(1100)
        Run(f, "btnWWSUmstellungStarten_Click")
        ' The second run finds everything already written, so K1/1 reports both BIC and IBAN as
        ' already present.
        Assert.Equal("K1/1 Bereits vorhanden Bereits vorhanden |", Protocol(f.gcWWSUmstellung)(0))
        ' frmSelectProtokoll opens modally and would block the call below. The timer selects the
        ' entry whose date equals the first run's and clicks print, which then shows a preview.
        Using tm As New Timer With {.Interval = 100}
            AddHandler tm.Tick, Sub()
                                    For Each s In Application.OpenForms.OfType(Of frmSelectProtokoll).Where(Function(x) x.Modal).ToList
                                        s.gluProtokoll.SelectedIndex = s.gluProtokoll.Items.Cast(Of DataRowView).ToList.FindIndex(Function(r) CDate(r("puDatum")) = runDate)
                                        s.btnDrucken.PerformClick()
                                    Next
                                End Sub
            tm.Start()
            CallPrivate(f, "btnPrintProtokoll_ItemClick", Nothing, Nothing)
        End Using
        ClosePreview()
        ' After the reprint, the grid holds the first run's protocol again, row for row.
        Assert.Equal(first, Protocol(f.gcWWSUmstellung))
    End Sub
End Class
