<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCRMMailKonto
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
        Me.icbeMailKonto = New DevExpress.XtraEditors.ImageComboBoxEdit()
        Me.lblÜberschrift = New DevExpress.XtraEditors.LabelControl()
        Me.cmtOK = New DevExpress.XtraEditors.SimpleButton()
        Me.cmtAbbrechen = New DevExpress.XtraEditors.SimpleButton()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.glueEmpfänger = New DevExpress.XtraEditors.GridLookUpEdit()
        Me.GridLookUpEdit1View = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.gcAnrede = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gcName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gcAbteilung = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gcEMail = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gcName1 = New DevExpress.XtraGrid.Columns.GridColumn()
        CType(Me.icbeMailKonto.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.glueEmpfänger.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridLookUpEdit1View, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'icbeMailKonto
        '
        Me.icbeMailKonto.Enabled = False
        Me.icbeMailKonto.Location = New System.Drawing.Point(32, 82)
        Me.icbeMailKonto.Name = "icbeMailKonto"
        Me.icbeMailKonto.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.icbeMailKonto.Properties.Appearance.Options.UseFont = True
        Me.icbeMailKonto.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.icbeMailKonto.Size = New System.Drawing.Size(266, 24)
        Me.icbeMailKonto.TabIndex = 0
        '
        'lblÜberschrift
        '
        Me.lblÜberschrift.Appearance.Font = New System.Drawing.Font("Tahoma", 12.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblÜberschrift.Location = New System.Drawing.Point(12, 12)
        Me.lblÜberschrift.Name = "lblÜberschrift"
        Me.lblÜberschrift.Size = New System.Drawing.Size(131, 19)
        Me.lblÜberschrift.TabIndex = 1
        Me.lblÜberschrift.Text = "CRM-Mailkonto:"
        '
        'cmtOK
        '
        Me.cmtOK.Appearance.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmtOK.Appearance.Options.UseFont = True
        Me.cmtOK.Enabled = False
        Me.cmtOK.Location = New System.Drawing.Point(245, 126)
        Me.cmtOK.Name = "cmtOK"
        Me.cmtOK.Size = New System.Drawing.Size(94, 32)
        Me.cmtOK.TabIndex = 2
        Me.cmtOK.Text = "Ok"
        '
        'cmtAbbrechen
        '
        Me.cmtAbbrechen.Appearance.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmtAbbrechen.Appearance.Options.UseFont = True
        Me.cmtAbbrechen.Location = New System.Drawing.Point(145, 126)
        Me.cmtAbbrechen.Name = "cmtAbbrechen"
        Me.cmtAbbrechen.Size = New System.Drawing.Size(94, 32)
        Me.cmtAbbrechen.TabIndex = 3
        Me.cmtAbbrechen.Text = "Abbrechen"
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(32, 41)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(240, 26)
        Me.LabelControl1.TabIndex = 4
        Me.LabelControl1.Text = "Bitte wählen Sie über welches Mailkonto des CRMs" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Sie die Avisen versenden m" & _
            "öchten."
        '
        'glueEmpfänger
        '
        Me.glueEmpfänger.EditValue = "t"
        Me.glueEmpfänger.Enabled = False
        Me.glueEmpfänger.Location = New System.Drawing.Point(32, 114)
        Me.glueEmpfänger.Name = "glueEmpfänger"
        Me.glueEmpfänger.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.glueEmpfänger.Properties.Appearance.Options.UseFont = True
        Me.glueEmpfänger.Properties.AppearanceDropDown.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.glueEmpfänger.Properties.AppearanceDropDown.Options.UseFont = True
        Me.glueEmpfänger.Properties.BestFitMode = DevExpress.XtraEditors.Controls.BestFitMode.BestFitResizePopup
        Me.glueEmpfänger.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.glueEmpfänger.Properties.NullText = "[Kontakt wählen]"
        Me.glueEmpfänger.Properties.View = Me.GridLookUpEdit1View
        Me.glueEmpfänger.Size = New System.Drawing.Size(266, 24)
        Me.glueEmpfänger.TabIndex = 5
        '
        'GridLookUpEdit1View
        '
        Me.GridLookUpEdit1View.Appearance.EvenRow.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GridLookUpEdit1View.Appearance.EvenRow.Options.UseFont = True
        Me.GridLookUpEdit1View.Appearance.HeaderPanel.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GridLookUpEdit1View.Appearance.HeaderPanel.Options.UseFont = True
        Me.GridLookUpEdit1View.Appearance.Row.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GridLookUpEdit1View.Appearance.Row.Options.UseFont = True
        Me.GridLookUpEdit1View.BestFitMaxRowCount = 1
        Me.GridLookUpEdit1View.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.gcAnrede, Me.gcName, Me.gcAbteilung, Me.gcEMail, Me.gcName1})
        Me.GridLookUpEdit1View.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.RowFocus
        Me.GridLookUpEdit1View.Name = "GridLookUpEdit1View"
        Me.GridLookUpEdit1View.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.GridLookUpEdit1View.OptionsView.ColumnAutoWidth = False
        Me.GridLookUpEdit1View.OptionsView.ShowGroupPanel = False
        '
        'gcAnrede
        '
        Me.gcAnrede.Caption = "Anrede"
        Me.gcAnrede.FieldName = "Anrede"
        Me.gcAnrede.Name = "gcAnrede"
        Me.gcAnrede.OptionsColumn.AllowEdit = False
        Me.gcAnrede.OptionsColumn.ReadOnly = True
        Me.gcAnrede.Visible = True
        Me.gcAnrede.VisibleIndex = 0
        '
        'gcName
        '
        Me.gcName.Caption = "Name"
        Me.gcName.FieldName = "Name"
        Me.gcName.Name = "gcName"
        Me.gcName.OptionsColumn.AllowEdit = False
        Me.gcName.OptionsColumn.ReadOnly = True
        Me.gcName.Visible = True
        Me.gcName.VisibleIndex = 1
        Me.gcName.Width = 90
        '
        'gcAbteilung
        '
        Me.gcAbteilung.Caption = "Abteilung"
        Me.gcAbteilung.FieldName = "Abteilung"
        Me.gcAbteilung.Name = "gcAbteilung"
        Me.gcAbteilung.OptionsColumn.AllowEdit = False
        Me.gcAbteilung.OptionsColumn.ReadOnly = True
        Me.gcAbteilung.Visible = True
        Me.gcAbteilung.VisibleIndex = 2
        Me.gcAbteilung.Width = 90
        '
        'gcEMail
        '
        Me.gcEMail.Caption = "EMail"
        Me.gcEMail.FieldName = "EMail"
        Me.gcEMail.Name = "gcEMail"
        Me.gcEMail.OptionsColumn.AllowEdit = False
        Me.gcEMail.OptionsColumn.ReadOnly = True
        Me.gcEMail.Visible = True
        Me.gcEMail.VisibleIndex = 3
        Me.gcEMail.Width = 139
        '
        'gcName1
        '
        Me.gcName1.Caption = "Name1"
        Me.gcName1.FieldName = "Name1"
        Me.gcName1.Name = "gcName1"
        '
        'frmCRMMailKonto
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(351, 174)
        Me.Controls.Add(Me.glueEmpfänger)
        Me.Controls.Add(Me.LabelControl1)
        Me.Controls.Add(Me.cmtAbbrechen)
        Me.Controls.Add(Me.cmtOK)
        Me.Controls.Add(Me.lblÜberschrift)
        Me.Controls.Add(Me.icbeMailKonto)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmCRMMailKonto"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "CRM-Mailkonto"
        CType(Me.icbeMailKonto.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.glueEmpfänger.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridLookUpEdit1View, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents icbeMailKonto As DevExpress.XtraEditors.ImageComboBoxEdit
    Friend WithEvents lblÜberschrift As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cmtOK As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmtAbbrechen As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents glueEmpfänger As DevExpress.XtraEditors.GridLookUpEdit
    Friend WithEvents GridLookUpEdit1View As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents gcAnrede As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gcName As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gcAbteilung As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gcEMail As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gcName1 As DevExpress.XtraGrid.Columns.GridColumn
End Class
