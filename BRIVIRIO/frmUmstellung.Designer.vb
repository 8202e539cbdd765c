<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUmstellung
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents BarManager1 As DevExpress.XtraBars.BarManager
    Friend WithEvents Bar2 As DevExpress.XtraBars.Bar
    Friend WithEvents Bar3 As DevExpress.XtraBars.Bar
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Friend WithEvents BarSubItem1 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents btnClose As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents SplitContainerControl1 As DevExpress.XtraEditors.SplitContainerControl
    Friend WithEvents LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LayoutControl2 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents LayoutControlGroup2 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents btnFIBAUTestNConnect As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents beFIBUDBServer As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents gbFIBUDBTyp As DevExpress.XtraEditors.RadioGroup
    Friend WithEvents txtFIBUDBPw As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtFIBUDBUser As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtFIBUDBName As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlGroup3 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents gcFIBUUmstellung As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents pbFIBUFehler As DevExpress.XtraEditors.ProgressBarControl
    Friend WithEvents pbFIBUVerarbeitet As DevExpress.XtraEditors.ProgressBarControl
    Friend WithEvents btnFIBUUmstellungStarten As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnPfadBICMDB As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents cbFirma As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents lciFIBUDBTyp As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents lciFIBUDBName As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents lciFIBUDBUser As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents lciFIBUDBPW As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents lciFIBUDBServer As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem6 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents lcgFibauVerarbeiten As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem3 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem4 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents lciFirma As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents gcWWSUmstellung As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView2 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents gbWWSDBTyp As DevExpress.XtraEditors.RadioGroup
    Friend WithEvents pbWWSFehler As DevExpress.XtraEditors.ProgressBarControl
    Friend WithEvents beWWSDBServer As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents pbWWSVerarbeitet As DevExpress.XtraEditors.ProgressBarControl
    Friend WithEvents txtWWSDBName As DevExpress.XtraEditors.TextEdit
    Friend WithEvents btnWWSUmstellungStarten As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents txtWWSDBUser As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtWWSDBPW As DevExpress.XtraEditors.TextEdit
    Friend WithEvents btnWWSTestNConnect As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LayoutControlGroup4 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents lciWWSDBName As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents lciWWSDBServer As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents lciWWSDBTyp As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents lciWWSDBUser As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents lciWWSDBPw As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem11 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents lcgWWSVerarbeiten As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LayoutControlItem15 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem13 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem14 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem16 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents lcgFIBUDBEinstellungen As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents lcgWWSDBEinstellungen As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents Ps As DevExpress.XtraPrinting.PrintingSystem
    Friend WithEvents lkProtokoll As DevExpress.XtraPrinting.Link
    Friend WithEvents btnPrintProtokoll As DevExpress.XtraBars.BarButtonItem
End Class
