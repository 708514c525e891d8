Imports System.ComponentModel
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions

Imports System.Reflection
Imports DevComponents.DotNetBar
Imports System.Linq
Imports System.IO
Imports swCADFunc.clsKiCadFunc
Imports System
Imports cwUDTDEF
Imports cwLanguage.clsLanguage


Partial Public Class clsSWFunc

#Region "ExportAssembly class as ECAD"



    'Holes Modified by the user with the X3_Pro editor

    'Holes geometric parameters and coordinates modified by the user with the X3_Pro editor
    'Clean Modified and Moved list, Call this sub when user choose new file without Save or Aborted saving or Processed File changed
    Public Sub CleanPreviousModifiedHoleList()
        If Not IsNothing(objModifiedHolesList) Then
            ' Only the contents are emptied. The list objects stay in place for later reuse.
            objModifiedHolesList.listNonPlatedHoles.Clear()
            objModifiedHolesList.listPlatedHoles.Clear()
        End If
        If Not IsNothing(ObjModifiedHoleParameterList) Then
            ObjModifiedHoleParameterList.listNonPlatedHoles.Clear()
            ObjModifiedHoleParameterList.listPlatedHoles.Clear()
        End If
    End Sub


    ''' <summary>
    ''' Export the assembly structure as ECAD
    ''' </summary>
    ''' <returns>the Revisions object</returns>
    ''' <remarks></remarks>
    Public Function ExportAssembly(ByRef Success As Boolean, Optional ByVal Lightweight As Boolean = False, Optional ByRef IsBoardPresent As Boolean = True) As clsECADRevisions

        Dim oRevisions As New clsECADRevisions
        oRevisions.Revisions(0).Owner = clsRevision.RevisionOwner.cwX
        ' An existing objSWModel is reused as is. The active document is read only when the field
        ' is Nothing.
        If objSWModel Is Nothing Then objSWModel = Me.GetActiveModelDoc2
        If Not objSWModel Is Nothing And Not Me.IsEmpty Then

            Dim swRootComp As Component2
            Dim boolstatus As Boolean
            Dim swFeature As Feature
            Dim rootItem As SolidWorks.Interop.sldworks.TreeControlItem
            Dim containingDocName As String

            ' These values are reset so a board, RefDes list or Z range from an earlier export
            ' cannot carry into this one. BoardZCtr is not reset because it is always recomputed
            ' from BoardZMin and BoardZMax.
            objBoardComponent = Nothing
            RefDesList.Clear()
            IndexerList.Clear()

            Me.AttributeType = 0
            Me.BoardZMin = 0
            Me.BoardZMax = 0

            containingDocName = Me.GetActiveDocName()

            'Traverse assembly and find all components
            swRootComp = Me.objSWModel.GetActiveConfiguration.GetRootComponent
            Dim FirstTreeItem As SolidWorks.Interop.sldworks.TreeControlItem = Me.objSWModel.FeatureManager.GetFeatureTreeRootItem
            Dim ProjectTitle As String = GetBoardName()

            AssyAlignment = GetCurrentAssyAlignment()

            If objSWModel.GetType = swDocumentTypes_e.swDocASSEMBLY Then
                boolstatus = True
                RaiseEvent SendFeedback(langStr(1200, containingDocName), 14)
                If Lightweight = True Then
                    ' This first pass runs with BoardOnly = True and must come before the
                    ' component pass. The board Z range stored below is read after it.
                    TraverseAssembly(oRevisions.objECAD, swRootComp, True, Lightweight)
                Else
                    TraverseAssembly(oRevisions.objECAD, swRootComp, True, Lightweight, FirstTreeItem)
                End If

                ' objBoardComponent was cleared above, so Nothing here means the board pass did
                ' not set it. The function returns without touching Success.
                If objBoardComponent Is Nothing Then
                    RaiseEvent SendFeedback(langStr(1204, containingDocName), 15)
                    Return Nothing
                Else
                    oRevisions.objECAD.Boards(0).BoardZMin = BoardZMin
                    oRevisions.objECAD.Boards(0).BoardZMax = BoardZMax
                    ' This is the midpoint of the board thickness. For example, a ZMin of 0 and a
                    ' ZMax of 1.6 give 0.8.
                    BoardZCtr = (BoardZMax - BoardZMin) / 2 + BoardZMin
                End If

                RaiseEvent SendFeedback(langStr(603, containingDocName), 14)
                If Lightweight = True Then
                    TraverseAssembly(oRevisions.objECAD, swRootComp, False, Lightweight)
                Else
                    TraverseAssembly(oRevisions.objECAD, swRootComp, False, Lightweight, FirstTreeItem)
                End If

                'if selected ignore all components without RefDes
                If Not cwOPTDEF.clsOptions.Instance.IgnoreWithoutRefDes Then
                    'Generate new Ref des for components without RefDes
                    GenerateNewRefDesForUnknownComponentInstances(oRevisions.objECAD)
                Else
                    'modify the component table instances removing all Component ref to components with Ref Des Unknown
                    Dim listCompToDelete As New List(Of clsComponent)
                    For Each objComp As clsComponent In oRevisions.objECAD.Boards(0).Components
                        Dim listCompInst As New List(Of clsInstance)
                        For Each objInst As clsInstance In objComp.Instances
                            ' An instance is dropped only when its RefDes is exactly "UK"; a null
                            ' or empty RefDes is kept. The expression reads as (RefDes = "UK") =
                            ' False.
                            If String.IsNullOrEmpty(objInst.RefDes) = True Or objInst.RefDes = "UK" = False Then listCompInst.Add(objInst)
                        Next

                        If listCompInst.Count > 0 Then
                            'There are Ref Des into the component table so update them
                            objComp.Instances = New clsInstance(listCompInst.Count - 1) {}
                            ' nInstances must stay equal to the array length, because both are
                            ' rewritten together.
                            objComp.nInstances = listCompInst.Count
                            Dim i As Integer = 0
                            For Each objInst As clsInstance In listCompInst
                                objComp.Instances(i) = objInst
                                i += 1
                            Next
                        Else
                            'There are not Components with Ref Des so delete the component from the table
                            listCompToDelete.Add(objComp)
                        End If
                    Next
                    'Now Delete all the elementes in the list
                    If listCompToDelete.Count > 0 Then
                        Dim index As Integer = 0
                        ' The upper bound is the kept count minus one. If every component is
                        ' deleted this is -1, which gives an empty array.
                        Dim newArray(oRevisions.objECAD.Boards(0).Components.Count - listCompToDelete.Count - 1) As clsComponent
                        For ndx = 0 To (oRevisions.objECAD.Boards(0).Components.Count - 1)
                            'Check if the component is inside the deleted list
                            Dim canAdd As Boolean = False
                            For i = 0 To listCompToDelete.Count - 1
                                'Same component ? if yes Remove it
                                If listCompToDelete.Item(i).Name = oRevisions.objECAD.Boards(0).Components(ndx).Name Then canAdd = True : Exit For
                            Next
                            'Add to the new array
                            If Not canAdd Then
                                newArray(index) = oRevisions.objECAD.Boards(0).Components(ndx)
                                index += 1
                            End If
                        Next

                        'Update the Component table in the ECAD object
                        oRevisions.objECAD.Boards(0).Components = newArray
                        ' nComponents is kept equal to the new array length.
                        oRevisions.objECAD.Boards(0).nComponents = newArray.Count
                    End If
                End If

                swRootComp = Nothing

            Else
                boolstatus = False
                RaiseEvent SendFeedback(langStr(604, containingDocName), 15)

                Success = AddComponentsGeometryToObjECAD(oRevisions.objECAD, swRootComp, True, Lightweight, _
                    If(cwOPTDEF.clsOptions.Instance.SilhouetteEdges, True, False))


                oRevisions.objECAD.Boards(0).BoardZMin = BoardZMin
                oRevisions.objECAD.Boards(0).BoardZMax = BoardZMax
                BoardZCtr = (BoardZMax - BoardZMin) / 2 + BoardZMin

                Success = AddComponentsGeometryToObjECAD(oRevisions.objECAD, swRootComp, False, Lightweight, 1)

            End If

            ' Rotation runs after both passes, so every collected entity is affected, and before
            ' annotations are read.
            If objExpWizard.ReverseOrientation Then RotateAllBoardEntities(oRevisions)

            Me.objSWModel = GetActiveModelDoc2()

            ' boolstatus is True only on the assembly path, so annotations and the native file
            ' path are collected only for assemblies.
            If ((Not Me.objSWModel Is Nothing) And (boolstatus = True)) Then
                Call GetComponentAnnotations(oRevisions.objECAD, Me.objSWModel)
                oRevisions.MCADNativeFilePath = Me.objSWModel.GetPathName
            End If


            RaiseEvent SendFeedback(langStr(605), 16)

            ' BoardName takes the document name, while Title takes GetBoardName, captured before
            ' traversal.
            oRevisions.BoardName = containingDocName
            oRevisions.Title = ProjectTitle

            ' A default board layer is added only when no layer exists and at least one board
            ' does.
            If oRevisions.objECAD.nLayers = 0 And oRevisions.objECAD.nBoards > 0 Then
                Dim aLayer = oRevisions.objECAD.AddLayer
                aLayer.type = clsLayer.layerType.cuWorksBoard
                aLayer.name = langStr(1501) & " " & oRevisions.objECAD.nLayers
                aLayer.number = oRevisions.objECAD.nLayers
                ' Rounding to 6 decimals removes floating noise. For example, a span of
                ' 1.6000000001 becomes 1.6.
                aLayer.height = Math.Round(BoardZMax - BoardZMin, 6)
                'Modify Z min of all extrussions define by Min or Max set to worksboard to ziro
                For i As Integer = 0 To oRevisions.objECAD.Boards(0).Shape.nExtrusions - 1
                    ' This is an exact Double comparison. Only extrusions spanning exactly the
                    ' board Z range are redefined: the top from layer 0 and the bottom as a plain
                    ' Z value.
                    If oRevisions.objECAD.Boards(0).Shape.Extrusions(i).zMin = BoardZMin _
                        And oRevisions.objECAD.Boards(0).Shape.Extrusions(i).zMax = BoardZMax Then
                        oRevisions.objECAD.Boards(0).Shape.Extrusions(i).zMaxDef = clsExtrusion.enmZdefinition.FromLayer
                        oRevisions.objECAD.Boards(0).Shape.Extrusions(i).zMaxLayer = 0
                        oRevisions.objECAD.Boards(0).Shape.Extrusions(i).zMinDef = clsExtrusion.enmZdefinition.ValueZ
                        oRevisions.objECAD.Boards(0).Shape.Extrusions(i).zMinLayer = 0
                    End If
                Next
            End If

            RaiseEvent SendFeedback(langStr(1115), 8)

            Success = True
            Return oRevisions
        Else
            ' A model that exists but is empty only clears IsBoardPresent, with no feedback.
            ' Feedback is raised only when there is no model at all.
            If Not objSWModel Is Nothing Then
                IsBoardPresent = False
            Else
                RaiseEvent SendFeedback(langStr(1206), 7)
                RaiseEvent SendFeedback(langStr(1115), 8)
            End If
            Success = False
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Check if the assembly contains the board component
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function FoundBoardComponent() As Boolean
        Dim swRootComp As Component2
        Dim swFeature As Feature
        Dim oRevision As New clsECADRevisions

        Try
            objSWModel = Me.GetActiveModelDoc2()
            objBoardComponent = Nothing
            If Me.objSWModel.GetType = swDocumentTypes_e.swDocASSEMBLY Then
                'Traverse assembly and find all components
                swRootComp = Me.objSWModel.GetActiveConfiguration.GetRootComponent
                ' This is a lightweight traversal without a tree item, so the recursive
                ' GetChildren path is used.
                TraverseAssembly(oRevision.objECAD, swRootComp, True, True)
                'Check the board
                If objBoardComponent Is Nothing Then
                    SetCurrentAssyAlignment(cwUDTDEF.clsECADRevisions.enmAlignment.notDefined)
                    Return False
                Else
                    Return True
                End If
            Else
                Return False
            End If

        Catch
            SetCurrentAssyAlignment(cwUDTDEF.clsECADRevisions.enmAlignment.notDefined)
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Get the active model
    ''' </summary>
    ''' <returns>the active loaded model if exists</returns>
    ''' <remarks></remarks>
    Private Function GetActiveModelDoc2() As ModelDoc2
        Dim swModel As ModelDoc2 = Nothing
        Dim swComp As Component2
        Dim swSelectedObject As Object
        Try
            swModel = objSWApp.ActiveDoc
            If IsNothing(swModel) = False Then
                swSelectedObject = Nothing
                Dim swSelMgr As SelectionMgr = swModel.SelectionManager
                ' A nonzero count is taken as True. Selection indices start at 1, so only the
                ' first selected object is considered.
                If swSelMgr.GetSelectedObjectCount2(0) Then
                    swSelectedObject = swSelMgr.GetSelectedObject(1)
                End If
                ' If a component is selected, its own model document is returned instead of the
                ' active document. Every caller, including the refresh after export, then works on
                ' that component.
                If IsNothing(swSelectedObject) = False Then
                    If TypeOf (swSelectedObject) Is Component2 Then
                        swComp = swSelMgr.GetSelectedObjectsComponent3(1, 0)
                        If Not IsNothing(swComp) Then swModel = swComp.GetModelDoc2
                    End If
                End If
            End If
        Catch ex As Exception
            ' After an error, whatever swModel held at that point is still returned.
            MsgBox("Error getting active modelDoc2: " + ex.ToString)
        End Try
        Return swModel
    End Function

    Private Sub AddToComponentArray(ByRef arrTreeChildComponents As Component2(), ByRef numberOfTreeChildComponents As Integer, _
                       ByRef n As Integer, ByRef numberOfChildren As Integer, ByVal obj As Object)
        numberOfTreeChildComponents += 1
        ' ReDim to the count leaves the upper bound equal to the count, so one trailing slot stays
        ' Nothing. Readers iterate only to count - 1.
        ReDim Preserve arrTreeChildComponents(numberOfTreeChildComponents)
        arrTreeChildComponents(numberOfTreeChildComponents - 1) = obj

        ' n is raised after reporting, so the first progress value sent is the starting value of
        ' n.
        RaiseEvent SendProgress(n, numberOfChildren)
        n += 1
    End Sub

    'When traversing through an assembly, the FeatureManager tree is much more efficient
    'to traverse than the GetChildren() method on a Component2. Traverse the items AFTER
    'the ProfileFeature except tree items that are direct children of the ProfileFeature.
    '= These direct children (seeMates, Mirror, etc.) cannot be components.
    '- These do not need to be traversed repetitively. 
    '= Identifying the index of the first tree item to traverse
    '  (treeChildCount+1) reduces traversal time by N-folds in large
    '  assemblies where N is the number of patterns and combine operations.
    'To process a tree item (GetFeatureTreeRootItem())
    ' + Can return a Component2 object via TreeControlItem.GetObject().
    '- Does not return a Component2 object if the tree item is not a component name (MateGroup).
    '- Does not return a Component2 object if the component is suppressed, since
    '  suppressed components are not loaded.
    'Processes a TreeItem as determined by the object type of the tree item
    Private Sub ProcessFeature(ByRef arrTreeChildComponents As Component2(), _
                            ByRef numberOfTreeChildComponents As Integer, _
                            ByRef n As Integer, ByRef numberOfChildren As Integer, ByVal treeItem As TreeControlItem)

        Dim tree_item As TreeControlItem
        tree_item = treeItem.GetFirstChild
        Dim item_type As Long
        Dim next_item As TreeControlItem
        While Not IsNothing(tree_item)
            Dim isCompItem As Boolean = False

            Select Case (tree_item.ObjectType)
                Case swTreeControlItemType_e.swFeatureManagerItem_Feature
                    ProcessFeature(arrTreeChildComponents, numberOfTreeChildComponents, n, numberOfChildren, tree_item)
                Case swTreeControlItemType_e.swFeatureManagerItem_Component
                    ' Component items are collected without descending into their children. Only
                    ' feature items are walked recursively.
                    isCompItem = True
                    AddToComponentArray(arrTreeChildComponents, numberOfTreeChildComponents, n, numberOfChildren, tree_item.Object)
            End Select
            next_item = tree_item.GetNext
            ' When a non-component, non-feature item has no next sibling, the walk continues into
            ' that item's first child instead of ending. Feature items were already walked above.
            If (Not isCompItem) And (tree_item.ObjectType <> swTreeControlItemType_e.swFeatureManagerItem_Feature) And (IsNothing(next_item)) Then
                tree_item = tree_item.GetFirstChild
            Else
                tree_item = next_item
            End If
        End While

    End Sub


    ''' <summary>
    ''' Traverse the active assembly, looking for components
    ''' </summary>
    ''' <param name="swComp"></param>
    ''' <remarks></remarks>
    Private Sub TraverseAssembly(ByRef objECAD As clsUDTDEF, ByVal swComp As Component2, ByVal BoardOnly As Boolean, ByVal Lightweight As Boolean, _
                                 Optional ByRef RootTreeItem As TreeControlItem = Nothing)


        Dim swChildComponent As Component2 = Nothing
        Dim vChildComp As Object
        Dim ret As Boolean = False
        Dim swModel As ModelDoc2 = Nothing
        Dim n As Integer
        Dim m As Integer
        Dim swFeatType As Long
        Dim bCancel As Boolean
        Dim pPath As String

        Dim arrTreeChildComponents As Component2() = Nothing
        Dim numberOfTreeChildComponents As Integer = 0


        bCancel = False
        If Not IsNothing(RootTreeItem) Then
            'FeatureManager tree traversal algorithm: avoids using GetChildren.
            n = 1
            vChildComp = swComp.GetChildren()
            If IsNothing(vChildComp) = False Then
                ' m is the number of direct children of the root and serves only as the progress
                ' total. It stays 0 when GetChildren returns Nothing.
                m = UBound(vChildComp) + 1
            End If
            ' Traverse the Feature Manager tree for components.
            Dim nextItem As SolidWorks.Interop.sldworks.TreeControlItem
            ' The first child of the root is skipped. The walk starts from its next sibling.
            Dim tree_item As SolidWorks.Interop.sldworks.TreeControlItem = RootTreeItem.GetFirstChild
            If Not IsNothing(tree_item) Then
                nextItem = tree_item.GetNext
                While Not IsNothing(nextItem)
                    If Not String.IsNullOrEmpty(nextItem.Text) Then
                        Dim s As String = langStr(2910)
                        ' Items whose text equals langStr(2910) are passed over without
                        ' processing.
                        If nextItem.Text = s Then nextItem = nextItem.GetNext : Continue While
                    End If
                    swFeatType = nextItem.ObjectType
                    Select Case (swFeatType)
                        Case swTreeControlItemType_e.swFeatureManagerItem_Feature
                            ProcessFeature(arrTreeChildComponents, numberOfTreeChildComponents, n, m, nextItem)
                        Case swTreeControlItemType_e.swFeatureManagerItem_Component
                            AddToComponentArray(arrTreeChildComponents, numberOfTreeChildComponents, n, m, nextItem.Object)
                    End Select
                    nextItem = nextItem.GetNext
                End While
                'For comp list we don't need the component here just the model
                ' Loop to traverse the model tree to resolve all components, ignoring suppressed.
                For i As Integer = 0 To numberOfTreeChildComponents - 1
                    swChildComponent = arrTreeChildComponents(i)
                    If swChildComponent Is Nothing Then Continue For
                    swModel = swChildComponent.GetModelDoc2

                    'check if component ok
                    CheckConfigurationAndAddGeometry(objECAD, BoardOnly, Lightweight, swChildComponent, swModel, bCancel)

                    ' bCancel becomes True only after the board is found in a BoardOnly pass, so
                    ' the remaining components are not checked.
                    If bCancel Then Exit For
                Next
            End If
        ElseIf Not IsNothing(swComp) Then

            vChildComp = swComp.GetChildren()
            If IsNothing(vChildComp) = False Then
                m = UBound(vChildComp) + 1
                For n = 1 To m
                    ' The COM array is zero-based, while n stays one-based for progress reporting.
                    swChildComponent = vChildComp(n - 1)
                    swModel = swChildComponent.GetModelDoc2

                    'check if component ok
                    CheckConfigurationAndAddGeometry(objECAD, BoardOnly, Lightweight, swChildComponent, swModel, bCancel)

                    ' bCancel is local to each call, so it ends only this level's loop. The
                    ' caller's loop goes on to its next child.
                    If bCancel Then Exit For

                    RaiseEvent SendProgress(n, m)
                    ' This recursion descends into every child whether it is a part or a
                    ' sub-assembly.
                    TraverseAssembly(objECAD, swChildComponent, BoardOnly, Lightweight)
                Next
            End If

        End If


    End Sub

    ''' <summary>
    ''' Check if the configuration of the component match with the export options selections
    ''' </summary>
    ''' <param name="objECAD">the main UDT obj reference</param>
    ''' <param name="BoardOnly">if enabled only board is parsed</param>
    ''' <param name="objCurrentComponent">the current component to be parsed</param>
    ''' <param name="objCurrentModelDoc">the current modeldoc related to the current component</param>
    ''' <param name="exitFunc">If the Components board is found exit from current sub and recursivity</param>
    ''' <remarks></remarks>
    Private Function CheckConfigurationAndAddGeometry(ByRef objECAD As clsUDTDEF, ByVal BoardOnly As Boolean, ByVal Lightweight As Boolean, ByRef objCurrentComponent As Component2, ByRef objCurrentModelDoc As ModelDoc2, ByRef exitFunc As Boolean)
        'if the component has a modeldoc check the Configuration, skip only the read only components
        If Not objCurrentModelDoc Is Nothing AndAlso (objCurrentModelDoc.GetType = swDocumentTypes_e.swDocPART And Not objCurrentModelDoc.IsOpenedViewOnly Or
            cwOPTDEF.clsOptions.Instance.UseNewIDX3Project And objCurrentModelDoc.GetType = swDocumentTypes_e.swDocASSEMBLY And
            ((cwOPTDEF.clsOptions.Instance.IsSwXDotWorks Or cwOPTDEF.clsOptions.Instance.Is3DEXPConnector) And cwOPTDEF.clsOptions.Instance.SW3DExperienceState = 1)) Then

            ' This flag is reset for every qualifying component. It becomes True only when the
            ' referenced configuration has a custom property named as PropCompHeight.
            bringCompInstanceHeight = False
            'Check the Component Number Height
            Dim selConfig As Configuration = objCurrentModelDoc.GetConfigurationByName(objCurrentComponent.ReferencedConfiguration)
            Dim aKeys As Object = New Object(), aValues As Object = New Object(), aTypes As Object = New Object()
            selConfig.GetCustomProperties(aKeys, aValues, aTypes)

            If Not IsNothing(aKeys) Then
                For Each aAtt As String In aKeys
                    'check iF the custom property name match with the custom property name in the options
                    If aAtt = cwOPTDEF.clsOptions.Instance.PropCompHeight Then bringCompInstanceHeight = True : Exit For
                Next
            End If


            If AddComponentsGeometryToObjECAD(objECAD, objCurrentComponent, BoardOnly, Lightweight, If(cwOPTDEF.clsOptions.Instance.SilhouetteEdges, True, False)) Then
                If BoardOnly Then
                    Dim nameObj As String = objCurrentComponent.Name2
                    RaiseEvent SendFeedback(langStr(1201, nameObj), 14)
                    ' exitFunc is only ever set to True here, never cleared. Once the board is
                    ' found it stays set for the rest of the caller's loop.
                    exitFunc = True
                End If
            End If
        End If

    End Function


    ''' <summary>
    ''' Check if the active loaded part/assy is empty
    ''' </summary>
    ''' <returns>true if it is empty</returns>
    ''' <remarks></remarks>
    Private Function IsEmpty() As Boolean
        Dim vBodies As Object

        'Check if there is an active model
        If objSWModel Is Nothing Then Return False

        If objSWModel.GetType = swDocumentTypes_e.swDocASSEMBLY Then

            Dim vComps As Object = DirectCast(objSWModel, AssemblyDoc).GetComponents(True)

            If Not IsNothing(vComps) Then
                For Each compo As Component2 In vComps
                    ' Only components with a file path and a suppression state other than 0 count
                    ' as content. A component in state 0 leaves the assembly treated as empty.
                    If compo.GetPathName <> "" And compo.GetSuppression <> 0 Then
                        Return False
                    End If
                Next
            End If

            Return True
        ElseIf objSWModel.GetType = swDocumentTypes_e.swDocPART Then
            ' A part is empty only when GetBodies2 returns Nothing. Document types other than part
            ' or assembly are never treated as empty.
            vBodies = DirectCast(objSWModel, PartDoc).GetBodies2(swBodyType_e.swAllBodies, False)
            If IsNothing(vBodies) Then Return True
        End If

        Return False
    End Function
#End Region

End Class
