' Holds the WithEvents field declarations for frmCWMain's user interface: ribbon bars, tabs and
' buttons, docking panes, labels, a tree with columns, and menu items. The form's other
' partial-class code can reach them because they are members of the same class. Declaring them
' WithEvents lets methods with Handles clauses bind to their events, and rebinds those handlers
' whenever a field is reassigned. Option Strict Off allows late binding and implicit narrowing
' conversions in this file.
Option Strict Off
Option Explicit On

Imports swCADFunc
Imports DevComponents.DotNetBar
Imports cwDPIHelper
Imports System.Security.Principal
Imports cwLanguage.clsLanguage
Imports cw3DXWebClient.Service
Imports System.Data.SqlClient
Imports cwIDF4UDT
Imports cwPreviewCtl
Imports cw3DXWebClient.My
Imports DevComponents.AdvTree
Partial Public Class frmCWMain
    Inherits DevComponents.DotNetBar.Office2007RibbonForm

#Region "  Local Variables  "
    ''' <summary>
    ''' In DotNetBar a docking pane is built from three objects: a DockContainerItem shows a
    ''' PanelDockContainer's controls inside a Bar. barCompare, panelCompare and
    ''' DockContainerCompare follow that pattern, so changing one of them usually means updating the
    ''' other two.
    ''' </summary>
    Private WithEvents btnCompare As CMButton
    Private WithEvents btnLibrary As CMButton
    Private WithEvents barCompare As DevComponents.DotNetBar.Bar
    Private WithEvents panelCompare As DevComponents.DotNetBar.PanelDockContainer
    Private WithEvents DockContainerCompare As DevComponents.DotNetBar.DockContainerItem

    ''' <summary>
    ''' The Properties, Filters and Progress groups below use the same three-part docking pattern,
    ''' with PinBar in place of Bar.
    ''' </summary>
    Private WithEvents barProperties As PinBar
    Private WithEvents PropertiesDockContainer As DevComponents.DotNetBar.PanelDockContainer
    Private WithEvents DockContainerItemProperties As DevComponents.DotNetBar.DockContainerItem

    Private WithEvents barFilters As PinBar
    Private WithEvents FiltersDockContainer As DevComponents.DotNetBar.PanelDockContainer
    Private WithEvents DockContainerItemFilters As DevComponents.DotNetBar.DockContainerItem
    Private WithEvents lblFeedback As DevComponents.DotNetBar.LabelItem
    Private WithEvents ItemContainer19 As DevComponents.DotNetBar.ItemContainer

    Private WithEvents btnShowOrigins As CMButton
    Private WithEvents btnShowRefDes As CMButton
    Private WithEvents btnRedraw As CMButton

    ''' <summary>
    ''' ProgressBar, lblCount and lblStatus are declared next to the progress pane's docking
    ''' objects.
    ''' </summary>
    Private WithEvents barProgress As PinBar
    Private WithEvents ProgressDockContainer As DevComponents.DotNetBar.PanelDockContainer
    Private WithEvents DockContainerItemProgress As DevComponents.DotNetBar.DockContainerItem
    Private WithEvents ProgressBar As cwLibrary.Office2000ProgressBar
    Private WithEvents lblCount As DevComponents.DotNetBar.LabelItem
    Private WithEvents lblStatus As DevComponents.DotNetBar.LabelItem

    Private WithEvents btnProperties As CMButton
    ''' <summary>
    ''' ctlRevision is Friend rather than Private, so other code in the same assembly can reach it
    ''' directly.
    ''' </summary>
    Friend WithEvents ctlRevision As cwPropertiesCtl.ctlRevision
    Private WithEvents rbProperties As CMRibbonBar
    Private WithEvents RibbonPanel3 As CMRibbonPanel
    Private WithEvents rbTabChanges As CMTab
    Private WithEvents RibbonPanel4 As CMRibbonPanel
    Private WithEvents rbTab3DEXP As CMTab
    Private WithEvents rbChanges As CMRibbonBar
    Private WithEvents ItemContainer14 As DevComponents.DotNetBar.ItemContainer
    Private WithEvents btnSync As CMButton
    Private WithEvents rbMessages As CMRibbonBar
    Private WithEvents ItemContainer15 As DevComponents.DotNetBar.ItemContainer
    Private WithEvents rbPlatformCollab As CMRibbonBar
    Private WithEvents btnPush As CMButton
    Private WithEvents btnPull As CMButton
    Private WithEvents btnRefreshConnection As CMButton
    Private WithEvents btnRevertMCADChanges As CMButton
    Private WithEvents ItemContainer24 As DevComponents.DotNetBar.ItemContainer
    Private WithEvents ItemContainer25 As DevComponents.DotNetBar.ItemContainer
    Private WithEvents ItemContainer26 As DevComponents.DotNetBar.ItemContainer
    Private WithEvents ItemContainer27 As DevComponents.DotNetBar.ItemContainer
    Private WithEvents ItemContainer28 As DevComponents.DotNetBar.ItemContainer
    Private WithEvents btnInbox As CMButton
    Private WithEvents btnSentItems As CMButton
    ''' <summary>
    ''' An AdvTree shows ColumnHeader objects only after they are added to its Columns collection.
    ''' Declaring colMessages, colNotes and colEDMDFilenames here does not attach them to
    ''' tvProgress.
    ''' </summary>
    Private WithEvents tvProgress As DevComponents.AdvTree.AdvTree
    Private WithEvents colMessages As DevComponents.AdvTree.ColumnHeader
    Private WithEvents colNotes As DevComponents.AdvTree.ColumnHeader
    Private WithEvents colEDMDFilenames As DevComponents.AdvTree.ColumnHeader
    Friend WithEvents NodeConnector1 As DevComponents.AdvTree.NodeConnector
    Friend WithEvents ElementStyle1 As DevComponents.DotNetBar.ElementStyle
    ''' <summary>
    ''' These ToolStripMenuItem fields are Friend and WithEvents, so their Click events can be
    ''' handled through Handles clauses and reached from elsewhere in the assembly.
    ''' </summary>
    Friend WithEvents mnuShowAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuShowCurrent As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRemoveFromList As System.Windows.Forms.ToolStripMenuItem
#End Region

End Class
