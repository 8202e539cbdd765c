<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEinstellungen
    Inherits DevExpress.XtraEditors.XtraForm

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEinstellungen))
        Dim SuperToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipItem1 As DevExpress.Utils.ToolTipItem
        Dim ToolTipSeparatorItem1 As DevExpress.Utils.ToolTipSeparatorItem
        Dim ToolTipTitleItem1 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        ToolTipItem1 = New DevExpress.Utils.ToolTipItem()
        ToolTipSeparatorItem1 = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem2 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Me.BarManager1 = New DevExpress.XtraBars.BarManager(Me.components)
        Me.Bar2 = New DevExpress.XtraBars.Bar()
        Me.BarSubItem1 = New DevExpress.XtraBars.BarSubItem()
        Me.btnSave = New DevExpress.XtraBars.BarButtonItem()
        Me.btnClose = New DevExpress.XtraBars.BarButtonItem()
        Me.Bar3 = New DevExpress.XtraBars.Bar()
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl()
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.beSicherungspfad = New DevExpress.XtraEditors.ButtonEdit()
        Me.ceCRMVersenden = New DevExpress.XtraEditors.CheckEdit()
        Me.txtCRMODBC = New DevExpress.XtraEditors.TextEdit()
        Me.txtCRMPasswort = New DevExpress.XtraEditors.TextEdit()
        Me.txtCRMUser = New DevExpress.XtraEditors.TextEdit()
        Me.txtCRMServer = New DevExpress.XtraEditors.TextEdit()
        Me.beAusgabepfad = New DevExpress.XtraEditors.ButtonEdit()
        Me.gcSachbearbeiter = New DevExpress.XtraGrid.GridControl()
        Me.icEmNav = New DevExpress.Utils.ImageCollection(Me.components)
        Me.gvSachbearbeiter = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.gcolFirma = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gcolAnrede = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gcolNachname = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gcolTelefonnummer = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gcolFaxnummer = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gcolEMail = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.clbLayoutVz = New DevExpress.XtraEditors.CheckedListBoxControl()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlGroup2 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlGroup3 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlGroup4 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem3 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem9 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlGroup5 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem4 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem5 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem6 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem7 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem8 = New DevExpress.XtraLayout.LayoutControlItem()
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl1.SuspendLayout()
        CType(Me.beSicherungspfad.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ceCRMVersenden.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtCRMODBC.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtCRMPasswort.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtCRMUser.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtCRMServer.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.beAusgabepfad.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gcSachbearbeiter, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.icEmNav, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvSachbearbeiter, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.clbLayoutVz, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem8, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BarManager1
        '
        Me.BarManager1.Bars.AddRange(New DevExpress.XtraBars.Bar() {Me.Bar2, Me.Bar3})
        Me.BarManager1.DockControls.Add(Me.barDockControlTop)
        Me.BarManager1.DockControls.Add(Me.barDockControlBottom)
        Me.BarManager1.DockControls.Add(Me.barDockControlLeft)
        Me.BarManager1.DockControls.Add(Me.barDockControlRight)
        Me.BarManager1.Form = Me
        Me.BarManager1.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.btnClose, Me.btnSave, Me.BarSubItem1})
        Me.BarManager1.MainMenu = Me.Bar2
        Me.BarManager1.MaxItemId = 4
        Me.BarManager1.StatusBar = Me.Bar3
        '
        'Bar2
        '
        Me.Bar2.BarName = "Hauptmenü"
        Me.Bar2.DockCol = 0
        Me.Bar2.DockRow = 0
        Me.Bar2.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.Bar2.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.BarSubItem1)})
        Me.Bar2.OptionsBar.MultiLine = True
        Me.Bar2.OptionsBar.UseWholeRow = True
        Me.Bar2.Text = "Hauptmenü"
        '
        'BarSubItem1
        '
        Me.BarSubItem1.Caption = "Einstellungen"
        Me.BarSubItem1.Id = 3
        Me.BarSubItem1.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, Me.btnSave, DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, Me.btnClose, DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph)})
        Me.BarSubItem1.Name = "BarSubItem1"
        '
        'btnSave
        '
        Me.btnSave.Caption = "Speichern"
        Me.btnSave.Glyph = CType(resources.GetObject("btnSave.Glyph"), System.Drawing.Image)
        Me.btnSave.Id = 2
        Me.btnSave.Name = "btnSave"
        '
        'btnClose
        '
        Me.btnClose.Caption = "Schließen"
        Me.btnClose.Glyph = CType(resources.GetObject("btnClose.Glyph"), System.Drawing.Image)
        Me.btnClose.Id = 0
        Me.btnClose.Name = "btnClose"
        '
        'Bar3
        '
        Me.Bar3.BarName = "Statusleiste"
        Me.Bar3.CanDockStyle = DevExpress.XtraBars.BarCanDockStyle.Bottom
        Me.Bar3.DockCol = 0
        Me.Bar3.DockRow = 0
        Me.Bar3.DockStyle = DevExpress.XtraBars.BarDockStyle.Bottom
        Me.Bar3.OptionsBar.AllowQuickCustomization = False
        Me.Bar3.OptionsBar.DrawDragBorder = False
        Me.Bar3.OptionsBar.UseWholeRow = True
        Me.Bar3.Text = "Statusleiste"
        '
        'barDockControlTop
        '
        Me.barDockControlTop.CausesValidation = False
        Me.barDockControlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.barDockControlTop.Location = New System.Drawing.Point(0, 0)
        Me.barDockControlTop.Size = New System.Drawing.Size(888, 22)
        '
        'barDockControlBottom
        '
        Me.barDockControlBottom.CausesValidation = False
        Me.barDockControlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.barDockControlBottom.Location = New System.Drawing.Point(0, 594)
        Me.barDockControlBottom.Size = New System.Drawing.Size(888, 23)
        '
        'barDockControlLeft
        '
        Me.barDockControlLeft.CausesValidation = False
        Me.barDockControlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.barDockControlLeft.Location = New System.Drawing.Point(0, 22)
        Me.barDockControlLeft.Size = New System.Drawing.Size(0, 572)
        '
        'barDockControlRight
        '
        Me.barDockControlRight.CausesValidation = False
        Me.barDockControlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.barDockControlRight.Location = New System.Drawing.Point(888, 22)
        Me.barDockControlRight.Size = New System.Drawing.Size(0, 572)
        '
        'LayoutControl1
        '
        Me.LayoutControl1.Controls.Add(Me.beSicherungspfad)
        Me.LayoutControl1.Controls.Add(Me.ceCRMVersenden)
        Me.LayoutControl1.Controls.Add(Me.txtCRMODBC)
        Me.LayoutControl1.Controls.Add(Me.txtCRMPasswort)
        Me.LayoutControl1.Controls.Add(Me.txtCRMUser)
        Me.LayoutControl1.Controls.Add(Me.txtCRMServer)
        Me.LayoutControl1.Controls.Add(Me.beAusgabepfad)
        Me.LayoutControl1.Controls.Add(Me.gcSachbearbeiter)
        Me.LayoutControl1.Controls.Add(Me.clbLayoutVz)
        Me.LayoutControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl1.Location = New System.Drawing.Point(0, 22)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = New System.Drawing.Rectangle(893, 413, 250, 350)
        Me.LayoutControl1.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl1.Root = Me.LayoutControlGroup1
        Me.LayoutControl1.Size = New System.Drawing.Size(888, 572)
        Me.LayoutControl1.TabIndex = 4
        Me.LayoutControl1.Text = "LayoutControl1"
        '
        'beSicherungspfad
        '
        Me.beSicherungspfad.Location = New System.Drawing.Point(124, 67)
        Me.beSicherungspfad.MenuManager = Me.BarManager1
        Me.beSicherungspfad.Name = "beSicherungspfad"
        Me.beSicherungspfad.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.beSicherungspfad.Size = New System.Drawing.Size(740, 20)
        Me.beSicherungspfad.StyleController = Me.LayoutControl1
        Me.beSicherungspfad.TabIndex = 7
        '
        'ceCRMVersenden
        '
        Me.ceCRMVersenden.Location = New System.Drawing.Point(24, 529)
        Me.ceCRMVersenden.MenuManager = Me.BarManager1
        Me.ceCRMVersenden.Name = "ceCRMVersenden"
        Me.ceCRMVersenden.Properties.Caption = "Avisen automatisch über das CRM versenden"
        Me.ceCRMVersenden.Size = New System.Drawing.Size(840, 19)
        Me.ceCRMVersenden.StyleController = Me.LayoutControl1
        Me.ceCRMVersenden.TabIndex = 11
        '
        'txtCRMODBC
        '
        Me.txtCRMODBC.Enabled = False
        Me.txtCRMODBC.Location = New System.Drawing.Point(124, 457)
        Me.txtCRMODBC.MenuManager = Me.BarManager1
        Me.txtCRMODBC.Name = "txtCRMODBC"
        Me.txtCRMODBC.Size = New System.Drawing.Size(740, 20)
        Me.txtCRMODBC.StyleController = Me.LayoutControl1
        Me.txtCRMODBC.TabIndex = 8
        '
        'txtCRMPasswort
        '
        Me.txtCRMPasswort.Enabled = False
        Me.txtCRMPasswort.Location = New System.Drawing.Point(124, 505)
        Me.txtCRMPasswort.MenuManager = Me.BarManager1
        Me.txtCRMPasswort.Name = "txtCRMPasswort"
        Me.txtCRMPasswort.Properties.NullValuePromptShowForEmptyValue = True
        Me.txtCRMPasswort.Properties.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtCRMPasswort.Size = New System.Drawing.Size(740, 20)
        Me.txtCRMPasswort.StyleController = Me.LayoutControl1
        Me.txtCRMPasswort.TabIndex = 10
        '
        'txtCRMUser
        '
        Me.txtCRMUser.Enabled = False
        Me.txtCRMUser.Location = New System.Drawing.Point(124, 481)
        Me.txtCRMUser.MenuManager = Me.BarManager1
        Me.txtCRMUser.Name = "txtCRMUser"
        Me.txtCRMUser.Size = New System.Drawing.Size(740, 20)
        Me.txtCRMUser.StyleController = Me.LayoutControl1
        Me.txtCRMUser.TabIndex = 9
        '
        'txtCRMServer
        '
        Me.txtCRMServer.Enabled = False
        Me.txtCRMServer.Location = New System.Drawing.Point(124, 433)
        Me.txtCRMServer.MenuManager = Me.BarManager1
        Me.txtCRMServer.Name = "txtCRMServer"
        Me.txtCRMServer.Size = New System.Drawing.Size(740, 20)
        Me.txtCRMServer.StyleController = Me.LayoutControl1
        Me.txtCRMServer.TabIndex = 7
        '
        'beAusgabepfad
        '
        Me.beAusgabepfad.Location = New System.Drawing.Point(124, 43)
        Me.beAusgabepfad.MenuManager = Me.BarManager1
        Me.beAusgabepfad.Name = "beAusgabepfad"
        Me.beAusgabepfad.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.beAusgabepfad.Size = New System.Drawing.Size(740, 20)
        Me.beAusgabepfad.StyleController = Me.LayoutControl1
        Me.beAusgabepfad.TabIndex = 6
        '
        'gcSachbearbeiter
        '
        Me.gcSachbearbeiter.EmbeddedNavigator.Buttons.Append.Tag = ""
        Me.gcSachbearbeiter.EmbeddedNavigator.Buttons.Append.Visible = False
        Me.gcSachbearbeiter.EmbeddedNavigator.Buttons.CancelEdit.Visible = False
        Me.gcSachbearbeiter.EmbeddedNavigator.Buttons.Edit.Visible = False
        Me.gcSachbearbeiter.EmbeddedNavigator.Buttons.EndEdit.Visible = False
        Me.gcSachbearbeiter.EmbeddedNavigator.Buttons.First.ImageIndex = 2
        Me.gcSachbearbeiter.EmbeddedNavigator.Buttons.ImageList = Me.icEmNav
        Me.gcSachbearbeiter.EmbeddedNavigator.Buttons.Last.ImageIndex = 7
        Me.gcSachbearbeiter.EmbeddedNavigator.Buttons.Next.ImageIndex = 5
        Me.gcSachbearbeiter.EmbeddedNavigator.Buttons.NextPage.ImageIndex = 6
        Me.gcSachbearbeiter.EmbeddedNavigator.Buttons.Prev.ImageIndex = 4
        Me.gcSachbearbeiter.EmbeddedNavigator.Buttons.PrevPage.ImageIndex = 3
        Me.gcSachbearbeiter.EmbeddedNavigator.Buttons.Remove.Tag = ""
        Me.gcSachbearbeiter.EmbeddedNavigator.Buttons.Remove.Visible = False
        Me.gcSachbearbeiter.EmbeddedNavigator.CustomButtons.AddRange(New DevExpress.XtraEditors.NavigatorCustomButton() {New DevExpress.XtraEditors.NavigatorCustomButton(6, 0, True, True, "", "ADD"), New DevExpress.XtraEditors.NavigatorCustomButton(7, 1, True, True, "", "DEL")})
        Me.gcSachbearbeiter.EmbeddedNavigator.TextStringFormat = "Sachbearbeiter {0} von {1}"
        Me.gcSachbearbeiter.Location = New System.Drawing.Point(24, 303)
        Me.gcSachbearbeiter.MainView = Me.gvSachbearbeiter
        Me.gcSachbearbeiter.MenuManager = Me.BarManager1
        Me.gcSachbearbeiter.Name = "gcSachbearbeiter"
        Me.gcSachbearbeiter.Size = New System.Drawing.Size(840, 83)
        Me.gcSachbearbeiter.TabIndex = 5
        Me.gcSachbearbeiter.UseEmbeddedNavigator = True
        Me.gcSachbearbeiter.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvSachbearbeiter})
        '
        'icEmNav
        '
        Me.icEmNav.ImageStream = CType(resources.GetObject("icEmNav.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.icEmNav.Images.SetKeyName(0, "add2.png")
        Me.icEmNav.Images.SetKeyName(1, "delete2.png")
        Me.icEmNav.Images.SetKeyName(2, "navigate_beginning.png")
        Me.icEmNav.Images.SetKeyName(3, "navigate_left2.png")
        Me.icEmNav.Images.SetKeyName(4, "navigate_left.png")
        Me.icEmNav.Images.SetKeyName(5, "navigate_right.png")
        Me.icEmNav.Images.SetKeyName(6, "navigate_right2.png")
        Me.icEmNav.Images.SetKeyName(7, "navigate_end.png")
        '
        'gvSachbearbeiter
        '
        Me.gvSachbearbeiter.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.gcolFirma, Me.gcolAnrede, Me.gcolNachname, Me.gcolTelefonnummer, Me.gcolFaxnummer, Me.gcolEMail})
        Me.gvSachbearbeiter.GridControl = Me.gcSachbearbeiter
        Me.gvSachbearbeiter.Name = "gvSachbearbeiter"
        Me.gvSachbearbeiter.OptionsCustomization.AllowFilter = False
        Me.gvSachbearbeiter.OptionsView.ColumnAutoWidth = False
        Me.gvSachbearbeiter.OptionsView.ShowGroupPanel = False
        '
        'gcolFirma
        '
        Me.gcolFirma.Caption = "Firma"
        Me.gcolFirma.FieldName = "Firma"
        Me.gcolFirma.Name = "gcolFirma"
        Me.gcolFirma.OptionsColumn.AllowEdit = False
        Me.gcolFirma.Visible = True
        Me.gcolFirma.VisibleIndex = 0
        '
        'gcolAnrede
        '
        Me.gcolAnrede.Caption = "Anrede"
        Me.gcolAnrede.FieldName = "Anrede"
        Me.gcolAnrede.Name = "gcolAnrede"
        Me.gcolAnrede.Visible = True
        Me.gcolAnrede.VisibleIndex = 1
        '
        'gcolNachname
        '
        Me.gcolNachname.Caption = "Nachname"
        Me.gcolNachname.FieldName = "Nachname"
        Me.gcolNachname.Name = "gcolNachname"
        Me.gcolNachname.Visible = True
        Me.gcolNachname.VisibleIndex = 2
        '
        'gcolTelefonnummer
        '
        Me.gcolTelefonnummer.Caption = "Telefonnummer"
        Me.gcolTelefonnummer.FieldName = "Telefonnummer"
        Me.gcolTelefonnummer.Name = "gcolTelefonnummer"
        Me.gcolTelefonnummer.Visible = True
        Me.gcolTelefonnummer.VisibleIndex = 3
        '
        'gcolFaxnummer
        '
        Me.gcolFaxnummer.Caption = "Faxnummer"
        Me.gcolFaxnummer.FieldName = "Faxnummer"
        Me.gcolFaxnummer.Name = "gcolFaxnummer"
        Me.gcolFaxnummer.Visible = True
        Me.gcolFaxnummer.VisibleIndex = 4
        '
        'gcolEMail
        '
        Me.gcolEMail.Caption = "EMail"
        Me.gcolEMail.FieldName = "EMail"
        Me.gcolEMail.Name = "gcolEMail"
        Me.gcolEMail.Visible = True
        Me.gcolEMail.VisibleIndex = 5
        '
        'clbLayoutVz
        '
        Me.clbLayoutVz.Items.AddRange(New DevExpress.XtraEditors.Controls.CheckedListBoxItem() {New DevExpress.XtraEditors.Controls.CheckedListBoxItem(Nothing, "Rechnungsnummer  im Verwendungszweck"), New DevExpress.XtraEditors.Controls.CheckedListBoxItem(Nothing, "Kontonummer (Buchhaltung)  im Verwendungszweck"), New DevExpress.XtraEditors.Controls.CheckedListBoxItem(Nothing, "Bruttobetrag  im Verwendungszweck"), New DevExpress.XtraEditors.Controls.CheckedListBoxItem(Nothing, "Skontobetrag  im Verwendungszweck"), New DevExpress.XtraEditors.Controls.CheckedListBoxItem(Nothing, "Nettobetrag  im Verwendungszweck")})
        Me.clbLayoutVz.Location = New System.Drawing.Point(24, 134)
        Me.clbLayoutVz.Name = "clbLayoutVz"
        Me.clbLayoutVz.Size = New System.Drawing.Size(840, 122)
        Me.clbLayoutVz.StyleController = Me.LayoutControl1
        ToolTipTitleItem1.Text = "Verwendungszweck"
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = "Wird der Verwendungszweck der zusammengefassten Buchungen zu lang, so wird autom" & _
            "atisch eine Zahlungs-/" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Einzugsavis als PDF erstellt."
        ToolTipTitleItem2.LeftIndent = 6
        ToolTipTitleItem2.Text = "Quickhelp"
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        SuperToolTip1.Items.Add(ToolTipSeparatorItem1)
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        Me.clbLayoutVz.SuperTip = SuperToolTip1
        Me.clbLayoutVz.TabIndex = 4
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.CustomizationFormText = "LayoutControlGroup1"
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlGroup2, Me.LayoutControlGroup3, Me.LayoutControlGroup4, Me.LayoutControlGroup5})
        Me.LayoutControlGroup1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup1.Name = "LayoutControlGroup1"
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(888, 572)
        Me.LayoutControlGroup1.Text = "LayoutControlGroup1"
        Me.LayoutControlGroup1.TextVisible = False
        '
        'LayoutControlGroup2
        '
        Me.LayoutControlGroup2.CustomizationFormText = "LayoutControlGroup2"
        Me.LayoutControlGroup2.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem1})
        Me.LayoutControlGroup2.Location = New System.Drawing.Point(0, 91)
        Me.LayoutControlGroup2.Name = "LayoutControlGroup2"
        Me.LayoutControlGroup2.Size = New System.Drawing.Size(868, 169)
        Me.LayoutControlGroup2.Text = "Aufbau Verwendungszweck"
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.Control = Me.clbLayoutVz
        Me.LayoutControlItem1.CustomizationFormText = "LayoutControlItem1"
        Me.LayoutControlItem1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.Size = New System.Drawing.Size(844, 126)
        Me.LayoutControlItem1.Text = "LayoutControlItem1"
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem1.TextToControlDistance = 0
        Me.LayoutControlItem1.TextVisible = False
        '
        'LayoutControlGroup3
        '
        Me.LayoutControlGroup3.CustomizationFormText = "Sachbearbeiter (Für Avisen)"
        Me.LayoutControlGroup3.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem2})
        Me.LayoutControlGroup3.Location = New System.Drawing.Point(0, 260)
        Me.LayoutControlGroup3.Name = "LayoutControlGroup3"
        Me.LayoutControlGroup3.Size = New System.Drawing.Size(868, 130)
        Me.LayoutControlGroup3.Text = "Sachbearbeiter (Für Avisen)"
        '
        'LayoutControlItem2
        '
        Me.LayoutControlItem2.Control = Me.gcSachbearbeiter
        Me.LayoutControlItem2.CustomizationFormText = "LayoutControlItem2"
        Me.LayoutControlItem2.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem2.Name = "LayoutControlItem2"
        Me.LayoutControlItem2.Size = New System.Drawing.Size(844, 87)
        Me.LayoutControlItem2.Text = "LayoutControlItem2"
        Me.LayoutControlItem2.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem2.TextToControlDistance = 0
        Me.LayoutControlItem2.TextVisible = False
        '
        'LayoutControlGroup4
        '
        Me.LayoutControlGroup4.CustomizationFormText = "LayoutControlGroup4"
        Me.LayoutControlGroup4.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem3, Me.LayoutControlItem9})
        Me.LayoutControlGroup4.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup4.Name = "LayoutControlGroup4"
        Me.LayoutControlGroup4.Size = New System.Drawing.Size(868, 91)
        Me.LayoutControlGroup4.Text = "Ausgabe"
        '
        'LayoutControlItem3
        '
        Me.LayoutControlItem3.Control = Me.beAusgabepfad
        Me.LayoutControlItem3.CustomizationFormText = "LayoutControlItem3"
        Me.LayoutControlItem3.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem3.Name = "LayoutControlItem3"
        Me.LayoutControlItem3.Size = New System.Drawing.Size(844, 24)
        Me.LayoutControlItem3.Text = "Ausgabepfad"
        Me.LayoutControlItem3.TextSize = New System.Drawing.Size(96, 13)
        '
        'LayoutControlItem9
        '
        Me.LayoutControlItem9.Control = Me.beSicherungspfad
        Me.LayoutControlItem9.CustomizationFormText = "Sicherungspfad"
        Me.LayoutControlItem9.Location = New System.Drawing.Point(0, 24)
        Me.LayoutControlItem9.Name = "LayoutControlItem9"
        Me.LayoutControlItem9.Size = New System.Drawing.Size(844, 24)
        Me.LayoutControlItem9.Text = "[Sicherungspfad]"
        Me.LayoutControlItem9.TextSize = New System.Drawing.Size(96, 13)
        '
        'LayoutControlGroup5
        '
        Me.LayoutControlGroup5.CustomizationFormText = "CRM Datenbankverbindung"
        Me.LayoutControlGroup5.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem4, Me.LayoutControlItem5, Me.LayoutControlItem6, Me.LayoutControlItem7, Me.LayoutControlItem8})
        Me.LayoutControlGroup5.Location = New System.Drawing.Point(0, 390)
        Me.LayoutControlGroup5.Name = "LayoutControlGroup5"
        Me.LayoutControlGroup5.Size = New System.Drawing.Size(868, 162)
        Me.LayoutControlGroup5.Text = "CRM Datenbankverbindung"
        '
        'LayoutControlItem4
        '
        Me.LayoutControlItem4.Control = Me.txtCRMServer
        Me.LayoutControlItem4.CustomizationFormText = "Datenbankserver"
        Me.LayoutControlItem4.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem4.Name = "LayoutControlItem4"
        Me.LayoutControlItem4.Size = New System.Drawing.Size(844, 24)
        Me.LayoutControlItem4.Text = "Datenbankserver"
        Me.LayoutControlItem4.TextSize = New System.Drawing.Size(96, 13)
        '
        'LayoutControlItem5
        '
        Me.LayoutControlItem5.Control = Me.txtCRMUser
        Me.LayoutControlItem5.CustomizationFormText = "Datenbankuser"
        Me.LayoutControlItem5.Location = New System.Drawing.Point(0, 48)
        Me.LayoutControlItem5.Name = "LayoutControlItem5"
        Me.LayoutControlItem5.Size = New System.Drawing.Size(844, 24)
        Me.LayoutControlItem5.Text = "Datenbankuser"
        Me.LayoutControlItem5.TextSize = New System.Drawing.Size(96, 13)
        '
        'LayoutControlItem6
        '
        Me.LayoutControlItem6.Control = Me.txtCRMPasswort
        Me.LayoutControlItem6.CustomizationFormText = "Datenbankpasswort"
        Me.LayoutControlItem6.Location = New System.Drawing.Point(0, 72)
        Me.LayoutControlItem6.Name = "LayoutControlItem6"
        Me.LayoutControlItem6.Size = New System.Drawing.Size(844, 24)
        Me.LayoutControlItem6.Text = "Datenbankpasswort"
        Me.LayoutControlItem6.TextSize = New System.Drawing.Size(96, 13)
        '
        'LayoutControlItem7
        '
        Me.LayoutControlItem7.Control = Me.txtCRMODBC
        Me.LayoutControlItem7.CustomizationFormText = "ODBC-Name"
        Me.LayoutControlItem7.Location = New System.Drawing.Point(0, 24)
        Me.LayoutControlItem7.Name = "LayoutControlItem7"
        Me.LayoutControlItem7.Size = New System.Drawing.Size(844, 24)
        Me.LayoutControlItem7.Text = "Datenbankname"
        Me.LayoutControlItem7.TextSize = New System.Drawing.Size(96, 13)
        '
        'LayoutControlItem8
        '
        Me.LayoutControlItem8.Control = Me.ceCRMVersenden
        Me.LayoutControlItem8.CustomizationFormText = "LayoutControlItem8"
        Me.LayoutControlItem8.Location = New System.Drawing.Point(0, 96)
        Me.LayoutControlItem8.Name = "LayoutControlItem8"
        Me.LayoutControlItem8.Size = New System.Drawing.Size(844, 23)
        Me.LayoutControlItem8.Text = "LayoutControlItem8"
        Me.LayoutControlItem8.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem8.TextToControlDistance = 0
        Me.LayoutControlItem8.TextVisible = False
        '
        'frmEinstellungen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(888, 617)
        Me.Controls.Add(Me.LayoutControl1)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.Name = "frmEinstellungen"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Einstellungen"
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl1.ResumeLayout(False)
        CType(Me.beSicherungspfad.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ceCRMVersenden.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtCRMODBC.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtCRMPasswort.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtCRMUser.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtCRMServer.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.beAusgabepfad.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gcSachbearbeiter, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.icEmNav, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvSachbearbeiter, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.clbLayoutVz, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem8, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BarManager1 As DevExpress.XtraBars.BarManager
    Friend WithEvents Bar2 As DevExpress.XtraBars.Bar
    Friend WithEvents btnClose As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents btnSave As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Bar3 As DevExpress.XtraBars.Bar
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Friend WithEvents LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents clbLayoutVz As DevExpress.XtraEditors.CheckedListBoxControl
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlGroup2 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents gcSachbearbeiter As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvSachbearbeiter As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents LayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents gcolFirma As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gcolAnrede As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gcolNachname As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gcolTelefonnummer As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gcolFaxnummer As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gcolEMail As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents icEmNav As DevExpress.Utils.ImageCollection
    Friend WithEvents LayoutControlGroup3 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents beAusgabepfad As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents LayoutControlGroup4 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LayoutControlItem3 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents BarSubItem1 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents txtCRMPasswort As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtCRMUser As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtCRMServer As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlGroup5 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LayoutControlItem4 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem5 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem6 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents txtCRMODBC As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlItem7 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ceCRMVersenden As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LayoutControlItem8 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents beSicherungspfad As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents LayoutControlItem9 As DevExpress.XtraLayout.LayoutControlItem
End Class
