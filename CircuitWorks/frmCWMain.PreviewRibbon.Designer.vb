Imports DevComponents.DotNetBar
Partial Class frmCWMain
    Inherits DevComponents.DotNetBar.Office2007RibbonForm

    Private WithEvents btnShowKeepouts As CircuitWorks.CMButton
    Private WithEvents btnShowNotes As CircuitWorks.CMButton
    Private WithEvents rbPreview As CircuitWorks.CMRibbonBar
    Private WithEvents btnOpen As CaptionButton
    Private WithEvents btnSave As CaptionButton
    Private WithEvents ItemContainer12 As DevComponents.DotNetBar.ItemContainer
    Private WithEvents btnZoomExtents As CircuitWorks.CMButton
    Private WithEvents btnZoomWindow As CircuitWorks.CMButton
    Private WithEvents btnZoom As CircuitWorks.CMButton
    Private WithEvents ItemContainer13 As DevComponents.DotNetBar.ItemContainer
    Private WithEvents btnPan As CircuitWorks.CMButton
    Private WithEvents btnTopView As CircuitWorks.CMButton
    Private WithEvents btnBottomView As CircuitWorks.CMButton
    Private WithEvents DockContainerItem1 As DevComponents.DotNetBar.DockContainerItem
    Private WithEvents DockContainerItem2 As DevComponents.DotNetBar.DockContainerItem
    Private WithEvents DockContainerItem3 As DevComponents.DotNetBar.DockContainerItem
    Private WithEvents DockContainerItem4 As DevComponents.DotNetBar.DockContainerItem
    Private WithEvents DotNetBarManager1 As DevComponents.DotNetBar.DotNetBarManager
    Private WithEvents DockSite4 As DevComponents.DotNetBar.DockSite
    Private WithEvents DockSite1 As DevComponents.DotNetBar.DockSite
    Private WithEvents DockSite2 As DevComponents.DotNetBar.DockSite
    Private WithEvents DockSite3 As DevComponents.DotNetBar.DockSite
    Private WithEvents DockSite5 As DevComponents.DotNetBar.DockSite
    Private WithEvents DockSite6 As DevComponents.DotNetBar.DockSite
    Private WithEvents DockSite7 As DevComponents.DotNetBar.DockSite
    Private WithEvents DockSite8 As DevComponents.DotNetBar.DockSite
    Private WithEvents ItemContainerPrint As DevComponents.DotNetBar.ItemContainer
    Private WithEvents lblPrintMenu As DevComponents.DotNetBar.LabelItem
    Private WithEvents btnPrintSub As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnPrintPreview As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnShowFiltered As CircuitWorks.CMButton
    Private WithEvents btnPageSetup As DevComponents.DotNetBar.ButtonItem
    Private WithEvents rbFilterSettings As CircuitWorks.CMRibbonBar
    Private WithEvents ItemContainer16 As DevComponents.DotNetBar.ItemContainer
    Private WithEvents btnImportFilters As CircuitWorks.CMButton
    Private WithEvents btnExportFilters As CircuitWorks.CMButton
    Private WithEvents btnHelp As CaptionButton
    Private WithEvents btnMinimize As CaptionButton
    Private WithEvents btnMaximize As CaptionButton
    Private WithEvents btnClose As CaptionButton
    Private WithEvents rbWindows As CircuitWorks.CMRibbonBar
    Private WithEvents ItemContainer17 As DevComponents.DotNetBar.ItemContainer
    Private WithEvents btnHorizontal As CircuitWorks.CMButton
    Private WithEvents btnVertical As CircuitWorks.CMButton
    Private WithEvents btnArrange As CircuitWorks.CMButton
    Private WithEvents rbLibrary As CircuitWorks.CMRibbonBar
    Private WithEvents btnSaveAs As DevComponents.DotNetBar.ButtonItem
    Private WithEvents rbSolidWorks As CircuitWorks.CMRibbonBar
    Private WithEvents ItemContainer18 As DevComponents.DotNetBar.ItemContainer
    Private WithEvents btnToCAD As CircuitWorks.CMButton
    Private WithEvents btnFromCAD As CircuitWorks.CMButton
    Private WithEvents btnToBMPart As CircuitWorks.CMButton
    Private WithEvents rbCompare As CircuitWorks.CMRibbonBar
End Class
