' Converts the bank details in the WWS address master to BIC and IBAN form and records every step
' in a protocol table. The start handler walks the five numbered bank slots of each address, fills
' a missing BIC from the BLZtoBic table or checks an existing one against it, builds a German IBAN
' where the BIC step succeeded, and inserts one Protokoll_Umstellung row per address and slot. All
' rows of one run share a single timestamp, which is then used to read the protocol back into
' dtProtokoll and the grid. DruckeProtokoll renders dtProtokoll as a print preview and is attached
' to lkProtokoll only while a document is built, both after a run and when an earlier protocol is
' chosen for printing.
#Region "       Imports"

Imports System

Imports DevExpress
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.Utils

Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo

Imports System.Data.SqlClient

Imports DevExpress.XtraLayout
Imports DevExpress.XtraPrinting
Imports System.Drawing.Printing
Imports DevExpress.XtraReports
Imports DevExpress.Data.Filtering
Imports DevExpress.Data
Imports DevExpress.XtraTreeList

#End Region

Partial Public Class frmUmstellung
    Inherits DevExpress.XtraEditors.XtraForm

#Region "       GlobaleVariablen"

#End Region

#Region "       Steuerelemente"
#End Region

#Region "       Umstellung"

    ''' <summary>
    ''' Runs the whole conversion in five passes, one per bank slot, and finishes by loading and
    ''' previewing the protocol of this run; a row's outcome is carried from the BIC step to the
    ''' IBAN step through bolBIC and collected for the protocol in strFehler.
    ''' </summary>
    Private Sub btnWWSUmstellungStarten_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnWWSUmstellungStarten.Click
        Try
            Dim strSelect As String = String.Empty
            Dim dtAdressen As New DataTable
            Dim dtBICs As New DataTable

            Dim strFehler As String = String.Empty

            Dim strBIC11 As String = String.Empty
            Dim strIBAN As String = String.Empty

            ' Captured once so every protocol row of this run gets the identical puDatum, which is
            ' the key used afterwards to read exactly this run back.
            Dim dtLaufDatum As DateTime = Now

            Dim bolBIC As Boolean = False

            ' Settings and start button stay disabled while the loop runs, so DoEvents below
            ' cannot start a second run; Finally re-enables them.
            lcgWWSDBEinstellungen.Enabled = False
            btnWWSUmstellungStarten.Enabled = False

            ' Maximum starts at 5 for the five passes and grows by each pass's row count; e.g. 3
            ' rows in slot 1 and 2 in slot 2 give Maximum 5+3+2 = 10, and Text reaches 1+3 = 4
            ' after pass 1.
            pbWWSVerarbeitet.Properties.Maximum = 5
            pbWWSVerarbeitet.Text = 0

            ' The error bar's Maximum is moved along with the processed count per row, so its fill
            ' shows errors relative to rows processed so far.
            pbWWSFehler.Properties.Maximum = 0
            pbWWSFehler.Text = 0

            For i As Integer = 1 To 5

                ' Each numbered column is aliased to a fixed name (xKONTO, xBLZ, xIBAN, xBIC) so
                ' the row handling below is the same for every slot; only slots whose account
                ' number and bank code are not '0' are read.
                strSelect = "SELECT Kunden_Nr,Name1,Kontonummer" & i.ToString & " AS xKONTO,Bankleitzahl" & i.ToString & " AS xBLZ,IBAN" & i.ToString & " AS xIBAN,SWIFT" & i.ToString & "  AS xBIC " & _
                            "FROM Adressenstamm " & _
                            "WHERE Kontonummer" & i.ToString & " <> '0' AND Bankleitzahl" & i.ToString & " <> '0'"

                pbWWSVerarbeitet.Text += 1

                dtAdressen = New DataTable
                Database.DBRead(dbWWS, dtAdressen, strSelect)

                If dtAdressen IsNot Nothing AndAlso dtAdressen.Rows.Count > 0 Then
                    pbWWSVerarbeitet.Properties.Maximum += dtAdressen.Rows.Count

                    For Each dtRowAdressen As DataRow In dtAdressen.Rows
                        ' Per-row results are reset because the protocol insert at the end of the
                        ' row uses them.
                        strFehler = ""
                        strBIC11 = ""
                        strIBAN = ""

                        bolBIC = False
                        pbWWSVerarbeitet.Text += 1
                        pbWWSFehler.Properties.Maximum = pbWWSVerarbeitet.Text
                        ' Lets the form repaint the progress bars during the long loop.
                        Windows.Forms.Application.DoEvents()

                        ' With no stored BIC, one is looked up by bank code; otherwise the stored
                        ' BIC is checked against the lookup.
                        If Database.NINS(dtRowAdressen.Item("xBIC")).Trim = "" Then

                            dtBICs = New DataTable
                            ' Spaces are removed from the bank code before it is matched against
                            ' [Bank-leitzahl].
                            strSelect = "SELECT MAX(BIC) AS newBIC FROM BLZtoBic WHERE [Bank-leitzahl] = '" & SqlText(Database.NINS(dtRowAdressen.Item("xBLZ")).Replace(" ", "")) & "'"
                            Database.DBRead(dbBIC, dtBICs, strSelect)
                            If dtBICs IsNot Nothing AndAlso dtBICs.Rows.Count > 0 Then

                                'BIC wurde gefunden!
                                strBIC11 = Database.NINS(dtBICs.Rows(0).Item("newBIC"))
                                ' MAX without GROUP BY yields a single row even when no bank code
                                ' matches, so this length check is where a missing BIC is
                                ' detected.
                                If strBIC11.Trim.Length > 0 Then
                                    'BIC in WWS Adressenstamm eintragen 
                                    strSelect = "UPDATE Adressenstamm SET SWIFT" & i.ToString & " = '" & SqlText(strBIC11) & "' WHERE Kunden_Nr = '" & SqlText(Database.NINS(dtRowAdressen.Item("Kunden_Nr"))) & "'"
                                    Database.DBExecute(dbWWS, strSelect)
                                    ' Only a BIC that was actually found and written lets the IBAN
                                    ' step run.
                                    bolBIC = True
                                Else
                                    bolBIC = False
                                    'Fehler
                                    strFehler += "Fehler BIC: Zur BLZ """ & Database.NINS(dtRowAdressen.Item("xBLZ")) & """ konnte keine passende BIC gefunden werden." & vbNewLine
                                End If

                            Else

                                bolBIC = False
                                'Fehler
                                strFehler += "Fehler BIC: Zur BLZ """ & Database.NINS(dtRowAdressen.Item("xBLZ")) & """ konnte keine passende BIC gefunden werden." & vbNewLine

                            End If

                        Else
                            'BIC schon vorhanden, check ob BLZ und BIC übereinstimmen aus System Bankleitzahlendatenbank
                            strBIC11 = "Bereits vorhanden"
                            ' Same lookup as for an empty BIC; the protocol shows "Bereits
                            ' vorhanden" instead of the BIC.
                            dtBICs = New DataTable
                            strSelect = "SELECT MAX(BIC) AS newBIC FROM BLZtoBic WHERE [Bank-leitzahl] = '" & SqlText(Database.NINS(dtRowAdressen.Item("xBLZ")).Replace(" ", "")) & "'"
                            Database.DBRead(dbBIC, dtBICs, strSelect)

                            If dtBICs IsNot Nothing AndAlso dtBICs.Rows.Count > 0 Then

                                ' The trimmed stored BIC must equal the looked-up BIC exactly; if
                                ' the lookup returned no rows, bolBIC stays False without a BIC
                                ' message here.
                                If Database.NINS(dtRowAdressen.Item("xBIC")).Trim = Database.NINS(dtBICs.Rows(0).Item("newBIC")) Then
                                    bolBIC = True
                                Else
                                    'Fehler
                                    bolBIC = False
                                    strFehler += "Fehler BIC: Bereits eingetragene BIC """ & Database.NINS(dtRowAdressen.Item("xBIC")).Trim & """ passt nicht zur BLZ """ & Database.NINS(dtRowAdressen.Item("xBLZ")) & """." & vbNewLine
                                End If

                            End If

                        End If

                        ' The IBAN is built only when the BIC step set bolBIC; otherwise the IBAN
                        ' message is added to strFehler.
                        If bolBIC = True Then

                            ' An existing IBAN is left untouched and the protocol records "Bereits
                            ' vorhanden".
                            If Database.NINS(dtRowAdressen.Item("xIBAN")).Trim = "" Then
                                '----------------------------------------
                                'No IBAN for Multicash : insert own Data
                                strIBAN = New clSEPA.IBAN("DE", Database.NINS(dtRowAdressen.Item("xBLZ")).Replace(" ", ""), Database.NINS(dtRowAdressen.Item("xKONTO")).Replace(" ", "")).GetIBAN
                                '----------------------------------------
                                strSelect = "UPDATE Adressenstamm SET IBAN" & i.ToString & " = '" & SqlText(strIBAN) & "' WHERE Kunden_Nr = '" & SqlText(Database.NINS(dtRowAdressen.Item("Kunden_Nr"))) & "'"
                                ' Stores the generated IBAN in the IBAN column of the current slot
                                ' i.
                                Database.DBExecute(dbWWS, strSelect)
                            Else
                                strIBAN = "Bereits vorhanden"
                            End If
                        Else
                            ' Appended to whatever BIC message the row already has, so one
                            ' protocol row can carry both.
                            strFehler += "Fehler IBAN: BLZ:" & Database.NINS(dtRowAdressen.Item("xBLZ")) & " KTO:" & Database.NINS(dtRowAdressen.Item("xKONTO")) & " ist keine deutsche Bankverbindung." & vbNewLine & "Automatische IBAN Erstellung nur für deutsche Bankverbindungen."
                        End If


                        'schreiben der Protokolldaten  Firma 1 = WWS
                        If strFehler.Length > 0 Then
                            ' Counts addresses with at least one message, not the number of
                            ' messages.
                            pbWWSFehler.Text += 1
                        End If

                        'Protokoll
                        strSelect = "INSERT INTO Protokoll_Umstellung (Firma,Programm,puDatum,KDNR,KD_Name,BLZ,BIC,Kto,IBAN,Fehlertext,DurchlaufNr) VALUES ("

                        'Firma
                        strSelect &= "1,"

                        'Programm
                        strSelect &= "'WWS',"

                        'Datum
                        Select Case MyConnection.DBType
                            ' The date literal is formatted for the active database type so the
                            ' later read by puDatum matches the stored value.
                            Case clDatabase.enDBType.SQL
                                strSelect &= Database.DBDateTime(dtLaufDatum, Database.EnumConnectionType.SqlClient) & ","

                            Case clDatabase.enDBType.ACCESS
                                strSelect &= Database.DBDateTime(dtLaufDatum, Database.EnumConnectionType.OleDBAccess) & ","

                        End Select

                        'KDNR
                        strSelect &= "'" & SqlText(Database.NINS(dtRowAdressen.Item("Kunden_Nr"))) & "',"

                        'KD_Name
                        strSelect &= "'" & SqlText(Database.NINS(dtRowAdressen.Item("Name1"))) & "',"

                        'BLZ
                        strSelect &= "'" & SqlText(Database.NINS(dtRowAdressen.Item("xBLZ"))) & "',"

                        'BIC
                        strSelect &= "'" & SqlText(strBIC11) & "',"

                        'KTO
                        strSelect &= "'" & SqlText(Database.NINS(dtRowAdressen.Item("xKONTO"))) & "',"

                        'IBAN
                        strSelect &= "'" & SqlText(strIBAN) & "',"

                        'Fehlertext
                        strSelect &= "'" & SqlText(strFehler) & "',"

                        'Durchlaufnummer der UMstellung
                        strSelect &= i.ToString & ")"

                        ' The protocol insert goes through MyConnection, not dbWWS, so the
                        ' protocol lives in MyConnection's database.
                        MyConnection.AbfrageAusfuehren(strSelect)

                    Next

                End If

            Next

            ' Sets the bar to full even when some passes returned no rows.
            pbWWSVerarbeitet.Text = pbWWSVerarbeitet.Properties.Maximum

            'Protokoll abrufen ud anzeigen
            dtProtokoll = New DataTable

            ' Reads back only rows carrying this run's timestamp and program 'WWS'.
            strSelect = "SELECT * FROM Protokoll_Umstellung WHERE puDatum = "
            Select Case MyConnection.DBType
                Case clDatabase.enDBType.SQL
                    strSelect &= Database.DBDateTime(dtLaufDatum, Database.EnumConnectionType.SqlClient)
                Case clDatabase.enDBType.ACCESS
                    strSelect &= Database.DBDateTime(dtLaufDatum, Database.EnumConnectionType.OleDBAccess)
            End Select
            strSelect &= " AND Programm = 'WWS' "
            ' Sorting by customer, then slot, then ID keeps each customer's slots together in the
            ' grid and the printout.
            strSelect &= " ORDER BY KDNR,DurchlaufNr,ID "

            MyConnection.SelektionAusfuehren(strSelect, dtProtokoll)

            If dtProtokoll IsNot Nothing Then
                gcWWSUmstellung.DataSource = dtProtokoll
            End If

            ' The handler is attached only around CreateDocument and removed afterwards, so
            ' repeated runs do not attach DruckeProtokoll more than once.
            AddHandler lkProtokoll.CreateDetailArea, AddressOf DruckeProtokoll
            lkProtokoll.CreateDocument()
            lkProtokoll.ShowPreview()
            RemoveHandler lkProtokoll.CreateDetailArea, AddressOf DruckeProtokoll

        Catch ex As Exception
            ' Any exception ends the run and is logged; rows already updated and protocol rows
            ' already inserted remain.
            WriteErrLog(ex)
        Finally
            lcgWWSDBEinstellungen.Enabled = True
            btnWWSUmstellungStarten.Enabled = True

        End Try

    End Sub

    ''' <summary>
    ''' Draws dtProtokoll onto the link's detail area: a two-line header from the first row, a block
    ''' per protocol row, then a signature field.
    ''' </summary>
    Private Sub DruckeProtokoll(sender As Object, e As DevExpress.XtraPrinting.CreateAreaEventArgs)
        Try

            ' Vertical drawing position; each brick is placed at it and it is then advanced by the
            ' brick's measured height.
            Dim pdfHoehe As Double = 50

            'Printing the data 
            Dim objBitmap As New Bitmap(1, 1)
            ' A 1x1 bitmap only provides a Graphics object for MeasureString.
            Dim objGraphics As Graphics = Graphics.FromImage(objBitmap)
            Dim lbBrick As New LineBrick
            Dim txtBrick As New TextBrick()

            'Überschrift Gruppierungsfeld
            txtBrick = New TextBrick()
            ' Header values come from row 0; with an empty protocol table this throws and the
            ' empty Catch below ends drawing with nothing on the page.
            txtBrick.Text = "Umstellungsprotokoll " & dtProtokoll.Rows(0).Item("puDatum")
            txtBrick.Font = New Font("Tahoma", 16, FontStyle.Regular)
            txtBrick.Rect = New RectangleF(10, pdfHoehe, 600, objGraphics.MeasureString(txtBrick.Text, txtBrick.Font).Height)
            ' Header lines get 10 extra units of spacing, detail lines below get none.
            pdfHoehe += (objGraphics.MeasureString(txtBrick.Text, txtBrick.Font).Height + 10)
            txtBrick.BorderColor = Color.Transparent
            e.Graph.DrawBrick(txtBrick, txtBrick.Rect)

            txtBrick = New TextBrick()
            txtBrick.Text = "Firma: " & dtProtokoll.Rows(0).Item("Firma") & " Programm: " & dtProtokoll.Rows(0).Item("Programm")
            txtBrick.Font = New Font("Tahoma", 16, FontStyle.Regular)
            txtBrick.Rect = New RectangleF(10, pdfHoehe, 600, objGraphics.MeasureString(txtBrick.Text, txtBrick.Font).Height)
            pdfHoehe += (objGraphics.MeasureString(txtBrick.Text, txtBrick.Font).Height + 10)
            txtBrick.BorderColor = Color.Transparent
            e.Graph.DrawBrick(txtBrick, txtBrick.Rect)

            ' Each protocol row becomes three lines, an optional bold error line and a separator
            ' rule.
            For Each dtRowProtokoll As DataRow In dtProtokoll.Rows
                txtBrick = New TextBrick()
                txtBrick.Text = "Kunden/Lieferant: " & dtRowProtokoll.Item("KDNR").ToString & " - " & dtRowProtokoll.Item("KD_Name").ToString
                txtBrick.Font = New Font("Tahoma", 10, FontStyle.Regular)
                txtBrick.Rect = New RectangleF(10, pdfHoehe, 600, objGraphics.MeasureString(txtBrick.Text, txtBrick.Font).Height)
                pdfHoehe += (objGraphics.MeasureString(txtBrick.Text, txtBrick.Font).Height)
                txtBrick.BorderColor = Color.Transparent
                e.Graph.DrawBrick(txtBrick, txtBrick.Rect)

                txtBrick = New TextBrick()
                ' DurchlaufNr is the slot number, so labels read e.g. "Bankleitzahl2" for slot 2.
                txtBrick.Text = "Bankleitzahl" & dtRowProtokoll.Item("DurchlaufNr").ToString & ": " & dtRowProtokoll.Item("BLZ").ToString & " --> BIC" & dtRowProtokoll.Item("DurchlaufNr").ToString & ": " & dtRowProtokoll.Item("BIC").ToString
                txtBrick.Font = New Font("Tahoma", 10, FontStyle.Regular)
                txtBrick.Rect = New RectangleF(10, pdfHoehe, 600, objGraphics.MeasureString(txtBrick.Text, txtBrick.Font).Height)
                pdfHoehe += (objGraphics.MeasureString(txtBrick.Text, txtBrick.Font).Height)
                txtBrick.BorderColor = Color.Transparent
                e.Graph.DrawBrick(txtBrick, txtBrick.Rect)

                txtBrick = New TextBrick()
                txtBrick.Text = "Bankleitzahl" & dtRowProtokoll.Item("DurchlaufNr").ToString & ": " & dtRowProtokoll.Item("BLZ").ToString & " + Kontonummer" & dtRowProtokoll.Item("DurchlaufNr").ToString & ": " & dtRowProtokoll.Item("Kto").ToString & " --> IBAN" & dtRowProtokoll.Item("DurchlaufNr").ToString & ": " & dtRowProtokoll.Item("IBAN").ToString
                txtBrick.Font = New Font("Tahoma", 10, FontStyle.Regular)
                txtBrick.Rect = New RectangleF(10, pdfHoehe, 600, objGraphics.MeasureString(txtBrick.Text, txtBrick.Font).Height)
                pdfHoehe += (objGraphics.MeasureString(txtBrick.Text, txtBrick.Font).Height)
                txtBrick.BorderColor = Color.Transparent
                e.Graph.DrawBrick(txtBrick, txtBrick.Rect)

                ' The bold line appears only when the run stored an error text for this row.
                If dtRowProtokoll.Item("Fehlertext").ToString.Length > 0 Then
                    txtBrick = New TextBrick()
                    txtBrick.Text = dtRowProtokoll.Item("Fehlertext").ToString
                    txtBrick.Font = New Font("Tahoma", 10, FontStyle.Bold)
                    txtBrick.Rect = New RectangleF(10, pdfHoehe, 600, objGraphics.MeasureString(txtBrick.Text, txtBrick.Font).Height)
                    pdfHoehe += (objGraphics.MeasureString(txtBrick.Text, txtBrick.Font).Height)
                    txtBrick.BorderColor = Color.Transparent
                    e.Graph.DrawBrick(txtBrick, txtBrick.Rect)
                End If

                'Line 
                e.Graph.DrawLine(New Point(10, pdfHoehe), New Point(600, pdfHoehe), Color.Black, 1)
                ' Leaves 10 units between the separator and the next customer block.
                pdfHoehe += 10
            Next

            txtBrick = New TextBrick()
            txtBrick.Text = "Durchgeführt von:"
            txtBrick.Font = New Font("Tahoma", 10, FontStyle.Regular)
            ' Text is drawn 20 below the cursor, while the cursor moves by height + 60, so the
            ' signature line sits 40 units below the text; e.g. cursor 500 and height 16 place
            ' text at 520 and the line at 576.
            txtBrick.Rect = New RectangleF(10, (pdfHoehe + 20), 600, objGraphics.MeasureString(txtBrick.Text, txtBrick.Font).Height)
            pdfHoehe += (objGraphics.MeasureString(txtBrick.Text, txtBrick.Font).Height + 60)
            txtBrick.BorderColor = Color.Transparent
            e.Graph.DrawBrick(txtBrick, txtBrick.Rect)

            lbBrick = New LineBrick
            lbBrick.LineWidth = 250
            lbBrick.BorderStyle = DevExpress.XtraPrinting.BrickBorderStyle.Bottom
            lbBrick.LineStyle = Drawing2D.DashStyle.Solid
            lbBrick.LineDirection = DevExpress.XtraReports.UI.LineDirection.Horizontal
            ' A 250-wide, 1-high rule at the cursor serves as the signature line.
            lbBrick.Rect = New RectangleF(10, pdfHoehe, 250, 1)
            pdfHoehe += 10
            lbBrick.BorderColor = Color.Black
            e.Graph.DrawBrick(lbBrick)
            ' Frees the measuring Graphics and bitmap; this is skipped if an exception occurred
            ' earlier.
            objGraphics.Dispose()
            objBitmap.Dispose()

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Closes the conversion form.
    ''' </summary>
    Private Sub btnClose_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles btnClose.ItemClick
        Me.Close()
    End Sub

    ''' <summary>
    ''' Reprints an earlier protocol: the dialog supplies the run timestamp and program, and the
    ''' same query and preview as after a run are used.
    ''' </summary>
    Private Sub btnPrintProtokoll_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles btnPrintProtokoll.ItemClick
        Try

            Dim strSelect As String = String.Empty
            Dim frmSelectProtokoll As New frmSelectProtokoll

            ' Nothing is loaded or printed unless the dialog is confirmed with OK.
            If frmSelectProtokoll.ShowDialog = DialogResult.OK Then

                'Protokoll abrufen ud anzeigen
                dtProtokoll = New DataTable

                strSelect = "SELECT * FROM Protokoll_Umstellung WHERE puDatum = "

                Select Case MyConnection.DBType
                    Case clDatabase.enDBType.SQL
                        ' selProtokoll is converted with CDate, so it must hold a value
                        ' convertible to a date; otherwise the exception is logged.
                        strSelect &= Database.DBDateTime(CDate(frmSelectProtokoll.selProtokoll), Database.EnumConnectionType.SqlClient)
                    Case clDatabase.enDBType.ACCESS
                        strSelect &= Database.DBDateTime(CDate(frmSelectProtokoll.selProtokoll), Database.EnumConnectionType.OleDBAccess)
                End Select

                ' The program name from the dialog goes through SqlText, unlike the fixed 'WWS'
                ' used after a run.
                strSelect &= " AND Programm = '" & SqlText(frmSelectProtokoll.SelProgramm) & "' "
                strSelect &= " ORDER BY KDNR,DurchlaufNr,ID "

                MyConnection.SelektionAusfuehren(strSelect, dtProtokoll)

                If dtProtokoll IsNot Nothing Then
                    gcWWSUmstellung.DataSource = dtProtokoll
                End If

                If dtProtokoll IsNot Nothing Then

                    ' Same attach, build, detach sequence as after a run, so the handler is never
                    ' left attached.
                    AddHandler lkProtokoll.CreateDetailArea, AddressOf DruckeProtokoll
                    lkProtokoll.CreateDocument()
                    lkProtokoll.ShowPreview()
                    RemoveHandler lkProtokoll.CreateDetailArea, AddressOf DruckeProtokoll

                End If

            End If

        Catch ex As Exception
            WriteErrLog(ex)
        End Try
    End Sub

    'Hochkommas für SQL-Textwerte verdoppeln
    Private Function SqlText(ByVal strWert As String) As String
        ' Nothing is returned unchanged, as Replace cannot be called on it.
        If strWert Is Nothing Then
            Return strWert
        End If
        ' Doubling single quotes keeps the value inside one SQL string literal, e.g. O'Neil
        ' becomes O''Neil.
        Return strWert.Replace("'", "''")
    End Function

#End Region
End Class
