Option Strict Off
Option Explicit On
Imports cwUDTDEF
Imports cwOPTDEF
Imports belbeLor
Imports System.Drawing.Drawing2D
Imports DevComponents.DotNetBar
Imports System.Drawing
Imports System.Windows.Forms
Imports swconst
Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMain
    Inherits DevComponents.DotNetBar.Office2007Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Contained components are disposed only when disposing is True, meaning an explicit
            ' Dispose call. On the finalizer path the other managed objects may already be
            ' finalized and must not be touched. components stays Nothing when the designer added
            ' no component that needs a container, so the check also avoids a null reference.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base Dispose sits in the Finally block so the form still releases its own
            ' resources and window handle even if disposing the contained components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' This property control comes from the cwPropertiesCtl assembly, so that reference must stay
    ''' with the project for the form to build and load.
    ''' </summary>
    Friend WithEvents ctlComponent As cwPropertiesCtl.ctlComponent
    Friend WithEvents componentsSearchBox As DelayTextBox
    Friend WithEvents btnClearComponentSearch As System.Windows.Forms.Button
    Friend WithEvents PictureSearch As System.Windows.Forms.PictureBox
    Friend WithEvents mnuRMBSearchBox As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuUndoText As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuCutText As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCopyText As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPasteText As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDeleteText As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuSelectAllText As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnAddNewPropertyColumn As System.Windows.Forms.Button
    Friend WithEvents mnuColHeaderContext As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuColHeaderRemove As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuColHeaderChange As System.Windows.Forms.ToolStripMenuItem

#Region "Private Variables"

    'Stores information about library

    'Right clickedcolumn index

    'Tooltip object for filter tooltips
    Private filterToolTip As System.Windows.Forms.ToolTip

    'The filtered list of components

    'The original list of components used as a refrence for filtering

    'Cloned copy of the selected component
    Private lvItemClone As ListViewItem

    'Base name of filter combox boxes
    Private baseFilterName As String

    'Arraylist storing comboboxes and filtered combo boxes

    'array list stroing filter buttons

    'Arraylist storing clear filter buttons

    'Database object holding database code

    'Object representing component edited by user
    Private objEditedComponent As clsComponent

    'Object representing original component retrieved from database
    Private objComponentsFromDatabase() As clsComponent

    'The column heading to sort on
    Private SortingColumn As ColumnHeader

    'Sort direction for list view

    'True if component add mode is on
    Private AddMode As Boolean

    'True if component edit mode is on
    Private EditMode As Boolean

    'Scale factor for converting measuments unts of UDT to model document units
    Private ScaleFactor As Double

    ''' <summary>
    ''' Each unit constant is that unit's length in millimetres: one thou is 0.0254 mm and one inch
    ''' is 25.4 mm. A scale between two units is the source constant divided by the target constant.
    ''' For example, 0.0254 / 25.4 = 0.001, so 500 thou becomes 0.5 inch, and 25.4 / 1.0 turns 2
    ''' inches into 50.8 mm.
    ''' </summary>
    Private Const UnitsThou = 0.0254
    ''' <summary>
    ''' Millimetres are the base unit here, so every other unit is stated relative to this value of
    ''' 1.0.
    ''' </summary>
    Private Const UnitsMM = 1.0
    Private Const UnitsInch = 25.4

    'Keep reference to  selected component in listview
    Private firstSelectedListViewItem As ListViewItem

    'resource manager for developemnt language


    'Object used for dpi scaling

    'Image size for grid images

    'DPI sacle factor

    'Custom Property Form property
    Private objNewCustomProp As frmNewCustomProperty

    'Add Property Column Form property
    Private objAddPropertyColumn As frmAddPropertyColumn

    'Import part form property
    Private objImportPartForm As frmImportPart

    'Local member to hold a single global reference to the find form

#End Region

#Region "Events"

    'Event that occurs when library name changes
    Public Event LibraryInfoChanged As LibraryInfoChangedEventHandler

#End Region

End Class
