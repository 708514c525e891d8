' Writes the property panel's edits for the selected tree item back into revision data, and shows
' a status-bar message about that item. SaveItemProperties branches on the item's two-letter node
' type and calls the property control that handles it. The revision ID decides whether the control
' works on the latest data or on a stored revision. ShowStatusMessage reads the single selected
' item from objRevisions. In the outline tree it warns about missing values in the latest data,
' and in the revision tree it reports how the item changed in that revision.
Imports System.Data.OleDb
Imports DevComponents.DotNetBar
Imports DevComponents.Editors
Imports DevComponents.AdvTree
Imports System.Windows.Forms.ComponentModel
Imports System.Windows.Forms
Imports cwEDMDUDT.clsFilterItem
Imports cwUDTDEF
Imports cwPropertiesCtl
Imports cwLanguage.clsLanguage

Partial Public Class frmCWMain
    Inherits Office2007RibbonForm

#Region " Private Data "

#End Region


#Region " Private Functions "


    ''' <summary>
    ''' Calls at most one save, chosen by the node type. Every branch except "CO" saves only when
    ''' its panel is visible, so a hidden panel leads to no call. A node type with no matching Case
    ''' saves nothing.
    ''' </summary>
    Private Sub SaveItemProperties(ByRef objSelectedItem As clsSelectedItem)
        ' The revision ID picks the target. Any value below 2 (0 or 1) saves into
        ' objRevisions.latest. A value of 2 or more saves into Revisions(RevisionID - 2), so 2
        ' maps to Revisions(0) and 4 to Revisions(2). Calls that target a stored revision pass an
        ' extra trailing argument of 1.
        Dim RevisionID As Integer = objSelectedItem.revisionID
        Dim ItemType As String = objSelectedItem.nodeType

        ' CptID and InstID are 1-based and are turned into zero-based indexes with "- 1", so CptID
        ' 1 is index 0. ExtrudeID is passed unchanged and only the board branch uses it.
        Dim CptID As Integer = objSelectedItem.cptID
        Dim InstID As Integer = objSelectedItem.instID
        Dim ExtrudeID As Integer = objSelectedItem.extrudeID

        Select Case ItemType
            ' The file-info control gets the whole objRevisions collection rather than one
            ' revision. A flag of 0 selects the latest data and 1 selects a stored revision.
            Case "ID"
                If ctlFileInfo.Visible Then
                    If RevisionID < 2 Then
                        ctlFileInfo.SaveUDT(objRevisions, 0)
                    Else
                        ctlFileInfo.SaveUDT(objRevisions, 1)
                    End If
                End If
            ' A selected revision node leads to no save call, even when its panel is visible.
            Case "RV"
                If ctlRevision.Visible Then

                End If
            ' Both board node types go to the same board control. They pass ExtrudeID and True,
            ' and add 1 only when a stored revision is the target.
            Case "BO", "BD"
                If ctlBoard.Visible Then
                    If RevisionID < 2 Then
                        ctlBoard.SaveObjECAD(objRevisions.latest, ExtrudeID, True)
                    Else
                        ctlBoard.SaveObjECAD(objRevisions.Revisions(RevisionID - 2), ExtrudeID, True, 1)
                    End If
                End If
            Case "CO"
                ' InstID 0 means the component itself, so the component panel saves. Any other
                ' value means an instance, so the instance panel saves. HelpID is set to 452 or
                ' 453 to match, and neither branch checks visibility. Both arms of each revision
                ' test make the same call with no arguments, so the revision ID has no effect
                ' here.
                If InstID = 0 Then
                    HelpID = 452
                    If RevisionID < 2 Then
                        ctlComponent.SaveComponent()
                    Else
                        ctlComponent.SaveComponent()
                    End If
                Else
                    HelpID = 453
                    If RevisionID < 2 Then
                        ctlInstance.SaveObjECAD()
                    Else
                        ctlInstance.SaveObjECAD()
                    End If
                End If
            ' Non-plated ("NH") and plated ("PH") holes share the hole control. It is called with
            ' no arguments in every case, so the revision ID changes nothing.
            Case "NH"
                If ctlHole.Visible Then
                    If RevisionID < 2 Then
                        ctlHole.SaveUDT()
                    Else
                        ctlHole.SaveUDT()
                    End If
                End If
            Case "PH"
                If ctlHole.Visible Then
                    If RevisionID < 2 Then
                        ctlHole.SaveUDT()
                    Else
                        ctlHole.SaveUDT()
                    End If
                End If
            ' Every outline-type node from "CK" through "OO" shares ctlOutline. The eCADCompType
            ' member named like the node type tells the control which collection to write, and
            ' CptID - 1 gives the item's index in it.
            Case "CK"
                If ctlOutline.Visible Then
                    If RevisionID < 2 Then
                        ctlOutline.SaveUDT(objRevisions.latest, eCADCompType.CK, CptID - 1)
                    Else
                        ctlOutline.SaveUDT(objRevisions.Revisions(RevisionID - 2), eCADCompType.CK, CptID - 1, 1)
                    End If
                End If
            Case "RK"
                If ctlOutline.Visible Then
                    If RevisionID < 2 Then
                        ctlOutline.SaveUDT(objRevisions.latest, eCADCompType.RK, CptID - 1)
                    Else
                        ctlOutline.SaveUDT(objRevisions.Revisions(RevisionID - 2), eCADCompType.RK, CptID - 1, 1)
                    End If
                End If
            Case "VK"
                If ctlOutline.Visible Then
                    If RevisionID < 2 Then
                        ctlOutline.SaveUDT(objRevisions.latest, eCADCompType.VK, CptID - 1)
                    Else
                        ctlOutline.SaveUDT(objRevisions.Revisions(RevisionID - 2), eCADCompType.VK, CptID - 1, 1)
                    End If
                End If
            Case "TK"
                If ctlOutline.Visible Then
                    If RevisionID < 2 Then
                        ctlOutline.SaveUDT(objRevisions.latest, eCADCompType.TK, CptID - 1)
                    Else
                        ctlOutline.SaveUDT(objRevisions.Revisions(RevisionID - 2), eCADCompType.TK, CptID - 1, 1)
                    End If
                End If
            Case "PK"
                If ctlOutline.Visible Then
                    If RevisionID < 2 Then
                        ctlOutline.SaveUDT(objRevisions.latest, eCADCompType.PK, CptID - 1)
                    Else
                        ctlOutline.SaveUDT(objRevisions.Revisions(RevisionID - 2), eCADCompType.PK, CptID - 1, 1)
                    End If
                End If
            Case "HK"
                If ctlOutline.Visible Then
                    If RevisionID < 2 Then
                        ctlOutline.SaveUDT(objRevisions.latest, eCADCompType.HK, CptID - 1)
                    Else
                        ctlOutline.SaveUDT(objRevisions.Revisions(RevisionID - 2), eCADCompType.HK, CptID - 1, 1)
                    End If
                End If
            Case "SK"
                If ctlOutline.Visible Then
                    If RevisionID < 2 Then
                        ctlOutline.SaveUDT(objRevisions.latest, eCADCompType.SK, CptID - 1)
                    Else
                        ctlOutline.SaveUDT(objRevisions.Revisions(RevisionID - 2), eCADCompType.SK, CptID - 1, 1)
                    End If
                End If
            Case "CI"
                If ctlOutline.Visible Then
                    If RevisionID < 2 Then
                        ctlOutline.SaveUDT(objRevisions.latest, eCADCompType.CI, CptID - 1)
                    Else
                        ctlOutline.SaveUDT(objRevisions.Revisions(RevisionID - 2), eCADCompType.CI, CptID - 1, 1)
                    End If
                End If
            Case "RI"
                If ctlOutline.Visible Then
                    If RevisionID < 2 Then
                        ctlOutline.SaveUDT(objRevisions.latest, eCADCompType.RI, CptID - 1)
                    Else
                        ctlOutline.SaveUDT(objRevisions.Revisions(RevisionID - 2), eCADCompType.RI, CptID - 1, 1)
                    End If
                End If
            Case "CG"
                If ctlOutline.Visible Then
                    If RevisionID < 2 Then
                        ctlOutline.SaveUDT(objRevisions.latest, eCADCompType.CG, CptID - 1)
                    Else
                        ctlOutline.SaveUDT(objRevisions.Revisions(RevisionID - 2), eCADCompType.CG, CptID - 1, 1)
                    End If
                End If
            Case "OO"
                If ctlOutline.Visible Then
                    If RevisionID < 2 Then
                        ctlOutline.SaveUDT(objRevisions.latest, eCADCompType.OO, CptID - 1)
                    Else
                        ctlOutline.SaveUDT(objRevisions.Revisions(RevisionID - 2), eCADCompType.OO, CptID - 1, 1)
                    End If
                End If
            ' Traces, filled areas, pads, "NN" text, vias and layers each have their own control.
            ' All of them use the same pattern: target revision, then zero-based index, then 1 for
            ' a stored revision.
            Case "TR"
                If ctlTrace.Visible Then
                    If RevisionID < 2 Then
                        ctlTrace.SaveUDT(objRevisions.latest, CptID - 1)
                    Else
                        ctlTrace.SaveUDT(objRevisions.Revisions(RevisionID - 2), CptID - 1, 1)
                    End If
                End If
            Case "FA"
                If ctlFilledArea.Visible Then
                    If RevisionID < 2 Then
                        ctlFilledArea.SaveUDT(objRevisions.latest, CptID - 1)
                    Else
                        ctlFilledArea.SaveUDT(objRevisions.Revisions(RevisionID - 2), CptID - 1, 1)
                    End If
                End If
            Case "PD"
                If ctlPad.Visible Then
                    If RevisionID < 2 Then
                        ctlPad.SaveUDT(objRevisions.latest, CptID - 1)
                    Else
                        ctlPad.SaveUDT(objRevisions.Revisions(RevisionID - 2), CptID - 1, 1)
                    End If
                End If
            Case "NN"
                If ctlText.Visible Then
                    If RevisionID < 2 Then
                        ctlText.SaveUDT(objRevisions.latest, CptID - 1)
                    Else
                        ctlText.SaveUDT(objRevisions.Revisions(RevisionID - 2), CptID - 1, 1)
                    End If
                End If
            Case "VA"
                If ctlVia.Visible Then
                    If RevisionID < 2 Then
                        ctlVia.SaveUDT(objRevisions.latest, CptID - 1)
                    Else
                        ctlVia.SaveUDT(objRevisions.Revisions(RevisionID - 2), CptID - 1, 1)
                    End If
                End If
            Case "LY"
                If ctlLayer.Visible Then
                    If RevisionID < 2 Then
                        ctlLayer.SaveUDT(objRevisions.latest, CptID - 1)
                    Else
                        ctlLayer.SaveUDT(objRevisions.Revisions(RevisionID - 2), CptID - 1, 1)
                    End If
                End If
        End Select

    End Sub


    ''' <summary>
    ''' Tree 1 takes the outline-tree path; any other byte takes the revision-tree path. The second
    ''' argument to StatusMessage is 0 with an empty string when clearing. Outline-tree warnings
    ''' pass 2 and revision change notes pass 1. Only the first board, Boards(0), is ever examined.
    ''' </summary>
    Private Sub ShowStatusMessage(Tree As Byte)
        ' An empty Catch ends the Try. Any exception, such as an index outside a collection,
        ' leaves the method quietly with the status bar unchanged.
        Try
            ' With zero or several items selected, nothing is shown and the current message stays.
            If objRevisions.nSelectedItems <> 1 Then Exit Sub

            Dim RevisionID As Integer = objRevisions.selectedItems(0).revisionID
            Dim ItemType As String = objRevisions.selectedItems(0).nodeType

            Dim CptID As Integer = objRevisions.selectedItems(0).cptID
            Dim InstID As Integer = objRevisions.selectedItems(0).instID

            If Tree = 1 Then    'outline tree
                Select Case ItemType
                    Case "BO"
                        ' A board with zero height in the latest data gets warning 407. Otherwise
                        ' the message is cleared.
                        If objRevisions.latest.objECAD.Boards(0).Height = 0 Then
                            StatusMessage(langStr(407), 2)
                        Else
                            StatusMessage("", 0)
                        End If
                    Case "CO"

                        ' With InstID 0, the component is looked up only when CptID is positive
                        ' and the board has components. "And" evaluates both sides, but both are
                        ' plain reads. CptID 1 reads Components(0), and a zero component height
                        ' gets warning 1238.
                        If InstID = 0 Then
                            If CptID > 0 And objRevisions.latest.objECAD.Boards(0).nComponents > 0 Then
                                If objRevisions.latest.objECAD.Boards(0).Components(CptID - 1).Height = 0 Then
                                    StatusMessage(langStr(1238), 2)
                                Else
                                    StatusMessage("", 0)
                                End If
                            Else
                                StatusMessage("", 0)
                            End If
                        Else
                            ' For an instance, InstID 2 reads Instances(1) of component CptID - 1.
                            ' An empty RefDes gets warning 476. A negative InstID only clears the
                            ' message.
                            If InstID > 0 Then

                                If objRevisions.latest.objECAD.Boards(0).Components(CptID - 1).Instances(InstID - 1).RefDes = "" Then

                                    StatusMessage(langStr(476), 2)
                                Else
                                    StatusMessage("", 0)
                                End If
                            Else
                                StatusMessage("", 0)
                            End If
                        End If
                    Case Else

                        StatusMessage("", 0)
                End Select
            Else    'revision tree
                ' The revision tree indexes Revisions(RevisionID - 1), so RevisionID 1 reads
                ' Revisions(0). A RevisionID of 0 or less skips every branch and leaves the
                ' existing message.
                If RevisionID > 0 Then
                    ' Holds the first instance, Instances(0), of the selected hole, keep-out,
                    ' keep-in, group or outline. Its Changed value picks the message.
                    Dim CurInst As clsInstance
                    Select Case ItemType
                        Case "BO"
                            ' A board whose shape in that revision has any extrusions gets message
                            ' 1412. Otherwise the message is cleared.
                            If objRevisions.Revisions(RevisionID - 1).objECAD.Boards(0).Shape.nExtrusions > 0 Then
                                StatusMessage(langStr(1412), 1)
                            Else
                                StatusMessage("", 0)
                            End If

                        Case "CO"
                            ' When either ID is 0 or less, no StatusMessage call is made and the
                            ' previous text remains. Only Inserted, Deleted, Moved and Rotated
                            ' have messages. Any other Changed value, Modified included, clears
                            ' the bar.
                            If CptID > 0 And InstID > 0 Then
                                Select Case objRevisions.Revisions(RevisionID - 1).objECAD.Boards(0).Components(CptID - 1).Instances(InstID - 1).Changed
                                    Case clsInstance.InstanceChanged.Inserted
                                        StatusMessage(langStr(474), 1)
                                    Case clsInstance.InstanceChanged.Deleted
                                        StatusMessage(langStr(475), 1)
                                    Case clsInstance.InstanceChanged.Moved
                                        StatusMessage(langStr(1394), 1)
                                    Case clsInstance.InstanceChanged.Rotated
                                        StatusMessage(langStr(1395), 1)
                                    Case Else
                                        StatusMessage("", 0)
                                End Select
                            End If
                        ' For holes, "NH" reads NonPlatedHoles and "PH" reads PlatedHoles, both at
                        ' index CptID - 1. Inserted, Deleted, Moved and Modified map to messages
                        ' 1404, 1396, 1400 and 1408.
                        Case "NH", "PH"
                            If CptID > 0 Then
                                If ItemType = "NH" Then
                                    CurInst = objRevisions.Revisions(RevisionID - 1).objECAD.Boards(0).NonPlatedHoles(CptID - 1).Instances(0)

                                Else
                                    CurInst = objRevisions.Revisions(RevisionID - 1).objECAD.Boards(0).PlatedHoles(CptID - 1).Instances(0)
                                End If

                                Select Case CurInst.Changed
                                    Case clsInstance.InstanceChanged.Inserted
                                        StatusMessage(langStr(1404), 1)
                                    Case clsInstance.InstanceChanged.Deleted
                                        StatusMessage(langStr(1396), 1)
                                    Case clsInstance.InstanceChanged.Moved
                                        StatusMessage(langStr(1400), 1)
                                    Case clsInstance.InstanceChanged.Modified
                                        StatusMessage(langStr(1408), 1)
                                    Case Else
                                        StatusMessage("", 0)
                                End Select
                            End If

                        ' Each keep-out code reads its own collection. "CK" has no case of its own
                        ' and reaches Case Else, which reads CompKeepOuts. The four change states
                        ' map to 1405, 1397, 1401 and 1409.
                        Case "CK", "RK", "VK", "TK", "PK", "SK", "HK"  'Keepouts
                            If CptID > 0 Then
                                Select Case ItemType
                                    Case "RK"
                                        CurInst = objRevisions.Revisions(RevisionID - 1).objECAD.Boards(0).RouteKeepOuts(CptID - 1).Instances(0)
                                    Case "VK"
                                        CurInst = objRevisions.Revisions(RevisionID - 1).objECAD.Boards(0).ViaKeepOuts(CptID - 1).Instances(0)
                                    Case "TK"
                                        CurInst = objRevisions.Revisions(RevisionID - 1).objECAD.Boards(0).TraceKeepOuts(CptID - 1).Instances(0)
                                    Case "PK"
                                        CurInst = objRevisions.Revisions(RevisionID - 1).objECAD.Boards(0).TestPKeepOuts(CptID - 1).Instances(0)
                                    Case "SK"
                                        CurInst = objRevisions.Revisions(RevisionID - 1).objECAD.Boards(0).SilkKeepOuts(CptID - 1).Instances(0)
                                    Case "HK"
                                        CurInst = objRevisions.Revisions(RevisionID - 1).objECAD.Boards(0).HoleKeepOuts(CptID - 1).Instances(0)
                                    Case "SM"
                                        CurInst = objRevisions.Revisions(RevisionID - 1).objECAD.Boards(0).SoldermaskKeepOuts(CptID - 1).Instances(0)
                                    Case Else
                                        CurInst = objRevisions.Revisions(RevisionID - 1).objECAD.Boards(0).CompKeepOuts(CptID - 1).Instances(0)
                                End Select

                                Select Case CurInst.Changed
                                    Case clsInstance.InstanceChanged.Inserted
                                        StatusMessage(langStr(1405), 1)
                                    Case clsInstance.InstanceChanged.Deleted
                                        StatusMessage(langStr(1397), 1)
                                    Case clsInstance.InstanceChanged.Moved
                                        StatusMessage(langStr(1401), 1)
                                    Case clsInstance.InstanceChanged.Modified
                                        StatusMessage(langStr(1409), 1)
                                    Case Else
                                        StatusMessage("", 0)
                                End Select
                            End If

                        ' "CI" reads CompKeepIns and "RI" reads RouteKeepIns. Their change states
                        ' map to 1406, 1398, 1402 and 1410.
                        Case "CI", "RI"  'Insets
                            If CptID > 0 Then
                                If ItemType = "CI" Then
                                    CurInst = objRevisions.Revisions(RevisionID - 1).objECAD.Boards(0).CompKeepIns(CptID - 1).Instances(0)
                                Else
                                    CurInst = objRevisions.Revisions(RevisionID - 1).objECAD.Boards(0).RouteKeepIns(CptID - 1).Instances(0)
                                End If

                                Select Case CurInst.Changed
                                    Case clsInstance.InstanceChanged.Inserted
                                        StatusMessage(langStr(1406), 1)
                                    Case clsInstance.InstanceChanged.Deleted
                                        StatusMessage(langStr(1398), 1)
                                    Case clsInstance.InstanceChanged.Moved
                                        StatusMessage(langStr(1402), 1)
                                    Case clsInstance.InstanceChanged.Modified
                                        StatusMessage(langStr(1410), 1)
                                    Case Else
                                        StatusMessage("", 0)
                                End Select
                            End If

                        ' "CG" reads CompGroups and "OO" reads OtherOutlines. Their change states
                        ' map to 1407, 1399, 1403 and 1411.
                        Case "CG", "OO"  'Groups or other outlines
                            If CptID > 0 Then
                                If ItemType = "CG" Then
                                    CurInst = objRevisions.Revisions(RevisionID - 1).objECAD.Boards(0).CompGroups(CptID - 1).Instances(0)
                                Else
                                    CurInst = objRevisions.Revisions(RevisionID - 1).objECAD.Boards(0).OtherOutlines(CptID - 1).Instances(0)
                                End If


                                Select Case CurInst.Changed
                                    Case clsInstance.InstanceChanged.Inserted
                                        StatusMessage(langStr(1407), 1)
                                    Case clsInstance.InstanceChanged.Deleted
                                        StatusMessage(langStr(1399), 1)
                                    Case clsInstance.InstanceChanged.Moved
                                        StatusMessage(langStr(1403), 1)
                                    Case clsInstance.InstanceChanged.Modified
                                        StatusMessage(langStr(1411), 1)
                                    Case Else
                                        StatusMessage("", 0)
                                End Select
                            End If

                        ' Any other node type in the revision tree, such as traces, pads or
                        ' layers, clears the status bar.
                        Case Else
                            StatusMessage("", 0)
                    End Select
                End If
            End If


        Catch ex As Exception
        End Try
    End Sub


#End Region

End Class
