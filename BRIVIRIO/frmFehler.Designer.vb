<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFehler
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFehler))
        Dim StyleFormatCondition1 As DevExpress.XtraTreeList.StyleFormatConditions.StyleFormatCondition = New DevExpress.XtraTreeList.StyleFormatConditions.StyleFormatCondition()
        Me.colName = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.BarManager1 = New DevExpress.XtraBars.BarManager(Me.components)
        Me.Bar2 = New DevExpress.XtraBars.Bar()
        Me.BarSubItem1 = New DevExpress.XtraBars.BarSubItem()
        Me.btnOpen = New DevExpress.XtraBars.BarButtonItem()
        Me.btnClose = New DevExpress.XtraBars.BarButtonItem()
        Me.Bar3 = New DevExpress.XtraBars.Bar()
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl()
        Me.btnSpeichern = New DevExpress.XtraBars.BarButtonItem()
        Me.tlXML = New DevExpress.XtraTreeList.TreeList()
        Me.colID = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.colPID = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.colInhalt = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.gcError = New DevExpress.XtraGrid.GridControl()
        Me.gvError = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.gcolID = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gcolError = New DevExpress.XtraGrid.Columns.GridColumn()
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tlXML, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gcError, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'colName
        '
        Me.colName.Caption = "Name"
        Me.colName.FieldName = "Name"
        Me.colName.Name = "colName"
        Me.colName.OptionsColumn.AllowEdit = False
        Me.colName.OptionsColumn.AllowMove = False
        Me.colName.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.colName.OptionsColumn.AllowSort = False
        Me.colName.OptionsColumn.ReadOnly = True
        Me.colName.Visible = True
        Me.colName.VisibleIndex = 0
        '
        'BarManager1
        '
        Me.BarManager1.Bars.AddRange(New DevExpress.XtraBars.Bar() {Me.Bar2, Me.Bar3})
        Me.BarManager1.DockControls.Add(Me.barDockControlTop)
        Me.BarManager1.DockControls.Add(Me.barDockControlBottom)
        Me.BarManager1.DockControls.Add(Me.barDockControlLeft)
        Me.BarManager1.DockControls.Add(Me.barDockControlRight)
        Me.BarManager1.Form = Me
        Me.BarManager1.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.BarSubItem1, Me.btnClose, Me.btnSpeichern, Me.btnOpen})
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
        Me.BarSubItem1.Caption = "Fehler"
        Me.BarSubItem1.Id = 0
        Me.BarSubItem1.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.btnOpen, True), New DevExpress.XtraBars.LinkPersistInfo(Me.btnClose)})
        Me.BarSubItem1.Name = "BarSubItem1"
        '
        'btnOpen
        '
        Me.btnOpen.Caption = "Öffnen"
        Me.btnOpen.Glyph = CType(resources.GetObject("btnOpen.Glyph"), System.Drawing.Image)
        Me.btnOpen.Id = 3
        Me.btnOpen.Name = "btnOpen"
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
        Me.barDockControlTop.Size = New System.Drawing.Size(1014, 22)
        '
        'barDockControlBottom
        '
        Me.barDockControlBottom.CausesValidation = False
        Me.barDockControlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.barDockControlBottom.Location = New System.Drawing.Point(0, 715)
        Me.barDockControlBottom.Size = New System.Drawing.Size(1014, 23)
        '
        'barDockControlLeft
        '
        Me.barDockControlLeft.CausesValidation = False
        Me.barDockControlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.barDockControlLeft.Location = New System.Drawing.Point(0, 22)
        Me.barDockControlLeft.Size = New System.Drawing.Size(0, 693)
        '
        'barDockControlRight
        '
        Me.barDockControlRight.CausesValidation = False
        Me.barDockControlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.barDockControlRight.Location = New System.Drawing.Point(1014, 22)
        Me.barDockControlRight.Size = New System.Drawing.Size(0, 693)
        '
        'btnSpeichern
        '
        Me.btnSpeichern.Caption = "Verarbeiten"
        Me.btnSpeichern.Glyph = CType(resources.GetObject("btnSpeichern.Glyph"), System.Drawing.Image)
        Me.btnSpeichern.Id = 2
        Me.btnSpeichern.Name = "btnSpeichern"
        '
        'tlXML
        '
        Me.tlXML.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.colID, Me.colPID, Me.colName, Me.colInhalt})
        Me.tlXML.Dock = System.Windows.Forms.DockStyle.Fill
        StyleFormatCondition1.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        StyleFormatCondition1.Appearance.Options.UseBackColor = True
        StyleFormatCondition1.ApplyToRow = True
        StyleFormatCondition1.Column = Me.colName
        StyleFormatCondition1.Condition = DevExpress.XtraGrid.FormatConditionEnum.Equal
        StyleFormatCondition1.Value1 = "#FEHLER"
        Me.tlXML.FormatConditions.AddRange(New DevExpress.XtraTreeList.StyleFormatConditions.StyleFormatCondition() {StyleFormatCondition1})
        Me.tlXML.Location = New System.Drawing.Point(0, 22)
        Me.tlXML.Margin = New System.Windows.Forms.Padding(5)
        Me.tlXML.Name = "tlXML"
        Me.tlXML.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.tlXML.OptionsView.ShowFocusedFrame = False
        Me.tlXML.Size = New System.Drawing.Size(1014, 464)
        Me.tlXML.TabIndex = 15
        '
        'colID
        '
        Me.colID.Caption = "ID"
        Me.colID.FieldName = "ID"
        Me.colID.Name = "colID"
        '
        'colPID
        '
        Me.colPID.Caption = "PID"
        Me.colPID.FieldName = "PID"
        Me.colPID.Name = "colPID"
        '
        'colInhalt
        '
        Me.colInhalt.Caption = "Inhalt"
        Me.colInhalt.FieldName = "Inhalt"
        Me.colInhalt.Name = "colInhalt"
        Me.colInhalt.OptionsColumn.AllowEdit = False
        Me.colInhalt.OptionsColumn.AllowMove = False
        Me.colInhalt.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.colInhalt.OptionsColumn.AllowSort = False
        Me.colInhalt.OptionsColumn.ReadOnly = True
        Me.colInhalt.Visible = True
        Me.colInhalt.VisibleIndex = 1
        '
        'gcError
        '
        Me.gcError.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.gcError.Location = New System.Drawing.Point(0, 486)
        Me.gcError.MainView = Me.gvError
        Me.gcError.MenuManager = Me.BarManager1
        Me.gcError.Name = "gcError"
        Me.gcError.Size = New System.Drawing.Size(1014, 229)
        Me.gcError.TabIndex = 16
        Me.gcError.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvError})
        '
        'gvError
        '
        Me.gvError.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.gcolID, Me.gcolError})
        Me.gvError.GridControl = Me.gcError
        Me.gvError.GroupCount = 1
        Me.gvError.Name = "gvError"
        Me.gvError.OptionsBehavior.Editable = False
        Me.gvError.OptionsCustomization.AllowFilter = False
        Me.gvError.OptionsCustomization.AllowGroup = False
        Me.gvError.OptionsCustomization.AllowSort = False
        Me.gvError.OptionsView.ShowGroupedColumns = True
        Me.gvError.OptionsView.ShowGroupPanel = False
        Me.gvError.SortInfo.AddRange(New DevExpress.XtraGrid.Columns.GridColumnSortInfo() {New DevExpress.XtraGrid.Columns.GridColumnSortInfo(Me.gcolID, DevExpress.Data.ColumnSortOrder.Ascending)})
        '
        'gcolID
        '
        Me.gcolID.Caption = "Zeile"
        Me.gcolID.FieldName = "ID"
        Me.gcolID.Name = "gcolID"
        Me.gcolID.SortMode = DevExpress.XtraGrid.ColumnSortMode.Value
        Me.gcolID.Visible = True
        Me.gcolID.VisibleIndex = 0
        Me.gcolID.Width = 179
        '
        'gcolError
        '
        Me.gcolError.Caption = "Fehler"
        Me.gcolError.FieldName = "Error"
        Me.gcolError.Name = "gcolError"
        Me.gcolError.Visible = True
        Me.gcolError.VisibleIndex = 1
        Me.gcolError.Width = 1491
        '
        'frmFehler
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1014, 738)
        Me.Controls.Add(Me.tlXML)
        Me.Controls.Add(Me.gcError)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.Name = "frmFehler"
        Me.Text = "Fehler bearbeiten"
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tlXML, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gcError, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BarManager1 As DevExpress.XtraBars.BarManager
    Friend WithEvents Bar2 As DevExpress.XtraBars.Bar
    Friend WithEvents Bar3 As DevExpress.XtraBars.Bar
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Friend WithEvents BarSubItem1 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents btnSpeichern As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents btnClose As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ListBoxControl1 As DevExpress.XtraEditors.ListBoxControl
    Friend WithEvents btnOpen As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents tlXML As DevExpress.XtraTreeList.TreeList
    Friend WithEvents gcError As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvError As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents gcolID As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gcolError As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colID As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents colPID As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents colName As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents colInhalt As DevExpress.XtraTreeList.Columns.TreeListColumn
End Class
