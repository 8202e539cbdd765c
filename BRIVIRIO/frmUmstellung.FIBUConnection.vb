' Collects connection settings for a FIBU database (an Access file or an SQL server) and a WWS
' database, and restores them from the "Umstellung" section of an INI file when the form is built.
' The chosen database type switches which layout items are shown and what the server button does.
' The test button connects dbFIBU and writes the entered values back to the INI file. If the
' BLZtoBIC Access file exists and connects, it then fills cbFirma from FIBFIRM. Picking an entry
' parses its number into FIBUFIRMA and only then enables lcgFibauVerarbeiten.
Imports Gnostice.Documents
Imports Gnostice.Documents.Framework
Imports Gnostice.Documents.Native
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraBars
Imports Universal4
Imports Universal4.Database

Partial Public Class frmUmstellung
    Inherits DevExpress.XtraEditors.XtraForm

    Dim dtProtokoll As New DataTable

#Region " Windows Form-Designer generierter Quellcode "
    Public Sub New()
        MyBase.New()

        Call InitializeComponent()

        ' Default location of BLZtoBIC.mdb under the program folder; the test button checks that
        ' this path exists before connecting dbBIC.
        btnPfadBICMDB.Text = Application.StartupPath & "\Resourcen\BLZtoBIC.mdb"

        ' Stays disabled until cbFirma_EditValueChanged gets a well-formed company entry.
        lcgFibauVerarbeiten.Enabled = False
        lciFIBUDBServer.Text = "Datenbankpfad"
        ' Each key falls back to its default when missing, so a first start shows Access with
        ' empty fields.
        gbFIBUDBTyp.EditValue = FileIO.INISRead("Umstellung", "DBTypFIBU", "ACCESS", FileIO.TextEncodings.Default, True, False)
        beFIBUDBServer.Text = FileIO.INISRead("Umstellung", "DBServerFIBU", "", FileIO.TextEncodings.Default, True, False)
        txtFIBUDBName.Text = FileIO.INISRead("Umstellung", "DBNameFIBU", "", FileIO.TextEncodings.Default, True, False)
        txtFIBUDBUser.Text = FileIO.INISRead("Umstellung", "DBUserFIBU", "", FileIO.TextEncodings.Default, True, False)
        txtFIBUDBPw.Text = FileIO.INISRead("Umstellung", "DBPWFIBU", "", FileIO.TextEncodings.Default, True, False)

        lcgWWSVerarbeiten.Enabled = False
        lciWWSDBServer.Text = "Datenbankpfad"
        ' Same pattern as the FIBU block, with keys ending in WWS.
        gbWWSDBTyp.EditValue = FileIO.INISRead("Umstellung", "DBTypWWS", "ACCESS", FileIO.TextEncodings.Default, True, False)
        beWWSDBServer.Text = FileIO.INISRead("Umstellung", "DBServerWWS", "", FileIO.TextEncodings.Default, True, False)
        txtWWSDBName.Text = FileIO.INISRead("Umstellung", "DBNameWWS", "", FileIO.TextEncodings.Default, True, False)
        txtWWSDBUser.Text = FileIO.INISRead("Umstellung", "DBUserWWS", "", FileIO.TextEncodings.Default, True, False)
        txtWWSDBPW.Text = FileIO.INISRead("Umstellung", "DBPWWWS", "", FileIO.TextEncodings.Default, True, False)

    End Sub

#End Region

    Private Sub btnPfadBICMDB_ButtonClick(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles btnPfadBICMDB.ButtonClick
        Try
            Dim ofd As New OpenFileDialog
            ' The filter matches only the exact file name BLZtoBIC.mdb, not any .mdb file.
            ofd.Filter = "BIC-Datenbank|BLZtoBIC.mdb"
            ofd.FileName = Application.StartupPath & "\Resourcen\"
            If ofd.ShowDialog = Windows.Forms.DialogResult.OK Then
                btnPfadBICMDB.Text = ofd.FileName
            End If
        Catch ex As Exception

        End Try

    End Sub

#Region "FIBU"

    Private Sub gbFIBUDBTyp_EditValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles gbFIBUDBTyp.EditValueChanged
        Try

            ' EditValue is compared with plain strings; any value other than ACCESS or SQL leaves
            ' the layout unchanged.
            Select Case gbFIBUDBTyp.EditValue
                Case "ACCESS"
                    lciFIBUDBServer.Text = "Datenbankpfad"
                    lciFIBUDBName.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
                    lciFIBUDBUser.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
                    lciFIBUDBPW.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
                Case "SQL"
                    lciFIBUDBServer.Text = "Datenbankserver"
                    lciFIBUDBName.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always
                    lciFIBUDBUser.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always
                    lciFIBUDBPW.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always
            End Select

        Catch ex As Exception

        End Try

    End Sub

    Private Sub beFIBUDBServer_ButtonClick(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles beFIBUDBServer.ButtonClick
        Try
            ' Only the Access type opens a file picker; for SQL the server name is typed in and
            ' the button does nothing.
            Select Case gbFIBUDBTyp.EditValue
                Case "ACCESS"
                    Dim ofd As New OpenFileDialog
                    ofd.Filter = "ACCESS-Datenbank|*.mdb"
                    If ofd.ShowDialog = Windows.Forms.DialogResult.OK Then
                        beFIBUDBServer.Text = ofd.FileName
                    End If
            End Select

        Catch ex As Exception

        End Try

    End Sub

    Private Sub btnFIBAUTestNConnect_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnFIBAUTestNConnect.Click
        Try

            ' Access needs only the file path; SQL also passes database name, user and password
            ' and uses an ADO connection.
            Select Case gbFIBUDBTyp.EditValue
                Case "ACCESS"
                    DBConnect(dbFIBU, beFIBUDBServer.Text)
                Case "SQL"
                    DBConnect(dbFIBU, beFIBUDBServer.Text, txtFIBUDBName.Text, txtFIBUDBUser.Text, txtFIBUDBPw.Text, EnumConnectionType.ADO, False)
            End Select

            ' The settings are saved before the connection is checked, so values that fail to
            ' connect are stored as well.
            FileIO.INISWrite("Umstellung", "DBTypFIBU", gbFIBUDBTyp.EditValue, FileIO.TextEncodings.Default, True, False)
            FileIO.INISWrite("Umstellung", "DBServerFIBU", beFIBUDBServer.Text, FileIO.TextEncodings.Default, True, False)
            FileIO.INISWrite("Umstellung", "DBNameFIBU", txtFIBUDBName.Text, FileIO.TextEncodings.Default, True, False)
            FileIO.INISWrite("Umstellung", "DBUserFIBU", txtFIBUDBUser.Text, FileIO.TextEncodings.Default, True, False)
            FileIO.INISWrite("Umstellung", "DBPWFIBU", txtFIBUDBPw.Text, FileIO.TextEncodings.Default, True, False)

            ' This result can still be overridden below, because a missing or failing BLZtoBIC
            ' database disables cbFirma again.
            If DBConnectionCheck(dbFIBU) Then
                cbFirma.Enabled = True
            Else
                cbFirma.Enabled = False
                XtraMessageBox.Show("Verbindung zur FIBAU-Datenbank konnte nicht hergestellt werden!", "", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

            If My.Computer.FileSystem.FileExists(btnPfadBICMDB.Text) = True Then
                DBConnect(dbBIC, btnPfadBICMDB.Text)
                If DBConnectionCheck(dbBIC) Then
                    ' The company list is read through dbFIBU, but only after dbBIC has connected.
                    Dim strSQL As String = "SELECT FFFIRMA, FFNAME FROM FIBFIRM"
                    Dim dtFirmen As New DataTable
                    DBRead(dbFIBU, dtFirmen, strSQL, Nothing, False, True, EnumConnectionType.SqlClient)

                    ' With no rows the combo keeps its earlier items and enabled state.
                    If dtFirmen IsNot Nothing AndAlso dtFirmen.Rows.Count > 0 Then
                        cbFirma.Properties.Items.Clear()
                        For Each row As DataRow In dtFirmen.Rows
                            ' Builds entries as number, "|| ", name; for example FFFIRMA 12 and
                            ' FFNAME Muster give "12|| Muster", which cbFirma_EditValueChanged
                            ' splits again.
                            cbFirma.Properties.Items.Add(NINI(row("FFFIRMA"), 0, 0) & "|| " & NINS(row("FFNAME"), "", ""))
                        Next
                        cbFirma.Enabled = True
                    End If
                Else
                    cbFirma.Enabled = False
                    XtraMessageBox.Show("Verbindung zur BLZtoBIC-Datenbank konnte nicht hergestellt werden!", "", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            Else
                XtraMessageBox.Show("BLZtoBIC Datenbank wurde nicht gefunden!", "", MessageBoxButtons.OK, MessageBoxIcon.Error)
                cbFirma.Enabled = False
            End If


        Catch ex As Exception
            ' Any exception here is logged and leaves company selection disabled.
            WriteErrLog(ex)
            cbFirma.Enabled = False
            XtraMessageBox.Show("Verbindung zur FIBAU-Datenbank konnte nicht hergestellt werden!", "", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub cbFirma_EditValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbFirma.EditValueChanged
        Try
            ' Needs the separator after at least one character, so an entry starting with "||" is
            ' ignored.
            If cbFirma.EditValue.ToString.LastIndexOf("||") > 0 Then
                Dim werte() As String
                ' "12|| Muster" splits into "12" and " Muster"; a name that itself contains "||"
                ' gives more than two parts and is skipped.
                werte = Split(cbFirma.EditValue.ToString, "||")
                If werte.Length = 2 Then
                    ' A number part that CInt cannot convert throws, and the empty Catch leaves
                    ' FIBUFIRMA and the group unchanged.
                    FIBUFIRMA = CInt(werte(0))
                    lcgFibauVerarbeiten.Enabled = True
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub


#End Region


End Class
