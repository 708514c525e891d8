' Connects the main ribbon form to its MDI document windows and to callers that drive the form
' from code rather than from the UI. IsAPICall stores a flag and passes it on to the child form
' held in objChildForm. SetPreviewSelectionFilter and SetActiveSelectionFilterStatus keep the
' eight selection-filter ribbon buttons and the active child's SelectionFilter in step, one
' direction each. The Trigger methods run the push, pull and refresh-connection click handlers
' directly, so code can start those actions without a real click.
Partial Public Class frmCWMain
    Inherits DevComponents.DotNetBar.Office2007RibbonForm

    Friend WithEvents mnuSep2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuOpenItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ctlLayer As cwPropertiesCtl.ctlLayer
    Friend WithEvents ComboItem1 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem2 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem3 As DevComponents.Editors.ComboItem
    Friend WithEvents ctlVia As cwPropertiesCtl.ctlVia
    Friend WithEvents ctlViaFilter As cwFilterCtl.ctlViaFilterCtl
    Friend WithEvents SplitContainerProperties As System.Windows.Forms.SplitContainer
    Private WithEvents colBoard As DevComponents.AdvTree.ColumnHeader
    Private WithEvents colDate As DevComponents.AdvTree.ColumnHeader
    Private WithEvents ItemContainer20 As DevComponents.DotNetBar.ItemContainer
    Private WithEvents btnShowVias As CircuitWorks.CMButton
    Private WithEvents btnShowLayers As CircuitWorks.CMButton
    Private WithEvents LayersItemContainer As DevComponents.DotNetBar.ItemContainer
    Private WithEvents btnVias As CircuitWorks.CMButton
    Private WithEvents rbSelectFilter As CircuitWorks.CMRibbonBar
    Private WithEvents ItemContainer21 As DevComponents.DotNetBar.ItemContainer
    Private WithEvents btnSelComps As CircuitWorks.CMButton
    Private WithEvents btnSelNPTH As CircuitWorks.CMButton
    Private WithEvents btnSelPTH As CircuitWorks.CMButton
    Private WithEvents ItemContainer22 As DevComponents.DotNetBar.ItemContainer
    Private WithEvents btnSelTraces As CircuitWorks.CMButton
    Private WithEvents btnSelPads As CircuitWorks.CMButton
    Private WithEvents btnSelFilledAreas As CircuitWorks.CMButton
    Private WithEvents ItemContainer23 As DevComponents.DotNetBar.ItemContainer
    Private WithEvents btnSelVias As CircuitWorks.CMButton
    Private WithEvents btnSelKeepouts As CircuitWorks.CMButton
    Friend WithEvents StyleManager1 As DevComponents.DotNetBar.StyleManager
    ''' <summary>
    ''' Child form that IsAPICall forwards its flag to; while it is Nothing, the flag is only stored
    ''' on this form.
    ''' </summary>
    Private WithEvents objChildForm As CircuitWorks.frmCWChild
    Private WithEvents objLibrary As cwLibrary.frmMain
    Private WithEvents objOptions As cwOptions.frmOptions
    Private WithEvents obj3DExperiencePanel As swCADFunc.Uc3DEXPPanel
    Private WithEvents btnLogo As DevComponents.DotNetBar.ButtonItem

#Region "API"

    Public Property IsAPICall() As Boolean
        Get
            Return isAPI
        End Get
        Set(value As Boolean)
            ' Stored first so the value survives even when no child form exists yet; a child
            ' assigned to objChildForm after this runs does not receive the flag from this setter.
            isAPI = value
            If Not IsNothing(objChildForm) Then
                objChildForm.IsAPICall = value
            End If
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Turns the checked buttons into one combined flag value and pushes it to the active child;
    ''' with no active child nothing happens and the buttons are left as they are.
    ''' </summary>
    Public Sub SetPreviewSelectionFilter()

        Dim enSelFilter As cwPreviewCtl.clsPreview.enSelectionFilter = cwPreviewCtl.clsPreview.enSelectionFilter.enNone

        If Me.ActiveMdiChild IsNot Nothing Then
            ' This line assigns instead of ORing, which is fine only because it runs first and
            ' starts from enNone; each later line ORs in its flag, so checking Components and Pads
            ' gives enComponents Or enPads.
            If btnSelComps.Checked Then enSelFilter = cwPreviewCtl.clsPreview.enSelectionFilter.enComponents
            If btnSelFilledAreas.Checked Then enSelFilter = enSelFilter Or cwPreviewCtl.clsPreview.enSelectionFilter.enFilledAreas
            If btnSelNPTH.Checked Then enSelFilter = enSelFilter Or cwPreviewCtl.clsPreview.enSelectionFilter.enNPTH
            If btnSelPads.Checked Then enSelFilter = enSelFilter Or cwPreviewCtl.clsPreview.enSelectionFilter.enPads
            If btnSelPTH.Checked Then enSelFilter = enSelFilter Or cwPreviewCtl.clsPreview.enSelectionFilter.enPTH
            If btnSelTraces.Checked Then enSelFilter = enSelFilter Or cwPreviewCtl.clsPreview.enSelectionFilter.enTraces
            If btnSelVias.Checked Then enSelFilter = enSelFilter Or cwPreviewCtl.clsPreview.enSelectionFilter.enVias
            If btnSelKeepouts.Checked Then enSelFilter = enSelFilter Or cwPreviewCtl.clsPreview.enSelectionFilter.enKeepouts

            ' DirectCast throws InvalidCastException if the active MDI child is not a frmCWChild.
            DirectCast(Me.ActiveMdiChild, CircuitWorks.frmCWChild).SelectionFilter = enSelFilter
        End If
    End Sub

    ''' <summary>
    ''' The handler is called with fresh EventArgs, so it runs exactly as if the button had been
    ''' clicked.
    ''' </summary>
    Public Sub TriggerBtnPushClick()

        btnPush_Click(btnPush, New System.EventArgs)
    End Sub

    Public Sub TriggerBtnPullClick()

        btnPull_Click(btnPush, New System.EventArgs)

    End Sub

    Public Sub TriggerBtnRefreshConnectionClick()

        btnRefreshConnection_Click(btnPush, New System.EventArgs)

    End Sub

    ''' <summary>
    ''' Reverse of SetPreviewSelectionFilter: reads the active child's filter and sets each button's
    ''' checked state from its flag.
    ''' </summary>
    Public Sub SetActiveSelectionFilterStatus()
        ' With no active child this stays enNone, so each button is set from enNone and a button
        ' is unchecked unless its flag is contained in enNone.
        Dim enSelFilter As cwPreviewCtl.clsPreview.enSelectionFilter = cwPreviewCtl.clsPreview.enSelectionFilter.enNone

        If Me.ActiveMdiChild IsNot Nothing Then
            enSelFilter = DirectCast(Me.ActiveMdiChild, CircuitWorks.frmCWChild).SelectionFilter
        End If
        'Update tool bar items checked status
        btnSelComps.Checked = enSelFilter.HasFlag(cwPreviewCtl.clsPreview.enSelectionFilter.enComponents)
        btnSelFilledAreas.Checked = enSelFilter.HasFlag(cwPreviewCtl.clsPreview.enSelectionFilter.enFilledAreas)
        btnSelNPTH.Checked = enSelFilter.HasFlag(cwPreviewCtl.clsPreview.enSelectionFilter.enNPTH)
        btnSelPads.Checked = enSelFilter.HasFlag(cwPreviewCtl.clsPreview.enSelectionFilter.enPads)
        btnSelPTH.Checked = enSelFilter.HasFlag(cwPreviewCtl.clsPreview.enSelectionFilter.enPTH)
        btnSelTraces.Checked = enSelFilter.HasFlag(cwPreviewCtl.clsPreview.enSelectionFilter.enTraces)
        btnSelVias.Checked = enSelFilter.HasFlag(cwPreviewCtl.clsPreview.enSelectionFilter.enVias)
        btnSelKeepouts.Checked = enSelFilter.HasFlag(cwPreviewCtl.clsPreview.enSelectionFilter.enKeepouts)

    End Sub

End Class
