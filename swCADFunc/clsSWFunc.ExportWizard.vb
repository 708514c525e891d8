' Connects the open SolidWorks document to an export wizard shown in one task pane and to a second
' task pane that hosts tree views and a 3D panel. Handlers for objExpWizard events pass selections
' into the wizard's feature list and generate hole names from the geometry of the active part or
' of the first top-level assembly component that yields some. They also write custom names and
' checkbox states to document custom properties and read them back, keyed as a feature name plus
' "_ExportedName" or "_CBState". Shared fields such as objSWModel, objModifiedHolesList and
' objModifiedKeepoutsList carry state from one handler to the next. The flags TaskPaneAdded and
' UDTTreeTaskPaneAdded decide whether a pane view is created, reused or deleted.
Imports cwOPTDEF.clsCWOptDef
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorksTools
Imports SolidWorksTools.File
Imports cwLanguage.clsLanguage
Imports System.Math

Partial Public Class clsSWFunc

#Region "Declarations"

    ''' <summary>
    ''' Raised with the holes list the wizard handed back, only after that list's names and checkbox
    ''' states have been written to the document.
    ''' </summary>
    Public Event FillMainFormHolesList As FillMainFormHolesListEventHandler

#End Region

#Region "Show Task Pane"

    ''' <summary>
    ''' Returns False when no document is active or when any step throws. Otherwise it creates the
    ''' pane view once, hosts the shared main control once and adds either the 3D panel tab or a
    ''' tree. isBaseline chooses between the two tree slots only when no 3D panel is given.
    ''' </summary>
    Public Function ShowUDTTreeWizard(ByRef experiencePanel3D As Uc3DEXPPanel, ByRef udtTree As cwUDTTree.ctlUDTTree, ByRef objRevisions As cwUDTDEF.clsECADRevisions, isBaseline As Boolean) As Boolean

        Dim rect As New RECT
        Dim Title As String

        Try
            ' Refreshes the shared model field; GetComponentsRefDesList reads objSWModel without
            ' querying the application itself.
            objSWModel = objSWApp.ActiveDoc
            If objSWModel Is Nothing Then
                Return False
            End If

            Dim thisAssembly As Reflection.Assembly
            Dim myHandler As BitmapHandler
            thisAssembly = Reflection.Assembly.GetAssembly(Me.GetType())
            myHandler = New BitmapHandler
            ' Six icon files, one for each bundled size from 20 to 128 pixels, in ascending order
            ' for CreateTaskpaneView3.
            Dim Icons(5) As String
            Icons(0) = myHandler.CreateFileFromResourceBitmap("swCADFunc.FeatureManager_20.png", thisAssembly)
            Icons(1) = myHandler.CreateFileFromResourceBitmap("swCADFunc.FeatureManager_32.png", thisAssembly)
            Icons(2) = myHandler.CreateFileFromResourceBitmap("swCADFunc.FeatureManager_40.png", thisAssembly)
            Icons(3) = myHandler.CreateFileFromResourceBitmap("swCADFunc.FeatureManager_64.png", thisAssembly)
            Icons(4) = myHandler.CreateFileFromResourceBitmap("swCADFunc.FeatureManager_96.png", thisAssembly)
            Icons(5) = myHandler.CreateFileFromResourceBitmap("swCADFunc.FeatureManager_128.png", thisAssembly)

            Title = langStr(1727)

            ' Reusing the cached view makes repeated calls add content to one pane instead of
            ' opening a new pane each time.
            If IsNothing(swTaskPaneUDTTree) Then
                swTaskPaneUDTTree = objSWApp.CreateTaskpaneView3(Icons, "CircuitWorks Collaboration")
            End If

            ' Only RemoveUDTTreeWizard clears this flag, and it also drops the control, so the
            ' next call builds a fresh control and hosts it again.
            If UDTTreeTaskPaneAdded = False Then
                If mainUserControl Is Nothing Then
                    mainUserControl = New MainUserControl()
                End If
                ' Reading Handle creates the control's window if it does not yet exist, so the
                ' pane can embed it by its 64-bit handle.
                swTaskPaneUDTTree.DisplayWindowFromHandlex64(mainUserControl.Handle.ToInt64)
                UDTTreeTaskPaneAdded = True
            End If

            ' A 3D panel takes precedence; when one is given, udtTree and objRevisions are not
            ' used.
            If Not experiencePanel3D Is Nothing Then
                mainUserControl.Add3DEXPTab(experiencePanel3D)
            Else
                If isBaseline Then
                    mainUserControl.AddTree1(udtTree, objRevisions)
                Else
                    mainUserControl.AddTree2(udtTree, objRevisions)
                End If
            End If

            'setup the callouts
            If Not swTaskPaneUDTTree Is Nothing Then
                ' Fits the control to the pane's client area, for example Left 0, Right 300, Top
                ' 0, Bottom 600 gives 300 by 600. If GetClientRect fails, the control keeps its
                ' current size.
                If GetClientRect(swTaskPaneUDTTree.GetTaskpaneViewWndx64, rect) Then
                    Dim width As Integer = rect.Right - rect.Left
                    Dim height As Integer = rect.Bottom - rect.Top

                    mainUserControl.Size = New Size(width, height)
                End If
            End If

            Return True

        Catch e As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Appends the component references found at the top level of the feature tree to the caller's
    ''' list, and only when the model is an assembly. objSWModel is used as last set elsewhere and
    ''' is not refreshed here. Without an active configuration, the method returns and leaves the
    ''' list unchanged.
    ''' </summary>
    Public Sub GetComponentsRefDesList(ByRef objRefDesList As List(Of String))
        Dim swAssemblyComponent As Component2
        Dim swRootComponent As Component2
        Dim swConfig As Configuration
        Dim RootTreeItem As TreeControlItem
        Dim swFeatMngr As FeatureManager

        swConfig = objSWModel.GetActiveConfiguration()
        If swConfig Is Nothing Then Return
        swRootComponent = swConfig.GetRootComponent()
        swAssemblyComponent = swRootComponent

        swFeatMngr = objSWModel.FeatureManager
        RootTreeItem = swFeatMngr.GetFeatureTreeRootItem

        ' Passing the tree root selects the feature-tree branch of the traversal, so only items
        ' listed under the root are read, not the whole component hierarchy.
        If objSWModel.GetType = SolidWorks.Interop.swconst.swDocumentTypes_e.swDocASSEMBLY Then
            TraverseAssemblyForReferenceDesignators(objRefDesList, swAssemblyComponent, RootTreeItem)
        End If

    End Sub

    ''' <summary>
    ''' Works in one of two modes. Given a tree item, it walks the sibling items under that root and
    ''' reads the reference of each item whose ObjectType is 2, cast to Component2. Without one, it
    ''' walks swComp's children depth first and adds each child's non-empty reference before
    ''' descending. The list is only appended to, never cleared or checked for duplicates.
    ''' </summary>
    Public Sub TraverseAssemblyForReferenceDesignators(ByRef inRefDesList As List(Of String), swComp As Component2, Optional ByRef RootTreeItem As TreeControlItem = Nothing)
        Dim vChildComp As Object
        Dim swChildComp As Component2 = Nothing
        Dim bNextChildComp As System.Boolean
        Dim nCountComp As Integer = 0
        Dim iItemCount As System.Int32 = 0
        Dim CurrentItem As TreeControlItem
        Dim NextItem As TreeControlItem

        If IsNothing(RootTreeItem) = False Then
            vChildComp = swComp.GetChildren
            If Not vChildComp Is Nothing Then
                iItemCount = UBound(vChildComp) + 1
            End If

            CurrentItem = RootTreeItem.GetFirstChild
            If (IsNothing(CurrentItem) = False) Then

                ' The first child serves only as the starting point; reading begins at its next
                ' sibling and continues until GetNext returns Nothing.
                NextItem = CurrentItem.GetNext

                While (IsNothing(NextItem) = False)
                    If NextItem.ObjectType = 2 Then
                        Dim compName As String = CType(NextItem.Object, Component2).ComponentReference

                        ' Items with an empty reference are skipped rather than added as blank
                        ' entries.
                        If Not String.IsNullOrEmpty(compName) Then
                            inRefDesList.Add(compName)
                        End If
                    End If
                    NextItem = NextItem.GetNext
                End While
            End If

        Else
            ' A Nothing component ends this branch without adding anything.
            If (IsNothing(swComp) = False) Then
                vChildComp = swComp.GetChildren
                If Not vChildComp Is Nothing Then
                    iItemCount = UBound(vChildComp) + 1
                End If
                ' When a component has no children, iItemCount stays 0 and the loop body never
                ' runs, which is what ends the recursion at leaves.
                For i% = 0 To iItemCount - 1
                    swChildComp = vChildComp(i%)
                    Dim refDes As String = swChildComp.ComponentReference

                    If Not String.IsNullOrEmpty(refDes) Then
                        inRefDesList.Add(refDes)
                    End If

                    ' The recursive call passes no tree item, so deeper levels stay in component
                    ' mode. For a root with children A (which has child C) and B, the list grows
                    ' A, C, B, and the root's own reference is never added.
                    TraverseAssemblyForReferenceDesignators(inRefDesList, swChildComp)
                Next i%

            End If
        End If


    End Sub
#End Region

    ''' <summary>
    ''' Acts only while the export pane is marked added. It cancels the wizard's pending work before
    ''' disposing it, deletes the view, then clears the flag so a repeated call does nothing.
    ''' </summary>
    Public Sub RemoveExportWizard()
        If TaskPaneAdded Then
            If Not objExpWizard Is Nothing Then
                objExpWizard.RequestCancel()
                objExpWizard.Dispose()
            End If
            If Not swTaskPane Is Nothing Then
                swTaskPane.DeleteView
                swTaskPane = Nothing
            End If
            TaskPaneAdded = False
        End If
    End Sub
    ''' <summary>
    ''' Clearing mainUserControl here makes the next ShowUDTTreeWizard create a new control. The
    ''' flag is cleared even when the view reference was already Nothing.
    ''' </summary>
    Public Sub RemoveUDTTreeWizard()
        If UDTTreeTaskPaneAdded Then
            If Not swTaskPaneUDTTree Is Nothing Then
                swTaskPaneUDTTree.DeleteView
                mainUserControl = Nothing
                swTaskPaneUDTTree = Nothing
            End If
            UDTTreeTaskPaneAdded = False
        End If
    End Sub

    ''' <summary>
    ''' Passes the caller's type name through unchanged with ComponentType None; does nothing unless
    ''' the export pane is added and the wizard exists.
    ''' </summary>
    Public Sub AddSelectionToTaskPane(ByRef SWFeature As Object, ByVal selObjType As String)
        If TaskPaneAdded Then
            If Not objExpWizard Is Nothing Then
                objExpWizard.AddFeatureToList(SWFeature, selObjType, cwUDTDEF.clsBaseComponent.ComponentType.None)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Maps four selection types to the type names the wizard expects and returns True only when
    ''' one of them was added. Any other type, or no active pane, leaves the wizard's list unchanged
    ''' and returns False.
    ''' </summary>
    Public Function AddSelectionToTaskPane(ByRef SWFeature As Object, ByVal selObjType As Long) As Boolean
        Dim bRetval As Boolean = False
        If TaskPaneAdded Then
            If Not objExpWizard Is Nothing Then

                Select Case selObjType
                    Case swSelectType_e.swSelFACES
                        'screen is suppose to pick up component.  process does not actually pick up component
                        'but pick up other objects like coordinate system and planes.
                        'need a way to stop function from processing if it is not for board

                        objExpWizard.AddFeatureToList(SWFeature, "Face", cwUDTDEF.clsBaseComponent.ComponentType.None)
                        bRetval = True
                    Case swSelectType_e.swSelSKETCHES
                        objExpWizard.AddFeatureToList(SWFeature, "ProfileFeature", cwUDTDEF.clsBaseComponent.ComponentType.None)
                        bRetval = True
                    Case swSelectType_e.swSelBODYFEATURES
                        ' Both "Extrusion" and "Boss" body features are listed as "Extrusion"; any
                        ' other body feature keeps its own type name. These calls are late-bound
                        ' on Object.
                        If SWFeature.GetTypeName = "Extrusion" Or SWFeature.GetTypeName = "Boss" Then
                            objExpWizard.AddFeatureToList(SWFeature, "Extrusion", cwUDTDEF.clsBaseComponent.ComponentType.None)
                        Else
                            objExpWizard.AddFeatureToList(SWFeature, SWFeature.GetTypeName, cwUDTDEF.clsBaseComponent.ComponentType.None)
                        End If
                        bRetval = True
                    Case swSelectType_e.swSelCOORDSYS
                        objExpWizard.AddFeatureToList(SWFeature, "CoordSys", cwUDTDEF.clsBaseComponent.ComponentType.None)
                        bRetval = True
                    Case Else

                End Select

            End If


        End If

        Return bRetval

    End Function

    ''' <summary>
    ''' Takes no action and returns the default value 0.
    ''' </summary>
    Public Function swTaskPane_TaskPaneActivateNotify() As Integer

    End Function

    ''' <summary>
    ''' Detaches handlers only if the pane was marked added, but always clears the flag, so a later
    ''' RemoveExportWizard skips its cleanup. Returns the default 0.
    ''' </summary>
    Public Function swTaskPane_TaskPaneDestroyNotify() As Integer
        If TaskPaneAdded Then
            DetachTaskPaneEventHandlers()
        End If
        TaskPaneAdded = False
    End Function

    ''' <summary>
    ''' Every toolbar button closes the export pane; ButtonIndex is not examined.
    ''' </summary>
    Public Function swTaskPane_TaskPaneToolbarButtonClicked(ByVal ButtonIndex As Integer) As Integer
        RemoveExportWizard()
    End Function

#Region "Picked Up New Board Face From TaskPane "

    ''' <summary>
    ''' Reruns the part document's selection handler so a face picked from the wizard goes through
    ''' the same path as a selection in the model. If no part handler exists, nothing happens.
    ''' </summary>
    Private Sub objExpWizard_BoardFaceSelected() Handles objExpWizard.BoardFaceSelected

        'let the partevents handle what goes into the taskbar pane
        If Not PartDocEventHandler Is Nothing Then
            PartDocEventHandler.PartDoc_NewSelectionNotify()
        End If

    End Sub

#End Region

#Region "Completed Wizard"

    ''' <summary>
    ''' The wizard is cancelled and its view deleted whether or not the export proceeds.
    ''' WizardCompleted is raised only if the export proceeds and the user did not cancel, while
    ''' keepout names are written whenever proceedWithExport is True. The names come from the list
    ''' stored earlier by the keepout-list handler.
    ''' </summary>
    Private Sub objExpWizard_WizardCompleted(ByVal proceedWithExport As Boolean) Handles objExpWizard.WizardCompleted
        objExpWizard.RequestCancel()
        swTaskPane.DeleteView
        swTaskPane = Nothing
        If proceedWithExport Then
            If objExpWizard.userCancelled = False Then
                RaiseEvent WizardCompleted()
            End If
            AddModifiedKeepoutCustomNamesToFile()
        End If
    End Sub
#End Region

#Region "Fill Holes List"

    ''' <summary>
    ''' Both lists are stored before writing because AddCustomNamesAndCBStateToFile reads
    ''' objModifiedHolesList rather than taking a parameter.
    ''' </summary>
    Private Sub objExpWizard_FillModifiedHolesList(ByRef ObjHolesList As cwUDTDEF.clsHolesList, ByRef ObjHoleParameterList As cwUDTDEF.clsHolesList) Handles objExpWizard.FillModifiedHolesList
        objModifiedHolesList = ObjHolesList
        ObjModifiedHoleParameterList = ObjHoleParameterList
        AddCustomNamesAndCBStateToFile()

        RaiseEvent FillMainFormHolesList(ObjHolesList)
    End Sub

#End Region

#Region "Fill Keepouts List"
    ''' <summary>
    ''' Only keeps the list; its names are written to the document when the wizard completes with an
    ''' export.
    ''' </summary>
    Private Sub objExpWizard_FillModifiedKeepoutList(ByRef ObjKeepoutList As cwUDTDEF.clsModifiedKeepouts) Handles objExpWizard.FillModifiedKeepoutList
        objModifiedKeepoutsList = ObjKeepoutList

    End Sub

    ''' <summary>
    ''' For an assembly, calls GetCurrentKeepoutSide on each unsuppressed top-level component in
    ''' order and stops at the first that leaves curBoardIndex nonzero. If the index arrives
    ''' nonzero, the loop stops after the first component. For a part, the call gets a Nothing
    ''' component.
    ''' </summary>
    Private Sub objExpWizard_GetBoardSideofCurrKeepout(ByRef curKeepoutName As String, ByRef curBoardIndex As Integer) Handles objExpWizard.GetBoardSideofCurrKeepout
        Dim swComponent As Component2 = Nothing
        objSWModel = objSWApp.ActiveDoc
        Dim swAssemblyComponent As Component2
        Dim swRootComponent As Component2
        Dim swConfig As Configuration
        Dim vChildComp As Object

        If objSWModel.GetType = SolidWorks.Interop.swconst.swDocumentTypes_e.swDocASSEMBLY Then
            swConfig = objSWModel.GetActiveConfiguration()
            swRootComponent = swConfig.GetRootComponent()
            swAssemblyComponent = swRootComponent
            vChildComp = swAssemblyComponent.GetChildren()
            Dim iItemCount As Integer
            If Not vChildComp Is Nothing Then iItemCount = UBound(vChildComp) + 1
            For i% = 0 To iItemCount - 1
                swComponent = vChildComp(i%)
                If (swComponent.IsSuppressed = False) Then
                    GetCurrentKeepoutSide(swComponent, curKeepoutName, curBoardIndex)
                    If (Not curBoardIndex = 0) Then
                        Exit For
                    End If
                End If

            Next

        Else
            GetCurrentKeepoutSide(swComponent, curKeepoutName, curBoardIndex)

        End If

    End Sub
    ''' <summary>
    ''' Stores the board side as text under the keepout name plus "_ExportedName"; for example
    ''' "Keepout1" becomes "Keepout1_ExportedName". Deleting first lets the add replace an older
    ''' value. The empty configuration name targets the document-level properties of objSWModel.
    ''' </summary>
    Public Sub AddCustomKeepoutInfoToFile(ByRef KeepoutName As String, ByRef BoardSide As String)
        Dim CustomInfoName As String
        CustomInfoName = KeepoutName & "_ExportedName"

        objSWModel.DeleteCustomInfo2("", CustomInfoName)
        objSWModel.AddCustomInfo3("", CustomInfoName, swCustomInfoType_e.swCustomInfoText, BoardSide)

    End Sub
    ''' <summary>
    ''' Writes two text properties per hole. The checkbox state is stored as "True" or "False", and
    ''' GetCheckBoxFromStorage reads it back by comparing with "False".
    ''' </summary>
    Public Sub AddCustomHoleInfoToFile(ByRef CircuitWorksFeatureName As String, ByRef UserDefinedName As String, ByRef CBState As Boolean)
        Dim customInfoName As String
        Dim CBStateName As String
        Dim strCBState As String

        customInfoName = CircuitWorksFeatureName & "_ExportedName"
        CBStateName = CircuitWorksFeatureName & "_CBState"

        If CBState = True Then strCBState = "True" Else strCBState = "False"
        objSWModel.DeleteCustomInfo2("", customInfoName)
        objSWModel.DeleteCustomInfo2("", CBStateName)

        objSWModel.AddCustomInfo3("", customInfoName, swCustomInfoType_e.swCustomInfoText, UserDefinedName)
        objSWModel.AddCustomInfo3("", CBStateName, swCustomInfoType_e.swCustomInfoText, strCBState)

    End Sub
    Private Sub AddModifiedKeepoutCustomNamesToFile()
        ' Uses each keepout's KeepoutName exactly as it is stored, so the read side must build its
        ' key from the same text.
        For i As Integer = 0 To objModifiedKeepoutsList.listModifedKeepouts.Count - 1
            AddCustomKeepoutInfoToFile(objModifiedKeepoutsList.listModifedKeepouts(i).KeepoutName, objModifiedKeepoutsList.listModifedKeepouts(i).BoardSide)
        Next

    End Sub
    Private Sub AddCustomNamesAndCBStateToFile()

        ' The kind suffix is added before the property key is built, so a feature named "H 1" is
        ' stored under "H 1_NPTH_ExportedName" and "H 1_NPTH_CBState". A later read finds these
        ' only when given the name with its suffix.
        For i% = 0 To objModifiedHolesList.listNonPlatedHoles.Count - 1
            Dim NPTHfield As String = objModifiedHolesList.listNonPlatedHoles(i%).CircuitWorksFeatureName
            NPTHfield += "_NPTH"

            AddCustomHoleInfoToFile(NPTHfield, objModifiedHolesList.listNonPlatedHoles(i%).userDefinedName, objModifiedHolesList.listNonPlatedHoles(i%).include)

        Next i%
        For i% = 0 To objModifiedHolesList.listPlatedHoles.Count - 1
            Dim PTHfield As String = objModifiedHolesList.listPlatedHoles(i%).CircuitWorksFeatureName
            PTHfield += "_PTH"
            AddCustomHoleInfoToFile(PTHfield, objModifiedHolesList.listPlatedHoles(i%).userDefinedName, objModifiedHolesList.listPlatedHoles(i%).include)

        Next i%

    End Sub

#End Region

#Region "Highlight Features"

    ''' <summary>
    ''' Each list entry is indexed 0, 1 and 2 as the x, y and z of a point selected as an edge. With
    ''' one point, append is False and that point replaces the current selection. With two or more,
    ''' every point, the first included, is appended to what is already selected. objSWModel is used
    ''' as last set and is not refreshed here.
    ''' </summary>
    Private Sub objExpWizard_HighlighFeature(ByRef HighlightPointArray As ArrayList) Handles objExpWizard.HighlighFeature
        Dim bRetval As Boolean = False
        If Not objSWModel Is Nothing Then
            Dim swModelDocExt As ModelDocExtension
            Dim swSelectionMgr As SelectionMgr

            swModelDocExt = objSWModel.Extension
            swSelectionMgr = objSWModel.SelectionManager

            If HighlightPointArray.Count > 1 Then
                bRetval = True
            End If

            If swModelDocExt IsNot Nothing Then
                For i% = 0 To HighlightPointArray.Count - 1
                    swModelDocExt.SelectByID2("", "EDGE", HighlightPointArray(i%)(0), HighlightPointArray(i%)(1),
                                              HighlightPointArray(i%)(2), bRetval, 0, Nothing, 0)
                Next

            End If

        End If

    End Sub

#End Region

#Region "Name Generator"

    ''' <summary>
    ''' Finds hole geometry: for an assembly, the first unsuppressed top-level component whose
    ''' geometry array is non-empty; for a part, a call with a Nothing component. It then rebuilds
    ''' both hole lists. A feature qualifies if its name contains "NPTH" and NPTHs are not ignored,
    ''' or starts with "P" and contains "PTH" and PTHs are not ignored. Each extrusion of a
    ''' qualifying feature yields one entry.
    ''' </summary>
    Private Sub objExpWizard_GenerateNamesForHoleFeatures(ByRef ObjDictionary As Dictionary(Of String, String), ByRef ObjHolesList As cwUDTDEF.clsHolesList, ByVal bIgnoreNPTHs As Boolean, ByVal bIgnorePTHs As Boolean) Handles objExpWizard.GenerateNamesForHoleFeatures
        Dim objGeomArray As cwUDTDEF.clsBaseComponent() = Nothing
        Dim swComponent As Component2 = Nothing
        Dim RefItem As Integer = 0
        Dim FeatureItem As Integer = 1
        Dim swAssemblyComponent As Component2
        Dim swRootComponent As Component2
        Dim swConfig As Configuration
        Dim vChildComp As Object

        objSWModel = objSWApp.ActiveDoc
        ' The type test uses the model just read from the application, not an earlier value.
        If objSWModel.GetType = SolidWorks.Interop.swconst.swDocumentTypes_e.swDocASSEMBLY Then
            swConfig = objSWModel.GetActiveConfiguration()
            swRootComponent = swConfig.GetRootComponent()
            swAssemblyComponent = swRootComponent
            vChildComp = swAssemblyComponent.GetChildren()
            Dim iItemCount As Integer
            If Not vChildComp Is Nothing Then iItemCount = UBound(vChildComp) + 1
            For i% = 0 To iItemCount - 1
                swComponent = vChildComp(i%)


                If (swComponent.IsSuppressed = False) Then
                    objGeomArray = GetGeometryForNameGeneration(swComponent, ObjDictionary)
                    If Not IsNothing(objGeomArray) Then
                        If objGeomArray.Length > 0 Then
                            Exit For
                        End If
                    End If

                End If

            Next
        Else
            objGeomArray = GetGeometryForNameGeneration(swComponent, ObjDictionary)
        End If

        ' Both lists are cleared even when no geometry is found, so the wizard then gets empty
        ' lists back.
        ObjHolesList.listNonPlatedHoles.Clear()
        ObjHolesList.listPlatedHoles.Clear()

        If objGeomArray IsNot Nothing Then

            For Each holeFeature As cwUDTDEF.clsBaseComponent In objGeomArray

                Dim ExtrusionLineSegArray() As cwUDTDEF.clsLineSegment = Nothing
                Dim FirstLineSegmentItem As Integer = 1

                    ' FeatureItem counts the extrusions of the included hole features only, so each
                    ' call numbers its kind from 1, as the read-back numbers non-plated and plated
                    ' holes. Other features of the part, such as a cut-out, take no number.
                    If ((holeFeature.Name.Contains("NPTH") And Not bIgnoreNPTHs) Or (holeFeature.Name.StartsWith("P") And holeFeature.Name.Contains("PTH") And Not bIgnorePTHs)) Then

                        For extrusionItem = 0 To holeFeature.Shape.nExtrusions - 1

                            Dim nLineSegments As Integer = holeFeature.Shape.Extrusions(extrusionItem).nLineSegments
                            ExtrusionLineSegArray = holeFeature.Shape.Extrusions(extrusionItem).LineSegments
                            Dim curHoleDetail As cwUDTDEF.clsHolesInfo = New cwUDTDEF.clsHolesInfo
                            ' An extrusion with one line segment gets the first label and the
                            ' highlight point of that segment; any other gets the second label and
                            ' no highlight point. FeatureItem carries across features, so two
                            ' features with two extrusions each are numbered 1, 2, 3, 4.
                            If nLineSegments = 1 Then 'countersink
                                curHoleDetail.SWFeatureName = holeFeature.Name
                                curHoleDetail.CircuitWorksFeatureName = langStr(1571) & " " & FeatureItem
                                curHoleDetail.include = True
                                curHoleDetail.hilightPtX = ExtrusionLineSegArray(0).highlightX
                                curHoleDetail.hilightPtY = ExtrusionLineSegArray(0).highlightY
                                curHoleDetail.hilightPtZ = ExtrusionLineSegArray(0).highlightZ
                                ' Entries go to the non-plated list when only PTHs are ignored and
                                ' to the plated list when only NPTHs are ignored. Because RefItem
                                ' rises with each entry, insertion order follows traversal order.
                                If (bIgnoreNPTHs = False) And (bIgnorePTHs = True) Then
                                    ObjHolesList.listNonPlatedHoles.Insert(RefItem, curHoleDetail)
                                End If
                                If (bIgnoreNPTHs = True) And (bIgnorePTHs = False) Then
                                    ObjHolesList.listPlatedHoles.Insert(RefItem, curHoleDetail)
                                End If
                                RefItem += 1
                                FeatureItem += 1
                                FirstLineSegmentItem += 1
                            Else
                                curHoleDetail.SWFeatureName = holeFeature.Name
                                curHoleDetail.CircuitWorksFeatureName = langStr(1572) & " " & FeatureItem
                                curHoleDetail.include = True
                                If (bIgnoreNPTHs = False) And (bIgnorePTHs = True) Then
                                    ObjHolesList.listNonPlatedHoles.Insert(RefItem, curHoleDetail)
                                End If
                                If (bIgnoreNPTHs = True) And (bIgnorePTHs = False) Then
                                    ObjHolesList.listPlatedHoles.Insert(RefItem, curHoleDetail)
                                End If
                                RefItem += 1
                                FeatureItem += 1
                                FirstLineSegmentItem += 1
                            End If
                        Next extrusionItem

                    End If


            Next 'holeFeature
        End If

    End Sub
    ''' <summary>
    ''' If the read throws, CustomName keeps the value it came in with, and readFromFile is decided
    ''' from that. readFromFile is set to True exactly when the value is non-empty; callers pass a
    ''' Boolean, which converts to and from this String parameter.
    ''' </summary>
    Private Sub GetCustomValueFromFile(ByRef swmodelDoc As ModelDoc2, ByRef CWExportedName As String, ByRef CustomName As String, ByRef readFromFile As String)

        Try
            CustomName = swmodelDoc.GetCustomInfoValue("", CWExportedName)
        Catch ex As Exception

        End Try
        If String.IsNullOrEmpty(CustomName) Then
            readFromFile = False
        Else
            readFromFile = True
        End If
    End Sub
    ''' <summary>
    ''' Builds the key from the wizard's name plus "_ExportedName". For an assembly it reads each
    ''' unsuppressed top-level component's own document in order and stops at the first non-empty
    ''' value; otherwise the last value read remains. For a part it reads the active document. The
    ''' assembly test uses objSWModel, while the part read uses objSWApp.ActiveDoc.
    ''' </summary>
    Private Sub objExpWizard_GetCustomNameFromStorage(ByRef CircuitWorksFeatureName As String, ByRef CustomName As String, ByRef readFromFile As Boolean) Handles objExpWizard.GetCustomNameFromStorage
        Dim FieldName As String
        FieldName = CircuitWorksFeatureName & "_ExportedName"
        Dim swAssemblyComponent As Component2
        Dim swRootComponent As Component2
        Dim swConfig As Configuration
        Dim vChildComp As Object
        Dim swModelDoc As ModelDoc2
        swModelDoc = objSWApp.ActiveDoc

        Dim swComponent As Component2
        If objSWModel.GetType = SolidWorks.Interop.swconst.swDocumentTypes_e.swDocASSEMBLY Then
            swConfig = objSWModel.GetActiveConfiguration()
            swRootComponent = swConfig.GetRootComponent()
            swAssemblyComponent = swRootComponent
            vChildComp = swAssemblyComponent.GetChildren()
            Dim iItemCount As Integer
            If Not vChildComp Is Nothing Then iItemCount = UBound(vChildComp) + 1
            For i% = 0 To iItemCount - 1
                swComponent = vChildComp(i%)


                If (swComponent.IsSuppressed = False) Then
                    swModelDoc = swComponent.GetModelDoc2()
                    GetCustomValueFromFile(swModelDoc, FieldName, CustomName, readFromFile)

                    If Not String.IsNullOrEmpty(CustomName) Then
                        Exit For
                    End If

                End If

            Next
        Else
            GetCustomValueFromFile(swModelDoc, FieldName, CustomName, readFromFile)
        End If

    End Sub

    ''' <summary>
    ''' Uses the same search as the custom-name lookup, with the "_CBState" key. readFromFile
    ''' reports whether any non-empty value was found.
    ''' </summary>
    Private Sub objExpWizard_GetCheckBoxFromStorage(ByRef CircuitWorksFeatureName As String, ByRef checkBoxState As Double, ByRef readFromFile As Boolean) Handles objExpWizard.GetCheckBoxFromStorage
        Dim FieldName As String
        Dim cbState As String = ""
        FieldName = CircuitWorksFeatureName & "_CBState"

        Dim swAssemblyComponent As Component2
        Dim swRootComponent As Component2
        Dim swConfig As Configuration
        Dim vChildComp As Object
        Dim swModelDoc As ModelDoc2
        swModelDoc = objSWApp.ActiveDoc

        Dim swComponent As Component2
        If objSWModel.GetType = SolidWorks.Interop.swconst.swDocumentTypes_e.swDocASSEMBLY Then
            swConfig = objSWModel.GetActiveConfiguration()
            swRootComponent = swConfig.GetRootComponent()
            swAssemblyComponent = swRootComponent
            vChildComp = swAssemblyComponent.GetChildren()
            Dim iItemCount As Integer
            If Not vChildComp Is Nothing Then iItemCount = UBound(vChildComp) + 1
            For i% = 0 To iItemCount - 1
                swComponent = vChildComp(i%)


                If (swComponent.IsSuppressed = False) Then
                    swModelDoc = swComponent.GetModelDoc2()
                    GetCustomValueFromFile(swModelDoc, FieldName, cbState, readFromFile)

                    If Not String.IsNullOrEmpty(cbState) Then
                        Exit For
                    End If

                End If

            Next
        Else
            GetCustomValueFromFile(swModelDoc, FieldName, cbState, readFromFile)
        End If

        ' Only the exact text "False" gives 0. "True", any other text, or a missing or empty
        ' property gives 1, so a hole with no stored state reads as checked.
        If cbState = "False" Then checkBoxState = 0 Else checkBoxState = 1

    End Sub
#End Region


End Class
