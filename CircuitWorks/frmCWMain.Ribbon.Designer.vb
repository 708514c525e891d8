Partial Class frmCWMain
    Inherits DevComponents.DotNetBar.Office2007RibbonForm

    Friend WithEvents mnuProgress As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuSaveText As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents RibbonMain As DevComponents.DotNetBar.RibbonControl

    Private WithEvents RibbonPanel1 As CMRibbonPanel
    Private WithEvents RibbonPanel2 As CMRibbonPanel
    Private WithEvents rbTabTools As CMTab
    Private WithEvents rbTabPreview As CMTab
    Private WithEvents btnStart As CMFileTab
    Private WithEvents ItemContainer1 As DevComponents.DotNetBar.ItemContainer
    Private WithEvents ItemContainer2 As DevComponents.DotNetBar.ItemContainer
    Private WithEvents ItemContainer3 As DevComponents.DotNetBar.ItemContainer
    Private WithEvents btnOpenMain As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnSaveMain As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnPrint As DevComponents.DotNetBar.ButtonItem
    Private WithEvents ItemContainer4 As DevComponents.DotNetBar.ItemContainer
    Private WithEvents lblRecentDocuments As DevComponents.DotNetBar.LabelItem
    Private WithEvents btnMRU1 As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnMRU2 As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnMRU3 As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnMRU4 As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnOptions As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnExit As DevComponents.DotNetBar.ButtonItem
    Private WithEvents SuperTooltip1 As DevComponents.DotNetBar.SuperTooltip
    Private WithEvents rbFilter As CMRibbonBar
    Private WithEvents ItemContainer6 As DevComponents.DotNetBar.ItemContainer
    Private WithEvents btnComponents As CMButton
    Private WithEvents btnNonPlated As CMButton
    Private WithEvents btnPlated As CMButton
    Private WithEvents ItemContainer7 As DevComponents.DotNetBar.ItemContainer
    Private WithEvents btnTraces As CMButton
    Private WithEvents btnPads As CMButton
    Private WithEvents btnFilledAreas As CMButton
    Private WithEvents ItemContainer8 As DevComponents.DotNetBar.ItemContainer
    Private WithEvents btnOutlines As CMButton
    Private WithEvents btnNotes As CMButton
    Private WithEvents rbShow As CMRibbonBar
    Private WithEvents ItemContainer9 As DevComponents.DotNetBar.ItemContainer
    Private WithEvents btnShowComponents As CMButton
    Private WithEvents btnShowNonPlatedHoles As CMButton
    Private WithEvents btnShowPlatedHoles As CMButton
    Private WithEvents ItemContainer10 As DevComponents.DotNetBar.ItemContainer
    Private WithEvents btnShowTraces As CMButton
    Private WithEvents btnShowPads As CMButton
    Private WithEvents btnShowFilledAreas As CMButton
    Private WithEvents ItemContainer11 As DevComponents.DotNetBar.ItemContainer
End Class
