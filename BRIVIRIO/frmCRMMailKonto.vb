' Shows a dialog where the user picks one of the CRM's incoming mail accounts that are not marked
' deleted. Each account is labelled with its description and the linked employee's name. On load
' the accounts are read from the database into an image combo box. OK closes the dialog with
' DialogResult.OK only once a value is chosen. Cancelling, or finding no accounts, sets Abort
' instead.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports Universal4.Database

Public Class frmCRMMailKonto
    ''' <summary>
    ''' The constructor parameters are not used. The recipient lookup is placed exactly over the
    ''' account combo so both can share one spot, and LoadMailkonten shows only the combo.
    ''' </summary>
    Public Sub New(ByVal Empfänger As Boolean, Optional ByVal Kundennummer As String = "")
        InitializeComponent()

        glueEmpfänger.Height = icbeMailKonto.Height
        glueEmpfänger.Width = icbeMailKonto.Width
        glueEmpfänger.Top = icbeMailKonto.Top
        glueEmpfänger.Left = icbeMailKonto.Left

    End Sub

    Private Sub frmCRMMailKonto_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try

            LoadMailkonten()

        Catch ex As Exception
            WriteErrLog(ex, "", "\error", "errorlog.txt", False)
        End Try
    End Sub

    Private Sub LoadMailkonten()
        Try
            Dim tblMails As New DataTable
            Dim sql As String = ""

            glueEmpfänger.Visible = False
            icbeMailKonto.Visible = True

            ' The LEFT JOIN keeps accounts that have no employee. A Geloescht value of 0 or NULL
            ' both count as not deleted.
            sql = "SELECT crm_email_eingangsserver.EingangsAccountID, crm_email_eingangsserver.AccountBeschreibung, Mitarbeiter.Name " & _
                    "FROM crm_email_eingangsserver LEFT JOIN Mitarbeiter ON crm_email_eingangsserver.MitarbeiterID = Mitarbeiter.ID " & _
                    "WHERE (crm_email_eingangsserver.Geloescht = 0 OR crm_email_eingangsserver.Geloescht IS NULL)"

            DBRead(CRMConn, tblMails, sql, Nothing, False, False, EnumConnectionType.Standard)
            ' With no rows, the dialog result becomes Abort, which is the same result the cancel
            ' button gives.
            If Not tblMails Is Nothing AndAlso tblMails.Rows.Count > 0 Then
                Me.lblÜberschrift.Text = "CRM-Mailkonto:"
                Me.LabelControl1.Text = "Bitte wählen Sie über welches Mailkonto des CRMs" & vbCrLf & "Sie die Avisen versenden möchten."

                Dim cic As New ImageComboBoxItem
                For i As Integer = 0 To tblMails.Rows.Count - 1
                    cic = New ImageComboBoxItem
                    cic.Description = tblMails.Rows(i).Item("AccountBeschreibung") & " (" & tblMails.Rows(i).Item("Name") & ")"
                    ' The account ID becomes the item value, so the combo's EditValue holds the ID
                    ' after a selection.
                    cic.Value = tblMails.Rows(i).Item("EingangsAccountID")

                    icbeMailKonto.Properties.Items.Add(cic)
                Next

                icbeMailKonto.Enabled = True

                cmtOK.Enabled = True
            Else
                Me.DialogResult = DialogResult.Abort
            End If

        Catch ex As Exception
            WriteErrLog(ex, "", "\error", "errorlog.txt", False)
        End Try
    End Sub

    Private Sub cmtOK_Click(sender As Object, e As EventArgs) Handles cmtOK.Click
        Try

            ' The selection counts only when EditValue turns into a non-empty string; otherwise a
            ' warning appears and the dialog stays open.
            If NINS(icbeMailKonto.EditValue, "", "").Length > 0 Then
                Me.DialogResult = Windows.Forms.DialogResult.OK
            Else
                XtraMessageBox.Show("Bitte Mailkonto zum Versand wählen oder 'Abbrechen' wählen!", "Kein Konto gewählt", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub cmtAbbrechen_Click(sender As Object, e As EventArgs) Handles cmtAbbrechen.Click
        Try
            Me.DialogResult = Windows.Forms.DialogResult.Abort
        Catch ex As Exception

        End Try
    End Sub
End Class
