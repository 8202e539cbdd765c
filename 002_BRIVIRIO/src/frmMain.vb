''' <summary>
''' Main window: one button for each job of the program.
''' </summary>
Public Class frmMain
    Inherits XtraForm
    Private ReadOnly pJobs As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .FlowDirection = FlowDirection.TopDown, .Padding = New Padding(12)}

    Public Sub New()
        Text = MyConnection.ConnString
        ClientSize = New Size(440, 380)
        StartPosition = FormStartPosition.CenterScreen
        Controls.Add(pJobs)
        AddJob("SEPA-Lastschriften CORE", Sub() SEPALauf(Sub() ErstelleLastschrift(clSEPA.clPmtTpInfLS.enLclInstrmCd.CORE)))
        AddJob("SEPA-Lastschriften B2B", Sub() SEPALauf(Sub() ErstelleLastschrift(clSEPA.clPmtTpInfLS.enLclInstrmCd.B2B)))
        AddJob("SEPA-Überweisungen", Sub() SEPALauf(AddressOf ErstelleÜberweisung))
        AddJob("Einstellungen", Sub()
                                    Call New frmEinstellungen().ShowDialog(Me)
                                    VerbindeCRM()
                                End Sub)
        AddJob("IBAN/BIC-Umstellung", Sub() Call New frmUmstellung().ShowDialog(Me))
        AddJob("Adressübernahme FIBU nach CRM", Sub() Call New frmAdressExIm().ShowDialog(Me))
        AddJob("Fehlerdatei prüfen", Sub() Call New frmFehler().ShowDialog(Me))
        AddJob("Beenden", AddressOf Close)
    End Sub

    Private Sub AddJob(ByVal Caption As String, ByVal Job As Action)
        Dim btn As New SimpleButton With {.Text = Caption, .Size = New Size(400, 34)}
        AddHandler btn.Click, Sub() Job()
        pJobs.Controls.Add(btn)
    End Sub

    ''' <summary>
    ''' With the CRM link on, the advice mails go out through the account chosen first.
    ''' </summary>
    Private Sub SEPALauf(ByVal Lauf As Action)
        If CRMVerbindung Then
            Using f As New frmCRMMailKonto(False)
                CRMMailKonto = If(f.ShowDialog(Me) = DialogResult.OK, NINS(f.icbeMailKonto.EditValue), "")
            End Using
        End If
        Lauf()
    End Sub
End Class
