' Shows the progress of a two-stage run. The constructor with caption and count sizes the outer
' bar pcVerarbeiten, and each einlesen call advances it and names the current item. InitSchritt2
' resets the inner bar pcEinlesen for each new batch, and verarbeiten advances it. addFehler
' counts faulty payment records. Each call pumps DoEvents so the form can repaint while the
' caller's loop runs.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraPrinting
Public Class frmVerlauf

    ''' <summary>
    ''' Grows by one on each addFehler call and is never reset, so it counts errors over the form's
    ''' whole lifetime.
    ''' </summary>
    Private FehlerCount As Long = 0

    Public Sub New()
        InitializeComponent()
    End Sub
    Sub New(xCaption As String, Anzahl As Long)
        InitializeComponent()

        Me.Text = xCaption
        pcVerarbeiten.Properties.Maximum = Anzahl
        ' Starts at zero so that the first einlesen call shows 1 of Anzahl.
        pcVerarbeiten.Text = 0
        lblVerarbeiten.Text = ""
    End Sub

    Public Sub einlesen(xBezeichnung As String)
        Try
            ' The Text is read as a number and raised by one, so "4" becomes 5.
            pcVerarbeiten.Text += 1
            lblEinlesen.Text = xBezeichnung
            ' Without this, the bar and label would not repaint until the caller's loop had ended.
            System.Windows.Forms.Application.DoEvents()

        Catch ex As Exception
            WriteErrLog(ex, "", "\error", "errorlog.txt")
        End Try
    End Sub
    Public Sub InitSchritt2(xBezeichnung As String, maxAnzahl As Long)
        Try
            pcEinlesen.Properties.Maximum = maxAnzahl
            pcEinlesen.Text = 0
            lblVerarbeiten.Text = xBezeichnung
            System.Windows.Forms.Application.DoEvents()
        Catch ex As Exception
            WriteErrLog(ex, "", "\error", "errorlog.txt")
        End Try

    End Sub

    Public Sub verarbeiten(xBezeichnung As String)
        Try
            pcEinlesen.Text += 1
            lblVerarbeiten.Text = xBezeichnung
            System.Windows.Forms.Application.DoEvents()

        Catch ex As Exception
            WriteErrLog(ex, "", "\error", "errorlog.txt")
        End Try
    End Sub
    Public Sub addFehler()
        Try
            FehlerCount += 1
            ' After the third call this reads "Fehlerhafte Zahlungsdaten: 3". The label turns red
            ' and appears on the first error.
            lblFehler.Text = "Fehlerhafte Zahlungsdaten: " & FehlerCount
            lblFehler.BackColor = Color.Tomato
            lblFehler.Visible = True
            System.Windows.Forms.Application.DoEvents()
        Catch

        End Try

    End Sub

End Class
