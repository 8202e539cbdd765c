' Lets a user set up, test and save connections to a FIBU database and a CRM/WWS database, then
' copies FIBU addresses into the CRM tables Adressenstamm and Ansprechpartner. Each database is
' either SQL via OLE DB or Access, and its settings live in the INI sections SyncFIBU and SyncCRM.
' A type combo box sets which fields are usable, a test opens the connection into FC or CC, and a
' successful FIBU test fills the company list that Save stores. The sync run reads every value
' back from the INI file, not from the text boxes, so unsaved edits are ignored. A SyncActive flag
' in section Sync stops two runs from overlapping.
Imports SELDARIO_Database4
Imports Universal4
Imports Universal4.Database
Imports Universal4.FileIO

Public Class frmAdressExIm

    ''' <summary>
    ''' Both connections are filled through ByRef by the test buttons and by btnStart_Click.
    ''' FirmaIDfüllen reads companies through FC, so it only works after a FIBU connection has been
    ''' opened.
    ''' </summary>
    Private FC As IDbConnection     'Verbindung FIBU-DB
    Private CC As IDbConnection     'Verbindung CRM-DB

    Public Sub New()
        InitializeComponent()

        ' Loads the saved settings before the form is shown, so the fields already hold the stored
        ' connection data.
        LadeEinstellungen()
    End Sub

    ''' <summary>
    ''' Restores both connection panels from the INI file. Any exception is swallowed, so a failure
    ''' part way leaves the remaining fields empty without a message.
    ''' </summary>
    Private Sub LadeEinstellungen()
        Try
            ' Setting SelectedIndex can raise SelectedIndexChanged and lay out the panel.
            ' FIBUSettings and CRMSettings are still called directly below, because the event does
            ' not fire when the index is unchanged.
            cbFTyp.SelectedIndex = NINI(INISRead("SyncFIBU", "Typ", "0", TextEncodings.Default, True, False), 0, 0)
            cbCTyp.SelectedIndex = NINI(INISRead("SyncCRM", "Typ", "0", TextEncodings.Default, True, False), 0, 0)

            'FIBU-Settings
            FIBUSettings()

            'CRM-Settings
            CRMSettings()

            ' Only the keys for the saved type are read. SQL uses the SQL* keys and Access only
            ' ACCDB, so switching the type later shows the other type's fields empty.
            Select Case cbFTyp.SelectedIndex
                Case 0
                    'Server
                    txtFDatenbank.Text = CType(INISRead("SyncFIBU", "SQLDB", "", TextEncodings.Default, True, False), String)
                    txtFServer.Text = CType(INISRead("SyncFIBU", "SQLServer", "", TextEncodings.Default, True, False), String)
                    txtFUser.Text = CType(INISRead("SyncFIBU", "SQLUser", "", TextEncodings.Default, True, False), String)
                    txtFPasswort.Text = CType(INISRead("SyncFIBU", "SQLPass", "", TextEncodings.Default, True, False), String)
                Case 1
                    'Access
                    txtFDatenbank.Text = CType(INISRead("SyncFIBU", "ACCDB", "", TextEncodings.Default, True, False), String)
                Case Else
                    'Nix gefunden!
            End Select

            Select Case cbCTyp.SelectedIndex
                Case 0
                    'Server
                    txtCDatenbank.Text = CType(INISRead("SyncCRM", "SQLDB", "", TextEncodings.Default, True, False), String)
                    txtCServer.Text = CType(INISRead("SyncCRM", "SQLServer", "", TextEncodings.Default, True, False), String)
                    txtCUser.Text = CType(INISRead("SyncCRM", "SQLUser", "", TextEncodings.Default, True, False), String)
                    txtCPasswort.Text = CType(INISRead("SyncCRM", "SQLPass", "", TextEncodings.Default, True, False), String)
                Case 1
                    'Access
                    txtCDatenbank.Text = CType(INISRead("SyncCRM", "ACCDB", "", TextEncodings.Default, True, False), String)
                Case Else
                    'Nix gefunden!
            End Select
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' DBConnect returns the connection type it actually opened. The result is True only when that
    ''' matches SQL_OLEDB, and any exception counts as False. The opened connection is returned to
    ''' the caller through the ByRef parameter.
    ''' </summary>
    Private Function CreateSQLConnection(ByRef connection As System.Data.IDbConnection, ByVal Server As String, ByVal DB As String, ByVal User As String, Optional ByVal Pass As String = "") As Boolean
        Try
            If DBConnect(connection, Server, DB, User, Pass, Database.EnumConnectionType.SQL_OLEDB, False) = Database.EnumConnectionType.SQL_OLEDB Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Works like CreateSQLConnection for an Access file. Server, user and password are passed as
    ''' empty strings, so only the database path matters.
    ''' </summary>
    Private Function CreateAccessConnection(ByRef connection As System.Data.IDbConnection, ByVal DB As String) As Boolean
        Try
            If DBConnect(connection, "", DB, "", "", Database.EnumConnectionType.Access_OLEDB, False) = Database.EnumConnectionType.Access_OLEDB Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Tests the FIBU settings as they are typed, not as saved. On success the company list is
    ''' filled from the new FC, so a company can be picked before saving.
    ''' </summary>
    Private Sub btnFTesten_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFTesten.Click
        Try
            Dim e_erfolg As Boolean = False
            Select Case cbFTyp.SelectedIndex
                Case 0
                    e_erfolg = CreateSQLConnection(FC, txtFServer.Text, txtFDatenbank.Text, txtFUser.Text, txtFPasswort.Text)
                Case 1
                    e_erfolg = CreateAccessConnection(FC, txtFDatenbank.Text)
                Case Else
                    ' An index other than 0 or 1, for example -1 with nothing chosen, counts as a
                    ' failed test.
                    e_erfolg = False
            End Select
            If e_erfolg = True Then
                DevExpress.XtraEditors.XtraMessageBox.Show("Die Verbindung zur FIBU-Datenbank konnte erfolgreich hergestellt werden." & vbNewLine & "Sie können diese Einstellungen speichern!", "Verbindung erfolgreich", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' Only the FIBU test fills the company list. The CRM side has no company
                ' selection.
                FirmaIDfüllen()
            Else
                DevExpress.XtraEditors.XtraMessageBox.Show("Die Verbindung zur FIBU-Datenbank konnte nicht hergestellt werden." & vbNewLine & "Bitte prüfen Sie, ob alle Einstellungen korrekt sind!", "Verbindung konnte nicht hergestellt werden", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            WriteErrorLog(ex, Nothing, False, "ERROR.LOG", False)
        End Try
    End Sub

    ''' <summary>
    ''' Same as btnFTesten_Click for the CRM connection CC. Nothing is loaded afterwards.
    ''' </summary>
    Private Sub btnCTesten_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCTesten.Click
        Try
            Dim e_erfolg As Boolean = False
            Select Case cbCTyp.SelectedIndex
                Case 0
                    e_erfolg = CreateSQLConnection(CC, txtCServer.Text, txtCDatenbank.Text, txtCUser.Text, txtCPasswort.Text)
                Case 1
                    e_erfolg = CreateAccessConnection(CC, txtCDatenbank.Text)
                Case Else
                    e_erfolg = False
            End Select
            If e_erfolg = True Then
                DevExpress.XtraEditors.XtraMessageBox.Show("Die Verbindung zur CRM/WWS-Datenbank konnte erfolgreich hergestellt werden." & vbNewLine & "Sie können diese Einstellungen speichern!", "Verbindung erfolgreich", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                DevExpress.XtraEditors.XtraMessageBox.Show("Die Verbindung zur CRM/WWS-Datenbank konnte nicht hergestellt werden." & vbNewLine & "Bitte prüfen Sie, ob alle Einstellungen korrekt sind!", "Verbindung konnte nicht hergestellt werden", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            WriteErrorLog(ex, Nothing, False, "ERROR.LOG", False)
        End Try
    End Sub

    ''' <summary>
    ''' First enables and shows every FIBU field, then switches off what the chosen type does not
    ''' use. That way a change from Access back to SQL does not leave fields disabled.
    ''' </summary>
    Private Sub FIBUSettings()
        Try
            'Aktionen für den FIBU-DB-Typ
            txtFDatenbank.Enabled = True
            txtFPasswort.Enabled = True
            txtFServer.Enabled = True
            txtFUser.Enabled = True
            btnFDBoeffnen.Enabled = True
            btnFDBoeffnen.Visible = True
            Select Case cbFTyp.SelectedIndex
                Case 0 'MSSQL
                    btnFDBoeffnen.Enabled = False
                    btnFDBoeffnen.Visible = False
                    ' SQL needs no file browse button, so the database box is widened to match the
                    ' server box.
                    txtFDatenbank.Width = txtFServer.Width
                Case 1 'MsAccess
                    txtFPasswort.Enabled = False
                    txtFServer.Enabled = False
                    txtFUser.Enabled = False
                    ' Access keeps the browse button, so the database box is narrowed to 220 to
                    ' leave room for it.
                    txtFDatenbank.Width = 220
                ' With no valid type everything is disabled, but the browse button stays visible.
                Case Else
                    txtFDatenbank.Enabled = False
                    txtFPasswort.Enabled = False
                    txtFServer.Enabled = False
                    txtFUser.Enabled = False
                    btnFDBoeffnen.Enabled = False
            End Select
        Catch ex As Exception
            WriteErrorLog(ex, Nothing, False, "ERROR.LOG", False)
        End Try
    End Sub

    ''' <summary>
    ''' Mirror of FIBUSettings for the CRM panel and its controls.
    ''' </summary>
    Private Sub CRMSettings()
        Try
            'Aktionen für den CRM-DB-Typ
            txtCDatenbank.Enabled = True
            txtCPasswort.Enabled = True
            txtCServer.Enabled = True
            txtCUser.Enabled = True
            btnCDBoeffnen.Enabled = True
            btnCDBoeffnen.Visible = True
            Select Case cbCTyp.SelectedIndex
                Case 0 'MSSQL
                    btnCDBoeffnen.Enabled = False
                    btnCDBoeffnen.Visible = False
                    txtCDatenbank.Width = txtCServer.Width
                Case 1 'MsAccess
                    txtCPasswort.Enabled = False
                    txtCServer.Enabled = False
                    txtCUser.Enabled = False
                    txtCDatenbank.Width = 220
                Case Else
                    txtCDatenbank.Enabled = False
                    txtCPasswort.Enabled = False
                    txtCServer.Enabled = False
                    txtCUser.Enabled = False
                    btnCDBoeffnen.Enabled = False
            End Select
        Catch ex As Exception
            WriteErrorLog(ex, Nothing, False, "ERROR.LOG", False)
        End Try
    End Sub

    ''' <summary>
    ''' Re-lays out the FIBU panel whenever the type changes, whether the user changed it or the
    ''' code did.
    ''' </summary>
    Private Sub cbFTyp_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbFTyp.SelectedIndexChanged
        Try
            FIBUSettings()
        Catch ex As Exception
            WriteErrorLog(ex, Nothing, False, "ERROR.LOG", False)
        End Try
    End Sub

    Private Sub cbCTyp_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbCTyp.SelectedIndexChanged
        Try
            CRMSettings()
        Catch ex As Exception
            WriteErrorLog(ex, Nothing, False, "ERROR.LOG", False)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the FIBU settings one key at a time. Once a write returns False, every later write is
    ''' skipped and the error message is shown. For example, if SQLServer fails, SQLUser, SQLPass
    ''' and SQLFirmaID are left with their old values.
    ''' </summary>
    Private Sub btnFSpeichern_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFSpeichern.Click
        Try
            Dim ret_Success As Boolean = True

            If ret_Success = True Then
                ' The type is written first and for any index. An index outside 0 and 1 saves only
                ' Typ.
                ret_Success = INISWrite("SyncFIBU", "Typ", cbFTyp.SelectedIndex, TextEncodings.Default, True, False)
            End If

            Select Case cbFTyp.SelectedIndex
                Case 0
                    If ret_Success = True Then
                        ret_Success = INISWrite("SyncFIBU", "SQLDB", txtFDatenbank.Text, TextEncodings.Default, True, False)
                    End If
                    If ret_Success = True Then
                        ret_Success = INISWrite("SyncFIBU", "SQLServer", txtFServer.Text, TextEncodings.Default, True, False)
                    End If
                    If ret_Success = True Then
                        ret_Success = INISWrite("SyncFIBU", "SQLUser", txtFUser.Text, TextEncodings.Default, True, False)
                    End If

                    If ret_Success = True Then
                        ret_Success = INISWrite("SyncFIBU", "SQLPass", txtFPasswort.Text, TextEncodings.Default, True, False)
                    End If

                    If ret_Success = True Then
                        ' The company is stored under a key that depends on the type, SQLFirmaID
                        ' or ACCFirmaID. btnStart_Click reads the same key for the saved type.
                        ret_Success = INISWrite("SyncFIBU", "SQLFirmaID", icbFFirma.EditValue, TextEncodings.Default, True, False)
                    End If
                Case 1 'Access
                    If ret_Success = True Then
                        ret_Success = INISWrite("SyncFIBU", "ACCDB", txtFDatenbank.Text, TextEncodings.Default, True, False)
                    End If

                    If ret_Success = True Then
                        ret_Success = INISWrite("SyncFIBU", "ACCFirmaID", icbFFirma.EditValue, TextEncodings.Default, True, False)
                    End If
            End Select

            If ret_Success = False Then
                DevExpress.XtraEditors.XtraMessageBox.Show("Fehler beim Speichern der Einstellungen." & vbNewLine & "Bitte versuchen Sie es erneut!", "Speichern fehlgeschlagen", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                DevExpress.XtraEditors.XtraMessageBox.Show("Gespeichert.", "OK", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            WriteErrorLog(ex, Nothing, False, "ERROR.LOG", False)
        End Try
    End Sub

    ''' <summary>
    ''' Same chained writing as btnFSpeichern_Click, without a company ID.
    ''' </summary>
    Private Sub btnCSpeichern_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCSpeichern.Click
        Try
            Dim ret_Success As Boolean = True

            If ret_Success = True Then
                ret_Success = INISWrite("SyncCRM", "Typ", cbCTyp.SelectedIndex, TextEncodings.Default, True, False)
            End If

            Select Case cbCTyp.SelectedIndex
                Case 0
                    If ret_Success = True Then
                        ret_Success = INISWrite("SyncCRM", "SQLDB", txtCDatenbank.Text, TextEncodings.Default, True, False)
                    End If
                    If ret_Success = True Then
                        ret_Success = INISWrite("SyncCRM", "SQLServer", txtCServer.Text, TextEncodings.Default, True, False)
                    End If
                    If ret_Success = True Then
                        ret_Success = INISWrite("SyncCRM", "SQLUser", txtCUser.Text, TextEncodings.Default, True, False)
                    End If

                    If ret_Success = True Then
                        ret_Success = INISWrite("SyncCRM", "SQLPass", txtCPasswort.Text, TextEncodings.Default, True, False)
                    End If
                Case 1 'Access
                    If ret_Success = True Then
                        ret_Success = INISWrite("SyncCRM", "ACCDB", txtCDatenbank.Text, TextEncodings.Default, True, False)
                    End If
            End Select

            If ret_Success = False Then
                DevExpress.XtraEditors.XtraMessageBox.Show("Fehler beim Speichern der Einstellungen." & vbNewLine & "Bitte versuchen Sie es erneut!", "Speichern fehlgeschlagen", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                DevExpress.XtraEditors.XtraMessageBox.Show("Gespeichert.", "OK", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            WriteErrorLog(ex, Nothing, False, "ERROR.LOG", False)
        End Try
    End Sub

    ''' <summary>
    ''' Copies every selected FIBU address into the CRM database. It first claims the SyncActive
    ''' flag, then connects both databases with the saved settings and checks the company. It then
    ''' inserts or updates Adressenstamm and the central contact with ID 1 for each address,
    ''' counting the addresses that raise an exception.
    ''' </summary>
    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click
        'Adresse in CRM/WWS übertragen!
        Dim AbortBlocked As Boolean = False

        Try
            ' Status1 and Status2 call DoEvents, so a second click on Start can run while a sync
            ' is in progress. That click finds SyncActive = 1 and stops here.
            If NINI(INISRead("Sync", "SyncActive", "0", TextEncodings.Default, True, False), 0, 0) = 1 Then
                DevExpress.XtraEditors.XtraMessageBox.Show("Die Synchronisierung läuft gerade!", "Synchronisierung aktiv", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ' The flag belongs to the run already in progress, so Finally must not reset it.
                AbortBlocked = True
                Exit Sub
            Else
                INISWrite("Sync", "SyncActive", "1", TextEncodings.Default, True, False)
            End If

            'Initieren der Verbindungsdaten
            Dim FibuDB, CrmDB, FibuSvr, CrmSvr, FibuUsr, CrmUsr, FibuPwd, CrmPwd As String
            Dim FibuFirmaID, CrmTyp As Integer
            FibuSvr = ""
            FibuDB = ""
            FibuUsr = ""
            FibuPwd = ""
            FibuFirmaID = -1
            CrmSvr = ""
            CrmDB = ""
            CrmUsr = ""
            CrmPwd = ""
            CrmTyp = -1

            ' Resets the combo boxes to the saved types, which can also re-lay out the panels. The
            ' branches below then match the INI keys that are read.
            cbFTyp.SelectedIndex = NINI(INISRead("SyncFIBU", "Typ", "0", TextEncodings.Default, True, False), 0, 0)
            cbCTyp.SelectedIndex = NINI(INISRead("SyncCRM", "Typ", "0", TextEncodings.Default, True, False), 0, 0)

            Select Case cbFTyp.SelectedIndex
                Case 0
                    FibuDB = CType(INISRead("SyncFIBU", "SQLDB", "", TextEncodings.Default, True, False), String)
                    FibuSvr = CType(INISRead("SyncFIBU", "SQLServer", "", TextEncodings.Default, True, False), String)
                    FibuUsr = CType(INISRead("SyncFIBU", "SQLUser", "", TextEncodings.Default, True, False), String)
                    FibuPwd = CType(INISRead("SyncFIBU", "SQLPass", "", TextEncodings.Default, True, False), String)
                    FibuFirmaID = NINI(INISRead("SyncFIBU", "SQLFirmaID", "-1", TextEncodings.Default, True, False), -1)
                    If Not DBConnect(FC, FibuSvr, FibuDB, FibuUsr, FibuPwd, Database.EnumConnectionType.SQL_OLEDB, False) = Database.EnumConnectionType.SQL_OLEDB Then
                        DevExpress.XtraEditors.XtraMessageBox.Show("Es konnte keine Verbindung mit dem FIBU-Datenbankserver hergestellt werden." & vbNewLine & "Bitte überprüfen Sie, ob alle Einstellungen korrekt sind und gespeichert wurden.", "FIBU-DB-Verbindung fehlgeschlagen", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        ' Exit Sub inside Try still runs Finally, so SyncActive is reset to 0 on
                        ' every early exit after the flag was set.
                        Exit Sub
                    End If
                Case 1
                    FibuDB = CType(INISRead("SyncFIBU", "ACCDB", "", TextEncodings.Default, True, False), String)
                    FibuFirmaID = NINI(INISRead("SyncFIBU", "ACCFirmaID", "-1", TextEncodings.Default, True, False), -1)
                    If Not DBConnect(FC, "", FibuDB, "", "", Database.EnumConnectionType.Access_OLEDB, False) = Database.EnumConnectionType.Access_OLEDB Then
                        DevExpress.XtraEditors.XtraMessageBox.Show("Es konnte keine Verbindung mit der FIBU-Datenbank hergestellt werden." & vbNewLine & "Bitte überprüfen Sie, ob alle Einstellungen korrekt sind und gespeichert wurden.", "FIBU-DB-Verbindung fehlgeschlagen", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    End If
            End Select
            ' Both types need a chosen company. A missing or empty key (-1) and a company listed
            ' as 0 both end here.
            If FibuFirmaID < 1 Then
                DevExpress.XtraEditors.XtraMessageBox.Show("Für diese FIBU-Datenbankverbindung wurde keine Firma gewählt." & vbNewLine & "Bitte wählen Sie eine Firma aus der Liste und speichern Sie die Verbindung erneut.", "Keine Firma-ID gefunden", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            Select Case cbCTyp.SelectedIndex
                Case 0
                    ' CrmTyp is passed to every CreateQuery call, so the Insert and Update
                    ' statements are built for the CRM connection type.
                    CrmTyp = Database.EnumConnectionType.SQL_OLEDB
                    CrmDB = CType(INISRead("SyncCRM", "SQLDB", "", TextEncodings.Default, True, False), String)
                    CrmSvr = CType(INISRead("SyncCRM", "SQLServer", "", TextEncodings.Default, True, False), String)
                    CrmUsr = CType(INISRead("SyncCRM", "SQLUser", "", TextEncodings.Default, True, False), String)
                    CrmPwd = CType(INISRead("SyncCRM", "SQLPass", "", TextEncodings.Default, True, False), String)
                    If Not DBConnect(CC, CrmSvr, CrmDB, CrmUsr, CrmPwd, Database.EnumConnectionType.SQL_OLEDB, False) = Database.EnumConnectionType.SQL_OLEDB Then
                        DevExpress.XtraEditors.XtraMessageBox.Show("Es konnte keine Verbindung mit dem CRM/WWS-Datenbankserver hergestellt werden." & vbNewLine & "Bitte überprüfen Sie, ob alle Einstellungen korrekt sind und gespeichert wurden.", "FIBU-DB-Verbindung fehlgeschlagen", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    End If
                Case 1
                    CrmTyp = Database.EnumConnectionType.Access_OLEDB
                    CrmDB = CType(INISRead("SyncCRM", "ACCDB", "", TextEncodings.Default, True, False), String)
                    If Not DBConnect(CC, "", CrmDB, "", "", Database.EnumConnectionType.Access_OLEDB, False) = Database.EnumConnectionType.Access_OLEDB Then
                        DevExpress.XtraEditors.XtraMessageBox.Show("Es konnte keine Verbindung mit der CRM/WWS-Datenbank hergestellt werden." & vbNewLine & "Bitte überprüfen Sie, ob alle Einstellungen korrekt sind und gespeichert wurden.", "FIBU-DB-Verbindung fehlgeschlagen", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    End If
            End Select

            ' Each name in this Dim gets its own new DataTable.
            Dim dtAdressenStamm, dtFIBUAdresse, dtAPTable As New DataTable
            Dim QueryWOW As String = ""
            Dim Query As String = ""
            Dim dbFields As New DBFields
            Dim existing As Boolean = False
            Dim Fehler_Aufgetreten As Integer = 0   'Zählvariable für auftretende Fehler bei der Synchronisierung
            Dim RowsAffected As Integer = -1

            Status1("Ermittle vorhandene und zu synchronisierende Daten")
            ' Loads every existing customer number once, with a constant Doppelt column of 0. This
            ' in-memory table decides insert or update without a query per address.
            Query = "SELECT DISTINCT Kunden_Nr, 0 AS Doppelt FROM Adressenstamm"
            DBRead(CC, dtAdressenStamm, Query, Nothing, False, True, Database.EnumConnectionType.None)

            'Query erstellen für Adressenabfrage
            QueryWOW = "SELECT Feld1 FROM Lizenz"
            ' dtFIBUAdresse is first used to read the Lizenz table from the CRM database, then
            ' filled with the addresses below.
            DBRead(CC, dtFIBUAdresse, QueryWOW, Nothing, False, True, Database.EnumConnectionType.None)

            ' When the first Feld1 value in Lizenz equals this literal, the address query uses a
            ' fixed company list and only takes rows with a non-blank e-mail. Otherwise it uses
            ' the saved company number, which is at least 1 because of the earlier check.
            If Not IsNothing(dtFIBUAdresse) AndAlso dtFIBUAdresse.Rows.Count > 0 AndAlso dtFIBUAdresse.Rows(0).Item("Feld1") = "Ixvilia" Then
                QueryWOW = "SELECT FAKULI, FANAME1, FANAME2, FASTRASSE, FAPLZ, FAORT, FALAND, FAEMAIL FROM FIBADR WHERE FAFIRMA IN(5,8) AND NOT LTRIM(FAEMAIL) = '' AND NOT FAEMAIL IS NULL"
            Else
                QueryWOW = "SELECT FAKULI, FANAME1, FANAME2, FASTRASSE, FAPLZ, FAORT, FALAND, FAEMAIL FROM FIBADR WHERE FAFIRMA = " & FibuFirmaID
            End If

            DBRead(FC, dtFIBUAdresse, QueryWOW, Nothing, False, True, Database.EnumConnectionType.None)

            If dtFIBUAdresse.Rows.Count > 0 Then
                'Status
                Status1(dtFIBUAdresse.Rows.Count & " Adressen in FIBU-Datenbank")
                Status2("0 / " & dtFIBUAdresse.Rows.Count & " Adressen synchronisiert")
                ' The progress bar runs from 0 to the number of addresses read.
                pbStatus.Properties.Maximum = dtFIBUAdresse.Rows.Count
                pbStatus.EditValue = 0

                ' Loaded once before the loop to check whether a customer already has a contact
                ' with ID 1. Contacts inserted during this run are not added to it.
                DBRead(CC, dtAPTable, "SELECT Kundennummer, ID FROM Ansprechpartner", Nothing, False, True, Database.EnumConnectionType.None)

                For Each F As DataRow In dtFIBUAdresse.Rows
                    Try
                        Query = ""
                        RowsAffected = -123
                        existing = False

                        'Anlegen / Überschreiben der Datensätze in der AdressenStamm:
                        'Leeren:
                        dbFields = New DBFields
                        ' Single quotes in the name fields are replaced with ´ before the values
                        ' are stored. The other fields are passed unchanged.
                        dbFields.Add("Name1", NINS(F("FANAME1"), "", "").Replace("'", "´"), DBFieldArray.DatenTyp.String)
                        dbFields.Add("Reserve13", NINS(F("FANAME1"), "", "").Replace("'", "´"), DBFieldArray.DatenTyp.String)
                        dbFields.Add("Name2", NINS(F("FANAME2"), "", "").Replace("'", "´"), DBFieldArray.DatenTyp.String)
                        dbFields.Add("Straße1", NINS(F("FASTRASSE"), "", ""), DBFieldArray.DatenTyp.String)
                        dbFields.Add("PLZ1", NINS(F("FAPLZ"), "", ""), DBFieldArray.DatenTyp.String)
                        dbFields.Add("Ort1", NINS(F("FAORT"), "", ""), DBFieldArray.DatenTyp.String)
                        dbFields.Add("Land1", NINS(F("FALAND"), "", ""), DBFieldArray.DatenTyp.String)
                        dbFields.Add("Haupt_Email", NINS(F("FAEMAIL"), "", ""), DBFieldArray.DatenTyp.String)

                        'Prüfen ob der Eintrag bereits existiert
                        Dim existingRows As DataRow() = dtAdressenStamm.Select("Kunden_Nr = '" & NINS(F("FAKULI"), "", "").Replace("'", "''") & "'")
                        If existingRows.Length > 0 Then existing = True

                        If existing Then
                            If Not (existingRows(0).Item("Doppelt") = 1) Then
                                'Nur einmal bearbeiten, dann auf doppelt setzen!
                                Query = dbFields.CreateQuery(DBFields.QueryType.Update, CrmTyp, "Adressenstamm", "Kunden_Nr='" & Trim(NINS(F("FAKULI"), "", "")).Replace("'", "''") & "'", "")
                            End If
                        Else
                            ' The customer number is set only on insert. An update matches the
                            ' record by number and leaves it unchanged.
                            dbFields.Add("Kunden_Nr", F("FAKULI"), DBFieldArray.DatenTyp.String)      'Eigentlich Primary Key von AdressenStamm, also nur einmal einzutragen
                            Query = dbFields.CreateQuery(DBFields.QueryType.Insert, CrmTyp, "Adressenstamm", "", "")
                            Dim addRow As DataRow
                            addRow = dtAdressenStamm.NewRow
                            addRow.Item("Kunden_Nr") = NINS(F("FAKULI"), "", "")
                            addRow.Item("Doppelt") = 1
                            ' Recording the new number in memory turns any later FIBU row with the
                            ' same number into the existing path.
                            dtAdressenStamm.Rows.Add(addRow)
                        End If

                        If DEBUGMODE Then WriteErrorLog("Q: " & Query, "AdressImpEx", "", False, "debugQ.log", False)

                        If Not Query.Length = 0 Then
                            RowsAffected = DBExecute(CC, Query, Nothing, False, True, Database.EnumConnectionType.None, Nothing)
                            ' A row count other than 1 is only logged. It does not raise
                            ' Fehler_Aufgetreten, so the final warning counts only exceptions.
                            If Not RowsAffected = 1 Then
                                'Fehler...
                                WriteErrorLog("Query-Fehler: " & Query & vbNewLine, "Import", "", False, "ERROR_Q_log.txt", False)
                            End If
                        Else
                            WriteErrorLog("Query-Fehler: ADR-Query-Länge ist 0", "Import", "", False, "ERROR_Q_log.txt", False)
                        End If

                        'Ansprechpartner der Zentrale neu anlegen:
                        If existing = False Then
                            'Kopfdaten eintragen

                            If Not IsNothing(dtAPTable) AndAlso dtAPTable.Select("Kundennummer='" & NINS(F("FAKULI"), "", "").Replace("'", "''") & "' AND ID=1").Length = 0 Then

                                ' Inserts a central contact with ID 1 only when the customer is
                                ' new and dtAPTable has no ID 1 contact for this number. Otherwise
                                ' the query is empty and the zero-length message is logged.
                                dbFields = New DBFields

                                dbFields.Add("Name", "Zentrale", DBFieldArray.DatenTyp.String)
                                dbFields.Add("Kundennummer", NINS(F("FAKULI"), "", ""), DBFieldArray.DatenTyp.String)
                                dbFields.Add("EMail", NINS(F("FAEMAIL"), "", ""), DBFieldArray.DatenTyp.String)

                                dbFields.Add("ID", 1, DBFieldArray.DatenTyp.Numeric)
                                dbFields.Add("Inaktiv", 0, DBFieldArray.DatenTyp.Numeric)

                                Query = dbFields.CreateQuery(DBFields.QueryType.Insert, CrmTyp, "Ansprechpartner", "", "")
                            Else
                                Query = ""
                            End If

                        Else
                            'Update der ersten Zentralen-Mail-Adresse: (alte immer überschreiben lassen)
                            dbFields = New DBFields
                            dbFields.Add("EMail", NINS(F("FAEMAIL"), "", ""), DBFieldArray.DatenTyp.String)
                            ' For an existing customer, the e-mail of contact ID 1 is always
                            ' overwritten with the FIBU e-mail, even when it is empty.
                            Query = dbFields.CreateQuery(DBFields.QueryType.Update, CrmTyp, "Ansprechpartner", "Kundennummer='" & NINS(F("FAKULI"), "", "").Replace("'", "''") & "' AND ID = 1", "")
                        End If

                        If DEBUGMODE Then WriteErrorLog("Q: " & Query, "AdressImpEx", "", False, "debugQ.log", False)

                        If Not Query.Length = 0 Then
                            ' The result of the contact query is not checked.
                            DBExecute(CC, Query, Nothing, False, True, Database.EnumConnectionType.None, Nothing)
                        Else
                            WriteErrorLog("Query-Fehler: AP-Query-Länge ist 0", "Import", "", False, "ERROR_Q_log.txt", False)
                        End If

                        'Status
                        pbStatus.EditValue = NINI(pbStatus.EditValue, 0, 0) + 1

                        ' The counter rises only after a row finishes without an exception. With
                        ' 250 addresses and one failure, the final text reads "249 / 250" and the
                        ' bar stops one short of its maximum.
                        Status2(pbStatus.EditValue & " / " & dtFIBUAdresse.Rows.Count & " Adressen synchronisiert")
                    Catch ex As Exception
                        ' A failing address is logged and skipped, and the loop goes on to the
                        ' next one.
                        Fehler_Aufgetreten += 1

                        WriteErrorLog(ex, Nothing, False, "ERROR.LOG", False)
                    End Try
                Next
                Status1("Synchronisation abgeschlossen.")
                If Fehler_Aufgetreten > 0 Then
                    DevExpress.XtraEditors.XtraMessageBox.Show(Fehler_Aufgetreten & " Adressen konnten nicht synchronisiert werden.", "Synchronisation unvollständig", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            Else
                Status1("Keine Adressen in FIBU-Datenbank")
            End If
        Catch ex As Exception
            WriteErrorLog(ex, Nothing, False, "ERROR.LOG", False)
        Finally
            ' Clears the flag after every run this handler started, whether it succeeded, exited
            ' early or failed.
            If AbortBlocked = False Then
                INISWrite("Sync", "SyncActive", "0", TextEncodings.Default, True, False)
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Updates the first status line. DoEvents repaints the form while the long sync loop runs on
    ''' the UI thread. Exceptions are ignored.
    ''' </summary>
    Private Sub Status1(ByVal Text As String)
        Try
            lblStatus1.Text = Text
            Application.DoEvents()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same as Status1 for the second status line.
    ''' </summary>
    Private Sub Status2(ByVal Text As String)
        Try
            lblStatus2.Text = Text
            Application.DoEvents()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Refills the company drop-down from FIBFIRM through FC. Each item shows the number, name and
    ''' address and has the company number as its value. Empty address parts are shown as "-":
    ''' company 3 named A with no street reads "3 - A (-, 12345, B)".
    ''' </summary>
    Private Sub FirmaIDfüllen()
        Try
            Dim tmpQuery As String = ""
            Dim dt As New DataTable
            Dim firma As DevExpress.XtraEditors.Controls.ImageComboBoxItem = Nothing

            tmpQuery = "SELECT FFFIRMA, FFNAME, FFSTRASSE, FFPLZ, FFORT FROM FIBFIRM ORDER BY FFFIRMA"

            DBRead(FC, dt, tmpQuery, Nothing, False, True, Database.EnumConnectionType.None)

            ' Clearing first stops companies from an earlier connection from mixing with the new
            ' list.
            icbFFirma.Properties.Items.Clear()
            For Each DR As DataRow In dt.Rows
                firma = New DevExpress.XtraEditors.Controls.ImageComboBoxItem(NINI(DR.Item("FFFIRMA"), 0, 0).ToString & " - " & NINS(DR.Item("FFNAME"), "", "") & " (" & IIf(NINS(DR.Item("FFSTRASSE"), "", "").Length > 0, NINS(DR.Item("FFSTRASSE"), "", ""), "-") & ", " & IIf(NINS(DR.Item("FFPLZ"), "", "").Length > 0, NINS(DR.Item("FFPLZ"), "", ""), "-") & ", " & IIf(NINS(DR.Item("FFORT"), "", "").Length > 0, NINS(DR.Item("FFORT"), "", ""), "-") & ")", NINI(DR.Item("FFFIRMA"), 0, 0), -1)
                icbFFirma.Properties.Items.Add(firma)
            Next
            icbFFirma.Enabled = True
        Catch ex As Exception
            WriteErrorLog(ex, Nothing, False, "ERROR.LOG", False)
        End Try
    End Sub

    ''' <summary>
    ''' Clears and disables the company list, so it must be filled again by a successful FIBU test.
    ''' </summary>
    Private Sub FirmaIDleeren()
        Try
            icbFFirma.Properties.Items.Clear()
            icbFFirma.Enabled = False
        Catch ex As Exception
            WriteErrorLog(ex, Nothing, False, "ERROR.LOG", False)
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            ' On a modally shown form, setting DialogResult closes it.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Any edit to a FIBU connection field clears the company list, because those companies belong
    ''' to the connection tested before the edit.
    ''' </summary>
    Private Sub txtF_X_EditValueChanging(ByVal sender As System.Object, ByVal e As DevExpress.XtraEditors.Controls.ChangingEventArgs) Handles txtFDatenbank.EditValueChanging, txtFPasswort.EditValueChanging, txtFServer.EditValueChanging, txtFUser.EditValueChanging
        Try
            If icbFFirma.Enabled = True Then
                FirmaIDleeren()
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
