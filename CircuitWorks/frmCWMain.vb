' Declares the ribbon form's controls as fields: one property editor per board object kind, filter
' controls, a status bar, a results list view with three column headers and an image list, a
' compare context menu, and a native SendMessage import. Because the fields are declared
' WithEvents, event handlers in the class can attach with Handles clauses.
Partial Class frmCWMain
    Inherits DevComponents.DotNetBar.Office2007RibbonForm

    Friend WithEvents QatCustomizeItem1 As QatDropDown
    Friend WithEvents ctlTrace As cwPropertiesCtl.ctlTrace
    Friend WithEvents ctlPad As cwPropertiesCtl.ctlPad
    Friend WithEvents ctlFilledArea As cwPropertiesCtl.ctlFilledArea
    Friend WithEvents ctlHole As cwPropertiesCtl.ctlHole
    Friend WithEvents ctlComponent As cwPropertiesCtl.ctlComponent
    Friend WithEvents ctlInstance As cwPropertiesCtl.ctlInstance
    Friend WithEvents ctlGroup As cwPropertiesCtl.ctlGroup
    Friend WithEvents ctlText As cwPropertiesCtl.ctlText
    Friend WithEvents ctlFileInfo As cwPropertiesCtl.ctlFileInfo
    Friend WithEvents ctlOutline As cwPropertiesCtl.ctlOutline
    Friend WithEvents ctlBoard As cwPropertiesCtl.ctlBoard
    ''' <summary>
    ''' The plated and non-plated hole filters share the clsHoleFilter type but are separate
    ''' instances, so each keeps its own settings and events.
    ''' </summary>
    Friend WithEvents ctlPlatedFilter As cwFilterCtl.clsHoleFilter
    Friend WithEvents ctlAdvComponentFilter As cwFilterCtl.AdvComponentFilter
    Friend WithEvents ctlOutlineFilter As cwFilterCtl.ctlOutlines
    Friend WithEvents ctlFilledAreaFilter As cwFilterCtl.ctlFilledAreaFilter
    Friend WithEvents ctlPadFilter As cwFilterCtl.ctlPadFilter
    Friend WithEvents ctlTraceFilter As cwFilterCtl.ctlTraceFilter
    Friend WithEvents ctlNonPlatedFilter As cwFilterCtl.clsHoleFilter
    Friend WithEvents ctlTextFilter As cwFilterCtl.ctlTextFilter
    Private WithEvents barStatus As DevComponents.DotNetBar.Bar
    Friend WithEvents lvResults As ListView
    Friend WithEvents colResults As ColumnHeader
    Friend WithEvents colDetails As ColumnHeader
    Friend WithEvents mnuCompare As ContextMenuStrip
    Friend WithEvents mnuUpdate1 As ToolStripMenuItem
    Friend WithEvents mnuUpdate2 As ToolStripMenuItem
    Friend WithEvents ilListView As ImageList
    Friend WithEvents mnuSep As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents colComponent As System.Windows.Forms.ColumnHeader
    ''' <summary>
    ''' With Auto, the runtime picks the ANSI or Unicode entry point, and the IntPtr parameters stay
    ''' pointer-sized on both 32-bit and 64-bit processes.
    ''' </summary>
    Private Declare Auto Function SendMessage Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal Msg As UInteger, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
    Friend WithEvents mnuRes1 As ToolStripMenuItem
    Friend WithEvents mnuRes2 As ToolStripMenuItem
End Class
