<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelectProtokoll
    Inherits DevExpress.XtraEditors.XtraForm

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.gluProtokoll = New DevExpress.XtraEditors.GridLookUpEdit
        Me.GridLookUpEdit1View = New DevExpress.XtraGrid.Views.Grid.GridView
        Me.btnDrucken = New DevExpress.XtraEditors.SimpleButton
        Me.btnCancle = New DevExpress.XtraEditors.SimpleButton
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl
        Me.gcolProgramm = New DevExpress.XtraGrid.Columns.GridColumn
        Me.gcolDurchlauf = New DevExpress.XtraGrid.Columns.GridColumn
        CType(Me.gluProtokoll.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridLookUpEdit1View, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gluProtokoll
        '
        Me.gluProtokoll.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gluProtokoll.Location = New System.Drawing.Point(12, 31)
        Me.gluProtokoll.Name = "gluProtokoll"
        Me.gluProtokoll.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.gluProtokoll.Properties.View = Me.GridLookUpEdit1View
        Me.gluProtokoll.Size = New System.Drawing.Size(304, 20)
        Me.gluProtokoll.TabIndex = 0
        '
        'GridLookUpEdit1View
        '
        Me.GridLookUpEdit1View.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.gcolProgramm, Me.gcolDurchlauf})
        Me.GridLookUpEdit1View.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.RowFocus
        Me.GridLookUpEdit1View.Name = "GridLookUpEdit1View"
        Me.GridLookUpEdit1View.OptionsBehavior.Editable = False
        Me.GridLookUpEdit1View.OptionsCustomization.AllowGroup = False
        Me.GridLookUpEdit1View.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.GridLookUpEdit1View.OptionsView.ShowGroupPanel = False
        '
        'btnDrucken
        '
        Me.btnDrucken.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnDrucken.Location = New System.Drawing.Point(12, 57)
        Me.btnDrucken.Name = "btnDrucken"
        Me.btnDrucken.Size = New System.Drawing.Size(147, 39)
        Me.btnDrucken.TabIndex = 1
        Me.btnDrucken.Text = "Drucken"
        '
        'btnCancle
        '
        Me.btnCancle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancle.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancle.Location = New System.Drawing.Point(165, 57)
        Me.btnCancle.Name = "btnCancle"
        Me.btnCancle.Size = New System.Drawing.Size(151, 39)
        Me.btnCancle.TabIndex = 2
        Me.btnCancle.Text = "Abbrechen"
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(12, 12)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(211, 13)
        Me.LabelControl1.TabIndex = 3
        Me.LabelControl1.Text = "Bitte wählen Sie das zu druckende Protokoll:"
        '
        'gcolProgramm
        '
        Me.gcolProgramm.Caption = "Programm"
        Me.gcolProgramm.FieldName = "Programm"
        Me.gcolProgramm.Name = "gcolProgramm"
        Me.gcolProgramm.Visible = True
        Me.gcolProgramm.VisibleIndex = 0
        '
        'gcolDurchlauf
        '
        Me.gcolDurchlauf.Caption = "Durchlauf"
        Me.gcolDurchlauf.DisplayFormat.FormatString = "G"
        Me.gcolDurchlauf.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.gcolDurchlauf.FieldName = "puDatum"
        Me.gcolDurchlauf.Name = "gcolDurchlauf"
        Me.gcolDurchlauf.Visible = True
        Me.gcolDurchlauf.VisibleIndex = 1
        '
        'frmSelectProtokoll
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(326, 103)
        Me.Controls.Add(Me.LabelControl1)
        Me.Controls.Add(Me.btnCancle)
        Me.Controls.Add(Me.btnDrucken)
        Me.Controls.Add(Me.gluProtokoll)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSelectProtokoll"
        Me.Text = "Protokollauswahl"
        CType(Me.gluProtokoll.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridLookUpEdit1View, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents gluProtokoll As DevExpress.XtraEditors.GridLookUpEdit
    Friend WithEvents GridLookUpEdit1View As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents btnDrucken As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnCancle As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents gcolProgramm As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gcolDurchlauf As DevExpress.XtraGrid.Columns.GridColumn

End Class
