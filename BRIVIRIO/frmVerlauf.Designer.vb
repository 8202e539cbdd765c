<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmVerlauf
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmVerlauf))
        Me.pcEinlesen = New DevExpress.XtraEditors.ProgressBarControl()
        Me.pcVerarbeiten = New DevExpress.XtraEditors.ProgressBarControl()
        Me.lblEinlesen = New DevExpress.XtraEditors.LabelControl()
        Me.lblVerarbeiten = New DevExpress.XtraEditors.LabelControl()
        Me.lblFehler = New DevExpress.XtraEditors.LabelControl()
        Me.psProtokoll = New DevExpress.XtraPrinting.PrintingSystem(Me.components)
        Me.lkProtokoll = New DevExpress.XtraPrinting.Link(Me.components)
        CType(Me.pcEinlesen.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pcVerarbeiten.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.psProtokoll, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lkProtokoll.ImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pcEinlesen
        '
        Me.pcEinlesen.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pcEinlesen.Location = New System.Drawing.Point(12, 12)
        Me.pcEinlesen.Name = "pcEinlesen"
        Me.pcEinlesen.Properties.ShowTitle = True
        Me.pcEinlesen.Size = New System.Drawing.Size(604, 35)
        Me.pcEinlesen.TabIndex = 0
        '
        'pcVerarbeiten
        '
        Me.pcVerarbeiten.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pcVerarbeiten.EditValue = "50"
        Me.pcVerarbeiten.Location = New System.Drawing.Point(12, 72)
        Me.pcVerarbeiten.Name = "pcVerarbeiten"
        Me.pcVerarbeiten.Properties.ShowTitle = True
        Me.pcVerarbeiten.Size = New System.Drawing.Size(604, 37)
        Me.pcVerarbeiten.TabIndex = 1
        '
        'lblEinlesen
        '
        Me.lblEinlesen.Location = New System.Drawing.Point(12, 53)
        Me.lblEinlesen.Name = "lblEinlesen"
        Me.lblEinlesen.Size = New System.Drawing.Size(66, 13)
        Me.lblEinlesen.TabIndex = 2
        Me.lblEinlesen.Text = "LabelControl1"
        '
        'lblVerarbeiten
        '
        Me.lblVerarbeiten.Location = New System.Drawing.Point(12, 115)
        Me.lblVerarbeiten.Name = "lblVerarbeiten"
        Me.lblVerarbeiten.Size = New System.Drawing.Size(66, 13)
        Me.lblVerarbeiten.TabIndex = 4
        Me.lblVerarbeiten.Text = "LabelControl3"
        '
        'lblFehler
        '
        Me.lblFehler.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.lblFehler.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Horizontal
        Me.lblFehler.Location = New System.Drawing.Point(12, 136)
        Me.lblFehler.Name = "lblFehler"
        Me.lblFehler.Size = New System.Drawing.Size(604, 13)
        Me.lblFehler.TabIndex = 5
        Me.lblFehler.Text = "LabelControl1"
        Me.lblFehler.Visible = False
        '
        'psProtokoll
        '
        Me.psProtokoll.Links.AddRange(New Object() {Me.lkProtokoll})
        '
        'lkProtokoll
        '
        Me.lkProtokoll.ImageCollection.ImageStream = CType(resources.GetObject("Link1.ImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.lkProtokoll.PageHeaderFooter = New DevExpress.XtraPrinting.PageHeaderFooter(Nothing, New DevExpress.XtraPrinting.PageFooterArea(New String() {"[Druckdatum] [Druckzeitpunkt]", "[Benutzername]", "[Seite # von #]"}, New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte)), DevExpress.XtraPrinting.BrickAlignment.Near))
        Me.lkProtokoll.PrintingSystem = Me.psProtokoll
        Me.lkProtokoll.PrintingSystemBase = Me.psProtokoll
        '
        'frmVerlauf
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(628, 161)
        Me.Controls.Add(Me.lblFehler)
        Me.Controls.Add(Me.lblVerarbeiten)
        Me.Controls.Add(Me.lblEinlesen)
        Me.Controls.Add(Me.pcVerarbeiten)
        Me.Controls.Add(Me.pcEinlesen)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmVerlauf"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Verlauf"
        CType(Me.pcEinlesen.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pcVerarbeiten.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.psProtokoll, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lkProtokoll.ImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pcEinlesen As DevExpress.XtraEditors.ProgressBarControl
    Friend WithEvents pcVerarbeiten As DevExpress.XtraEditors.ProgressBarControl
    Friend WithEvents lblEinlesen As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblVerarbeiten As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblFehler As DevExpress.XtraEditors.LabelControl
    Friend WithEvents psProtokoll As DevExpress.XtraPrinting.PrintingSystem
    Friend WithEvents lkProtokoll As DevExpress.XtraPrinting.Link
End Class
