' Converts bank details in the FIBU address table from account number and bank code to BIC and
' IBAN, and connects the form to the WWS database for the same conversion. The FIBU run walks ten
' sets of bank columns per address. For each address it looks up or checks the BIC in the
' bank-code database dbBIC, builds a German IBAN only where that BIC step succeeded, and writes
' one protocol row stamped with a single run timestamp. That timestamp is then used to select,
' show and print just this run's protocol. The WWS handlers adapt the input fields to the database
' type, save the settings and enable processing only when both the WWS and the BIC databases
' connect.
Imports Universal4.Functions
Imports Universal4.FileIO
Imports Universal4.SELDARIOGlobalFunctions
Imports Universal4
Imports Universal4.Database
Imports clDatabase
Imports clSEPA
Imports System.Xml.XPath
Imports Gnostice

Partial Public Class frmUmstellung
    Inherits DevExpress.XtraEditors.XtraForm

#Region "FIBU"

    ''' <summary>
    ''' Runs only when FIBUFIRMA is positive, and every read, update and protocol row is limited to
    ''' that firm. The settings group and start button stay disabled during the run and are
    ''' re-enabled in Finally, even after an error.
    ''' </summary>
    Private Sub btnFIBUUmstellungStarten_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFIBUUmstellungStarten.Click
        Try

            Dim strText As String = String.Empty
            Dim dtKontonummern As New DataTable
            Dim dtBICs As New DataTable
            Dim strIBAN As String = String.Empty
            Dim strBIC As String = String.Empty
            ' Taken once, so every protocol row of this run carries the same puDatum; the final
            ' SELECT matches on it to show only this run's rows.
            Dim todDatum As Date = Now
            Dim strError As String = String.Empty
            Dim bolBIC As Boolean = False
            Dim strSpaltenSuffix As String = ""

            Dim intDurchlaufNr As Integer
            If FIBUFIRMA > 0 Then
                lcgFIBUDBEinstellungen.Enabled = False
                btnFIBUUmstellungStarten.Enabled = False
                ' The processed bar starts with one step per pass and grows by each pass's row
                ' count. For example, if two passes yield 3 and 2 rows and the rest none, the
                ' maximum becomes 15, which the per-pass and per-row increments reach exactly.
                pbFIBUVerarbeitet.Properties.Maximum = 10
                pbFIBUVerarbeitet.Text = 0
                ' Starts at zero and is raised to the processed count for every row, so the error
                ' count can never exceed its maximum.
                pbFIBUFehler.Properties.Maximum = 0
                pbFIBUFehler.Text = 0

                ' Pass 1 uses the unsuffixed bank columns and passes 2 to 10 the numbered ones, so
                ' each address can hold up to ten bank connections, each converted separately.
                For intDurchlaufNr = 1 To 10

                    If intDurchlaufNr = 1 Then

                        ' Only bank connections with a nonzero account number and a nonzero bank
                        ' code are converted.
                        strText = "SELECT FAKULI,FANAME1,FAKONTONR AS xKONTO,FABLZ AS xBLZ,FAIBAN AS xIBAN,FABIC AS xBIC FROM FIBADR WHERE FAKONTONR <> 0 AND FABLZ <> 0 AND FAFIRMA = " & FIBUFIRMA
                        strSpaltenSuffix = ""
                    Else
                        ' Aliasing to xKONTO, xBLZ, xIBAN and xBIC lets the row loop handle every
                        ' pass the same way; pass 3, for example, reads FAKONTONR3, FABLZ3,
                        ' FAIBAN3 and FABIC3 and filters on FAKONTONR3 and FABLZ3.
                        strText = "SELECT FAKULI,FANAME1,FAKONTONR" & intDurchlaufNr & " AS xKONTO,FABLZ" & intDurchlaufNr & " AS xBLZ,FAIBAN" & intDurchlaufNr & " AS xIBAN,FABIC" & intDurchlaufNr & "  AS xBIC FROM FIBADR WHERE FAKONTONR" & intDurchlaufNr & " <> 0 AND FABLZ" & intDurchlaufNr & " <> 0 AND FAFIRMA = " & FIBUFIRMA
                        ' strSpaltenSuffix holds the column suffix ("" for pass 1, "2" to "10" after),
                        ' which the UPDATE statements append to FABIC and FAIBAN so each pass
                        ' writes back into the columns it read.
                        strSpaltenSuffix = intDurchlaufNr.ToString
                    End If

                    '... Fortschritt errechnen
                    pbFIBUVerarbeitet.Text += 1
                    ' A fresh table per pass keeps rows from the previous pass from being
                    ' processed again.
                    dtKontonummern = New DataTable

                    '... einlesen der betroffenen Datensätze
                    DBRead(dbFIBU, dtKontonummern, strText, Nothing, False, True, EnumConnectionType.Default)

                    If dtKontonummern IsNot Nothing AndAlso dtKontonummern.Rows.Count > 0 Then
                        '... Progressbar anpassen
                        pbFIBUVerarbeitet.Properties.Maximum += dtKontonummern.Rows.Count

                        For Each objRow As DataRow In dtKontonummern.Rows

                            ' Reset per row so that results and error text from one address never
                            ' end up in the next address's protocol row.
                            strBIC = ""
                            strIBAN = ""
                            strError = ""
                            bolBIC = False

                            '... Fortschritt errechnen
                            pbFIBUVerarbeitet.Text += 1
                            ' Keeps the error bar's maximum equal to the number of steps processed
                            ' so far.
                            pbFIBUFehler.Properties.Maximum = CInt(pbFIBUVerarbeitet.Text)

                            '... Oberfläche aktualisieren
                            Application.DoEvents()

                            '... BIC suchen/erstellen
                            If Database.NINS(objRow("xBIC"), String.Empty, String.Empty).Trim = String.Empty Then
                                dtBICs = New DataTable
                                ' The bank code is stripped of spaces and has its quotes doubled
                                ' before matching. MAX returns a single BIC even when the table
                                ' lists several for the same bank code.
                                strText = "SELECT MAX(BIC) AS newBIC FROM BLZtoBic WHERE [Bank-leitzahl] = '" & Database.NINS(objRow("xBLZ"), String.Empty, String.Empty).Replace(" ", "").Replace("'", "''") & "'"
                                DBRead(dbBIC, dtBICs, strText, Nothing, False, True, EnumConnectionType.Default)

                                If dtBICs IsNot Nothing AndAlso dtBICs.Rows.Count > 0 Then
                                    strBIC = Database.NINS(dtBICs.Rows(0).Item("newBIC"), String.Empty, String.Empty)

                                    ' A blank lookup result counts as not found and blocks the
                                    ' IBAN step.
                                    If strBIC.Trim.Length > 0 Then
                                        '... BIC updaten
                                        strText = "UPDATE FIBADR SET FABIC" & strSpaltenSuffix & " = '" & strBIC.Replace("'", "''") & "' WHERE FAKULI = " & Database.NINI(objRow("FAKULI"), 0, 0) & " AND FAFIRMA = " & FIBUFIRMA
                                        ' Writes only the BIC column of the current pass, keyed by
                                        ' FAKULI and the firm.
                                        DBExecute(dbFIBU, strText, Nothing, False, True, EnumConnectionType.Default, Nothing)
                                        bolBIC = True
                                    Else
                                        bolBIC = False
                                        strError &= "Fehler BIC: Zur BLZ """ & Database.NINS(objRow("xBLZ"), String.Empty, String.Empty) & """ konnte keine passende BIC gefunden werden." & _
                                                             ControlChars.CrLf
                                    End If
                                Else
                                    bolBIC = False
                                    strError &= "Fehler BIC: Zur BLZ """ & Database.NINS(objRow("xBLZ"), String.Empty, String.Empty) & """ konnte keine passende BIC gefunden werden." & _
                                                             ControlChars.CrLf
                                End If
                            Else
                                ' An existing BIC is never rewritten; the protocol records this
                                ' marker instead, and the lookup below only checks the stored
                                ' value against the table.
                                strBIC = "Bereits vorhanden"

                                '... die bereits erzeugten prüfen, ob die korrekt sind
                                dtBICs = New DataTable
                                strText = "SELECT MAX(BIC) AS newBIC FROM BLZtoBic WHERE [Bank-leitzahl] = '" & Database.NINS(objRow("xBLZ"), String.Empty, String.Empty).Replace(" ", "").Replace("'", "''") & "'"
                                DBRead(dbBIC, dtBICs, strText, Nothing, False, True, EnumConnectionType.Default)

                                If dtBICs IsNot Nothing AndAlso dtBICs.Rows.Count > 0 Then
                                    ' Only the stored value is trimmed, so any other difference
                                    ' from the looked-up BIC counts as a mismatch and blocks the
                                    ' IBAN step.
                                    If Database.NINS(objRow("xBIC"), String.Empty, String.Empty).Trim = Database.NINS(dtBICs.Rows(0).Item("newBIC"), String.Empty, String.Empty) Then
                                        bolBIC = True
                                    Else
                                        bolBIC = False
                                        strError &= "Fehler BIC: Bereits eingetragene BIC """ & Database.NINS(objRow("xBIC"), String.Empty, String.Empty).Trim & _
                                                    """ passt nicht zur BLZ """ & Database.NINS(objRow("xBLZ"), String.Empty, String.Empty) & _
                                                    """." & ControlChars.CrLf
                                    End If
                                End If
                            End If

                            ' An IBAN is built only after a BIC was found or confirmed. Whenever
                            ' bolBIC is false, including after a failed lookup or a mismatched
                            ' BIC, the row gets the fixed message about non-German bank details.
                            If bolBIC Then

                                '... IBAN updaten
                                If Database.NINS(objRow("xIBAN"), String.Empty, String.Empty).Trim = String.Empty Then
                                    ' Built with country code DE from the bank code and account
                                    ' number, both without spaces. An IBAN that is already stored
                                    ' is left untouched and only marked in the protocol.
                                    strIBAN = New IBAN("DE", Database.NINS(objRow("xBLZ"), String.Empty, String.Empty).Replace(" ", ""), Database.NINS(objRow("xKONTO"), String.Empty, String.Empty).Replace(" ", "")).GetIBAN
                                    strText = "UPDATE FIBADR SET FAIBAN" & strSpaltenSuffix & " = '" & strIBAN.Replace("'", "''") & "' WHERE FAKULI = " & Database.NINI(objRow("FAKULI"), 0, 0) & " AND FAFIRMA = " & FIBUFIRMA
                                    DBExecute(dbFIBU, strText, Nothing, False, True, EnumConnectionType.Default, Nothing)
                                Else
                                    strIBAN = "Bereits vorhanden"
                                End If
                            Else
                                strError &= "Fehler IBAN: BLZ:" & Database.NINS(objRow("xBLZ"), String.Empty, String.Empty) & " KTO:" & Database.NINS(objRow("xKONTO"), String.Empty, String.Empty) & " ist keine deutsche Bankverbindung." & ControlChars.CrLf & "Automatische IBAN Erstellung nur für deutsche Bankverbindungen."

                            End If

                            ' Each row with any error text adds exactly one step to the error bar,
                            ' however many messages it collected.
                            If strError.Length > 0 Then
                                '... Fortschritt errechnen
                                pbFIBUFehler.Text += 1
                            End If

                            '... Protokoll
                            strText = "INSERT INTO Protokoll_Umstellung (Firma,Programm,puDatum,KDNR,KD_Name,BLZ,BIC,Kto,IBAN,Fehlertext,DurchlaufNr) VALUES (" & FIBUFIRMA & ","

                            ' This program tag is what the protocol query after the loop filters
                            ' on.
                            strText &= "'FIBAU',"

                            ' The date literal format follows MyConnection's database type,
                            ' because the protocol table is written through MyConnection rather
                            ' than dbFIBU.
                            Select Case MyConnection.DBType
                                Case enDBType.SQL
                                    strText &= DBDateTime(todDatum, EnumConnectionType.ADO, 0) & ","
                                Case enDBType.ACCESS
                                    strText &= DBDateTime(todDatum, EnumConnectionType.OLEDB, 0) & ","
                            End Select

                            strText &= "'" & Database.NINI(objRow("FAKULI"), 0, 0) & "',"
                            strText &= "'" & Database.NINS(objRow("FANAME1"), String.Empty, String.Empty).Replace("'", "''") & "',"
                            strText &= "'" & Database.NINS(objRow("xBLZ"), String.Empty, String.Empty).Replace("'", "''") & "',"
                            strText &= "'" & strBIC.Replace("'", "''") & "',"
                            strText &= "'" & Database.NINS(objRow("xKONTO"), String.Empty, String.Empty).Replace("'", "''") & "',"
                            strText &= "'" & strIBAN.Replace("'", "''") & "',"
                            strText &= "'" & strError.Replace("'", "''") & "',"
                            ' The pass number shows which of the ten column sets the row came
                            ' from.
                            strText &= intDurchlaufNr
                            strText &= ")"

                            MyConnection.AbfrageAusfuehren(strText)
                        Next
                    End If
                Next
            End If
            ' Forces the bar to full, including when FIBUFIRMA was not positive and no pass ran.
            pbFIBUVerarbeitet.Text = pbFIBUVerarbeitet.Properties.Maximum

            '... Protokoll anzeigen
            dtProtokoll = New DataTable
            ' Uses the same todDatum literal as the inserts, so only rows from this run match
            ' together with the firm and program filters.
            strText = "SELECT * FROM Protokoll_Umstellung WHERE puDatum = "
            Select Case MyConnection.DBType
                Case enDBType.SQL
                    strText &= DBDateTime(todDatum, EnumConnectionType.ADO, 0)
                Case enDBType.ACCESS
                    strText &= DBDateTime(todDatum, EnumConnectionType.OLEDB, 0)
            End Select
            strText &= " AND FIRMA = " & FIBUFIRMA
            strText &= " AND Programm = 'FIBAU'"

            MyConnection.SelektionAusfuehren(strText, dtProtokoll, False)

            If Not dtProtokoll Is Nothing Then
                gcFIBUUmstellung.DataSource = dtProtokoll
            End If

            ' The detail handler is attached only for this document build and removed after the
            ' preview, so repeated runs never stack it.
            AddHandler lkProtokoll.CreateDetailArea, AddressOf DruckeProtokoll
            lkProtokoll.CreateDocument()
            lkProtokoll.ShowPreview()
            RemoveHandler lkProtokoll.CreateDetailArea, AddressOf DruckeProtokoll
        Catch ex As Exception
            ' Only logs the error; addresses already updated and protocol rows already written
            ' stay in place.
            WriteErrLog(ex, "", "\error", "errorlog.txt", False)
        Finally
            lcgFIBUDBEinstellungen.Enabled = True
            btnFIBUUmstellungStarten.Enabled = True
        End Try
    End Sub

#End Region

#Region "WWS"

    ''' <summary>
    ''' Switches the server field between an Access file path and an SQL server, hiding name, user
    ''' and password for Access. Any other value leaves the layout unchanged, and errors are
    ''' ignored.
    ''' </summary>
    Private Sub gbWWSDBTyp_EditValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles gbWWSDBTyp.EditValueChanged
        Try
            Select Case gbWWSDBTyp.EditValue
                Case "ACCESS"
                    lciWWSDBServer.Text = "Datenbankpfad"
                    lciWWSDBName.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
                    lciWWSDBUser.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
                    lciWWSDBPw.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
                Case "SQL"
                    lciWWSDBServer.Text = "Datenbankserver"
                    lciWWSDBName.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always
                    lciWWSDBUser.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always
                    lciWWSDBPw.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always
            End Select
        Catch ex As Exception

        End Try
    End Sub


    Private Sub beWWSDBServer_ButtonClick(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles beWWSDBServer.ButtonClick
        Try
            Select Case gbWWSDBTyp.EditValue
                Case "ACCESS"
                    ' Browsing is offered only for Access, where the field holds the .mdb path;
                    ' for SQL the button does nothing.
                    Dim aDialog As New OpenFileDialog
                    aDialog.Filter = "ACCESS-Datenbank|*.mdb"
                    If aDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        beWWSDBServer.Text = aDialog.FileName
                    End If
            End Select
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Connects dbWWS according to the chosen type, saves the settings, then connects the BIC
    ''' database. Processing stays enabled only if both connections pass their checks.
    ''' </summary>
    Private Sub btnWWSTestNConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWWSTestNConnect.Click
        Try
            Select Case gbWWSDBTyp.EditValue
                Case "ACCESS"
                    DBConnect(dbWWS, beWWSDBServer.Text)
                Case "SQL"
                    DBConnect(dbWWS, beWWSDBServer.Text, txtWWSDBName.Text, txtWWSDBUser.Text, txtWWSDBPW.Text, EnumConnectionType.ADO, False)
            End Select

            ' The settings, including the password, are saved before the connection is checked, so
            ' values that fail to connect are still stored.
            INISWrite("Umstellung", "DBTypWWS", gbWWSDBTyp.EditValue, TextEncodings.Default, True, False)
            INISWrite("Umstellung", "DBServerWWS", beWWSDBServer.Text, TextEncodings.Default, True, False)
            INISWrite("Umstellung", "DBNameWWS", txtWWSDBName.Text, TextEncodings.Default, True, False)
            INISWrite("Umstellung", "DBUserWWS", txtWWSDBUser.Text, TextEncodings.Default, True, False)
            INISWrite("Umstellung", "DBPWWWS", txtWWSDBPW.Text, TextEncodings.Default, True, False)

            ' The WWS result alone decides the enabled state; the BIC check below can only disable
            ' it.
            If Database.DBConnectionCheck(dbWWS) Then
                lcgWWSVerarbeiten.Enabled = True
            Else
                lcgWWSVerarbeiten.Enabled = False
                DevExpress.XtraEditors.XtraMessageBox.Show("Verbindung zur WWS-Datenbank konnte nicht hergestellt werden!", "", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

            If My.Computer.FileSystem.FileExists(btnPfadBICMDB.Text) Then
                ' dbBIC is the database the FIBU run queries for its BIC lookups, opened here from
                ' the chosen file.
                DBConnect(dbBIC, btnPfadBICMDB.Text)

                ' A good BIC file keeps the state of the WWS check above.
                If Not Database.DBConnectionCheck(dbBIC) Then
                    lcgWWSVerarbeiten.Enabled = False
                    DevExpress.XtraEditors.XtraMessageBox.Show("Verbindung zur BLZtoBIC-Datenbank konnte nicht hergestellt werden!", "", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            Else
                DevExpress.XtraEditors.XtraMessageBox.Show("BLZtoBIC Datenbank wurde nicht gefunden!", "", MessageBoxButtons.OK, MessageBoxIcon.Error)
                lcgWWSVerarbeiten.Enabled = False
            End If
        Catch ex As Exception
            ' Any exception disables processing and shows the WWS message, even if the failure
            ' came from the BIC part.
            WriteErrLog(ex)
            lcgWWSVerarbeiten.Enabled = False
            DevExpress.XtraEditors.XtraMessageBox.Show("Verbindung zur WWS-Datenbank konnte nicht hergestellt werden!", "", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region


End Class
