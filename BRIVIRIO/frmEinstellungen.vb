' Loads and saves the program settings: the output and backup folders, which fields appear in the
' LayoutVZ layout, the per-company contact persons in Avisdaten, and the CRM connection values in
' the "CRM" INI section. The constructor calls loadData, which fills the controls and builds the
' in-memory Sachbearbeiter list that the grid is bound to. The grid navigator's ADD and DEL
' buttons change only that list. Nothing reaches the database or the INI file until the save
' button runs saveData. saveData writes the paths, updates or inserts the LayoutVZ row, deletes
' Avisdaten rows whose company number has left the list, and then writes each remaining entry, so
' closing without saving discards the list edits.
Imports Universal4
Imports clSEPA
Imports SELDARIO_Database4
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraEditors
Imports DevExpress.XtraBars
Imports DevExpress.Data

Public Class frmEinstellungen
    ''' <summary>
    ''' This list is the grid's data source and the only record of pending contact edits; saveData
    ''' compares it against Avisdaten by Firma to decide which rows to delete, update or insert.
    ''' </summary>
    Private Sachbearbeiter As New List(Of clSEPA.clSachbearbeiter)

#Region "Klassenevents"
    Public Sub New()
        InitializeComponent()
        ' The check below reads the stored setting again instead of the text box, so it warns
        ' whenever the saved output path is empty, even if loadData failed part way.
        loadData()

        'Wenn Ausgabepfad fehlt Meldung anzeigen
        If getGrundeinstellung(clDatabase.enGrundeinstellungen.Ausgabepfad).Length = 0 Then
            XtraMessageBox.Show("Bitte geben Sie einen Ausgabepfad an. Ohne diese Pfadangabe können keine Daten verarbeitet werden.", _
                                "Fehlende Daten", MessageBoxButtons.OK, _
                                MessageBoxIcon.Warning)
        End If
    End Sub
#End Region

#Region "Subs/Funktionen"
    ''' <summary>
    ''' Each section fills its controls from stored data. One exception is logged and skips every
    ''' later section, so a failure while reading LayoutVZ also leaves the contacts and CRM fields
    ''' unloaded.
    ''' </summary>
    Private Sub loadData()
        Try
            Dim mySQL As String = String.Empty
            Sachbearbeiter = New List(Of clSEPA.clSachbearbeiter)

            'Grundeinstellungen
            beAusgabepfad.Text = getGrundeinstellung(clDatabase.enGrundeinstellungen.Ausgabepfad)
            beSicherungspfad.Text = getGrundeinstellung(clDatabase.enGrundeinstellungen.Sicherungspfad)

            'Layout VZ
            Dim dt As New DataTable
            mySQL = "SELECT * FROM LayoutVZ"
            MyConnection.SelektionAusfuehren(mySQL, dt)
            ' Only the first LayoutVZ row is read. Checklist positions 0 to 4 map to these five
            ' columns in this fixed order, the same order saveData writes. Items are only ever set
            ' to checked here and never cleared.
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                If NINB(dt.Rows(0).Item("RechnungsnummerInVZ"), False) = True Then clbLayoutVz.Items(0).CheckState = CheckState.Checked
                If NINB(dt.Rows(0).Item("KundennummerInVZ"), False) = True Then clbLayoutVz.Items(1).CheckState = CheckState.Checked
                If NINB(dt.Rows(0).Item("Brutto_BetragInVZ"), False) = True Then clbLayoutVz.Items(2).CheckState = CheckState.Checked
                If NINB(dt.Rows(0).Item("Skonto_BetragInVZ"), False) = True Then clbLayoutVz.Items(3).CheckState = CheckState.Checked
                If NINB(dt.Rows(0).Item("Netto_BetragInVZ"), False) = True Then clbLayoutVz.Items(4).CheckState = CheckState.Checked
            End If

            'Avisdaten (Sachbearbeiter)
            Dim dtAvis As New DataTable
            mySQL = "SELECT * FROM Avisdaten"
            MyConnection.SelektionAusfuehren(mySQL, dtAvis)
            If Not dtAvis Is Nothing AndAlso dtAvis.Rows.Count > 0 Then
                ' Each Avisdaten row becomes one list entry keyed by Firmennummer, read through
                ' NINI and NINS with 0 and empty text as the supplied second arguments.
                For Each drSachbearbeiter As DataRow In dtAvis.Rows
                    Dim tmpSachbearbeiter As New clSachbearbeiter
                    With tmpSachbearbeiter
                        .Firma = NINI(drSachbearbeiter.Item("Firmennummer"), 0, 0)
                        .Anrede = NINS(drSachbearbeiter.Item("Anrede"), "")
                        .Nachname = NINS(drSachbearbeiter.Item("Nachname"), "")
                        .Telefonnummer = NINS(drSachbearbeiter.Item("Telefonnummer"), "")
                        .Faxnummer = NINS(drSachbearbeiter.Item("Faxnummer"), "")
                        .EMail = NINS(drSachbearbeiter.Item("EMail"), "")
                    End With
                    Sachbearbeiter.Add(tmpSachbearbeiter)
                Next
            End If
            ' Binding happens after the list is filled, so BestFitColumns sizes the columns to the
            ' loaded contacts.
            gcSachbearbeiter.DataSource = Sachbearbeiter
            gvSachbearbeiter.BestFitColumns()

            'CRM
            txtCRMServer.Text = INISRead("CRM", "DatabaseServer")
            txtCRMODBC.Text = INISRead("CRM", "ODBC-Name")
            txtCRMUser.Text = INISRead("CRM", "DatabaseUser")
            txtCRMPasswort.Text = INISRead("CRM", "DatabasePassword")
            ' The stored text is assigned to a Boolean property through implicit conversion, so
            ' "True" checks the box; an empty entry unchecks it. A change of Checked raises
            ' ceCRMVersenden_CheckedChanged, which enables or disables the CRM fields.
            If INISRead("CRM", "Versenden").ToString.Length > 0 Then ceCRMVersenden.Checked = INISRead("CRM", "Versenden") Else ceCRMVersenden.Checked = False
        Catch ex As Exception
            WriteErrLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Steps run in a fixed order: paths, layout, contact deletions, contact upserts, INI values.
    ''' An exception stops at that point and shows the failure message, while the steps before it
    ''' stay written.
    ''' </summary>
    Private Sub saveData()
        Try
            Dim mySQL As String = String.Empty
            Dim dt As New DataTable

            'Grunsätzliche Einstellungen speichern
            setGrundeinstellung(clDatabase.enGrundeinstellungen.Ausgabepfad, beAusgabepfad.Text)
            setGrundeinstellung(clDatabase.enGrundeinstellungen.Sicherungspfad, beSicherungspfad.Text)

            'prüfen ob bereits gespeicherter Datensatz aug LayoutVZ
            dt = New DataTable
            mySQL = "SELECT * FROM LayoutVZ"
            MyConnection.SelektionAusfuehren(mySQL, dt)
            ' LayoutVZ is handled as a single-row table: if any row exists, the UPDATE without
            ' WHERE rewrites all rows, otherwise one row is inserted.
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                mySQL = "UPDATE LayoutVZ SET "
                ' IIf returns a Boolean as Object, and & turns it into the text True or False, so
                ' the statement reads e.g. "RechnungsnummerInVZ= True,".
                mySQL &= "RechnungsnummerInVZ= " & IIf(clbLayoutVz.Items(0).CheckState = CheckState.Checked, True, False) & ","
                mySQL &= "KundennummerInVZ= " & IIf(clbLayoutVz.Items(1).CheckState = CheckState.Checked, True, False) & ","
                mySQL &= "Brutto_BetragInVZ= " & IIf(clbLayoutVz.Items(2).CheckState = CheckState.Checked, True, False) & ","
                mySQL &= "Skonto_BetragInVZ= " & IIf(clbLayoutVz.Items(3).CheckState = CheckState.Checked, True, False) & ","
                mySQL &= "Netto_BetragInVZ= " & IIf(clbLayoutVz.Items(4).CheckState = CheckState.Checked, True, False) & ""
                ' For SQL connections every True/False word becomes a quoted literal, e.g.
                ' "KundennummerInVZ= False," becomes "KundennummerInVZ= 'False',". Only the
                ' boolean values in this statement contain those words.
                If MyConnection.DBType = clDatabase.enDBType.SQL Then
                    mySQL = mySQL.Replace("True", "'True'").Replace("False", "'False'")
                End If

                MyConnection.AbfrageAusfuehren(mySQL)
            Else
                ' The column list follows the same order as checklist positions 0 to 4 used in
                ' loadData.
                mySQL = "INSERT INTO LayoutVZ (RechnungsnummerInVZ,KundennummerInVZ,Brutto_BetragInVZ,Skonto_BetragInVZ,Netto_BetragInVZ) VALUES ("
                mySQL &= IIf(clbLayoutVz.Items(0).CheckState = CheckState.Checked, True, False) & ","
                mySQL &= IIf(clbLayoutVz.Items(1).CheckState = CheckState.Checked, True, False) & ","
                mySQL &= IIf(clbLayoutVz.Items(2).CheckState = CheckState.Checked, True, False) & ","
                mySQL &= IIf(clbLayoutVz.Items(3).CheckState = CheckState.Checked, True, False) & ","
                mySQL &= IIf(clbLayoutVz.Items(4).CheckState = CheckState.Checked, True, False)
                mySQL &= ")"
                If MyConnection.DBType = clDatabase.enDBType.SQL Then
                    mySQL = mySQL.Replace("True", "'True'").Replace("False", "'False'")
                End If

                MyConnection.AbfrageAusfuehren(mySQL)
            End If

            'Mit DEL entfernte Sachbearbeiter löschen
            Dim dtAvis As New DataTable
            MyConnection.SelektionAusfuehren("SELECT Firmennummer FROM Avisdaten", dtAvis)
            ' Every stored Firmennummer with no matching list entry is deleted through a
            ' parameterised command on the connection that matches DBType. The Access branch uses
            ' a positional ? placeholder, so the parameter name only matters for SQL.
            For Each drAvis As DataRow In dtAvis.Rows
                If Not Sachbearbeiter.Exists(Function(m) m.Firma = drAvis("Firmennummer")) Then
                    Dim cmdLoeschen As IDbCommand = If(MyConnection.DBType = clDatabase.enDBType.SQL, CType(MyConnection.DBConnSQL, IDbConnection), MyConnection.DBConnACC).CreateCommand()
                    cmdLoeschen.CommandText = "DELETE FROM Avisdaten WHERE Firmennummer = " & If(MyConnection.DBType = clDatabase.enDBType.SQL, "@Firma", "?")
                    Dim parFirma As IDbDataParameter = cmdLoeschen.CreateParameter()
                    parFirma.ParameterName = "@Firma"
                    parFirma.Value = drAvis("Firmennummer")
                    cmdLoeschen.Parameters.Add(parFirma)
                    cmdLoeschen.ExecuteNonQuery()
                End If
            Next

            'Sachbearbeiter speichern
            For Each Mitarbeiter As clSEPA.clSachbearbeiter In Sachbearbeiter
                ' For each list entry, an existing row decides between UPDATE and INSERT. Single
                ' quotes are doubled so a value like a'b is stored as a'b. If the list holds the
                ' same Firma twice, the first pass inserts and the second updates, so the later
                ' entry's values remain.
                mySQL = "SELECT * FROM Avisdaten WHERE Firmennummer = " & Mitarbeiter.Firma
                Dim dtSachbearbeiter As New DataTable
                MyConnection.SelektionAusfuehren(mySQL, dtSachbearbeiter)
                If Not dtSachbearbeiter Is Nothing AndAlso dtSachbearbeiter.Rows.Count > 0 Then
                    With Mitarbeiter
                        mySQL = "UPDATE Avisdaten SET "
                        mySQL &= "Anrede= '" & Replace(.Anrede, "'", "''") & "',"
                        mySQL &= "Nachname= '" & Replace(.Nachname, "'", "''") & "',"
                        mySQL &= "Telefonnummer= '" & Replace(.Telefonnummer, "'", "''") & "',"
                        mySQL &= "Faxnummer= '" & Replace(.Faxnummer, "'", "''") & "',"
                        mySQL &= "EMail= '" & Replace(.EMail, "'", "''") & "' "
                        mySQL &= "WHERE Firmennummer = " & Mitarbeiter.Firma
                        MyConnection.AbfrageAusfuehren(mySQL)
                    End With
                Else
                    With Mitarbeiter
                        mySQL = "INSERT INTO Avisdaten (Firmennummer,Anrede,Nachname,Telefonnummer,Faxnummer,EMail) VALUES ("
                        mySQL &= .Firma & ","
                        mySQL &= "'" & Replace(.Anrede, "'", "''") & "',"
                        mySQL &= "'" & Replace(.Nachname, "'", "''") & "',"
                        mySQL &= "'" & Replace(.Telefonnummer, "'", "''") & "',"
                        mySQL &= "'" & Replace(.Faxnummer, "'", "''") & "',"
                        mySQL &= "'" & Replace(.EMail, "'", "''") & "'"
                        mySQL &= ")"

                        MyConnection.AbfrageAusfuehren(mySQL)
                    End With
                End If
            Next

            'CRM
            INISWrite("CRM", "DatabaseServer", txtCRMServer.Text)
            INISWrite("CRM", "ODBC-Name", txtCRMODBC.Text)
            INISWrite("CRM", "DatabaseUser", txtCRMUser.Text)
            INISWrite("CRM", "DatabasePassword", txtCRMPasswort.Text)
            ' The check edit's EditValue is stored as text, and loadData later converts that text
            ' back to Checked.
            INISWrite("CRM", "Versenden", ceCRMVersenden.EditValue)

            'Hinweistext anzeigen
            XtraMessageBox.Show("Einstellungen gespeichert!", _
                                "Speichern", MessageBoxButtons.OK, _
                                MessageBoxIcon.Information)

        Catch ex As Exception
            WriteErrLog(ex)
            ' Reached for any failure in the steps above, including a partly completed save.
            XtraMessageBox.Show("Einstellungen nicht gespeichert!", _
                                "Speichern", MessageBoxButtons.OK, _
                                MessageBoxIcon.Warning)
        End Try
    End Sub
#End Region

#Region "Eventhandlers"
    Private Sub btnSave_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles btnSave.ItemClick
        'Save
        saveData()
    End Sub

    ''' <summary>
    ''' Closes without calling saveData, so unsaved grid and field changes are lost.
    ''' </summary>
    Private Sub btnClose_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles btnClose.ItemClick
        'Close
        Me.Close()
    End Sub

    ''' <summary>
    ''' Handles the grid navigator's custom buttons by their Tag. ADD and DEL only edit the
    ''' in-memory list, and the Avisdaten table changes on save.
    ''' </summary>
    Private Sub gcSachbearbeiter_EmbeddedNavigator_ButtonClick(sender As System.Object, e As DevExpress.XtraEditors.NavigatorButtonClickEventArgs) Handles gcSachbearbeiter.EmbeddedNavigator.ButtonClick
        Try
            Select Case e.Button.Tag
                Case "ADD"
                    Dim tmpSachbearbeiter As New clSachbearbeiter
                    ' The InputBox proposes "1". Only Firma is set on the new entry.
                    tmpSachbearbeiter.Firma = NINI(InputBox("Bitte Firmennummer des Sachbearbeiters eingeben:", "Firmennummer", "1"), 0)

                    ' A company number of zero or less is rejected, as is a cancelled or non-numeric entry (0).
                    If tmpSachbearbeiter.Firma > 0 Then
                        Dim mySql As String = "SELECT * FROM Avisdaten WHERE Firmennummer = " & tmpSachbearbeiter.Firma
                        Dim dt As New DataTable
                        MyConnection.SelektionAusfuehren(mySql, dt)

                        ' The entry is added only when Avisdaten has no row with that number, or
                        ' when the query gave no table. A number already stored is silently
                        ' ignored. The list itself is not checked, so a number added earlier but
                        ' not yet saved can be added again.
                        If Not dt Is Nothing Then
                            If dt.Rows.Count = 0 Then
                                Sachbearbeiter.Add(tmpSachbearbeiter)
                            End If
                        Else
                            Sachbearbeiter.Add(tmpSachbearbeiter)
                        End If
                    Else
                        XtraMessageBox.Show("Keine Firmennummer angegeben!", "Fehler", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                Case "DEL"
                    ' A negative handle means no data row is focused, so nothing is removed. The
                    ' Avisdaten row goes away only when saveData's deletion pass runs.
                    If gvSachbearbeiter.FocusedRowHandle >= 0 Then
                        Sachbearbeiter.Remove(gvSachbearbeiter.GetFocusedRow)
                    End If
            End Select
            ' A List(Of T) raises no change notifications, so the grid must be told to reload
            ' after each add or remove.
            gcSachbearbeiter.RefreshDataSource()
        Catch ex As Exception
            WriteErrLog(ex)
        End Try
    End Sub

    Private Sub beAusgabepfad_ButtonClick(sender As System.Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles beAusgabepfad.ButtonClick
        'öffnet Windows Dialog zum auswählen des Ausgabepfades
        Try
            Dim FolderBrowserDialog As New FolderBrowserDialog()

            ' The dialog starts at the saved path, not the current text box value, and falls back
            ' to the program folder when none is saved.
            FolderBrowserDialog.SelectedPath = getGrundeinstellung(clDatabase.enGrundeinstellungen.Ausgabepfad)
            If FolderBrowserDialog.SelectedPath.Length = 0 Then FolderBrowserDialog.SelectedPath = Application.StartupPath

            If FolderBrowserDialog.ShowDialog() = DialogResult.OK Then
                ' A backslash is appended, e.g. C:\Out becomes C:\Out\, so stored paths end with a
                ' separator.
                beAusgabepfad.Text = FolderBrowserDialog.SelectedPath & "\"
            End If
        Catch ex As Exception
            WriteErrLog(ex)
        End Try
    End Sub

    Private Sub beSicherungspfad_ButtonClick(sender As System.Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles beSicherungspfad.ButtonClick
        'öffnet Windows Dialog zum auswählen des Sicherungspfades
        Try
            Dim FolderBrowserDialog As New FolderBrowserDialog()

            ' Same behaviour as the output-path picker: start at the saved backup path, or the
            ' program folder if it is empty.
            FolderBrowserDialog.SelectedPath = getGrundeinstellung(clDatabase.enGrundeinstellungen.Sicherungspfad)
            If FolderBrowserDialog.SelectedPath.Length = 0 Then FolderBrowserDialog.SelectedPath = Application.StartupPath

            If FolderBrowserDialog.ShowDialog() = DialogResult.OK Then
                ' The trailing backslash is appended here as well.
                beSicherungspfad.Text = FolderBrowserDialog.SelectedPath & "\"
            End If
        Catch ex As Exception
            WriteErrLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The four CRM fields are editable only while sending is checked. loadData triggers this
    ''' handler when it changes Checked.
    ''' </summary>
    Private Sub ceCRMVersenden_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles ceCRMVersenden.CheckedChanged
        Try
            If ceCRMVersenden.Checked = True Then
                txtCRMServer.Enabled = True
                txtCRMUser.Enabled = True
                txtCRMODBC.Enabled = True
                txtCRMPasswort.Enabled = True
            Else
                txtCRMServer.Enabled = False
                txtCRMUser.Enabled = False
                txtCRMODBC.Enabled = False
                txtCRMPasswort.Enabled = False
            End If
        Catch ex As Exception
        End Try

    End Sub

#End Region
End Class
