' Builds a read-only tree report of a board's ECAD revisions and can export that tree as CSV. Each
' revision gets one top-level row: the first is labelled Baseline and later ones ChangeN. Each
' change revision also gets one child row per changed instance or board extrusion. The constructor
' fills a twelve-image list whose positions the rest of the class relies on: 0 to 2 are pending,
' accepted and rejected, and 7 to 9 are moved, added and removed. AddRevs stores each revision's
' decision in mRevDecision before adding that revision's child rows, so their status text can
' inherit it. The CSV export reads the finished tree two levels deep.
Imports DevComponents.AdvTree

Public Class frmEDMDReport

    ''' <summary>
    ''' Kept only for the CSV export, which takes the default file name and the project-name row
    ''' from board 0.
    ''' </summary>
    Private mUDTRevs As cwUDTDEF.clsECADRevisions

    ''' <summary>
    ''' Image resources are looked up here and scaled by the DPI helper in the constructor.
    ''' </summary>
    Private rm As Resources.ResourceManager = New Resources.ResourceManager("CircuitWorks.ResImages", System.Reflection.Assembly.GetExecutingAssembly())
    Private objDPIHelper As cwDPIHelper.clsCWDPIHelper = cwDPIHelper.clsCWDPIHelper.Instance

    ''' <summary>
    ''' Picks the collection for one category and asks the revision for that category's combined
    ''' acceptance. It maps the answer to a status image index: 0 pending, 1 accepted, 2 rejected.
    ''' Every category reads board 0 except Board, which takes the whole board array. Board has no
    ''' branch of its own below, so it goes through AreAllKeepoutsAccepted.
    ''' </summary>
    Private Function GetMessageImageIndex(ByVal rev As cwUDTDEF.clsRevision, type As cwUDTDEF.clsBaseComponent.ComponentType) As Integer
        Dim rtnImageIndex As Integer = 0
        Dim rtnStatus As cwUDTDEF.clsInstance.RevisionStatus

        Dim instances As cwUDTDEF.clsBaseComponent() = Nothing
        Select Case type
            Case cwUDTDEF.clsBaseComponent.ComponentType.Board
                instances = rev.objECAD.Boards
            Case cwUDTDEF.clsBaseComponent.ComponentType.ComponentKeepIn
                instances = rev.objECAD.Boards(0).CompKeepIns
            Case cwUDTDEF.clsBaseComponent.ComponentType.ComponentKeepOut
                instances = rev.objECAD.Boards(0).CompKeepOuts
            Case cwUDTDEF.clsBaseComponent.ComponentType.ECADComponent
                instances = rev.objECAD.Boards(0).Components
            Case cwUDTDEF.clsBaseComponent.ComponentType.HoleKeepOut
                instances = rev.objECAD.Boards(0).HoleKeepOuts
            Case cwUDTDEF.clsBaseComponent.ComponentType.IDFMDCHip
                instances = rev.objECAD.Boards(0).Components
            Case cwUDTDEF.clsBaseComponent.ComponentType.NonPlatedHole
                instances = rev.objECAD.Boards(0).NonPlatedHoles
            Case cwUDTDEF.clsBaseComponent.ComponentType.OtherOutline
                instances = rev.objECAD.Boards(0).OtherOutlines
            Case cwUDTDEF.clsBaseComponent.ComponentType.PlatedHole
                instances = rev.objECAD.Boards(0).PlatedHoles
            Case cwUDTDEF.clsBaseComponent.ComponentType.RouteKeepIn
                instances = rev.objECAD.Boards(0).RouteKeepIns
            Case cwUDTDEF.clsBaseComponent.ComponentType.RouteKeepOut
                instances = rev.objECAD.Boards(0).RouteKeepOuts
            Case cwUDTDEF.clsBaseComponent.ComponentType.SilkKeepout
                instances = rev.objECAD.Boards(0).SilkKeepOuts
            Case cwUDTDEF.clsBaseComponent.ComponentType.TestPinKeepout
                instances = rev.objECAD.Boards(0).TestPKeepOuts
            Case cwUDTDEF.clsBaseComponent.ComponentType.TraceKeepOut
                instances = rev.objECAD.Boards(0).TraceKeepOuts
            Case cwUDTDEF.clsBaseComponent.ComponentType.ViaHoleKeepOut
                instances = rev.objECAD.Boards(0).ViaKeepOuts
        End Select
        ' A category whose collection is Nothing, or a type not listed above, yields 0 (pending).
        ' In the fold below, a single pending category makes the whole fold pending.
        If (instances IsNot Nothing) Then
            If ((type = cwUDTDEF.clsBaseComponent.ComponentType.ECADComponent) Or (type = cwUDTDEF.clsBaseComponent.ComponentType.IDFMDCHip)) Then
                rtnStatus = rev.AreAllComponentsAccepted()
            ElseIf ((type = cwUDTDEF.clsBaseComponent.ComponentType.NonPlatedHole) Or (type = cwUDTDEF.clsBaseComponent.ComponentType.PlatedHole)) Then
                ' The Boolean argument selects plated holes (True) or non-plated holes (False).
                rtnStatus = rev.AreAllHolesAccepted(type = cwUDTDEF.clsBaseComponent.ComponentType.PlatedHole)
            Else
                rtnStatus = rev.AreAllKeepoutsAccepted(type)
            End If

            If (rtnStatus = cwUDTDEF.clsInstance.RevisionStatus.Accepted) Then
                rtnImageIndex = 1
            ElseIf (rtnStatus = cwUDTDEF.clsInstance.RevisionStatus.Rejected) Then
                rtnImageIndex = 2
            Else ' pending  
                rtnImageIndex = 0
            End If
        End If

        Return rtnImageIndex

    End Function
    ''' <summary>
    ''' Combines two status indexes. Pending wins over rejected, and rejected wins over accepted.
    ''' For example, (1,2) gives 2, (2,0) gives 0 and (1,1) gives 1.
    ''' </summary>
    Private Function GetResultantImageIndex(ByVal image1 As Integer, image2 As Integer) As Integer
        If (image1 = 0) Or (image2 = 0) Then
            Return 0
        ElseIf (image1 = 2) Or (image2 = 2) Then
            Return 2
        Else
            Return 1
        End If
    End Function
    ''' <summary>
    ''' Inverse of the 0/1/2 image mapping. Any index other than 0 or 1 counts as Rejected.
    ''' </summary>
    Private Function GetStatusFromImageIndex(ByVal imageIndex As Integer) As cwUDTDEF.clsInstance.RevisionStatus
        If imageIndex = 0 Then
            Return cwUDTDEF.clsInstance.RevisionStatus.Pending
        ElseIf imageIndex = 1 Then
            Return cwUDTDEF.clsInstance.RevisionStatus.Accepted
        Else
            Return cwUDTDEF.clsInstance.RevisionStatus.Rejected
        End If
    End Function

    ''' <summary>The decision of the revision whose rows are being added, as the tree shows it.</summary>
    Private mRevDecision As cwUDTDEF.clsInstance.RevisionStatus

    ''' <summary>
    ''' The status as the report shows it. The enumeration gives each of these values several
    ''' names, and Enum.ToString may return any of them (Mono's gives "eRejected"), so the three
    ''' review states are named here; any other value keeps its ToString text. A change with no
    ''' decision of its own (a revision made on the MCAD side and accepted) has its revision's.
    ''' </summary>
    Private Function GetStatusText(ByVal status As cwUDTDEF.clsInstance.RevisionStatus) As String
        If status = cwUDTDEF.clsInstance.RevisionStatus.None Then status = mRevDecision
        Select Case status
            Case cwUDTDEF.clsInstance.RevisionStatus.Pending
                Return "Pending"
            Case cwUDTDEF.clsInstance.RevisionStatus.Accepted
                Return "Accepted"
            Case cwUDTDEF.clsInstance.RevisionStatus.Rejected
                Return "Rejected"
        End Select
        Return status.ToString()
    End Function
    ''' <summary>
    ''' Folds every category's status into one index for the revision. The combining rule does not
    ''' depend on order, so the sequence below does not change the result. For example, if
    ''' components and plated holes are accepted (1) and a route keep-out is rejected (2), the
    ''' result is 2. If any category is pending, the result is 0. AddRevs may still override this
    ''' with the revision's own decision.
    ''' </summary>
    Private Function GetMessageImageIndex(ByVal rev As cwUDTDEF.clsRevision) As Integer
        Dim rtnStatus As Integer

        rtnStatus = GetMessageImageIndex(rev, cwUDTDEF.clsBaseComponent.ComponentType.ECADComponent)
        ' get resultant image index
        rtnStatus = GetResultantImageIndex(rtnStatus, GetMessageImageIndex(rev, cwUDTDEF.clsBaseComponent.ComponentType.IDFMDCHip))
        rtnStatus = GetResultantImageIndex(rtnStatus, GetMessageImageIndex(rev, cwUDTDEF.clsBaseComponent.ComponentType.ComponentKeepIn))
        rtnStatus = GetResultantImageIndex(rtnStatus, GetMessageImageIndex(rev, cwUDTDEF.clsBaseComponent.ComponentType.ComponentKeepOut))
        rtnStatus = GetResultantImageIndex(rtnStatus, GetMessageImageIndex(rev, cwUDTDEF.clsBaseComponent.ComponentType.HoleKeepOut))
        rtnStatus = GetResultantImageIndex(rtnStatus, GetMessageImageIndex(rev, cwUDTDEF.clsBaseComponent.ComponentType.NonPlatedHole))
        rtnStatus = GetResultantImageIndex(rtnStatus, GetMessageImageIndex(rev, cwUDTDEF.clsBaseComponent.ComponentType.PlatedHole))
        rtnStatus = GetResultantImageIndex(rtnStatus, GetMessageImageIndex(rev, cwUDTDEF.clsBaseComponent.ComponentType.RouteKeepIn))
        rtnStatus = GetResultantImageIndex(rtnStatus, GetMessageImageIndex(rev, cwUDTDEF.clsBaseComponent.ComponentType.RouteKeepOut))
        rtnStatus = GetResultantImageIndex(rtnStatus, GetMessageImageIndex(rev, cwUDTDEF.clsBaseComponent.ComponentType.SilkKeepout))
        rtnStatus = GetResultantImageIndex(rtnStatus, GetMessageImageIndex(rev, cwUDTDEF.clsBaseComponent.ComponentType.TestPinKeepout))
        rtnStatus = GetResultantImageIndex(rtnStatus, GetMessageImageIndex(rev, cwUDTDEF.clsBaseComponent.ComponentType.ViaHoleKeepOut))
        rtnStatus = GetResultantImageIndex(rtnStatus, GetMessageImageIndex(rev, cwUDTDEF.clsBaseComponent.ComponentType.TraceKeepOut))
        rtnStatus = GetResultantImageIndex(rtnStatus, GetMessageImageIndex(rev, cwUDTDEF.clsBaseComponent.ComponentType.Board))

        Return rtnStatus
    End Function
    ''' <summary>
    ''' Only Moved gets details: a bracketed list of the non-zero deltas, rounded to four decimals,
    ''' in mm or degrees. For example, dx 1.23456, dy 0 and rotation 90 give "ITEM MOVED
    ''' [dx='1.2346mm', rotation='90degs']". When every delta is zero only "]" is produced. ToString
    ''' follows the current culture's decimal separator. Change kinds other than the three handled
    ''' return "".
    ''' </summary>
    Private Function GetChangeDescription(instance As cwUDTDEF.clsInstance)
        Dim returnValue As String = ""
        Select Case instance.Changed
            Case cwUDTDEF.clsInstance.InstanceChanged.Moved
                If (instance.dLocation.Xpos <> 0.0) Then
                    returnValue = "ITEM MOVED [dx='" & Math.Round(instance.dLocation.Xpos, 4).ToString & "mm'"
                End If
                If (instance.dLocation.Ypos <> 0.0) Then
                    If (returnValue = "") Then
                        returnValue = "ITEM MOVED [dy='" & Math.Round(instance.dLocation.Ypos, 4).ToString & "mm'"
                    Else
                        returnValue = returnValue & ", dy='" & Math.Round(instance.dLocation.Ypos, 4).ToString & "mm'"
                    End If
                End If
                If (instance.dLocation.Zpos <> 0.0) Then
                    If (returnValue = "") Then
                        returnValue = "ITEM MOVED [dz='" & Math.Round(instance.dLocation.Zpos, 4).ToString & "mm'"
                    Else
                        returnValue = returnValue & ", dz='" & Math.Round(instance.dLocation.Zpos, 4).ToString & "mm'"
                    End If
                End If
                If (instance.dLocation.Rotation <> 0.0) Then
                    If (returnValue = "") Then
                        returnValue = "ITEM MOVED [rotation='" & Math.Round(instance.dLocation.Rotation, 4).ToString & "degs'"
                    Else
                        returnValue = returnValue & ", rotation='" & Math.Round(instance.dLocation.Rotation, 4).ToString & "degs'"
                    End If
                End If
                returnValue = returnValue & "]"
            Case cwUDTDEF.clsInstance.InstanceChanged.Deleted
                returnValue = "ITEM REMOVED"
            Case cwUDTDEF.clsInstance.InstanceChanged.Added
                returnValue = "ITEM ADDED"
        End Select
        Return returnValue
    End Function
    ''' <summary>
    ''' Labels the row with RefDes, or PartNumber if that is empty, or ID. The twelve cells added
    ''' after the label line up with the revision row's columns. The description falls in the fourth
    ''' cell, the column a revision uses for its change file. Status is the ninth cell and the
    ''' change and response notes are the eleventh and twelfth.
    ''' </summary>
    Public Sub AddChangeNode(ByVal parentNode As Node, instance As cwUDTDEF.clsInstance)
        Dim partDesignator As String
        If (instance.RefDes <> "") Then
            partDesignator = instance.RefDes
        ElseIf (instance.PartNumber <> "") Then
            partDesignator = instance.PartNumber
        Else
            partDesignator = instance.ID
        End If
        Dim node1 As DevComponents.AdvTree.Node = New DevComponents.AdvTree.Node(partDesignator)
        node1.Cells(0).Editable = False
        node1.Cells(0).CheckBoxVisible = False
        node1.Cells(0).Checked = False
        ' Icons 7, 9 and 8 mark moved, removed and added. Any other change kind leaves the row
        ' without an image.
        Select Case instance.Changed
            Case cwUDTDEF.clsInstance.InstanceChanged.Moved
                node1.Image = ImageList1.Images.Item(7)
            Case cwUDTDEF.clsInstance.InstanceChanged.Deleted
                node1.Image = ImageList1.Images.Item(9)
            Case cwUDTDEF.clsInstance.InstanceChanged.Added
                node1.Image = ImageList1.Images.Item(8)
        End Select
        AddCell(node1, "")
        AddCell(node1, "")
        AddCell(node1, "")
        AddCell(node1, GetChangeDescription(instance))
        AddCell(node1, "")
        AddCell(node1, "")
        AddCell(node1, "")
        AddCell(node1, "")
        AddCell(node1, GetStatusText(instance.Status))
        AddCell(node1, "")
        AddCell(node1, instance.EDMDChangeNote)
        AddCell(node1, instance.EDMDResponseNote)
        Select Case instance.Changed
            Case cwUDTDEF.clsInstance.InstanceChanged.Moved
                node1.Image = ImageList1.Images.Item(7)
            Case cwUDTDEF.clsInstance.InstanceChanged.Deleted
                node1.Image = ImageList1.Images.Item(9)
            Case cwUDTDEF.clsInstance.InstanceChanged.Added
                node1.Image = ImageList1.Images.Item(8)
        End Select
        parentNode.Nodes.Add(node1)
    End Sub
    ''' <summary>
    ''' Same column layout as AddChangeNode, but for one board extrusion. The label is the
    ''' extrusion's Name, or its Identifier when Name is empty. MovedAndDeleted shows the moved icon
    ''' and AddedAndMoved gets no icon. The change kind and notes come from the extrusion's single
    ''' instance.
    ''' </summary>
    Public Sub AddBoardExtrusionChangeNode(ByVal parentNode As Node, ByVal boardExt As cwUDTDEF.clsExtrusion)
        Dim partDesignator As String = boardExt.Name
        If (String.IsNullOrEmpty(partDesignator)) Then
            partDesignator = boardExt.Identifier
        End If
        Dim node1 As DevComponents.AdvTree.Node = New DevComponents.AdvTree.Node(partDesignator)
        node1.Cells(0).Editable = False
        node1.Cells(0).CheckBoxVisible = False
        node1.Cells(0).Checked = False
        Select Case boardExt.SingleInstance.Changed
            Case cwUDTDEF.clsInstance.InstanceChanged.Moved
                node1.Image = ImageList1.Images.Item(7)
            Case cwUDTDEF.clsInstance.InstanceChanged.MovedAndDeleted
                node1.Image = ImageList1.Images.Item(7)
            Case cwUDTDEF.clsInstance.InstanceChanged.Deleted
                node1.Image = ImageList1.Images.Item(9)
            Case cwUDTDEF.clsInstance.InstanceChanged.Added
                node1.Image = ImageList1.Images.Item(8)
            Case cwUDTDEF.clsInstance.InstanceChanged.AddedAndMoved
        End Select
        AddCell(node1, "")
        AddCell(node1, "")
        AddCell(node1, "")
        AddCell(node1, GetBoardChangeDescription(boardExt.SingleInstance))
        AddCell(node1, "")
        AddCell(node1, "")
        AddCell(node1, "")
        AddCell(node1, "")
        AddCell(node1, GetStatusText(boardExt.SingleInstance.Status))
        AddCell(node1, "")
        AddCell(node1, boardExt.SingleInstance.EDMDChangeNote)
        AddCell(node1, boardExt.SingleInstance.EDMDResponseNote)
        Select Case boardExt.SingleInstance.Changed
            Case cwUDTDEF.clsInstance.InstanceChanged.Moved
                node1.Image = ImageList1.Images.Item(7)
            Case cwUDTDEF.clsInstance.InstanceChanged.MovedAndDeleted
                node1.Image = ImageList1.Images.Item(7)
            Case cwUDTDEF.clsInstance.InstanceChanged.Deleted
                node1.Image = ImageList1.Images.Item(9)
            Case cwUDTDEF.clsInstance.InstanceChanged.Added
                node1.Image = ImageList1.Images.Item(8)
            Case cwUDTDEF.clsInstance.InstanceChanged.AddedAndMoved
        End Select

        parentNode.Nodes.Add(node1)
    End Sub
    ''' <summary>
    ''' Board changes carry no deltas, so only a verb is given. MovedAndDeleted reads as moved. VB
    ''' Case blocks do not fall through, so AddedAndMoved returns "".
    ''' </summary>
    Private Function GetBoardChangeDescription(instance As cwUDTDEF.clsInstance)
        Dim returnValue As String = ""
        Select Case instance.Changed
            Case cwUDTDEF.clsInstance.InstanceChanged.Moved
                returnValue = "ITEM MOVED"
            Case cwUDTDEF.clsInstance.InstanceChanged.Deleted
                returnValue = "ITEM REMOVED"
            Case cwUDTDEF.clsInstance.InstanceChanged.Added
                returnValue = "ITEM ADDED"
            Case cwUDTDEF.clsInstance.InstanceChanged.AddedAndMoved
            Case cwUDTDEF.clsInstance.InstanceChanged.MovedAndDeleted
                returnValue = "ITEM MOVED"
        End Select
        Return returnValue
    End Function
    ''' <summary>
    ''' The order of AddCell calls decides which column a value lands in. Cells are read-only but
    ''' selectable.
    ''' </summary>
    Private Sub AddCell(ByVal nod As Node, ByVal cellValue As String)
        Dim newCell As DevComponents.AdvTree.Cell = New DevComponents.AdvTree.Cell(cellValue)
        newCell.Editable = False
        newCell.Selectable = True
        nod.Cells.Add(newCell)
    End Sub

    ''' <summary>
    ''' Rows are added in the order of revs.Revisions. Index 0 is treated as the baseline and shows
    ''' the ECAD file name. Later revisions show their change file and get child rows. Nothing is
    ''' added when revs is Nothing.
    ''' </summary>
    Private Sub AddRevs(ByVal revs As cwUDTDEF.clsECADRevisions)
        Dim rev As cwUDTDEF.clsRevision
        Dim messageImageIndex As Integer = 0

        If (revs IsNot Nothing) Then
            For n As Integer = 0 To revs.Revisions.Count - 1
                rev = revs.Revisions(n)
                Dim revNode As DevComponents.AdvTree.Node
                If (n = 0) Then
                    revNode = New DevComponents.AdvTree.Node("Baseline")
                    AddCell(revNode, System.IO.Path.GetFileName(rev.ECADFilePath))
                Else
                    revNode = New DevComponents.AdvTree.Node("Change" + n.ToString)
                    AddCell(revNode, rev.EDMDChangeFile)
                End If
                ' Synchronised counts as accepted. Any other revision status keeps the folded
                ' index.
                messageImageIndex = GetMessageImageIndex(rev)
                ' The revision's own decision, which the tree shows, wins over the fold of its parts'.
                Select Case rev.GetRevisionStatus(cwOPTDEF.clsOptions.Instance.UseNewIDX3Project)
                    Case cwUDTDEF.clsRevision.RevisionStatus.Accepted, cwUDTDEF.clsRevision.RevisionStatus.Synchronised
                        messageImageIndex = 1
                    Case cwUDTDEF.clsRevision.RevisionStatus.Rejected
                        messageImageIndex = 2
                End Select
                ' Must be set before the child rows below. GetStatusText substitutes it for
                ' instances whose own status is None.
                mRevDecision = GetStatusFromImageIndex(messageImageIndex)
                revNode.Image = ImageList1.Images.Item(messageImageIndex)
                revNode.Cells(0).Editable = False
                AddCell(revNode, rev.EDMDResponseFile)
                AddCell(revNode, rev.RevisionID.ToString)
                If (n = 0) Then
                    AddCell(revNode, rev.EDMDChangeNote)
                Else
                    AddCell(revNode, "")
                End If
                AddCell(revNode, rev.EDMDChangedBy)
                AddCell(revNode, rev.EDMDResponseBy)
                AddCell(revNode, rev.EDMDChangedDate.ToShortDateString() & " " & rev.EDMDChangedDate.ToShortTimeString())
                ' The response date is shown only for change revisions whose status is no longer
                ' pending. This check passes False rather than the IDX3 option.
                If (rev.GetRevisionStatus(False) <> cwUDTDEF.clsInstance.RevisionStatus.Pending) And (n > 0) Then
                    AddCell(revNode, rev.EDMDResponseDate.ToShortDateString() & " " & rev.EDMDResponseDate.ToShortTimeString())
                Else
                    AddCell(revNode, "")
                End If
                AddCell(revNode, GetStatusText(GetStatusFromImageIndex(messageImageIndex)))
                ' The tenth column holds the text "True" or "False". It is True when CircuitWorks
                ' owns the revision or the revision was rejected.
                AddCell(revNode, ((rev.Owner = cwUDTDEF.clsRevision.RevisionOwner.CircuitWorks) Or (rev.GetRevisionStatus(cwOPTDEF.clsOptions.Instance.UseNewIDX3Project) = cwUDTDEF.clsRevision.RevisionStatus.Rejected)).ToString())
                ' A change revision's notes go in the eleventh and twelfth columns. The baseline's
                ' change note was placed in the fourth column instead.
                If (n > 0) Then
                    AddCell(revNode, rev.EDMDChangeNote)
                    AddCell(revNode, rev.EDMDResponseNote)
                Else
                    AddCell(revNode, "")
                    AddCell(revNode, "")
                End If
                If (n > 0) Then
                    ' The child rows come from board 0's instances of this revision.
                    Dim changedInstances() As cwUDTDEF.clsInstance = rev.objECAD.Boards(0).GetAllInstances(cwOPTDEF.clsOptions.Instance.UseNewIDX3Project)
                    If (changedInstances IsNot Nothing) Then
                        For Each instance As cwUDTDEF.clsInstance In changedInstances
                            Dim board As cwUDTDEF.clsBoard = Nothing
                            ' any board extrusion changes come as additions to the board
                            Try
                                ' The assignment throws unless parentComponent is a board or
                                ' Nothing. Any exception is swallowed, leaving board Nothing, so
                                ' the instance gets an ordinary change row.
                                board = instance.parentComponent
                            Catch ex As Exception

                            End Try
                            If Not IsNothing(board) Then
                                ' An instance that belongs to the board itself is shown as one row
                                ' per extrusion of the board's shape, not as a row of its own.
                                For Each boardExt As cwUDTDEF.clsExtrusion In board.Shape.Extrusions
                                    AddBoardExtrusionChangeNode(revNode, boardExt)
                                Next
                            Else
                                AddChangeNode(revNode, instance)
                            End If
                        Next
                    End If
                End If
                ' The revision row joins the tree only after all its children are attached.
                tvChanges.Nodes.Add(revNode)
            Next
        End If

    End Sub
    ''' <summary>
    ''' Me.New() runs the designer setup first, so gbChanges and ImageList1 exist before they are
    ''' used. The group box caption's %1 is replaced by board 0's name. The image list is cleared
    ''' and rebuilt at the DPI helper's size before AddRevs runs. This order matters because every
    ''' row picks its image by position.
    ''' </summary>
    Public Sub New(udtRevs As cwUDTDEF.clsECADRevisions)
        Me.New() 'my class's initializing code   
        mUDTRevs = udtRevs
        gbChanges.Text = gbChanges.Text.Replace("%1", udtRevs.objECAD.Boards(0).Name)
        ImageList1.ColorDepth = ColorDepth.Depth32Bit
        ImageList1.ImageSize = New Size(objDPIHelper.GetImageSize(), objDPIHelper.GetImageSize())
        ImageList1.Images.Clear()
        ' Positions must stay as listed: 0 to 2 are read as pending, accepted and rejected, and 7,
        ' 8 and 9 as moved, added and removed.
        ImageList1.Images.Add("0", objDPIHelper.GetImageResource(rm, "Inbox2_new", cwDPIHelper.enumImageType.IMAGE_PNG))
        ImageList1.Images.Add("1", objDPIHelper.GetImageResource(rm, "I_CWMailAccepted", cwDPIHelper.enumImageType.IMAGE_PNG))
        ImageList1.Images.Add("2", objDPIHelper.GetImageResource(rm, "I_CWMailRejected", cwDPIHelper.enumImageType.IMAGE_PNG))
        ImageList1.Images.Add("3", objDPIHelper.GetImageResource(rm, "I_CWChip", cwDPIHelper.enumImageType.IMAGE_PNG))
        ImageList1.Images.Add("4", objDPIHelper.GetImageResource(rm, "I_CWKeepout", cwDPIHelper.enumImageType.IMAGE_PNG))
        ImageList1.Images.Add("5", objDPIHelper.GetImageResource(rm, "I_CWPlatedHole", cwDPIHelper.enumImageType.IMAGE_PNG))
        ImageList1.Images.Add("6", objDPIHelper.GetImageResource(rm, "I_CWNonPlatedHole", cwDPIHelper.enumImageType.IMAGE_PNG))
        ImageList1.Images.Add("7", objDPIHelper.GetImageResource(rm, "I_CWMovedLarge", cwDPIHelper.enumImageType.IMAGE_PNG))
        ImageList1.Images.Add("8", objDPIHelper.GetImageResource(rm, "I_CWAdd", cwDPIHelper.enumImageType.IMAGE_PNG))
        ImageList1.Images.Add("9", objDPIHelper.GetImageResource(rm, "I_CWRemovedLarge", cwDPIHelper.enumImageType.IMAGE_PNG))
        ImageList1.Images.Add("10", objDPIHelper.GetImageResource(rm, "I_CWRejectLarge", cwDPIHelper.enumImageType.IMAGE_PNG))
        ImageList1.Images.Add("11", objDPIHelper.GetImageResource(rm, "Accept_large", cwDPIHelper.enumImageType.IMAGE_PNG))
        AddRevs(udtRevs)
    End Sub

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub tvChanges_Click(sender As Object, e As EventArgs) Handles tvChanges.Click

    End Sub

    ''' <summary>
    ''' The default file name is board 0's name plus .csv. The confirmation appears only when
    ''' CreateCSVFile reports that the file exists after writing.
    ''' </summary>
    Private Sub btnSaveAsCSV_Click(sender As Object, e As EventArgs) Handles btnSaveAsCSV.Click
        Dim sfd As New SaveFileDialog
        sfd.Filter = "CSV|*.csv"
        sfd.FileName = mUDTRevs.objECAD.Boards(0).Name & ".csv"
        If sfd.ShowDialog = DialogResult.OK Then
            If CreateCSVFile(sfd.FileName) Then
                MessageBox.Show("File saved to '" & sfd.FileName & "'")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Grows the array by one element and stores str last. Nothing becomes a one-element array. An
    ''' array of length 2 is ReDim'd to upper bound 2, giving length 3 with str at index 2.
    ''' </summary>
    Private Sub AddToArray(ByRef strArray() As String, ByVal str As String)
        If strArray IsNot Nothing Then
            ReDim Preserve strArray(strArray.Count)
        Else
            ReDim Preserve strArray(0)
        End If
        strArray(strArray.Count - 1) = str
    End Sub
    ''' <summary>
    ''' Each row starts with an empty quoted field so its cells sit under the columns after "Project
    ''' Name". Each cell is then quoted with its inner quotes doubled. For example, the cell a"b is
    ''' written as "a""b".
    ''' </summary>
    Private Function NodeToString(ByVal nd As Node, ByVal isSubNode As Boolean) As String
        Dim rtnStr As String = ""
        ' q is a one-character string holding a double quote, and doubleq is two of them.
        Dim q As String = New String(New Char(0) {""""c})
        Dim doubleq As String = New String(q, 2)
        rtnStr = doubleq
        For Each cel As DevComponents.AdvTree.Cell In nd.Cells
            rtnStr &= "," & q & cel.Text.Replace(q, doubleq) & q
        Next
        Return rtnStr
    End Function
    ''' <summary>
    ''' Returns count empty quoted fields joined by commas. For example, 3 gives "","","". A count
    ''' of 0 or less gives an empty string.
    ''' </summary>
    Private Function CreateBlankFields(count As Integer) As String
        Dim returnValue As String = ""
        For n As Integer = 1 To count
            returnValue &= """"""
            If (n <> count) Then
                returnValue &= ","
            End If
        Next
        Return returnValue
    End Function
    ''' <summary>
    ''' Lines are written in this order: the header, a row with the board name in the Project Name
    ''' column followed by blank fields, then each revision row directly followed by its child rows.
    ''' The return value is whether the file exists after writing.
    ''' </summary>
    Private Function CreateCSVFile(ByVal fileName As String) As Boolean
        Dim headerStr As String = GetHeaderString()
        Dim csvStrs() As String = Nothing
        AddToArray(csvStrs, headerStr)
        AddToArray(csvStrs, AddQuotes(mUDTRevs.objECAD.Boards(0).Name) & "," & CreateBlankFields(tvChanges.Columns.Count - 2))
        If (tvChanges.Nodes.Count > 0) Then
            For Each nd As Node In tvChanges.Nodes
                AddToArray(csvStrs, NodeToString(nd, False))
                For Each nd2 As Node In nd.Nodes
                    AddToArray(csvStrs, NodeToString(nd2, True))
                Next
            Next
        End If
        System.IO.File.WriteAllLines(fileName, csvStrs)
        Return System.IO.File.Exists(fileName)
    End Function

    ''' <summary>
    ''' Doubles embedded quotes and wraps the text in quotes. For example, 12" board becomes "12""
    ''' board".
    ''' </summary>
    Private Function AddQuotes(str As String) As String
        str = str.Replace("""", """""")
        str = """" & str & """"
        Return str
    End Function
    ''' <summary>
    ''' The header is "Project Name" followed by each tree column's text in column order, matching
    ''' the order of cells in each node.
    ''' </summary>
    Private Function GetHeaderString() As String
        Dim rtnStr As String = """Project Name"""
        For Each column As DevComponents.AdvTree.ColumnHeader In tvChanges.Columns
            rtnStr &= "," & AddQuotes(column.Text)
        Next
        Return rtnStr
    End Function

    ''' <summary>
    ''' Closes the form. The report has nothing to commit.
    ''' </summary>
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub
End Class
