Imports cwUDTDEF

''' <summary>
''' Summary shown before a build: the design's warnings (a board without an outline is not built,
''' components without a 3D outline), and whether the traces are laid on the board as decals and
''' kept in the model. Cancel stops the build (UserCancelled).
''' </summary>
Public Class frmSummary
    Inherits DevComponents.DotNetBar.Office2007Form

    Public UserCancelled As Boolean = True
    ''' <summary>True when the first board has no outline, so no board is built.</summary>
    Public NoBoard As Boolean
    Private ReadOnly lstWarnings As New ListBox With {.Dock = DockStyle.Fill}
    Private ReadOnly chkUseTraceDecals As New CheckBox With {.Dock = DockStyle.Bottom, .Text = "Traces as decals"}
    Private ReadOnly chkStoreDecal As New CheckBox With {.Dock = DockStyle.Bottom, .Text = "Store decals in model"}

    Public Sub New()
        Text = cwOPTDEF.clsOptions.Instance.ShortAppName
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(420, 280)
        Dim pnl As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 34, .FlowDirection = FlowDirection.RightToLeft}
        Dim btnCancel As New Button With {.Text = cwLanguage.clsLanguage.langStr(719), .DialogResult = DialogResult.Cancel}
        Dim btnOK As New Button With {.Text = cwLanguage.clsLanguage.langStr(724), .DialogResult = DialogResult.OK}
        pnl.Controls.AddRange(New Control() {btnCancel, btnOK})
        Controls.AddRange(New Control() {lstWarnings, chkStoreDecal, chkUseTraceDecals, pnl})
        AcceptButton = btnOK
        CancelButton = btnCancel
    End Sub

    Public Property UseTraceDecals As Boolean
        Get
            Return chkUseTraceDecals.Checked
        End Get
        Set(value As Boolean)
            chkUseTraceDecals.Checked = value
        End Set
    End Property

    Public Property StoreDecalInModel As Boolean
        Get
            Return chkStoreDecal.Checked
        End Get
        Set(value As Boolean)
            chkStoreDecal.Checked = value
        End Set
    End Property

    Public Property showUseTraceDecalsOption As Boolean
        Get
            Return chkUseTraceDecals.Visible
        End Get
        Set(value As Boolean)
            chkUseTraceDecals.Visible = value
            chkStoreDecal.Visible = value
        End Set
    End Property

    ''' <summary>Lists what will not be built as the design stands.</summary>
    Public Sub ShowWarnings(ByVal ECADIn As clsUDTDEF)
        lstWarnings.Items.Clear()
        If ECADIn Is Nothing OrElse ECADIn.Boards.Length = 0 Then Exit Sub
        Dim brd As clsBoard = ECADIn.Boards(0)
        NoBoard = Not HasOutline(brd)
        If NoBoard Then lstWarnings.Items.Add(brd.Name & ": no outline, the board is not built")
        For Each cpt As clsComponent In brd.Components
            If Not HasOutline(cpt) Then lstWarnings.Items.Add(cpt.Name & ": no outline")
        Next
    End Sub

    Private Shared Function HasOutline(ByVal ItemIn As clsBaseComponent) As Boolean
        Return ItemIn.Shape IsNot Nothing AndAlso ItemIn.Shape.Extrusions IsNot Nothing AndAlso
            ItemIn.Shape.Extrusions.Length > 0 AndAlso ItemIn.Shape.Extrusions(0).nLineSegments > 0
    End Function

    Private Sub frmSummary_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        UserCancelled = DialogResult <> DialogResult.OK
    End Sub

End Class
