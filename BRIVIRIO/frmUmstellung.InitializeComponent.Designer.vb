Partial Class frmUmstellung
    Inherits DevExpress.XtraEditors.XtraForm

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUmstellung))
        Me.BarManager1 = New DevExpress.XtraBars.BarManager(Me.components)
        Me.Bar2 = New DevExpress.XtraBars.Bar
        Me.BarSubItem1 = New DevExpress.XtraBars.BarSubItem
        Me.btnPrintProtokoll = New DevExpress.XtraBars.BarButtonItem
        Me.btnClose = New DevExpress.XtraBars.BarButtonItem
        Me.Bar3 = New DevExpress.XtraBars.Bar
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl
        Me.SplitContainerControl1 = New DevExpress.XtraEditors.SplitContainerControl
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl
        Me.cbFirma = New DevExpress.XtraEditors.ComboBoxEdit
        Me.gcFIBUUmstellung = New DevExpress.XtraGrid.GridControl
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView
        Me.pbFIBUFehler = New DevExpress.XtraEditors.ProgressBarControl
        Me.pbFIBUVerarbeitet = New DevExpress.XtraEditors.ProgressBarControl
        Me.btnFIBUUmstellungStarten = New DevExpress.XtraEditors.SimpleButton
        Me.btnFIBAUTestNConnect = New DevExpress.XtraEditors.SimpleButton
        Me.beFIBUDBServer = New DevExpress.XtraEditors.ButtonEdit
        Me.gbFIBUDBTyp = New DevExpress.XtraEditors.RadioGroup
        Me.txtFIBUDBPw = New DevExpress.XtraEditors.TextEdit
        Me.txtFIBUDBUser = New DevExpress.XtraEditors.TextEdit
        Me.txtFIBUDBName = New DevExpress.XtraEditors.TextEdit
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup
        Me.LayoutControlGroup3 = New DevExpress.XtraLayout.LayoutControlGroup
        Me.lcgFibauVerarbeiten = New DevExpress.XtraLayout.LayoutControlGroup
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem
        Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem
        Me.LayoutControlItem3 = New DevExpress.XtraLayout.LayoutControlItem
        Me.LayoutControlItem4 = New DevExpress.XtraLayout.LayoutControlItem
        Me.lcgFIBUDBEinstellungen = New DevExpress.XtraLayout.LayoutControlGroup
        Me.lciFIBUDBTyp = New DevExpress.XtraLayout.LayoutControlItem
        Me.lciFIBUDBServer = New DevExpress.XtraLayout.LayoutControlItem
        Me.lciFIBUDBName = New DevExpress.XtraLayout.LayoutControlItem
        Me.lciFIBUDBUser = New DevExpress.XtraLayout.LayoutControlItem
        Me.lciFIBUDBPW = New DevExpress.XtraLayout.LayoutControlItem
        Me.LayoutControlItem6 = New DevExpress.XtraLayout.LayoutControlItem
        Me.lciFirma = New DevExpress.XtraLayout.LayoutControlItem
        Me.LayoutControl2 = New DevExpress.XtraLayout.LayoutControl
        Me.gcWWSUmstellung = New DevExpress.XtraGrid.GridControl
        Me.GridView2 = New DevExpress.XtraGrid.Views.Grid.GridView
        Me.gbWWSDBTyp = New DevExpress.XtraEditors.RadioGroup
        Me.pbWWSFehler = New DevExpress.XtraEditors.ProgressBarControl
        Me.beWWSDBServer = New DevExpress.XtraEditors.ButtonEdit
        Me.pbWWSVerarbeitet = New DevExpress.XtraEditors.ProgressBarControl
        Me.txtWWSDBName = New DevExpress.XtraEditors.TextEdit
        Me.btnWWSUmstellungStarten = New DevExpress.XtraEditors.SimpleButton
        Me.txtWWSDBUser = New DevExpress.XtraEditors.TextEdit
        Me.txtWWSDBPW = New DevExpress.XtraEditors.TextEdit
        Me.btnWWSTestNConnect = New DevExpress.XtraEditors.SimpleButton
        Me.LayoutControlGroup2 = New DevExpress.XtraLayout.LayoutControlGroup
        Me.LayoutControlGroup4 = New DevExpress.XtraLayout.LayoutControlGroup
        Me.lcgWWSVerarbeiten = New DevExpress.XtraLayout.LayoutControlGroup
        Me.LayoutControlItem15 = New DevExpress.XtraLayout.LayoutControlItem
        Me.LayoutControlItem13 = New DevExpress.XtraLayout.LayoutControlItem
        Me.LayoutControlItem14 = New DevExpress.XtraLayout.LayoutControlItem
        Me.LayoutControlItem16 = New DevExpress.XtraLayout.LayoutControlItem
        Me.lcgWWSDBEinstellungen = New DevExpress.XtraLayout.LayoutControlGroup
        Me.lciWWSDBTyp = New DevExpress.XtraLayout.LayoutControlItem
        Me.lciWWSDBServer = New DevExpress.XtraLayout.LayoutControlItem
        Me.lciWWSDBName = New DevExpress.XtraLayout.LayoutControlItem
        Me.lciWWSDBUser = New DevExpress.XtraLayout.LayoutControlItem
        Me.lciWWSDBPw = New DevExpress.XtraLayout.LayoutControlItem
        Me.LayoutControlItem11 = New DevExpress.XtraLayout.LayoutControlItem
        Me.btnPfadBICMDB = New DevExpress.XtraEditors.ButtonEdit
        Me.Ps = New DevExpress.XtraPrinting.PrintingSystem(Me.components)
        Me.lkProtokoll = New DevExpress.XtraPrinting.Link(Me.components)
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainerControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainerControl1.SuspendLayout()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl1.SuspendLayout()
        CType(Me.cbFirma.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gcFIBUUmstellung, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbFIBUFehler.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbFIBUVerarbeitet.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.beFIBUDBServer.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gbFIBUDBTyp.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtFIBUDBPw.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtFIBUDBUser.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtFIBUDBName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lcgFibauVerarbeiten, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lcgFIBUDBEinstellungen, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lciFIBUDBTyp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lciFIBUDBServer, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lciFIBUDBName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lciFIBUDBUser, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lciFIBUDBPW, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lciFirma, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl2.SuspendLayout()
        CType(Me.gcWWSUmstellung, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gbWWSDBTyp.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbWWSFehler.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.beWWSDBServer.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbWWSVerarbeitet.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtWWSDBName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtWWSDBUser.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtWWSDBPW.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lcgWWSVerarbeiten, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem15, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem13, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem14, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem16, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lcgWWSDBEinstellungen, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lciWWSDBTyp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lciWWSDBServer, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lciWWSDBName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lciWWSDBUser, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lciWWSDBPw, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem11, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnPfadBICMDB.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Ps, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lkProtokoll.ImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.BarManager1.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.BarSubItem1, Me.btnClose, Me.btnPrintProtokoll})
        Me.BarManager1.MainMenu = Me.Bar2
        Me.BarManager1.MaxItemId = 3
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
        Me.BarSubItem1.Caption = "Umstellung"
        Me.BarSubItem1.Id = 0
        Me.BarSubItem1.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.btnPrintProtokoll), New DevExpress.XtraBars.LinkPersistInfo(Me.btnClose, True)})
        Me.BarSubItem1.Name = "BarSubItem1"
        '
        'btnPrintProtokoll
        '
        Me.btnPrintProtokoll.Caption = "Drucke Protokoll"
        Me.btnPrintProtokoll.Glyph = CType(resources.GetObject("btnPrintProtokoll.Glyph"), System.Drawing.Image)
        Me.btnPrintProtokoll.Id = 2
        Me.btnPrintProtokoll.Name = "btnPrintProtokoll"
        '
        'btnClose
        '
        Me.btnClose.Caption = "Schließen"
        Me.btnClose.Glyph = CType(resources.GetObject("btnClose.Glyph"), System.Drawing.Image)
        Me.btnClose.Id = 1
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
        Me.barDockControlTop.Size = New System.Drawing.Size(1105, 22)
        '
        'barDockControlBottom
        '
        Me.barDockControlBottom.CausesValidation = False
        Me.barDockControlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.barDockControlBottom.Location = New System.Drawing.Point(0, 583)
        Me.barDockControlBottom.Size = New System.Drawing.Size(1105, 23)
        '
        'barDockControlLeft
        '
        Me.barDockControlLeft.CausesValidation = False
        Me.barDockControlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.barDockControlLeft.Location = New System.Drawing.Point(0, 22)
        Me.barDockControlLeft.Size = New System.Drawing.Size(0, 561)
        '
        'barDockControlRight
        '
        Me.barDockControlRight.CausesValidation = False
        Me.barDockControlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.barDockControlRight.Location = New System.Drawing.Point(1105, 22)
        Me.barDockControlRight.Size = New System.Drawing.Size(0, 561)
        '
        'SplitContainerControl1
        '
        Me.SplitContainerControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainerControl1.FixedPanel = DevExpress.XtraEditors.SplitFixedPanel.None
        Me.SplitContainerControl1.Location = New System.Drawing.Point(0, 42)
        Me.SplitContainerControl1.Name = "SplitContainerControl1"
        '
        'SplitContainerControl1.Panel1
        '
        Me.SplitContainerControl1.Panel1.Controls.Add(Me.LayoutControl1)
        Me.SplitContainerControl1.Panel1.Text = "Panel1"
        '
        'SplitContainerControl1.Panel2
        '
        Me.SplitContainerControl1.Panel2.Controls.Add(Me.LayoutControl2)
        Me.SplitContainerControl1.Panel2.Text = "Panel2"
        Me.SplitContainerControl1.Size = New System.Drawing.Size(1105, 541)
        Me.SplitContainerControl1.SplitterPosition = 553
        Me.SplitContainerControl1.TabIndex = 4
        Me.SplitContainerControl1.Text = "SplitContainerControl1"
        '
        'LayoutControl1
        '
        Me.LayoutControl1.Controls.Add(Me.cbFirma)
        Me.LayoutControl1.Controls.Add(Me.gcFIBUUmstellung)
        Me.LayoutControl1.Controls.Add(Me.pbFIBUFehler)
        Me.LayoutControl1.Controls.Add(Me.pbFIBUVerarbeitet)
        Me.LayoutControl1.Controls.Add(Me.btnFIBUUmstellungStarten)
        Me.LayoutControl1.Controls.Add(Me.btnFIBAUTestNConnect)
        Me.LayoutControl1.Controls.Add(Me.beFIBUDBServer)
        Me.LayoutControl1.Controls.Add(Me.gbFIBUDBTyp)
        Me.LayoutControl1.Controls.Add(Me.txtFIBUDBPw)
        Me.LayoutControl1.Controls.Add(Me.txtFIBUDBUser)
        Me.LayoutControl1.Controls.Add(Me.txtFIBUDBName)
        Me.LayoutControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.Root = Me.LayoutControlGroup1
        Me.LayoutControl1.Size = New System.Drawing.Size(553, 541)
        Me.LayoutControl1.TabIndex = 0
        Me.LayoutControl1.Text = "LayoutControl1"
        '
        'cbFirma
        '
        Me.cbFirma.Enabled = False
        Me.cbFirma.Location = New System.Drawing.Point(135, 225)
        Me.cbFirma.MenuManager = Me.BarManager1
        Me.cbFirma.Name = "cbFirma"
        Me.cbFirma.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbFirma.Size = New System.Drawing.Size(382, 20)
        Me.cbFirma.StyleController = Me.LayoutControl1
        Me.cbFirma.TabIndex = 15
        '
        'gcFIBUUmstellung
        '
        Me.gcFIBUUmstellung.Location = New System.Drawing.Point(36, 362)
        Me.gcFIBUUmstellung.MainView = Me.GridView1
        Me.gcFIBUUmstellung.MenuManager = Me.BarManager1
        Me.gcFIBUUmstellung.Name = "gcFIBUUmstellung"
        Me.gcFIBUUmstellung.Size = New System.Drawing.Size(481, 143)
        Me.gcFIBUUmstellung.TabIndex = 14
        Me.gcFIBUUmstellung.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.GridControl = Me.gcFIBUUmstellung
        Me.GridView1.Name = "GridView1"
        '
        'pbFIBUFehler
        '
        Me.pbFIBUFehler.Location = New System.Drawing.Point(135, 340)
        Me.pbFIBUFehler.MenuManager = Me.BarManager1
        Me.pbFIBUFehler.Name = "pbFIBUFehler"
        Me.pbFIBUFehler.Properties.ShowTitle = True
        Me.pbFIBUFehler.Size = New System.Drawing.Size(382, 18)
        Me.pbFIBUFehler.StyleController = Me.LayoutControl1
        Me.pbFIBUFehler.TabIndex = 13
        '
        'pbFIBUVerarbeitet
        '
        Me.pbFIBUVerarbeitet.Location = New System.Drawing.Point(135, 318)
        Me.pbFIBUVerarbeitet.MenuManager = Me.BarManager1
        Me.pbFIBUVerarbeitet.Name = "pbFIBUVerarbeitet"
        Me.pbFIBUVerarbeitet.Properties.Maximum = 1
        Me.pbFIBUVerarbeitet.Properties.ShowTitle = True
        Me.pbFIBUVerarbeitet.Size = New System.Drawing.Size(382, 18)
        Me.pbFIBUVerarbeitet.StyleController = Me.LayoutControl1
        Me.pbFIBUVerarbeitet.TabIndex = 12
        '
        'btnFIBUUmstellungStarten
        '
        Me.btnFIBUUmstellungStarten.Location = New System.Drawing.Point(36, 292)
        Me.btnFIBUUmstellungStarten.Name = "btnFIBUUmstellungStarten"
        Me.btnFIBUUmstellungStarten.Size = New System.Drawing.Size(481, 22)
        Me.btnFIBUUmstellungStarten.StyleController = Me.LayoutControl1
        Me.btnFIBUUmstellungStarten.TabIndex = 11
        Me.btnFIBUUmstellungStarten.Text = "Umstellung Starten"
        '
        'btnFIBAUTestNConnect
        '
        Me.btnFIBAUTestNConnect.Location = New System.Drawing.Point(36, 199)
        Me.btnFIBAUTestNConnect.Name = "btnFIBAUTestNConnect"
        Me.btnFIBAUTestNConnect.Size = New System.Drawing.Size(481, 22)
        Me.btnFIBAUTestNConnect.StyleController = Me.LayoutControl1
        Me.btnFIBAUTestNConnect.TabIndex = 10
        Me.btnFIBAUTestNConnect.Text = "Verbindung testen und speichern"
        '
        'beFIBUDBServer
        '
        Me.beFIBUDBServer.Location = New System.Drawing.Point(135, 103)
        Me.beFIBUDBServer.MenuManager = Me.BarManager1
        Me.beFIBUDBServer.Name = "beFIBUDBServer"
        Me.beFIBUDBServer.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton})
        Me.beFIBUDBServer.Size = New System.Drawing.Size(382, 20)
        Me.beFIBUDBServer.StyleController = Me.LayoutControl1
        Me.beFIBUDBServer.TabIndex = 9
        '
        'gbFIBUDBTyp
        '
        Me.gbFIBUDBTyp.EditValue = "ACCESS"
        Me.gbFIBUDBTyp.Location = New System.Drawing.Point(135, 74)
        Me.gbFIBUDBTyp.MenuManager = Me.BarManager1
        Me.gbFIBUDBTyp.Name = "gbFIBUDBTyp"
        Me.gbFIBUDBTyp.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.RadioGroupItem() {New DevExpress.XtraEditors.Controls.RadioGroupItem("ACCESS", "ACCESS"), New DevExpress.XtraEditors.Controls.RadioGroupItem("SQL", "SQL")})
        Me.gbFIBUDBTyp.Size = New System.Drawing.Size(382, 25)
        Me.gbFIBUDBTyp.StyleController = Me.LayoutControl1
        Me.gbFIBUDBTyp.TabIndex = 8
        '
        'txtFIBUDBPw
        '
        Me.txtFIBUDBPw.Location = New System.Drawing.Point(135, 175)
        Me.txtFIBUDBPw.MenuManager = Me.BarManager1
        Me.txtFIBUDBPw.Name = "txtFIBUDBPw"
        Me.txtFIBUDBPw.Properties.PasswordChar = Global.Microsoft.VisualBasic.ChrW(8226)
        Me.txtFIBUDBPw.Size = New System.Drawing.Size(382, 20)
        Me.txtFIBUDBPw.StyleController = Me.LayoutControl1
        Me.txtFIBUDBPw.TabIndex = 7
        '
        'txtFIBUDBUser
        '
        Me.txtFIBUDBUser.Location = New System.Drawing.Point(135, 151)
        Me.txtFIBUDBUser.MenuManager = Me.BarManager1
        Me.txtFIBUDBUser.Name = "txtFIBUDBUser"
        Me.txtFIBUDBUser.Size = New System.Drawing.Size(382, 20)
        Me.txtFIBUDBUser.StyleController = Me.LayoutControl1
        Me.txtFIBUDBUser.TabIndex = 6
        '
        'txtFIBUDBName
        '
        Me.txtFIBUDBName.Location = New System.Drawing.Point(135, 127)
        Me.txtFIBUDBName.MenuManager = Me.BarManager1
        Me.txtFIBUDBName.Name = "txtFIBUDBName"
        Me.txtFIBUDBName.Size = New System.Drawing.Size(382, 20)
        Me.txtFIBUDBName.StyleController = Me.LayoutControl1
        Me.txtFIBUDBName.TabIndex = 5
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.CustomizationFormText = "LayoutControlGroup1"
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlGroup3})
        Me.LayoutControlGroup1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup1.Name = "LayoutControlGroup1"
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(553, 541)
        Me.LayoutControlGroup1.Text = "LayoutControlGroup1"
        Me.LayoutControlGroup1.TextVisible = False
        '
        'LayoutControlGroup3
        '
        Me.LayoutControlGroup3.CustomizationFormText = "FIBAU"
        Me.LayoutControlGroup3.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.lcgFibauVerarbeiten, Me.lcgFIBUDBEinstellungen})
        Me.LayoutControlGroup3.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup3.Name = "LayoutControlGroup3"
        Me.LayoutControlGroup3.Size = New System.Drawing.Size(533, 521)
        Me.LayoutControlGroup3.Text = "FIBAU"
        '
        'lcgFibauVerarbeiten
        '
        Me.lcgFibauVerarbeiten.CustomizationFormText = "Verarbeiten"
        Me.lcgFibauVerarbeiten.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem1, Me.LayoutControlItem2, Me.LayoutControlItem3, Me.LayoutControlItem4})
        Me.lcgFibauVerarbeiten.Location = New System.Drawing.Point(0, 218)
        Me.lcgFibauVerarbeiten.Name = "lcgFibauVerarbeiten"
        Me.lcgFibauVerarbeiten.Size = New System.Drawing.Size(509, 260)
        Me.lcgFibauVerarbeiten.Text = "Verarbeiten"
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.Control = Me.btnFIBUUmstellungStarten
        Me.LayoutControlItem1.CustomizationFormText = "LayoutControlItem1"
        Me.LayoutControlItem1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem1.MaxSize = New System.Drawing.Size(0, 26)
        Me.LayoutControlItem1.MinSize = New System.Drawing.Size(106, 26)
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.Size = New System.Drawing.Size(485, 26)
        Me.LayoutControlItem1.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.LayoutControlItem1.Text = "LayoutControlItem1"
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem1.TextToControlDistance = 0
        Me.LayoutControlItem1.TextVisible = False
        '
        'LayoutControlItem2
        '
        Me.LayoutControlItem2.Control = Me.pbFIBUVerarbeitet
        Me.LayoutControlItem2.CustomizationFormText = "Verarbeite"
        Me.LayoutControlItem2.Location = New System.Drawing.Point(0, 26)
        Me.LayoutControlItem2.MaxSize = New System.Drawing.Size(0, 22)
        Me.LayoutControlItem2.MinSize = New System.Drawing.Size(153, 22)
        Me.LayoutControlItem2.Name = "LayoutControlItem2"
        Me.LayoutControlItem2.Size = New System.Drawing.Size(485, 22)
        Me.LayoutControlItem2.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.LayoutControlItem2.Text = "Verarbeite"
        Me.LayoutControlItem2.TextSize = New System.Drawing.Size(96, 13)
        '
        'LayoutControlItem3
        '
        Me.LayoutControlItem3.Control = Me.pbFIBUFehler
        Me.LayoutControlItem3.CustomizationFormText = "Fehler"
        Me.LayoutControlItem3.Location = New System.Drawing.Point(0, 48)
        Me.LayoutControlItem3.MaxSize = New System.Drawing.Size(0, 22)
        Me.LayoutControlItem3.MinSize = New System.Drawing.Size(153, 22)
        Me.LayoutControlItem3.Name = "LayoutControlItem3"
        Me.LayoutControlItem3.Size = New System.Drawing.Size(485, 22)
        Me.LayoutControlItem3.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.LayoutControlItem3.Text = "Fehler"
        Me.LayoutControlItem3.TextSize = New System.Drawing.Size(96, 13)
        '
        'LayoutControlItem4
        '
        Me.LayoutControlItem4.Control = Me.gcFIBUUmstellung
        Me.LayoutControlItem4.CustomizationFormText = "LayoutControlItem4"
        Me.LayoutControlItem4.Location = New System.Drawing.Point(0, 70)
        Me.LayoutControlItem4.Name = "LayoutControlItem4"
        Me.LayoutControlItem4.Size = New System.Drawing.Size(485, 147)
        Me.LayoutControlItem4.Text = "LayoutControlItem4"
        Me.LayoutControlItem4.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem4.TextToControlDistance = 0
        Me.LayoutControlItem4.TextVisible = False
        '
        'lcgFIBUDBEinstellungen
        '
        Me.lcgFIBUDBEinstellungen.CustomizationFormText = "Einstellungen"
        Me.lcgFIBUDBEinstellungen.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.lciFIBUDBTyp, Me.lciFIBUDBServer, Me.lciFIBUDBName, Me.lciFIBUDBUser, Me.lciFIBUDBPW, Me.LayoutControlItem6, Me.lciFirma})
        Me.lcgFIBUDBEinstellungen.Location = New System.Drawing.Point(0, 0)
        Me.lcgFIBUDBEinstellungen.Name = "lcgFIBUDBEinstellungen"
        Me.lcgFIBUDBEinstellungen.Size = New System.Drawing.Size(509, 218)
        Me.lcgFIBUDBEinstellungen.Text = "Einstellungen"
        '
        'lciFIBUDBTyp
        '
        Me.lciFIBUDBTyp.Control = Me.gbFIBUDBTyp
        Me.lciFIBUDBTyp.CustomizationFormText = "Datenbanktyp"
        Me.lciFIBUDBTyp.Location = New System.Drawing.Point(0, 0)
        Me.lciFIBUDBTyp.MaxSize = New System.Drawing.Size(0, 29)
        Me.lciFIBUDBTyp.MinSize = New System.Drawing.Size(153, 29)
        Me.lciFIBUDBTyp.Name = "lciFIBUDBTyp"
        Me.lciFIBUDBTyp.Size = New System.Drawing.Size(485, 29)
        Me.lciFIBUDBTyp.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.lciFIBUDBTyp.Text = "Datenbanktyp"
        Me.lciFIBUDBTyp.TextSize = New System.Drawing.Size(96, 13)
        '
        'lciFIBUDBServer
        '
        Me.lciFIBUDBServer.Control = Me.beFIBUDBServer
        Me.lciFIBUDBServer.CustomizationFormText = "Datenbankserver"
        Me.lciFIBUDBServer.Location = New System.Drawing.Point(0, 29)
        Me.lciFIBUDBServer.MaxSize = New System.Drawing.Size(0, 24)
        Me.lciFIBUDBServer.MinSize = New System.Drawing.Size(153, 24)
        Me.lciFIBUDBServer.Name = "lciFIBUDBServer"
        Me.lciFIBUDBServer.Size = New System.Drawing.Size(485, 24)
        Me.lciFIBUDBServer.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.lciFIBUDBServer.Text = "Datenbankserver"
        Me.lciFIBUDBServer.TextSize = New System.Drawing.Size(96, 13)
        '
        'lciFIBUDBName
        '
        Me.lciFIBUDBName.Control = Me.txtFIBUDBName
        Me.lciFIBUDBName.CustomizationFormText = "Datenbankname"
        Me.lciFIBUDBName.Location = New System.Drawing.Point(0, 53)
        Me.lciFIBUDBName.MaxSize = New System.Drawing.Size(0, 24)
        Me.lciFIBUDBName.MinSize = New System.Drawing.Size(153, 24)
        Me.lciFIBUDBName.Name = "lciFIBUDBName"
        Me.lciFIBUDBName.Size = New System.Drawing.Size(485, 24)
        Me.lciFIBUDBName.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.lciFIBUDBName.Text = "Datenbankname"
        Me.lciFIBUDBName.TextSize = New System.Drawing.Size(96, 13)
        '
        'lciFIBUDBUser
        '
        Me.lciFIBUDBUser.Control = Me.txtFIBUDBUser
        Me.lciFIBUDBUser.CustomizationFormText = "Datenbankuser"
        Me.lciFIBUDBUser.Location = New System.Drawing.Point(0, 77)
        Me.lciFIBUDBUser.MaxSize = New System.Drawing.Size(0, 24)
        Me.lciFIBUDBUser.MinSize = New System.Drawing.Size(153, 24)
        Me.lciFIBUDBUser.Name = "lciFIBUDBUser"
        Me.lciFIBUDBUser.Size = New System.Drawing.Size(485, 24)
        Me.lciFIBUDBUser.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.lciFIBUDBUser.Text = "Datenbankuser"
        Me.lciFIBUDBUser.TextSize = New System.Drawing.Size(96, 13)
        '
        'lciFIBUDBPW
        '
        Me.lciFIBUDBPW.Control = Me.txtFIBUDBPw
        Me.lciFIBUDBPW.CustomizationFormText = "Datenbankpasswort"
        Me.lciFIBUDBPW.Location = New System.Drawing.Point(0, 101)
        Me.lciFIBUDBPW.MaxSize = New System.Drawing.Size(0, 24)
        Me.lciFIBUDBPW.MinSize = New System.Drawing.Size(153, 24)
        Me.lciFIBUDBPW.Name = "lciFIBUDBPW"
        Me.lciFIBUDBPW.Size = New System.Drawing.Size(485, 24)
        Me.lciFIBUDBPW.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.lciFIBUDBPW.Text = "Datenbankpasswort"
        Me.lciFIBUDBPW.TextSize = New System.Drawing.Size(96, 13)
        '
        'LayoutControlItem6
        '
        Me.LayoutControlItem6.Control = Me.btnFIBAUTestNConnect
        Me.LayoutControlItem6.CustomizationFormText = "LayoutControlItem6"
        Me.LayoutControlItem6.Location = New System.Drawing.Point(0, 125)
        Me.LayoutControlItem6.MaxSize = New System.Drawing.Size(0, 26)
        Me.LayoutControlItem6.MinSize = New System.Drawing.Size(173, 26)
        Me.LayoutControlItem6.Name = "LayoutControlItem6"
        Me.LayoutControlItem6.Size = New System.Drawing.Size(485, 26)
        Me.LayoutControlItem6.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.LayoutControlItem6.Text = "LayoutControlItem6"
        Me.LayoutControlItem6.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem6.TextToControlDistance = 0
        Me.LayoutControlItem6.TextVisible = False
        '
        'lciFirma
        '
        Me.lciFirma.Control = Me.cbFirma
        Me.lciFirma.CustomizationFormText = "Firma"
        Me.lciFirma.Location = New System.Drawing.Point(0, 151)
        Me.lciFirma.MaxSize = New System.Drawing.Size(0, 24)
        Me.lciFirma.MinSize = New System.Drawing.Size(153, 24)
        Me.lciFirma.Name = "lciFirma"
        Me.lciFirma.Size = New System.Drawing.Size(485, 24)
        Me.lciFirma.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.lciFirma.Text = "Firma"
        Me.lciFirma.TextSize = New System.Drawing.Size(96, 13)
        '
        'LayoutControl2
        '
        Me.LayoutControl2.Controls.Add(Me.gcWWSUmstellung)
        Me.LayoutControl2.Controls.Add(Me.gbWWSDBTyp)
        Me.LayoutControl2.Controls.Add(Me.pbWWSFehler)
        Me.LayoutControl2.Controls.Add(Me.beWWSDBServer)
        Me.LayoutControl2.Controls.Add(Me.pbWWSVerarbeitet)
        Me.LayoutControl2.Controls.Add(Me.txtWWSDBName)
        Me.LayoutControl2.Controls.Add(Me.btnWWSUmstellungStarten)
        Me.LayoutControl2.Controls.Add(Me.txtWWSDBUser)
        Me.LayoutControl2.Controls.Add(Me.txtWWSDBPW)
        Me.LayoutControl2.Controls.Add(Me.btnWWSTestNConnect)
        Me.LayoutControl2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl2.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl2.Name = "LayoutControl2"
        Me.LayoutControl2.Root = Me.LayoutControlGroup2
        Me.LayoutControl2.Size = New System.Drawing.Size(547, 541)
        Me.LayoutControl2.TabIndex = 0
        Me.LayoutControl2.Text = "LayoutControl2"
        '
        'gcWWSUmstellung
        '
        Me.gcWWSUmstellung.Location = New System.Drawing.Point(36, 338)
        Me.gcWWSUmstellung.MainView = Me.GridView2
        Me.gcWWSUmstellung.Name = "gcWWSUmstellung"
        Me.gcWWSUmstellung.Size = New System.Drawing.Size(475, 167)
        Me.gcWWSUmstellung.TabIndex = 14
        Me.gcWWSUmstellung.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView2})
        '
        'GridView2
        '
        Me.GridView2.GridControl = Me.gcWWSUmstellung
        Me.GridView2.Name = "GridView2"
        '
        'gbWWSDBTyp
        '
        Me.gbWWSDBTyp.EditValue = "ACCESS"
        Me.gbWWSDBTyp.Location = New System.Drawing.Point(135, 74)
        Me.gbWWSDBTyp.Name = "gbWWSDBTyp"
        Me.gbWWSDBTyp.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.RadioGroupItem() {New DevExpress.XtraEditors.Controls.RadioGroupItem("ACCESS", "ACCESS"), New DevExpress.XtraEditors.Controls.RadioGroupItem("SQL", "SQL")})
        Me.gbWWSDBTyp.Size = New System.Drawing.Size(376, 25)
        Me.gbWWSDBTyp.StyleController = Me.LayoutControl2
        Me.gbWWSDBTyp.TabIndex = 8
        '
        'pbWWSFehler
        '
        Me.pbWWSFehler.Location = New System.Drawing.Point(135, 316)
        Me.pbWWSFehler.Name = "pbWWSFehler"
        Me.pbWWSFehler.Properties.ShowTitle = True
        Me.pbWWSFehler.Size = New System.Drawing.Size(376, 18)
        Me.pbWWSFehler.StyleController = Me.LayoutControl2
        Me.pbWWSFehler.TabIndex = 13
        '
        'beWWSDBServer
        '
        Me.beWWSDBServer.Location = New System.Drawing.Point(135, 103)
        Me.beWWSDBServer.Name = "beWWSDBServer"
        Me.beWWSDBServer.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton})
        Me.beWWSDBServer.Size = New System.Drawing.Size(376, 20)
        Me.beWWSDBServer.StyleController = Me.LayoutControl2
        Me.beWWSDBServer.TabIndex = 9
        '
        'pbWWSVerarbeitet
        '
        Me.pbWWSVerarbeitet.Location = New System.Drawing.Point(135, 294)
        Me.pbWWSVerarbeitet.Name = "pbWWSVerarbeitet"
        Me.pbWWSVerarbeitet.Properties.Maximum = 1
        Me.pbWWSVerarbeitet.Properties.ShowTitle = True
        Me.pbWWSVerarbeitet.Size = New System.Drawing.Size(376, 18)
        Me.pbWWSVerarbeitet.StyleController = Me.LayoutControl2
        Me.pbWWSVerarbeitet.TabIndex = 12
        '
        'txtWWSDBName
        '
        Me.txtWWSDBName.Location = New System.Drawing.Point(135, 127)
        Me.txtWWSDBName.Name = "txtWWSDBName"
        Me.txtWWSDBName.Size = New System.Drawing.Size(376, 20)
        Me.txtWWSDBName.StyleController = Me.LayoutControl2
        Me.txtWWSDBName.TabIndex = 5
        '
        'btnWWSUmstellungStarten
        '
        Me.btnWWSUmstellungStarten.Location = New System.Drawing.Point(36, 268)
        Me.btnWWSUmstellungStarten.Name = "btnWWSUmstellungStarten"
        Me.btnWWSUmstellungStarten.Size = New System.Drawing.Size(475, 22)
        Me.btnWWSUmstellungStarten.StyleController = Me.LayoutControl2
        Me.btnWWSUmstellungStarten.TabIndex = 11
        Me.btnWWSUmstellungStarten.Text = "Umstellung Starten"
        '
        'txtWWSDBUser
        '
        Me.txtWWSDBUser.Location = New System.Drawing.Point(135, 151)
        Me.txtWWSDBUser.Name = "txtWWSDBUser"
        Me.txtWWSDBUser.Size = New System.Drawing.Size(376, 20)
        Me.txtWWSDBUser.StyleController = Me.LayoutControl2
        Me.txtWWSDBUser.TabIndex = 6
        '
        'txtWWSDBPW
        '
        Me.txtWWSDBPW.Location = New System.Drawing.Point(135, 175)
        Me.txtWWSDBPW.Name = "txtWWSDBPW"
        Me.txtWWSDBPW.Properties.PasswordChar = Global.Microsoft.VisualBasic.ChrW(8226)
        Me.txtWWSDBPW.Size = New System.Drawing.Size(376, 20)
        Me.txtWWSDBPW.StyleController = Me.LayoutControl2
        Me.txtWWSDBPW.TabIndex = 7
        '
        'btnWWSTestNConnect
        '
        Me.btnWWSTestNConnect.Location = New System.Drawing.Point(36, 199)
        Me.btnWWSTestNConnect.Name = "btnWWSTestNConnect"
        Me.btnWWSTestNConnect.Size = New System.Drawing.Size(475, 22)
        Me.btnWWSTestNConnect.StyleController = Me.LayoutControl2
        Me.btnWWSTestNConnect.TabIndex = 10
        Me.btnWWSTestNConnect.Text = "Verbindung testen und speichern"
        '
        'LayoutControlGroup2
        '
        Me.LayoutControlGroup2.CustomizationFormText = "LayoutControlGroup2"
        Me.LayoutControlGroup2.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup2.GroupBordersVisible = False
        Me.LayoutControlGroup2.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlGroup4})
        Me.LayoutControlGroup2.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup2.Name = "LayoutControlGroup2"
        Me.LayoutControlGroup2.Size = New System.Drawing.Size(547, 541)
        Me.LayoutControlGroup2.Text = "LayoutControlGroup2"
        Me.LayoutControlGroup2.TextVisible = False
        '
        'LayoutControlGroup4
        '
        Me.LayoutControlGroup4.CustomizationFormText = "WWSBAU"
        Me.LayoutControlGroup4.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.lcgWWSVerarbeiten, Me.lcgWWSDBEinstellungen})
        Me.LayoutControlGroup4.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup4.Name = "LayoutControlGroup4"
        Me.LayoutControlGroup4.Size = New System.Drawing.Size(527, 521)
        Me.LayoutControlGroup4.Text = "WWSBAU"
        '
        'lcgWWSVerarbeiten
        '
        Me.lcgWWSVerarbeiten.CustomizationFormText = "LayoutControlGroup5"
        Me.lcgWWSVerarbeiten.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem15, Me.LayoutControlItem13, Me.LayoutControlItem14, Me.LayoutControlItem16})
        Me.lcgWWSVerarbeiten.Location = New System.Drawing.Point(0, 194)
        Me.lcgWWSVerarbeiten.Name = "lcgWWSVerarbeiten"
        Me.lcgWWSVerarbeiten.Size = New System.Drawing.Size(503, 284)
        Me.lcgWWSVerarbeiten.Text = "Verarbeiten"
        '
        'LayoutControlItem15
        '
        Me.LayoutControlItem15.Control = Me.pbWWSFehler
        Me.LayoutControlItem15.CustomizationFormText = "LayoutControlItem15"
        Me.LayoutControlItem15.Location = New System.Drawing.Point(0, 48)
        Me.LayoutControlItem15.MaxSize = New System.Drawing.Size(0, 22)
        Me.LayoutControlItem15.MinSize = New System.Drawing.Size(159, 22)
        Me.LayoutControlItem15.Name = "LayoutControlItem15"
        Me.LayoutControlItem15.Size = New System.Drawing.Size(479, 22)
        Me.LayoutControlItem15.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.LayoutControlItem15.Text = "Fehler"
        Me.LayoutControlItem15.TextSize = New System.Drawing.Size(96, 13)
        '
        'LayoutControlItem13
        '
        Me.LayoutControlItem13.Control = Me.btnWWSUmstellungStarten
        Me.LayoutControlItem13.CustomizationFormText = "LayoutControlItem13"
        Me.LayoutControlItem13.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem13.MaxSize = New System.Drawing.Size(0, 26)
        Me.LayoutControlItem13.MinSize = New System.Drawing.Size(106, 26)
        Me.LayoutControlItem13.Name = "LayoutControlItem13"
        Me.LayoutControlItem13.Size = New System.Drawing.Size(479, 26)
        Me.LayoutControlItem13.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.LayoutControlItem13.Text = "LayoutControlItem13"
        Me.LayoutControlItem13.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem13.TextToControlDistance = 0
        Me.LayoutControlItem13.TextVisible = False
        '
        'LayoutControlItem14
        '
        Me.LayoutControlItem14.Control = Me.pbWWSVerarbeitet
        Me.LayoutControlItem14.CustomizationFormText = "LayoutControlItem14"
        Me.LayoutControlItem14.Location = New System.Drawing.Point(0, 26)
        Me.LayoutControlItem14.MaxSize = New System.Drawing.Size(0, 22)
        Me.LayoutControlItem14.MinSize = New System.Drawing.Size(159, 22)
        Me.LayoutControlItem14.Name = "LayoutControlItem14"
        Me.LayoutControlItem14.Size = New System.Drawing.Size(479, 22)
        Me.LayoutControlItem14.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.LayoutControlItem14.Text = "Verarbeite"
        Me.LayoutControlItem14.TextSize = New System.Drawing.Size(96, 13)
        '
        'LayoutControlItem16
        '
        Me.LayoutControlItem16.Control = Me.gcWWSUmstellung
        Me.LayoutControlItem16.CustomizationFormText = "LayoutControlItem16"
        Me.LayoutControlItem16.Location = New System.Drawing.Point(0, 70)
        Me.LayoutControlItem16.Name = "LayoutControlItem16"
        Me.LayoutControlItem16.Size = New System.Drawing.Size(479, 171)
        Me.LayoutControlItem16.Text = "LayoutControlItem16"
        Me.LayoutControlItem16.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem16.TextToControlDistance = 0
        Me.LayoutControlItem16.TextVisible = False
        '
        'lcgWWSDBEinstellungen
        '
        Me.lcgWWSDBEinstellungen.CustomizationFormText = "LayoutControlGroup6"
        Me.lcgWWSDBEinstellungen.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.lciWWSDBTyp, Me.lciWWSDBServer, Me.lciWWSDBName, Me.lciWWSDBUser, Me.lciWWSDBPw, Me.LayoutControlItem11})
        Me.lcgWWSDBEinstellungen.Location = New System.Drawing.Point(0, 0)
        Me.lcgWWSDBEinstellungen.Name = "lcgWWSDBEinstellungen"
        Me.lcgWWSDBEinstellungen.Size = New System.Drawing.Size(503, 194)
        Me.lcgWWSDBEinstellungen.Text = "Einstellungen"
        '
        'lciWWSDBTyp
        '
        Me.lciWWSDBTyp.Control = Me.gbWWSDBTyp
        Me.lciWWSDBTyp.CustomizationFormText = "LayoutControlItem5"
        Me.lciWWSDBTyp.Location = New System.Drawing.Point(0, 0)
        Me.lciWWSDBTyp.MaxSize = New System.Drawing.Size(0, 29)
        Me.lciWWSDBTyp.MinSize = New System.Drawing.Size(159, 29)
        Me.lciWWSDBTyp.Name = "lciWWSDBTyp"
        Me.lciWWSDBTyp.Size = New System.Drawing.Size(479, 29)
        Me.lciWWSDBTyp.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.lciWWSDBTyp.Text = "Datenbanktyp"
        Me.lciWWSDBTyp.TextSize = New System.Drawing.Size(96, 13)
        '
        'lciWWSDBServer
        '
        Me.lciWWSDBServer.Control = Me.beWWSDBServer
        Me.lciWWSDBServer.CustomizationFormText = "LayoutControlItem7"
        Me.lciWWSDBServer.Location = New System.Drawing.Point(0, 29)
        Me.lciWWSDBServer.MaxSize = New System.Drawing.Size(0, 24)
        Me.lciWWSDBServer.MinSize = New System.Drawing.Size(159, 24)
        Me.lciWWSDBServer.Name = "lciWWSDBServer"
        Me.lciWWSDBServer.Size = New System.Drawing.Size(479, 24)
        Me.lciWWSDBServer.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.lciWWSDBServer.Text = "Datenbankserver"
        Me.lciWWSDBServer.TextSize = New System.Drawing.Size(96, 13)
        '
        'lciWWSDBName
        '
        Me.lciWWSDBName.Control = Me.txtWWSDBName
        Me.lciWWSDBName.CustomizationFormText = "LayoutControlItem8"
        Me.lciWWSDBName.Location = New System.Drawing.Point(0, 53)
        Me.lciWWSDBName.MaxSize = New System.Drawing.Size(0, 24)
        Me.lciWWSDBName.MinSize = New System.Drawing.Size(159, 24)
        Me.lciWWSDBName.Name = "lciWWSDBName"
        Me.lciWWSDBName.Size = New System.Drawing.Size(479, 24)
        Me.lciWWSDBName.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.lciWWSDBName.Text = "Datenbankname"
        Me.lciWWSDBName.TextSize = New System.Drawing.Size(96, 13)
        '
        'lciWWSDBUser
        '
        Me.lciWWSDBUser.Control = Me.txtWWSDBUser
        Me.lciWWSDBUser.CustomizationFormText = "LayoutControlItem9"
        Me.lciWWSDBUser.Location = New System.Drawing.Point(0, 77)
        Me.lciWWSDBUser.MaxSize = New System.Drawing.Size(0, 24)
        Me.lciWWSDBUser.MinSize = New System.Drawing.Size(159, 24)
        Me.lciWWSDBUser.Name = "lciWWSDBUser"
        Me.lciWWSDBUser.Size = New System.Drawing.Size(479, 24)
        Me.lciWWSDBUser.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.lciWWSDBUser.Text = "Datenbankuser"
        Me.lciWWSDBUser.TextSize = New System.Drawing.Size(96, 13)
        '
        'lciWWSDBPw
        '
        Me.lciWWSDBPw.Control = Me.txtWWSDBPW
        Me.lciWWSDBPw.CustomizationFormText = "LayoutControlItem10"
        Me.lciWWSDBPw.Location = New System.Drawing.Point(0, 101)
        Me.lciWWSDBPw.MaxSize = New System.Drawing.Size(0, 24)
        Me.lciWWSDBPw.MinSize = New System.Drawing.Size(159, 24)
        Me.lciWWSDBPw.Name = "lciWWSDBPw"
        Me.lciWWSDBPw.Size = New System.Drawing.Size(479, 24)
        Me.lciWWSDBPw.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.lciWWSDBPw.Text = "Datenbankpasswort"
        Me.lciWWSDBPw.TextSize = New System.Drawing.Size(96, 13)
        '
        'LayoutControlItem11
        '
        Me.LayoutControlItem11.Control = Me.btnWWSTestNConnect
        Me.LayoutControlItem11.CustomizationFormText = "LayoutControlItem11"
        Me.LayoutControlItem11.Location = New System.Drawing.Point(0, 125)
        Me.LayoutControlItem11.MaxSize = New System.Drawing.Size(0, 26)
        Me.LayoutControlItem11.MinSize = New System.Drawing.Size(173, 26)
        Me.LayoutControlItem11.Name = "LayoutControlItem11"
        Me.LayoutControlItem11.Size = New System.Drawing.Size(479, 26)
        Me.LayoutControlItem11.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.LayoutControlItem11.Text = "LayoutControlItem11"
        Me.LayoutControlItem11.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem11.TextToControlDistance = 0
        Me.LayoutControlItem11.TextVisible = False
        '
        'btnPfadBICMDB
        '
        Me.btnPfadBICMDB.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnPfadBICMDB.Location = New System.Drawing.Point(0, 22)
        Me.btnPfadBICMDB.MenuManager = Me.BarManager1
        Me.btnPfadBICMDB.Name = "btnPfadBICMDB"
        Me.btnPfadBICMDB.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton})
        Me.btnPfadBICMDB.Size = New System.Drawing.Size(1105, 20)
        Me.btnPfadBICMDB.TabIndex = 9
        '
        'Ps
        '
        Me.Ps.Links.AddRange(New Object() {Me.lkProtokoll})
        '
        'lkProtokoll
        '
        Me.lkProtokoll.ImageCollection.ImageStream = CType(resources.GetObject("lkProtokoll.ImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.lkProtokoll.PageHeaderFooter = New DevExpress.XtraPrinting.PageHeaderFooter(Nothing, New DevExpress.XtraPrinting.PageFooterArea(New String() {"[Druckdatum] [Druckzeitpunkt]", "[Benutzername]", "[Seite # von #]"}, New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte)), DevExpress.XtraPrinting.BrickAlignment.Center))
        Me.lkProtokoll.PaperKind = System.Drawing.Printing.PaperKind.A4
        Me.lkProtokoll.PrintingSystem = Me.Ps
        Me.lkProtokoll.PrintingSystemBase = Me.Ps
        '
        'frmUmstellung
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1105, 606)
        Me.Controls.Add(Me.SplitContainerControl1)
        Me.Controls.Add(Me.btnPfadBICMDB)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.Name = "frmUmstellung"
        Me.Text = "Umstellung"
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SplitContainerControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerControl1.ResumeLayout(False)
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl1.ResumeLayout(False)
        CType(Me.cbFirma.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gcFIBUUmstellung, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbFIBUFehler.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbFIBUVerarbeitet.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.beFIBUDBServer.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gbFIBUDBTyp.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtFIBUDBPw.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtFIBUDBUser.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtFIBUDBName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lcgFibauVerarbeiten, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lcgFIBUDBEinstellungen, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lciFIBUDBTyp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lciFIBUDBServer, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lciFIBUDBName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lciFIBUDBUser, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lciFIBUDBPW, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lciFirma, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl2.ResumeLayout(False)
        CType(Me.gcWWSUmstellung, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gbWWSDBTyp.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbWWSFehler.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.beWWSDBServer.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbWWSVerarbeitet.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtWWSDBName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtWWSDBUser.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtWWSDBPW.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lcgWWSVerarbeiten, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem15, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem13, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem14, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem16, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lcgWWSDBEinstellungen, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lciWWSDBTyp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lciWWSDBServer, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lciWWSDBName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lciWWSDBUser, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lciWWSDBPw, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem11, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnPfadBICMDB.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Ps, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lkProtokoll.ImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
