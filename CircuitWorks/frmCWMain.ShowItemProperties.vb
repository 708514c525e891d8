Imports cwUDTDEF
Imports DevComponents.DotNetBar

Partial Public Class frmCWMain
    Inherits Office2007RibbonForm

    Private components As System.ComponentModel.IContainer
    ''' <summary>The find window of the board window's tree (Ctrl+F), kept while open.</summary>
    Private frmFind As cwUDTTree.frmFind

    ''' <summary>A call handed to the window's thread (Invoke) with its one argument.</summary>
    Private Delegate Sub ProcessMessageDelegate(ByVal Param As Object)

    Private Const GWL_HWNDPARENT As Integer = -8
    Private Const WM_LBUTTONDOWN As Integer = &H201
    Private Declare Function PeekMessage Lib "user32.dll" Alias "PeekMessageA" (ByRef lpMsg As Message, ByVal hWnd As IntPtr, ByVal wMsgFilterMin As Integer, ByVal wMsgFilterMax As Integer, ByVal wRemoveMsg As Integer) As Boolean
    Private Declare Function TranslateMessage Lib "user32.dll" (ByRef lpMsg As Message) As Boolean
    Private Declare Function DispatchMessage Lib "user32.dll" Alias "DispatchMessageA" (ByRef lpMsg As Message) As IntPtr
    Private Declare Function SetWindowLong Lib "user32.dll" Alias "SetWindowLongA" (ByVal hWnd As Integer, ByVal nIndex As Integer, ByVal dwNewLong As Integer) As Integer

    ''' <summary>Keeps the mouse on the window while the logo is dragged.</summary>
    Private Sub SetCapture(ByVal hWnd As IntPtr)
        Me.Capture = True
    End Sub

    Private Sub ReleaseCapture()
        Me.Capture = False
    End Sub

    ''' <summary>
    ''' Gives the buttons put on the quick access toolbar from the ribbon an image of the toolbar's
    ''' size (the small icon size of the screen).
    ''' </summary>
    Private Sub ConvertQATButtons()
        Dim size As Size = SystemInformation.SmallIconSize
        For Each item As BaseItem In RibbonMain.QuickToolbarItems
            Dim btn As CMButton = TryCast(item, CMButton)
            If btn IsNot Nothing AndAlso btn.Image IsNot Nothing AndAlso btn.Image.Height > size.Height Then
                btn.Image = New Bitmap(btn.Image, size)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Shows the properties of one selected tree item in the panel that fits its node type, in the
    ''' revision it belongs to (RevisionID below 2 is the latest, else Revisions(RevisionID - 2)).
    ''' Tree IDs are 1-based; an instance ID of 0 is the component itself.
    ''' </summary>
    Private Sub ShowItemProperties(ByVal objSelectedItem As clsSelectedItem)
        Dim RevisionID As Integer = objSelectedItem.revisionID
        Dim CptID As Integer = objSelectedItem.cptID
        Dim rev As clsRevision = If(RevisionID < 2, objRevisions.latest, objRevisions.Revisions(RevisionID - 2))
        Dim shown As Control = Nothing

        Select Case objSelectedItem.nodeType
            Case "ID"
                If ctlFileInfo.LoadUDT(objRevisions) Then shown = ctlFileInfo
            Case "RV"
                If ctlRevision.LoadUDT(rev) Then shown = ctlRevision
            Case "BO", "BD"
                If ctlBoard.LoadObjECAD(rev, False) Then shown = ctlBoard
            Case "CO"
                If objSelectedItem.instID = 0 Then
                    HelpID = 452
                    If ctlComponent.LoadUDT(rev, CptID - 1, False) Then shown = ctlComponent
                Else
                    HelpID = 453
                    If ctlInstance.LoadObjECAD(rev, CptID - 1, objSelectedItem.instID - 1, False, False) Then shown = ctlInstance
                End If
            Case "NH", "PH"
                If ctlHole.LoadUDT(rev, CptID - 1, objSelectedItem.nodeType = "PH") Then shown = ctlHole
            Case "CK", "RK", "VK", "TK", "PK", "SK", "HK", "CI", "RI", "CG", "OO"
                Dim list() As clsBaseComponent = rev.objECAD.Boards(0).EntitiesOfNode(objSelectedItem.nodeType)
                If list IsNot Nothing AndAlso CptID >= 1 AndAlso CptID <= list.Length Then
                    If ctlOutline.LoadUDT(rev, list(CptID - 1).Type, Array.IndexOf(rev.objECAD.Boards(0).EntitiesOfType(list(CptID - 1).Type), list(CptID - 1))) Then shown = ctlOutline
                End If
            Case "TR"
                If ctlTrace.LoadUDT(rev, CptID - 1) Then shown = ctlTrace
            Case "FA"
                If ctlFilledArea.LoadUDT(rev, CptID - 1) Then shown = ctlFilledArea
            Case "PD"
                If ctlPad.LoadUDT(rev, CptID - 1) Then shown = ctlPad
            Case "NN"
                If ctlText.LoadUDT(rev, CptID - 1) Then shown = ctlText
            Case "VA"
                If ctlVia.LoadUDT(rev, CptID - 1) Then shown = ctlVia
            Case "LY"
                If ctlLayer.LoadUDT(rev, CptID - 1) Then shown = ctlLayer
        End Select

        For Each ctl As Control In New Control() {ctlFileInfo, ctlRevision, ctlBoard, ctlComponent, ctlInstance, ctlHole, ctlOutline, ctlTrace, ctlFilledArea, ctlPad, ctlText, ctlVia, ctlLayer}
            ctl.Visible = ctl Is shown
        Next
    End Sub

End Class
