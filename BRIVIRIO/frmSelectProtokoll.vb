' Lets the user pick one program and date pair from the Protokoll_Umstellung table and hands both
' back through the two properties. The constructor fills the lookup, and the print button copies
' the chosen row into the properties before closing, so callers should read them only after the
' dialog has closed.
Option Explicit On

Imports DevExpress.XtraEditors.Repository

Public Class frmSelectProtokoll
    Inherits DevExpress.XtraEditors.XtraForm

    Private pSelProtokoll As String = String.Empty
    Public Property selProtokoll() As String
        Get
            Return pSelProtokoll
        End Get
        Set(ByVal value As String)
            pSelProtokoll = value
        End Set
    End Property
    Private pSelProgramm As String
    Public Property SelProgramm() As String
        Get
            Return pSelProgramm
        End Get
        Set(ByVal value As String)
            pSelProgramm = value
        End Set
    End Property


    Public Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        Dim sSql As String = String.Empty
        Dim dtInfo As New DataTable

        ' Grouping on both columns gives one row per program and date pair, sorted by program with
        ' the newest date first.
        sSql = "SELECT Programm,puDatum " & _
               "FROM Protokoll_Umstellung " & _
               "GROUP BY puDatum,Programm " & _
               "ORDER BY Programm ASC,puDatum DESC"

        MyConnection.SelektionAusfuehren(sSql, dtInfo, False)

        ' With no rows the lookup gets no data source, so nothing can be selected and printing
        ' returns Cancel.
        If Not (dtInfo Is Nothing OrElse dtInfo.Rows.Count <= 0) Then
            Me.gluProtokoll.Properties.DataSource = dtInfo
            Me.gluProtokoll.Properties.DisplayMember = "puDatum"
            ' The value is only the date, so the program is read from the selected row itself when
            ' printing.
            Me.gluProtokoll.Properties.ValueMember = "puDatum"
        End If

    End Sub

    Private Sub btnCancle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancle.Click
        Me.Close()
    End Sub

    Private Sub btnDrucken_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDrucken.Click
        Try
            If Not (Me.gluProtokoll.GetSelectedDataRow Is Nothing) Then
                With CType(Me.gluProtokoll.GetSelectedDataRow.row, DataRow)
                    Me.selProtokoll = CStr(.Item("puDatum"))
                    Me.SelProgramm = CStr(.Item("Programm"))
                End With
            Else
                ' Cancel tells the caller that neither property was set.
                Me.DialogResult = DialogResult.Cancel
            End If
            Me.Close()
        Catch ex As Exception
            ' On an error, Cancel is set and the form is not closed here.
            WriteErrLog(ex)
            Me.DialogResult = DialogResult.Cancel
        End Try
    End Sub

End Class
