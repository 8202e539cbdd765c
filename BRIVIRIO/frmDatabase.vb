' Lets the user choose between an Access database folder and SQL server connection settings,
' reading them from an INI file when the form is built and writing them back on confirmation. The
' constructor fills the controls through loadData, and the type choice in rgDBTyp switches which
' panel of sccDatabase is shown. The folder button edits the Access path. btnWeiter saves through
' saveData and closes with OK only when every write succeeded. Each handler sends exceptions to
' the error log instead of letting them propagate.
Imports Universal4
Public Class frmDatabase

    Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        loadData()

        ' Starts at None so that OK is reported only by btnWeiter_Click after a successful save.
        Me.DialogResult = Windows.Forms.DialogResult.None

    End Sub


    '**********************************************************************
    '*
    '*           Lade Daten aus der Ini-Datei
    '*
    '**********************************************************************
    Private Sub loadData()

        Try

            ' Fallbacks when a key is absent: TYP becomes "ACCESS", the folder becomes the startup
            ' path with a trailing backslash, and the SQL fields stay empty.
            rgDBTyp.EditValue = FileIO.INISRead("DATABASE", "TYP", "ACCESS", FileIO.TextEncodings.Default, True, False)
            beDatenbankordner.Text = FileIO.INISRead("ACCESS", "DatabaseFolder", Application.StartupPath & "\", FileIO.TextEncodings.Default, True, False)
            txtDatenbankserver.Text = FileIO.INISRead("SQL", "DatabaseServer", "", FileIO.TextEncodings.Default, True, False)
            txtDatenbankuser.Text = FileIO.INISRead("SQL", "DatabaseUser", "", FileIO.TextEncodings.Default, True, False)
            ' The stored value is passed through PasswortLesen before display, the counterpart of
            ' PasswortSchuetzen applied in saveData.
            txtDatenbankpasswort.Text = PasswortLesen(FileIO.INISRead("SQL", "DatabasePassword", "", FileIO.TextEncodings.Default, True, False))

        Catch ex As Exception

            ' A failing read skips the assignments after it, so those controls keep their designer
            ' values.
            WriteErrLog(ex, "", "\error", "errorlog.txt", False)

        End Try

    End Sub


    '**********************************************************************
    '*
    '*           Wert im Controlgroup ändern
    '*
    '**********************************************************************
    Private Sub rgDBTyp_EditValueChanged(sender As Object, e As EventArgs) Handles rgDBTyp.EditValueChanged

        Try

            ' A TYP value other than "ACCESS" or "SQL" matches no case and leaves the panel
            ' visibility unchanged.
            Select Case rgDBTyp.EditValue

                Case "ACCESS" : sccDatabase.PanelVisibility = DevExpress.XtraEditors.SplitPanelVisibility.Panel1
                Case "SQL" : sccDatabase.PanelVisibility = DevExpress.XtraEditors.SplitPanelVisibility.Panel2

            End Select

        Catch ex As Exception

            WriteErrLog(ex, "", "\error", "errorlog.txt", False)

        End Try

    End Sub


    '**********************************************************************
    '*
    '*           Speichere Daten in die Ini-Datei
    '*
    '**********************************************************************
    Private Function saveData() As Boolean

        ' Because And rather than AndAlso joins the writes, every INISWrite runs even after an
        ' earlier one returns False, and the result is False if any of them did.
        Try

            ' Both the Access and SQL settings are written whatever type is chosen, so switching
            ' the type back later restores the other values. True when every value was written.
            Return FileIO.INISWrite("DATABASE", "TYP", rgDBTyp.EditValue, FileIO.TextEncodings.Default, True, False) _
            And FileIO.INISWrite("ACCESS", "DatabaseFolder", beDatenbankordner.Text, FileIO.TextEncodings.Default, True, False) _
            And FileIO.INISWrite("SQL", "DatabaseServer", txtDatenbankserver.Text, FileIO.TextEncodings.Default, True, False) _
            And FileIO.INISWrite("SQL", "DatabaseUser", txtDatenbankuser.Text, FileIO.TextEncodings.Default, True, False) _
            And FileIO.INISWrite("SQL", "DatabasePassword", PasswortSchuetzen(txtDatenbankpasswort.Text), FileIO.TextEncodings.Default, True, False)

        Catch ex As Exception

            WriteErrLog(ex, "", "\error", "errorlog.txt", False)
            ' False makes btnWeiter_Click show the failure message instead of closing.
            Return False

        End Try

    End Function


    '**********************************************************************
    '*
    '*           Speicherort der Datenbank
    '*
    '**********************************************************************
    Private Sub beDatenbankordner_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles beDatenbankordner.ButtonClick

        Try

            Using fbd As New FolderBrowserDialog
                ' Browsing starts at the folder currently in the text box.
                fbd.SelectedPath = beDatenbankordner.Text
                If fbd.ShowDialog = Windows.Forms.DialogResult.OK Then

                    ' A backslash is appended to keep the same trailing-separator form as the
                    ' default read in loadData.
                    beDatenbankordner.Text = fbd.SelectedPath & "\"

                End If
            End Using


        Catch ex As Exception

            WriteErrLog(ex, "", "\error", "errorlog.txt", False)

        End Try

    End Sub


    '**********************************************************************
    '*
    '*           Sichern der Daten
    '*
    '**********************************************************************
    Private Sub btnWeiter_Click(sender As Object, e As EventArgs) Handles btnWeiter.Click

        Try

            ' On failure the dialog stays open with DialogResult None, so the user can correct the
            ' values and retry.
            If saveData() Then
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
            Else
                DevExpress.XtraEditors.XtraMessageBox.Show("Fehler beim Speichern der Einstellungen." & vbNewLine & "Bitte versuchen Sie es erneut!", "Speichern fehlgeschlagen", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If


        Catch ex As Exception

            ' An exception here is only logged, and the form stays open.
            WriteErrLog(ex, "", "\error", "errorlog.txt", False)

        End Try

    End Sub


End Class
