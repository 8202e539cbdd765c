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
                                    Zeige(New frmEinstellungen())
                                    VerbindeCRM()
                                End Sub)
        AddJob("IBAN/BIC-Umstellung", Sub() Zeige(New frmUmstellung()))
        AddJob("Adressübernahme FIBU nach CRM", Sub() Zeige(New frmAdressExIm()))
        AddJob("Fehlerdatei prüfen", Sub() Zeige(New frmFehler()))
        AddJob("Beenden", AddressOf Close)
    End Sub

    ''' <summary>
    ''' Shows a job window as a dialog and disposes it when it closes.
    ''' </summary>
    Private Sub Zeige(ByVal Fenster As Form)
        Using Fenster
            Fenster.ShowDialog(Me)
        End Using
    End Sub

    Private Sub AddJob(ByVal Caption As String, ByVal Job As Action)
        Dim btn As New SimpleButton With {.Text = Caption, .Size = New Size(400, 34)}
        AddHandler btn.Click, Sub() Job()
        pJobs.Controls.Add(btn)
    End Sub

    ''' <summary>
    ''' With the CRM link on, the advice mails go out through the account chosen first; a run
    ''' without a chosen account queues no mails, and the next run asks again.
    ''' </summary>
    Private Sub SEPALauf(ByVal Lauf As Action)
        Dim Versenden As Boolean = CRMVerbindung
        If CRMVerbindung Then
            Using f As New frmCRMMailKonto(False)
                CRMMailKonto = If(f.ShowDialog(Me) = DialogResult.OK, NINS(f.icbeMailKonto.EditValue), "")
            End Using
            CRMVerbindung = CRMMailKonto <> ""
        End If
        Lauf()
        CRMVerbindung = Versenden
    End Sub
End Class
