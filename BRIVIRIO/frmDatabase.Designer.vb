<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDatabase
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)

        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.sccDatabase = New DevExpress.XtraEditors.SplitContainerControl()
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.beDatenbankordner = New DevExpress.XtraEditors.ButtonEdit()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControl2 = New DevExpress.XtraLayout.LayoutControl()
        Me.txtDatenbankpasswort = New DevExpress.XtraEditors.TextEdit()
        Me.txtDatenbankuser = New DevExpress.XtraEditors.TextEdit()
        Me.txtDatenbankserver = New DevExpress.XtraEditors.TextEdit()
        Me.LayoutControlGroup2 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem3 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem4 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.rgDBTyp = New DevExpress.XtraEditors.RadioGroup()
        Me.btnWeiter = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.sccDatabase, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.sccDatabase.SuspendLayout()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl1.SuspendLayout()
        CType(Me.beDatenbankordner.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl2.SuspendLayout()
        CType(Me.txtDatenbankpasswort.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDatenbankuser.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDatenbankserver.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rgDBTyp.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'sccDatabase
        '
        Me.sccDatabase.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sccDatabase.Location = New System.Drawing.Point(0, 28)
        Me.sccDatabase.Name = "sccDatabase"
        '
        'sccDatabase.Panel1
        '
        Me.sccDatabase.Panel1.Controls.Add(Me.LayoutControl1)
        Me.sccDatabase.Panel1.Text = "Panel1"
        '
        'sccDatabase.Panel2
        '
        Me.sccDatabase.Panel2.Controls.Add(Me.LayoutControl2)
        Me.sccDatabase.Panel2.Text = "Panel2"
        Me.sccDatabase.Size = New System.Drawing.Size(636, 160)
        Me.sccDatabase.SplitterPosition = 310
        Me.sccDatabase.TabIndex = 0
        Me.sccDatabase.Text = "SplitContainerControl1"
        '
        'LayoutControl1
        '
        Me.LayoutControl1.Controls.Add(Me.beDatenbankordner)
        Me.LayoutControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl1.Root = Me.LayoutControlGroup1
        Me.LayoutControl1.Size = New System.Drawing.Size(310, 160)
        Me.LayoutControl1.TabIndex = 1
        Me.LayoutControl1.Text = "LayoutControl1"
        '
        'beDatenbankordner
        '
        Me.beDatenbankordner.Location = New System.Drawing.Point(100, 12)
        Me.beDatenbankordner.Name = "beDatenbankordner"
        Me.beDatenbankordner.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.beDatenbankordner.Size = New System.Drawing.Size(198, 20)
        Me.beDatenbankordner.StyleController = Me.LayoutControl1
        Me.beDatenbankordner.TabIndex = 0
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.CustomizationFormText = "LayoutControlGroup1"
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[False]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem1})
        Me.LayoutControlGroup1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup1.Name = "LayoutControlGroup1"
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(310, 160)
        Me.LayoutControlGroup1.Text = "LayoutControlGroup1"
        Me.LayoutControlGroup1.TextVisible = False
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.Control = Me.beDatenbankordner
        Me.LayoutControlItem1.CustomizationFormText = "LayoutControlItem1"
        Me.LayoutControlItem1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.Size = New System.Drawing.Size(290, 140)
        Me.LayoutControlItem1.Text = "Datenbankordner"
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(84, 13)
        '
        'LayoutControl2
        '
        Me.LayoutControl2.Controls.Add(Me.txtDatenbankpasswort)
        Me.LayoutControl2.Controls.Add(Me.txtDatenbankuser)
        Me.LayoutControl2.Controls.Add(Me.txtDatenbankserver)
        Me.LayoutControl2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl2.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl2.Name = "LayoutControl2"
        Me.LayoutControl2.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl2.Root = Me.LayoutControlGroup2
        Me.LayoutControl2.Size = New System.Drawing.Size(321, 160)
        Me.LayoutControl2.TabIndex = 0
        Me.LayoutControl2.Text = "LayoutControl2"
        '
        'txtDatenbankpasswort
        '
        Me.txtDatenbankpasswort.Location = New System.Drawing.Point(112, 60)
        Me.txtDatenbankpasswort.Name = "txtDatenbankpasswort"
        Me.txtDatenbankpasswort.Properties.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtDatenbankpasswort.Size = New System.Drawing.Size(197, 20)
        Me.txtDatenbankpasswort.StyleController = Me.LayoutControl2
        Me.txtDatenbankpasswort.TabIndex = 6
        '
        'txtDatenbankuser
        '
        Me.txtDatenbankuser.Location = New System.Drawing.Point(112, 36)
        Me.txtDatenbankuser.Name = "txtDatenbankuser"
        Me.txtDatenbankuser.Size = New System.Drawing.Size(197, 20)
        Me.txtDatenbankuser.StyleController = Me.LayoutControl2
        Me.txtDatenbankuser.TabIndex = 5
        '
        'txtDatenbankserver
        '
        Me.txtDatenbankserver.Location = New System.Drawing.Point(112, 12)
        Me.txtDatenbankserver.Name = "txtDatenbankserver"
        Me.txtDatenbankserver.Size = New System.Drawing.Size(197, 20)
        Me.txtDatenbankserver.StyleController = Me.LayoutControl2
        Me.txtDatenbankserver.TabIndex = 4
        '
        'LayoutControlGroup2
        '
        Me.LayoutControlGroup2.CustomizationFormText = "LayoutControlGroup2"
        Me.LayoutControlGroup2.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[False]
        Me.LayoutControlGroup2.GroupBordersVisible = False
        Me.LayoutControlGroup2.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem2, Me.LayoutControlItem3, Me.LayoutControlItem4})
        Me.LayoutControlGroup2.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup2.Name = "LayoutControlGroup2"
        Me.LayoutControlGroup2.Size = New System.Drawing.Size(321, 160)
        Me.LayoutControlGroup2.Text = "LayoutControlGroup2"
        Me.LayoutControlGroup2.TextVisible = False
        '
        'LayoutControlItem2
        '
        Me.LayoutControlItem2.Control = Me.txtDatenbankserver
        Me.LayoutControlItem2.CustomizationFormText = "Datenbankserver"
        Me.LayoutControlItem2.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem2.Name = "LayoutControlItem2"
        Me.LayoutControlItem2.Size = New System.Drawing.Size(301, 24)
        Me.LayoutControlItem2.Text = "Datenbankserver"
        Me.LayoutControlItem2.TextSize = New System.Drawing.Size(96, 13)
        '
        'LayoutControlItem3
        '
        Me.LayoutControlItem3.Control = Me.txtDatenbankuser
        Me.LayoutControlItem3.CustomizationFormText = "Datenbankuser"
        Me.LayoutControlItem3.Location = New System.Drawing.Point(0, 24)
        Me.LayoutControlItem3.Name = "LayoutControlItem3"
        Me.LayoutControlItem3.Size = New System.Drawing.Size(301, 24)
        Me.LayoutControlItem3.Text = "Datenbankuser"
        Me.LayoutControlItem3.TextSize = New System.Drawing.Size(96, 13)
        '
        'LayoutControlItem4
        '
        Me.LayoutControlItem4.Control = Me.txtDatenbankpasswort
        Me.LayoutControlItem4.CustomizationFormText = "Datenbankpasswort"
        Me.LayoutControlItem4.Location = New System.Drawing.Point(0, 48)
        Me.LayoutControlItem4.Name = "LayoutControlItem4"
        Me.LayoutControlItem4.Size = New System.Drawing.Size(301, 92)
        Me.LayoutControlItem4.Text = "Datenbankpasswort"
        Me.LayoutControlItem4.TextSize = New System.Drawing.Size(96, 13)
        '
        'rgDBTyp
        '
        Me.rgDBTyp.Dock = System.Windows.Forms.DockStyle.Top
        Me.rgDBTyp.EditValue = "ACCESS"
        Me.rgDBTyp.Location = New System.Drawing.Point(0, 0)
        Me.rgDBTyp.Name = "rgDBTyp"
        Me.rgDBTyp.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.RadioGroupItem() {New DevExpress.XtraEditors.Controls.RadioGroupItem("ACCESS", "Access"), New DevExpress.XtraEditors.Controls.RadioGroupItem("SQL", "SQL")})
        Me.rgDBTyp.Size = New System.Drawing.Size(636, 28)
        Me.rgDBTyp.TabIndex = 1
        '
        'btnWeiter
        '
        Me.btnWeiter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.btnWeiter.Location = New System.Drawing.Point(0, 188)
        Me.btnWeiter.Name = "btnWeiter"
        Me.btnWeiter.Size = New System.Drawing.Size(636, 23)
        Me.btnWeiter.TabIndex = 2
        Me.btnWeiter.Text = "Weiter"
        '
        'frmDatabase
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(636, 211)
        Me.Controls.Add(Me.sccDatabase)
        Me.Controls.Add(Me.btnWeiter)
        Me.Controls.Add(Me.rgDBTyp)
        Me.Name = "frmDatabase"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Datenbank"
        CType(Me.sccDatabase, System.ComponentModel.ISupportInitialize).EndInit()
        Me.sccDatabase.ResumeLayout(False)
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl1.ResumeLayout(False)
        CType(Me.beDatenbankordner.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl2.ResumeLayout(False)
        CType(Me.txtDatenbankpasswort.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDatenbankuser.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDatenbankserver.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rgDBTyp.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents sccDatabase As DevExpress.XtraEditors.SplitContainerControl
    Friend WithEvents LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents beDatenbankordner As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControl2 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents txtDatenbankpasswort As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtDatenbankuser As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtDatenbankserver As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlGroup2 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem3 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem4 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents rgDBTyp As DevExpress.XtraEditors.RadioGroup
    Friend WithEvents btnWeiter As DevExpress.XtraEditors.SimpleButton
End Class
