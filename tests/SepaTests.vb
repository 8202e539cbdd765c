' The SEPA runs (modSEPA with frmEinstellungen, frmVerlauf, frmCRMMailKonto, frmFehler) on orders the tests
' write into Zahlungsdaten/Transaktion/Verwendungszweck, in Access and SQL-server mode, and the rules they rest on.
Public Class SepaTests
    ''' <summary>
    ''' The two IBANs differ only in the last digit. Bad fails the check, so every order using it
    ''' ends in an error file.
    ''' </summary>
    Private Const Ok = "DE89370400440532013000", Bad = "DE89370400440532013001"
    ''' <summary>
    ''' Both are set by NewDatabase and read by the path assertions. Dir has no trailing backslash,
    ''' while Out ends in one so subfolder names can be appended directly.
    ''' </summary>
    Private Dir, Out As String

    ' A new own database: output and backup folders, layout invoice number + net amount (19 + 13: 4 invoices fit).
    Private Sub NewDatabase(ByVal sql As Boolean)
        Dir = NewFolder()
        If sql Then
            Using c As New SqlClient.SqlConnection("Data Source=" & SqlServer & ";User Id=" & SqlUser & ";Password=" & SqlPassword)
                c.Open()
                ' In SQL mode the FIBSEPA database is dropped first, so clDatabase starts from an
                ' empty one.
                Call New SqlClient.SqlCommand("DROP DATABASE IF EXISTS FIBSEPA", c).ExecuteNonQuery()
            End Using
            MyConnection = New clDatabase(SqlServer, SqlUser, SqlPassword)
        Else
            MyConnection = New clDatabase(Dir & "\")
        End If
        Out = Dir & "\out\"
        ' The output and backup folders sit in the test folder.
        ' BackupKeepsThePathBelowTheOutputFolder relies on backup paths mirroring what lies below
        ' Out.
        setGrundeinstellung(enGrundeinstellungen.Ausgabepfad, Out)
        setGrundeinstellung(enGrundeinstellungen.Sicherungspfad, Dir & "\backup\")
        ' @p1 is True and @p2 is False. This turns invoice number and net amount on and customer
        ' number, gross and discount off, which clbLayoutVz reads back as 1,0,0,0,1.
        Exec(Conn(), "INSERT INTO LayoutVZ (RechnungsnummerInVZ, KundennummerInVZ, Brutto_BetragInVZ, Skonto_BetragInVZ, Netto_BetragInVZ) VALUES (@p1, @p2, @p2, @p2, @p1)", True, False)
        ' CRM mails stay off unless a test turns them on through the INI settings and VerbindeCRM.
        CRMVerbindung = False
    End Sub

    Private Function Conn() As IDbConnection
        Return If(MyConnection.DBType = enDBType.SQL, CType(MyConnection.DBConnSQL, IDbConnection), MyConnection.DBConnACC)
    End Function

    Private Shared Function Command(ByVal c As IDbConnection, ByVal sql As String, ParamArray values() As Object) As IDbCommand
        Dim cmd = c.CreateCommand()
        cmd.CommandText = sql
        For i = 0 To values.Length - 1
            Dim p = cmd.CreateParameter()
            p.ParameterName = "@p" & (i + 1)
            p.Value = values(i)
            cmd.Parameters.Add(p)
        Next
        Return cmd
    End Function

    Private Shared Sub Exec(ByVal c As IDbConnection, ByVal sql As String, ParamArray values() As Object)
        Using cmd = Command(c, sql, values)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' The query goes through clDatabase's own selection, so it works in either database mode.
    ''' </summary>
    Private Shared Function Query(ByVal sql As String) As DataRow()
        Dim t As New DataTable
        MyConnection.SelektionAusfuehren(sql, t)
        Return t.Rows.Cast(Of DataRow).ToArray()
    End Function

    ' One collection with its transactions {Transaktions_Nr, amount, due in days, IBAN, invoices[, LS_Art]}.
    Private Sub Order(ByVal zd As String, ByVal art As String, ByVal firma As Integer, ByVal lsTyp As Integer, ParamArray tx()() As Object)
        ' Each collection starts with Status '0', meaning open. Firma decides which message it
        ' joins, and Art (LS or UW) decides whether it is a direct debit or a transfer.
        Exec(Conn(), "INSERT INTO Zahlungsdaten (Zahlungsdaten_Nr, Auftraggeber_Name, Ersteller, Erstelldatum, Firma, Status, Art, zd_Glaubiger_ID, zd_Name, zd_Strasse, zd_PLZ_Ort, zd_Land_Kurz, zd_IBAN, zd_BIC) " &
             "VALUES (@p1, @p2, 'FIBU', @p3, @p4, '0', @p5, 'DE98ZZZ09999999999', @p2, 'Hauptstr. 1', '10115 Berlin', 'DE', 'DE02120300000000202051', 'BYLADEM1001')",
             zd, "Firma " & firma, Now, firma, art)
        For Each t In tx
            Exec(Conn(), "INSERT INTO Transaktion (Transaktions_Nr, Zahlungsdaten_Nr, Art, Betrag, tr_Kundennummer, tr_Name, tr_Strasse, tr_PLZ_Ort, tr_Land_Kurz, tr_IBAN, tr_BIC, Ausfuehrungsdatum, LS_Typ, LS_Art, LS_Mandats_Nr, LS_MandatsStartDatum, tr_Programmname) " &
                 "VALUES (@p1, @p2, @p3, @p4, @p5, @p6, 'Weg 2', '50667 Koeln', 'DE', @p7, 'COBADEFFXXX', @p8, @p9, @p10, @p11, @p12, '0')",
                 t(0), zd, art, CDec(t(1)), "K" & t(0), "Kunde " & t(0), t(3), Now.Date.AddDays(CInt(t(2))), lsTyp, If(t.Length > 5, t(5), 2), "M-" & t(0), New Date(2020, 1, 1))
            ' One Verwendungszweck row is written per invoice, each taking an equal share with
            ' gross equal to net and no discount. For example, 100.5 over 2 invoices gives 50.25
            ' each.
            For i = 1 To CInt(t(4))
                Exec(Conn(), "INSERT INTO Verwendungszweck (Transaktions_Nr, Art, Rechnungsnummer, Rechnungsdatum, Netto_Betrag, Brutto_Betrag, Skonto_Betrag) VALUES (@p1, @p2, @p3, @p4, @p5, @p5, 0)",
                     t(0), art, "R" & t(0) & "-" & i, Now.Date, CDec(t(1)) / CInt(t(4)))
            Next
        Next
    End Sub

    ' Two companies, two due dates, an invalid IBAN (T3, T7), more invoices than the layout allows (T2, T3, T6, T7).
    Private Sub Orders()
        Order("Z1", "LS", 1, 1, {"T1", 100.5, 5, Ok, 2}, {"T2", 200.25, 9, Ok, 5})
        Order("Z2", "LS", 2, 1, {"T3", 50, 5, Bad, 5})
        ' Z3 has LS_Typ 2, so a run with typ 1 leaves it open and only a run with typ 2 picks it
        ' up.
        Order("Z3", "LS", 1, 2, {"T4", 70, 5, Ok, 1})
        Order("Z4", "UW", 1, 0, {"T5", 300, 5, Ok, 1}, {"T6", 12.36, 9, Ok, 6})
        Order("Z5", "UW", 2, 0, {"T7", 40, 5, Bad, 5})
    End Sub

    Private Function Status() As String
        ' Yields, for example, "Z1=DONE Z2=FAIL Z3=0", ordered by collection number.
        Return String.Join(" ", Query("SELECT Zahlungsdaten_Nr, Status FROM Zahlungsdaten ORDER BY Zahlungsdaten_Nr").Select(Function(r) r(0) & "=" & r(1)))
    End Function

    Private Function Tx(ByVal nr As String) As DataRow
        ' Reads back the fields the run writes, such as AVIS_Kennung, ETE_Nr and PID_Nr. The
        ' transaction must exist, because Rows(0) throws otherwise.
        Using cmd = Command(Conn(), "SELECT * FROM Transaktion WHERE Transaktions_Nr = @p1", nr)
            Dim t As New DataTable
            t.Load(cmd.ExecuteReader())
            Return t.Rows(0)
        End Using
    End Function

    Private Function Files(ByVal folder As String, ByVal pattern As String) As String()
        ' Returns names only, sorted, and folders count too. A missing folder yields an empty
        ' array rather than an exception.
        Return If(Directory.Exists(folder), Directory.GetFileSystemEntries(folder, pattern).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f).ToArray(), {})
    End Function

    ' Like WithDialogsClosed, but each modal window first goes to answer, which may fill it in and accept it.
    Private Shared Sub Answering(ByVal answer As Func(Of Form, Boolean), ByVal action As Action)
        ' A Windows Forms timer ticks on the UI thread only while messages are pumped, which the
        ' modal loop inside action does. ToList copies the list because closing a form changes
        ' OpenForms during the loop.
        Using t As New Timer With {.Interval = 100}
            AddHandler t.Tick, Sub()
                                   For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal).ToList()
                                       If Not answer(f) Then f.Close()
                                   Next
                               End Sub
            t.Start()
            action()
        End Using
    End Sub

    ' Checks one message against the orders: per payment block {due in days, amounts}; returns the Ustrd texts.
    Private Function CheckMessage(ByVal file As String, ByVal pain As String, ParamArray blocks()() As Decimal) As String()
        Dim x As New XmlDocument
        x.Load(file)
        Assert.Equal("urn:iso:std:iso:20022:tech:xsd:" & pain, x.DocumentElement.NamespaceURI)
        ' Each block is {days, amounts...}, so Skip(1) drops the day offset. For example, {5,
        ' 100.5} and {9, 200.25} expect NbOfTxs 2 and CtrlSum 300.75.
        Dim all = blocks.SelectMany(Function(b) b.Skip(1)).ToArray()
        Dim hdr = x.GetElementsByTagName("GrpHdr")(0)
        Assert.Equal(all.Length.ToString, hdr("NbOfTxs").InnerText)
        Assert.Equal(all.Sum().ToString("0.00", Globalization.CultureInfo.InvariantCulture), hdr("CtrlSum").InnerText)
        Dim pmt = x.GetElementsByTagName("PmtInf").Cast(Of XmlElement).ToArray()
        Assert.Equal(blocks.Length, pmt.Length)
        For i = 0 To blocks.Length - 1
            ' Direct debits carry ReqdColltnDt and transfers ReqdExctnDt, and If takes whichever
            ' is present.
            Assert.Equal(Now.Date.AddDays(blocks(i)(0)).ToString("yyyy-MM-dd"), If(pmt(i)("ReqdColltnDt"), pmt(i)("ReqdExctnDt")).InnerText)
            Assert.Equal(blocks(i).Skip(1).Sum().ToString("0.00", Globalization.CultureInfo.InvariantCulture), pmt(i)("CtrlSum").InnerText)
            ' The written amounts are sorted as strings before comparing, so the expected amounts
            ' of a block must be listed in that same order.
            Assert.Equal(blocks(i).Skip(1).Select(Function(a) a.ToString("0.00", Globalization.CultureInfo.InvariantCulture)), pmt(i).GetElementsByTagName("InstdAmt").Cast(Of XmlElement).Select(Function(e) e.InnerText).OrderBy(Function(a) a))
        Next
        Return x.GetElementsByTagName("Ustrd").Cast(Of XmlElement).Select(Function(e) e.InnerText).ToArray()
    End Function

    <Theory, InlineData(False), InlineData(True)>
    Public Sub SettingsAreSavedAndReadBack(ByVal sql As Boolean)
        NewDatabase(sql)
        Dim f As New frmEinstellungen
        f.beAusgabepfad.Text = Dir & "\neu\"
        f.clbLayoutVz.Items(1).CheckState = CheckState.Checked
        ' The first custom navigator button opens a dialog with one text box. The 2 entered there
        ' becomes the new clerk's Firma, which is checked below.
        Answering(Function(d)
                      d.Controls.OfType(Of TextBox).Single.Text = "2"
                      d.AcceptButton.PerformClick()
                      Return True
                  End Function, Sub() CallPrivate(f, "gcSachbearbeiter_EmbeddedNavigator_ButtonClick", f, New DevExpress.XtraEditors.NavigatorButtonClickEventArgs(f.gcSachbearbeiter.EmbeddedNavigator.CustomButtons(0))))
        ' The apostrophe checks that saving copes with a quote in a value.
        CType(f.gcSachbearbeiter.DataSource, List(Of clSEPA.clSachbearbeiter)).Single.Nachname = "O'Neil"
        f.ceCRMVersenden.Checked = True
        f.txtCRMODBC.Text = "CRM"
        ' Saving shows a single dialog, titled Speichern.
        Assert.Equal({"Speichern"}, WithDialogsClosed(Sub() CallPrivate(f, "saveData")))

        f = New frmEinstellungen
        Assert.Equal(Dir & "\neu\", f.beAusgabepfad.Text)
        Assert.Equal(Dir & "\backup\", f.beSicherungspfad.Text)
        ' Checking item 1 on top of the initial layout 1,0,0,0,1 gives 11001.
        Assert.Equal("11001", String.Concat(Enumerable.Range(0, 5).Select(Function(i) CInt(f.clbLayoutVz.Items(i).CheckState))))
        Dim clerk = CType(f.gcSachbearbeiter.DataSource, List(Of clSEPA.clSachbearbeiter)).Single
        Assert.Equal({2, "O'Neil"}, {clerk.Firma, clerk.Nachname})
        Assert.True(f.ceCRMVersenden.Checked)
        Assert.Equal("CRM", f.txtCRMODBC.Text)
        ' The INI setting outlives the test, so CRM sending is switched off again for the runs
        ' that follow.
        Universal4.FileIO.INISWrite("CRM", "Versenden", "False")

        ' The clerk deleted with DEL and saved is gone from Avisdaten.
        CallPrivate(f, "gcSachbearbeiter_EmbeddedNavigator_ButtonClick", f, New DevExpress.XtraEditors.NavigatorButtonClickEventArgs(f.gcSachbearbeiter.EmbeddedNavigator.CustomButtons(1)))
        WithDialogsClosed(Sub() CallPrivate(f, "saveData"))
        Assert.Empty(Query("SELECT * FROM Avisdaten"))
    End Sub

    <Theory, InlineData(False, 1), InlineData(True, 1), InlineData(True, 2)>
    Public Sub DirectDebitsMakeOneMessagePerCompany(ByVal sql As Boolean, ByVal typ As Integer)
        NewDatabase(sql)
        Orders()
        ' Each run shows a preview and then a dialog titled after the message type.
        Dim titles = WithDialogsClosed(Sub() ErstelleLastschrift(CType(typ, clSEPA.clPmtTpInfLS.enLclInstrmCd)))
        Assert.Equal({"Vorschau", "Lastschrift"}, titles)
        ' Both due dates of Z1 go into one message for company 1, whose name starts with MIDF1A.
        Dim ls = Out & "Lastschrift\", msg = Files(ls, "MIDF1A*.xml").Single
        Assert.Single(Files(Out & "Protokoll", "Lastschrift_*.pdf"))
        ' The backup copy keeps the message's file name.
        Assert.Equal(msg, Files(Dir & "\backup\Lastschrift", "MIDF1A*.xml").Single)
        If typ = 2 Then
            Assert.Equal("Z1=0 Z2=0 Z3=DONE Z4=0 Z5=0", Status())
            Assert.Equal({"RT4-1 70.00/"}, CheckMessage(ls & msg, "pain.008.002.02", {5, 70D}))
            Return
        End If
        ' Z2 fails on its bad IBAN. Z3 has the other LS_Typ and Z4 and Z5 are transfers, so those
        ' three stay open.
        Assert.Equal("Z1=DONE Z2=FAIL Z3=0 Z4=0 Z5=0", Status())
        Dim avis = Tx("T2")("AVIS_Kennung").ToString
        ' T1's two invoices fit the layout and appear in Ustrd. T2's five do not, so its Ustrd is
        ' the AVIS_Kennung, and an advice PDF goes into a folder named after the message.
        Assert.Equal({"RT1-1 50.25/RT1-2 50.25/", avis}, CheckMessage(ls & msg, "pain.008.002.02", {5, 100.5D}, {9, 200.25D}))
        Assert.Contains(Tx("T1")("ETE_Nr").ToString, File.ReadAllText(ls & msg))
        ' Each transaction gets its own PID_Nr.
        Assert.NotEqual(Tx("T1")("PID_Nr"), Tx("T2")("PID_Nr"))
        Dim pdf = "AVIS_KT2_Kunde T2_" & avis & ".pdf", folder = Path.GetFileNameWithoutExtension(msg)
        Assert.Equal({pdf}, Files(ls & folder, "*.pdf"))
        Assert.Equal({pdf}, Files(Dir & "\backup\Lastschrift\" & folder, "*.pdf"))
        Dim err = Files(ls, "ERROR_MIDF2A*").ToArray()
        ' Sorted by name, the ERROR_MIDF2A advice folder comes before its .xml file, so err must
        ' hold exactly that pair.
        Assert.Equal({Path.GetFileNameWithoutExtension(err(1)), err(1)}, err)
        ' The advice for T3 is still written, into the error message's folder.
        Assert.Single(Files(ls & err(0), "AVIS_KT3_*.pdf"))
    End Sub

    <Theory, InlineData(False), InlineData(True)>
    Public Sub CreditTransfersMakeOneMessagePerCompany(ByVal sql As Boolean)
        NewDatabase(sql)
        Orders()
        ' Z9 is a valid transfer of company 2. Since Z5 makes that company's message fail, Z9
        ' stays open while only Z5 is marked FAIL.
        Order("Z9", "UW", 2, 0, {"T9", 64, 5, Ok, 1})
        Assert.Equal({"Vorschau", "Überweisung"}, WithDialogsClosed(AddressOf ErstelleÜberweisung))
        Assert.Equal("Z1=0 Z2=0 Z3=0 Z4=DONE Z5=FAIL Z9=0", Status())
        Dim uw = Out & "Ueberweisung\", msg = Files(uw, "MIDF1A*.xml").Single, avis = Tx("T6")("AVIS_Kennung").ToString
        Assert.Equal({"RT5-1 300.00/", avis}, CheckMessage(uw & msg, "pain.001.002.03", {5, 300D}, {9, 12.36D}))
        Assert.Single(Files(uw & Path.GetFileNameWithoutExtension(msg), "AVIS_KT6_*.pdf"))
        ' There are two entries: the error file, and the advice folder for T7, whose five invoices
        ' do not fit.
        Assert.Equal(2, Files(uw, "ERROR_MIDF2A*").Length)
        Assert.Single(Files(Out & "Protokoll", "Überweisung_*.pdf"))
        Assert.Equal(4, Files(Dir & "\backup\Ueberweisung", "*").Length)
    End Sub

    <Fact>
    Public Sub AdvicesAreQueuedAsCrmMails()
        NewDatabase(False)
        Orders()
        Dim crm As New SqlClient.SqlConnection("Data Source=" & SqlServer & ";Initial Catalog=CRM;User Id=" & SqlUser & ";Password=" & SqlPassword)
        crm.Open()
        ' The CRM database is shared between runs, so its tables are emptied first.
        For Each t In {"CRM_EMail", "CRM_EMail_Empfaenger", "CRM_EMail_Anhaenge", "crm_email_eingangsserver", "Mitarbeiter", "Ansprechpartner", "Adressenstamm"}
            Exec(crm, "DELETE FROM " & t)
        Next
        Exec(crm, "INSERT INTO Mitarbeiter (ID, Name) VALUES (1, 'Admin')")
        ' Account 7 uses outgoing account 3 and staff member 1. Both values, along with the sender
        ' address, reappear in the queued mails.
        Exec(crm, "INSERT INTO crm_email_eingangsserver (EingangsAccountID, AccountBeschreibung, MitarbeiterID, Geloescht, AusgangsAccountID, VollName, EMailAdresse) VALUES (7, 'Buchhaltung', 1, 0, 3, 'Max Muster', 'fibu@firma.de')")
        ' KT2 gets a usable address and KT6 one that fails the mail check, so KT6's mail is queued
        ' with status 0 and no recipient.
        Exec(crm, "INSERT INTO Ansprechpartner (Kundennummer, ID, EMail) VALUES ('KT2', 1, 'kunde2@example.com'), ('KT6', 1, 'kein-mail')")
        Exec(crm, "INSERT INTO Adressenstamm (Kunden_Nr, Name1) VALUES ('KT6', 'Kunde Sechs')")
        ' VerbindeCRM reads these INI values to connect.
        Universal4.FileIO.INISWrite("CRM", "ODBC-Name", "CRM") : Universal4.FileIO.INISWrite("CRM", "DatabaseUser", SqlUser) : Universal4.FileIO.INISWrite("CRM", "DatabasePassword", SqlPassword)
        Universal4.FileIO.INISWrite("CRM", "Versenden", "True")
        VerbindeCRM()
        Dim main As New frmMain
        ' Only the mail account dialog is answered, with account 7 and OK. Every other modal
        ' window is closed.
        Dim pick = Function(f As Form)
                       If TypeOf f IsNot frmCRMMailKonto Then Return False
                       CType(f, frmCRMMailKonto).icbeMailKonto.EditValue = 7
                       CallPrivate(f, "cmtOK_Click", f, EventArgs.Empty)
                       Return True
                   End Function
        Answering(pick, Sub() CallPrivate(main, "SEPALauf", New Action(Sub() ErstelleLastschrift(clSEPA.clPmtTpInfLS.enLclInstrmCd.CORE))))
        Answering(pick, Sub() CallPrivate(main, "SEPALauf", New Action(AddressOf ErstelleÜberweisung)))
        ' Abbrechen in the account dialog: the advice is written, no mail is queued, no error shows; the next run asks again.
        Order("Z8", "LS", 1, 1, {"T8", 80, 5, Ok, 5})
        ' This time the account dialog is closed unanswered, and the run still shows the preview
        ' and message dialogs.
        Assert.Equal({"CRM-Mailkonto", "Vorschau", "Lastschrift"}, WithDialogsClosed(Sub() CallPrivate(main, "SEPALauf", New Action(Sub() ErstelleLastschrift(clSEPA.clPmtTpInfLS.enLclInstrmCd.CORE)))))
        Assert.Single(Files(Out & "Lastschrift\" & Path.GetFileNameWithoutExtension(Files(Out & "Lastschrift", "MIDF*.xml").Last), "AVIS_KT8_*.pdf"))
        Assert.True(CRMVerbindung)
        Universal4.FileIO.INISWrite("CRM", "Versenden", "False")
        VerbindeCRM()

        Dim mails As New DataTable
        Call New SqlClient.SqlDataAdapter("SELECT m.ID, m.betreff, m.status1, m.UserID, m.ausgangsaccountID, m.Absender, e.Adresse, a.DateiPfad FROM CRM_EMail m " &
                                          "LEFT JOIN CRM_EMail_Empfaenger e ON e.ID = m.ID LEFT JOIN CRM_EMail_Anhaenge a ON a.ID = m.ID ORDER BY m.ID", crm).Fill(mails)
        crm.Close()
        Dim ls = Tx("T2"), uw = Tx("T6")
        ' Only two mails exist, for T2 and T6, so the advices from the failed company 2 messages
        ' and from the cancelled run are not queued. The transfer subject adds the customer number
        ' and Name1 from Adressenstamm.
        Assert.Equal({"Einzugsavis: " & ls("AVIS_Kennung"), "Zahlungsavis: " & uw("AVIS_Kennung") & " - KT6 Kunde Sechs"}, mails.Rows.Cast(Of DataRow).Select(Function(r) r("betreff")))
        ' These are the columns status1, UserID, ausgangsaccountID, Absender and recipient
        ' address. Status is 2 with a recipient and 0 without one.
        Assert.Equal({"2 1 3 fibu@firma.de kunde2@example.com", "0 1 3 fibu@firma.de "}, mails.Rows.Cast(Of DataRow).Select(Function(r) String.Join(" ", r.ItemArray.Skip(2).Take(5))))
        ' "Lastschrift\MIDF1A" is 11 + 1 + 6 = 18 characters, so the check places the attachment
        ' below the company 1 message's folder.
        Assert.Equal(Out & "Lastschrift\MIDF1A", mails.Rows(0)("DateiPfad").ToString.Substring(0, Out.Length + 18))
        Assert.EndsWith("\AVIS_KT6_Kunde T6_" & uw("AVIS_Kennung") & ".pdf", mails.Rows(1)("DateiPfad").ToString)
    End Sub

    <Fact>
    Public Sub ErrorFileShowsTreeWithFaultyFieldsAndFocusesThem()
        NewDatabase(False)
        Orders()
        WithDialogsClosed(Sub() ErstelleLastschrift(clSEPA.clPmtTpInfLS.enLclInstrmCd.CORE))
        ' Company 2's message fails on the bad IBAN, giving the one ERROR_ file.
        Dim file = Directory.GetFiles(Out & "Lastschrift", "ERROR_*.xml").Single
        Dim f As New frmFehler
        f.Show()
        ' The file path is typed into each combo box of the open dialog before the dialog is
        ' accepted.
        Answering(Function(d)
                      For Each c In d.Controls.OfType(Of ComboBox)
                          c.Text = file
                      Next
                      d.AcceptButton.PerformClick()
                      Return True
                  End Function, Sub() CallPrivate(f, "btnOpen_ItemClick", f, Nothing))
        Dim errors = CType(f.gcError.DataSource, DataTable)
        Dim iban = errors.Rows.Cast(Of DataRow).Single(Function(r) r("Error").ToString.Contains("IBAN"))
        ' Clicking the IBAN error row selects its node in tlXML, which shows the faulty value
        ' highlighted with the first format condition's colour.
        CallPrivate(f, "gvError_RowClick", f, New DevExpress.XtraGrid.Views.Grid.RowClickEventArgs(errors.Rows.IndexOf(iban)))
        Assert.Equal("#FEHLER | " & Bad, f.tlXML.SelectedNode.Text)
        Assert.Equal(f.tlXML.SelectedNode.BackColor, f.tlXML.FormatConditions(0).Appearance.BackColor)
        f.Close()
    End Sub

    Private Shared Function CallModule(ByVal name As String, ParamArray args() As Object) As Object
        ' Only non-public Shared members of modSEPA are found, and exceptions thrown inside arrive
        ' wrapped in TargetInvocationException.
        Return GetType(modSEPA).GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).Invoke(Nothing, args)
    End Function

    <Fact>
    Public Sub ControlBreakOpensBlocksByCollectionDueDateAndSequence()
        NewDatabase(True)
        ' T1 is LS_Art 1 and the rest are 2. Blocks break on a change of collection, due date or
        ' sequence type, giving T1 alone, T2 with T3, T4 on day 9, and T5 of Z6.
        Order("Z1", "LS", 1, 1, {"T1", 1, 5, Ok, 1, 1}, {"T2", 2, 5, Ok, 1}, {"T3", 3, 5, Ok, 1}, {"T4", 4, 9, Ok, 1})
        Order("Z6", "LS", 1, 1, {"T5", 5, 5, Ok, 1})
        WithDialogsClosed(Sub() ErstelleLastschrift(clSEPA.clPmtTpInfLS.enLclInstrmCd.CORE))
        Dim msg = Out & "Lastschrift\" & Files(Out & "Lastschrift", "*.xml").Single
        CheckMessage(msg, "pain.008.002.02", {5, 1D}, {5, 2D, 3D}, {9, 4D}, {5, 5D})
        Dim x As New XmlDocument
        x.Load(msg)
        ' LS_Art 1 gives FRST and LS_Art 2 gives RCUR.
        Assert.Equal({"FRST", "RCUR", "RCUR", "RCUR"}, x.GetElementsByTagName("SeqTp").Cast(Of XmlElement).Select(Function(e) e.InnerText))
    End Sub

    <Fact>
    Public Sub StatusKeepsDoneAndFailedCollectionsOutOfTheNextRun()
        NewDatabase(False)
        Orders()
        ' A good collection of company 2 beside its bad Z2, and one of company 3 without mandate date.
        Order("Z9", "LS", 2, 1, {"T9", 64, 5, Ok, 1})
        ' Company 3 gets its own message, MIDF3A, which fails because T0 has no mandate date.
        Order("Z6", "LS", 3, 1, {"T0", 6, 5, Ok, 1})
        Exec(Conn(), "UPDATE Transaktion SET LS_MandatsStartDatum = NULL WHERE Transaktions_Nr = @p1", "T0")
        WithDialogsClosed(Sub() ErstelleLastschrift(clSEPA.clPmtTpInfLS.enLclInstrmCd.CORE))
        ' Z9 stays open because its company's message failed on Z2.
        Assert.Equal("Z1=DONE Z2=FAIL Z3=0 Z4=0 Z5=0 Z6=FAIL Z9=0", Status())
        Assert.Contains("DtOfSgntr entspricht nicht", File.ReadAllText(Out & "Lastschrift\" & Files(Out & "Lastschrift", "ERROR_MIDF3A*.xml").Single))
        Dim before = Files(Out & "Lastschrift", "*.xml")
        Order("Z8", "LS", 1, 1, {"T8", 8, 5, Ok, 1})
        ' Only open collections are taken, namely Z8 for company 1 and Z9 for company 2. DONE and
        ' FAIL collections are skipped.
        WithDialogsClosed(Sub() ErstelleLastschrift(clSEPA.clPmtTpInfLS.enLclInstrmCd.CORE))
        Assert.Equal("Z1=DONE Z2=FAIL Z3=0 Z4=0 Z5=0 Z6=FAIL Z8=DONE Z9=DONE", Status())
        ' The names sort by company, so added(0) is company 1's Z8 message and added(1) is company
        ' 2's Z9 message.
        Dim added = Files(Out & "Lastschrift", "*.xml").Except(before).ToArray()
        CheckMessage(Out & "Lastschrift\" & added(0), "pain.008.002.02", {5, 8D})
        CheckMessage(Out & "Lastschrift\" & added(1), "pain.008.002.02", {5, 64D})
    End Sub

    <Fact>
    Public Sub LayoutDecidesHowManyInvoicesFitTheRemittanceText()
        NewDatabase(False)
        Order("Z1", "LS", 1, 1, {"A4", 40, 5, Ok, 4}, {"A5", 50, 5, Ok, 5}, {"B2", 20, 5, Ok, 2}, {"B3", 30, 5, Ok, 3})
        ' M1 names the folder below Lastschrift that receives the advice PDFs.
        Dim vz = Function(nr As String) CStr(CallModule("GetVerwendungszweckByTxID", nr, "LS", "M1"))
        ' 40 over four invoices gives 10.00 each, and four entries fit the layout.
        Assert.Equal("RA4-1 10.00/RA4-2 10.00/RA4-3 10.00/RA4-4 10.00/", vz("A4"))
        ' A name that a file name cannot hold as it is.
        Exec(Conn(), "UPDATE Transaktion SET tr_Name = @p1 WHERE Transaktions_Nr = @p2", "Meyer/Partner", "A5")
        ' Five invoices do not fit, so an AVI reference replaces the list, and the advice is still
        ' written despite the slash in the name.
        Assert.StartsWith("AVI", vz("A5"))
        Exec(Conn(), "UPDATE LayoutVZ SET KundennummerInVZ = @p1, Brutto_BetragInVZ = @p1, Skonto_BetragInVZ = @p1", True)
        ' With customer number, gross and discount on, each entry reads customer, invoice, gross,
        ' discount, net. Two such entries fit, but three do not.
        Assert.Equal("KB2 RB2-1 10.00 0.00 10.00/KB2 RB2-2 10.00 0.00 10.00/", vz("B2"))
        Assert.StartsWith("AVI", vz("B3"))
        ' Setting tr_Programmname to 1FIBU makes B2 get an advice although its invoices fit, and
        ' the returned text equals the stored AVIS_Kennung.
        Exec(Conn(), "UPDATE Transaktion SET tr_Programmname = @p1 WHERE Transaktions_Nr = @p2", "1FIBU", "B2")
        Dim avis = vz("B2")
        Assert.Equal(Tx("B2")("AVIS_Kennung") & "", avis)
        ' Three advices were written, for A5, B3 and B2.
        Assert.Equal(3, Files(Out & "Lastschrift\M1", "AVIS_*.pdf").Length)
    End Sub

    <Fact>
    Public Sub BackupKeepsThePathBelowTheOutputFolder()
        NewDatabase(False)
        Directory.CreateDirectory(Out & "Lastschrift\M1")
        File.WriteAllText(Out & "Lastschrift\M1\a.pdf", "1")
        File.WriteAllText(Dir & "\b.xml", "2")
        ' b.xml lies outside the output folder.
        CallModule("SicherungErstellen", Out & "Lastschrift\M1\a.pdf")
        CallModule("SicherungErstellen", Dir & "\b.xml")
        File.WriteAllText(Out & "Lastschrift\M1\a.pdf", "3")
        ' The second backup of a.pdf leaves the first copy, with content 1, in place.
        CallModule("SicherungErstellen", Out & "Lastschrift\M1\a.pdf")
        Assert.Equal("1", File.ReadAllText(Dir & "\backup\Lastschrift\M1\a.pdf"))
        ' Only the path below Out is mirrored, and no copy of b.xml appears in the backup folder.
        Assert.Equal({"Lastschrift"}, Files(Dir & "\backup", "*"))
        ' With an empty backup path, c.xml adds nothing to the earlier backup folder.
        setGrundeinstellung(enGrundeinstellungen.Sicherungspfad, "")
        File.WriteAllText(Out & "c.xml", "4")
        CallModule("SicherungErstellen", Out & "c.xml")
        Assert.Equal({"Lastschrift"}, Files(Dir & "\backup", "*"))
    End Sub

    <Fact>
    Public Sub MailAddressCheck()
        For Each a In {"max.muster@firma-x.de", "ab@cd.de", "m_1@post.example.com"}
            Assert.True(CheckValidMailAddressB(a), a)
        Next
        ' Single-character parts fail where two-character ones pass, and so does a one-letter
        ' top-level domain.
        For Each a In {Nothing, "", "a@b.de", "kein-mail", "max@firma", "max muster@firma.de", "max@@firma.de", ".max@firma.de", "max@firma.d"}
            Assert.False(CheckValidMailAddressB(a), a)
        Next
    End Sub
End Class
