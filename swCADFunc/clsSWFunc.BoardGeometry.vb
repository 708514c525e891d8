' Pulls board outline geometry out of a SolidWorks part, or out of one assembly component, by
' walking its feature tree from the first feature to the last. Feature names are sorted into
' component types by FeatureTypeFromName, and only Board, Cutout, Frame, FoldLine and KeepOut
' types are acted on. GetSilhouetteLineSegmentsForBoardOutline suppresses the non-board solid
' features that follow the first board extrusion and then reads the outline from the component.
' GetGeometriesForBoardEntities turns board extrusions, board cuts and fold-line or keep-out
' reference planes into clsBaseComponent records with Z ranges. InsertToExtrusionLineSegList is
' its helper for chamfers and fillets, and it only updates board extrusions that the walk has
' already recorded.
Imports cwUDTDEF
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Partial Public Class clsSWFunc

#Region " Class Member Variable Declarations "
#End Region


#Region "Board Related Function Calls"
    ''' <summary>
    ''' Returns the board silhouette segments, or Nothing when no board extrusion exists or any call
    ''' throws, because the empty Catch swallows every error. The three ByRef outputs build up as it
    ''' runs: FeaturesList collects the names of the features it suppressed, numberOfExtrusions
    ''' counts the board extrusions, and extrusionBoundsList gets two Z values for each board
    ''' extrusion.
    ''' </summary>
    Private Function GetSilhouetteLineSegmentsForBoardOutline(ByRef objCurrentComponent As Component2, ByRef swFeat As Feature, ByRef FeaturesList As List(Of String), Optional ByRef numberOfExtrusions As Integer = 0, Optional ByRef extrusionBoundsList As List(Of Double) = Nothing) As cwUDTDEF.clsLineSegment()
        Dim foundOne As Boolean = False
        Dim objFeatMan As FeatureManager
        Dim boardName As String
        Dim objSilhouetteSegments() As cwUDTDEF.clsLineSegment = Nothing

        Try
            If GetActiveModelDoc2() IsNot Nothing Then
                objFeatMan = GetActiveModelDoc2().FeatureManager
            End If
            ' swFeat is ByRef, so after a complete walk the caller's variable is left at Nothing.
            swFeat = objSWModel.FirstFeature
            boardName = objSWModel.GetTitle()

            If boardName.Contains("/") Then
                StripSuffix(boardName, "/", boardName)
            End If
            ' - suppress the unsuppressed features following the board extrusion (except board, cutout and frame features) and record their names in the list.
            While (Not swFeat Is Nothing)
                Dim featType As String = swFeat.GetTypeName2()
                Dim otherFeatureType = FeatureTypeFromName(swFeat.Name)
                ' A board extrusion switches foundOne on, and the flag stays on for the rest of
                ' the walk. Features that come before the first board extrusion are never
                ' suppressed.
                If featType = "Extrusion" Or featType = "Boss" Then
                    If FeatureTypeFromName(swFeat.Name) = clsBaseComponent.ComponentType.Board Then
                        foundOne = True
                        Dim extentBounds As Object = Nothing
                        ' GetBox fills a six-value box of two opposite corners. Indexes 2 and 5
                        ' are the two Z coordinates, and multiplying by 1000 turns SolidWorks
                        ' metres into millimetres: a Z of 0.0016 is stored as 1.6.
                        swFeat.GetBox(extentBounds)
                        extrusionBoundsList.Add(extentBounds(2) * 1000)
                        extrusionBoundsList.Add(extentBounds(5) * 1000)
                        numberOfExtrusions = numberOfExtrusions + 1
                    End If
                End If

                ' Features that are already suppressed are left alone and are not recorded, so the
                ' list holds only the suppressions made by this call.
                If Not swFeat.IsSuppressed And foundOne Then
                    Select Case swFeat.GetTypeName
                        Case "Chamfer", "Fillet", "Extrusion", "Boss", "SMBaseFlange", "Cut", "RevCut"
                            ' Board, cutout and frame features stay active, so the silhouette
                            ' taken below reflects only those bodies.
                            If FeatureTypeFromName(swFeat.Name) <> clsBaseComponent.ComponentType.Board _
                                And FeatureTypeFromName(swFeat.Name) <> clsBaseComponent.ComponentType.Cutout _
                                And FeatureTypeFromName(swFeat.Name) <> clsBaseComponent.ComponentType.Frame Then
                                swFeat.SetSuppression(swFeatureSuppressionAction_e.swSuppressFeature)
                                ' Inserting at index Count appends the name, so the list keeps the
                                ' order in which features were suppressed.
                                FeaturesList.Insert(FeaturesList.Count, swFeat.Name)
                                If swFeat.IGetChildCount > 0 Then
                                    ' Child features are recorded as well, because suppressing a
                                    ' parent also takes its dependents out of the model.
                                    InsertChildFeaturesToList(swFeat, FeaturesList)
                                End If
                            End If
                    End Select
                End If
                swFeat = swFeat.GetNextFeature
            End While
            If foundOne Then
                Dim orientation As Byte
                ' The outline is read only after the walk has finished, so the suppressions made
                ' above are already in effect when the component is sampled.
                orientation = GetComponentOrientation(objCurrentComponent, True)
                objSilhouetteSegments = GetLineSegmentsFromComponent(orientation, objCurrentComponent, Nothing, Nothing)
            End If
        Catch
        End Try
        Return objSilhouetteSegments
    End Function
    ''' <summary>
    ''' Replaces the stored segments of each board extrusion that is a parent of this chamfer or
    ''' fillet with a version that the chamfer or fillet has reshaped. Parents that are not yet keys
    ''' in the dictionary are skipped, so the extrusion must be met earlier in the walk than its
    ''' chamfer or fillet.
    ''' </summary>
    Private Sub InsertToExtrusionLineSegList(
    ByRef swFeat As Feature,
    ByRef objExtrusionLineSegList As Dictionary(Of String, clsLineSegment()),
    ByRef objCurrentComponent As Component2,
    ByVal IsAssy As Boolean)

        Dim objCurrentFeat As Feature
        If Not swFeat.IsSuppressed Then
            Dim FeatureName As String = swFeat.GetTypeName
            Select Case FeatureName
                Case "Chamfer", "Fillet"
                    ' The parent count and the parents array come from two separate calls. The
                    ' loop indexes the array up to the count, so the two calls must agree.
                    Dim parentCount As Integer = swFeat.IGetParentCount()
                    Dim parent As Object = swFeat.GetParents()
                    For i = 0 To parentCount - 1
                        objCurrentFeat = parent(i)
                        Dim Parentfeats = FeatureTypeFromName(objCurrentFeat.GetTypeName2)
                        If FeatureTypeFromName(objCurrentFeat.Name) = clsBaseComponent.ComponentType.Board Then
                            If objExtrusionLineSegList.ContainsKey(objCurrentFeat.Name) Then
                                Dim objLineSegment() As clsLineSegment = Nothing
                                objExtrusionLineSegList.TryGetValue(objCurrentFeat.Name, objLineSegment)

                                ' The adjusted segments are computed from the segments already
                                ' stored, so two chamfers on one extrusion apply one after the
                                ' other.
                                objLineSegment = AdjustChamferOrFilletLineSegsToSketch(objLineSegment, swFeat, objCurrentComponent, IsAssy)


                                ' The entry is removed and then added again instead of assigned,
                                ' which keeps the key while replacing the array reference.
                                objExtrusionLineSegList.Remove(objCurrentFeat.Name)
                                objExtrusionLineSegList.Add(objCurrentFeat.Name, objLineSegment)

                            End If
                        End If
                    Next

            End Select
        End If

    End Sub
    ''' <summary>
    ''' Returns one clsBaseComponent for each board extrusion, for each board cut, for each
    ''' fold-line or keep-out plane, and one more for the combined outline when
    ''' CombinedBoardExtrusionsToSingle is set. ZMin and ZMax are left holding the last range that
    ''' was read or looked up, and UserDefinedOffset is always reset to 0.
    ''' </summary>
    Private Function GetGeometriesForBoardEntities(ByRef objCurrentComponent As Component2, ByRef swFeat As Feature, ByVal IsAssy As Boolean, ByVal Lightweight As Boolean, ByRef ZMin As Double, ByRef ZMax As Double, ByRef UserDefinedOffset As Byte) As cwUDTDEF.clsBaseComponent()
        Dim count = 0
        Dim Xpos, Ypos, totalRotation As Double
        Dim objCurrentFeat As Feature
        Dim objFeatMan As FeatureManager
        Dim componentName As String
        Dim objLineSegment() As cwUDTDEF.clsLineSegment = Nothing        'Bottom silhouette segments of the board outline
        ' Keyed by feature name. Holds the first non-empty segment set seen for each name.
        Dim dictionaryExtrusionLineSegList As New Dictionary(Of String, cwUDTDEF.clsLineSegment()) 'Bottom silhouette segments of board extrusions (adjusted for chamfer/fillet features)
        Dim dictionaryNonChamferExtrusionLineSegList As New Dictionary(Of String, cwUDTDEF.clsLineSegment()) 'Bottom silhouette segments of board cut features
        ' Each value is a two-element array: index 0 holds ZMax and index 1 holds ZMin.
        Dim objFeatureZheights As New Dictionary(Of String, Double()) 'ZMin and Z max of extrusion features in the mode
        Dim currentExtrusionSketch As Sketch
        Dim currentParentFeature As Feature
        Dim currentLineSegment() As cwUDTDEF.clsLineSegment
        Dim objCOMPONENTS() As cwUDTDEF.clsBaseComponent = Nothing
        ' count1 is the running total of board-sketch segments. count2 is the offset at which the
        ' newest sketch is copied into the combined array.
        Dim count1, count2 As Integer
        Dim keepDecimalPlaces As Integer = 6

        Try
            If GetActiveModelDoc2() IsNot Nothing Then
                objFeatMan = GetActiveModelDoc2().FeatureManager
            End If
            UserDefinedOffset = 0

            ' In an assembly the walk runs over the component's own features. Otherwise it runs
            ' over the open model.
            If IsAssy Then
                swFeat = objCurrentComponent.FirstFeature
                componentName = StripSuffix(objCurrentComponent.Name, "-", "")
            Else
                swFeat = objSWModel.FirstFeature
                componentName = objSWModel.GetTitle()
            End If

            If componentName.Contains("/") Then
                StripSuffix(componentName, "/", componentName)
            End If

            While (Not swFeat Is Nothing)
                Dim testname = swFeat.GetTypeName
                If Not swFeat.IsSuppressed Then
                    ' Suppressed features are skipped entirely, so they add no geometry and no Z
                    ' range.
                    Select Case swFeat.GetTypeName
                        Case "Chamfer", "Fillet"
                            If FeatureTypeFromName(swFeat.Name) = clsBaseComponent.ComponentType.Board Then
                                If objFeatMan IsNot Nothing Then
                                    ' The rollback bar is left before this feature until the walk
                                    ' ends. It is moved back only after the loop or in the Catch,
                                    ' so any new exit from the loop must also restore it.
                                    objFeatMan.EditRollback(swMoveRollbackBarTo_e.swMoveRollbackBarToBeforeFeature, swFeat.Name)
                                End If
                                ' In combined mode the chamfer or fillet reshapes the single
                                ' merged outline. Otherwise it reshapes only the board extrusions
                                ' it depends on.
                                If CombinedBoardExtrusionsToSingle Then
                                    objLineSegment = AdjustChamferOrFilletLineSegsToSketch(objLineSegment, swFeat, objCurrentComponent, IsAssy)
                                Else
                                    InsertToExtrusionLineSegList(swFeat, dictionaryExtrusionLineSegList, objCurrentComponent, IsAssy)
                                End If
                            End If
                        Case "ProfileFeature", "Extrusion", "Boss", "SMBaseFlange"
                            If FeatureTypeFromName(swFeat.Name) = clsBaseComponent.ComponentType.Board Then
                                Dim ZMinMaxValues(1) As Double
                                Dim featType As clsBaseComponent.ComponentType
                                featType = FeatureTypeFromName(swFeat.Name)
                                ' Board extrusions pass currentBoardAlignment to GetZRange, while
                                ' the plane and cut branches pass 0.
                                Call GetZRange(objCurrentComponent, swFeat, featType, IsAssy, ZMax, ZMin, 0, currentBoardAlignment)
                                ZMinMaxValues(0) = ZMax
                                ZMinMaxValues(1) = ZMin
                                ' Dictionary.Add throws on a duplicate name. The throw lands in
                                ' the outer Catch, which ends the whole walk.
                                objFeatureZheights.Add(swFeat.Name, ZMinMaxValues)
                                ' The profile is normally the sketch owned by the first parent
                                ' feature. If reading that parent throws or gives Nothing, the
                                ' feature's own specific feature is used as the sketch instead.
                                currentParentFeature = swFeat.GetParents()(0)
                                Try
                                    currentExtrusionSketch = currentParentFeature.GetSpecificFeature2
                                Catch ex As Exception
                                    currentExtrusionSketch = swFeat.GetSpecificFeature2
                                End Try
                                If currentExtrusionSketch Is Nothing Then
                                    currentExtrusionSketch = swFeat.GetSpecificFeature2
                                End If

                                currentLineSegment = GetLineSegmentsFromSketch(currentExtrusionSketch, objCurrentComponent, IsAssy)

                                If Not IsNothing(currentLineSegment) Then
                                    ' count1 grows in both modes, but only combined mode uses it.
                                    count1 = count1 + currentLineSegment.Length
                                End If
                                ' count2 is updated only once objLineSegment exists, so the first
                                ' sketch is copied at offset 0. For example, 4 segments give
                                ' count1 = 4, count2 = 0 and an array of 4. A following sketch of
                                ' 3 segments gives count1 = 7, count2 = 4, grows the array to 7
                                ' and copies the new segments into slots 4 to 6.
                                If Not IsNothing(objLineSegment) AndAlso Not IsNothing(currentLineSegment) Then
                                    count2 = count1 - currentLineSegment.Length
                                End If
                                If CombinedBoardExtrusionsToSingle Then
                                    If Not IsNothing(currentLineSegment) Then
                                        ReDim Preserve objLineSegment(count1 - 1)
                                        currentLineSegment.CopyTo(objLineSegment, count2)
                                    End If
                                Else
                                    ' Only the first non-empty segment set for a feature name is
                                    ' kept. Empty results never create an entry.
                                    If Not dictionaryExtrusionLineSegList.ContainsKey(swFeat.Name) AndAlso Not IsNothing(currentLineSegment) AndAlso currentLineSegment.Length > 0 Then
                                        dictionaryExtrusionLineSegList.Add(swFeat.Name, currentLineSegment)
                                    End If
                                End If
                            End If
                        Case "RefPlane"
                            Dim featType As clsBaseComponent.ComponentType
                            featType = FeatureTypeFromName(swFeat.Name)
                            ' Fold-line and keep-out planes become components at once, with one
                            ' extrusion holding the plane's Z range and no line segments.
                            If featType = clsBaseComponent.ComponentType.FoldLine Or featType = clsBaseComponent.ComponentType.KeepOut Then
                                ReDim Preserve objCOMPONENTS(count)
                                Dim objNewComponent As New cwUDTDEF.clsBaseComponent
                                objCOMPONENTS(count) = objNewComponent
                                objCOMPONENTS(count).Type = featType
                                objCOMPONENTS(count).Shape.Source = clsBaseGeometry.SourceType.Silhouette
                                Call GetZRange(objCurrentComponent, swFeat, featType, IsAssy, ZMax, ZMin, 0, 0)
                                ' A negative Z value v is replaced by 1 - v. For example, -0.5
                                ' becomes 1.5, so both stored values end up non-negative.
                                If ZMax < 0.0# Then
                                    ZMax = 1.0# - ZMax
                                End If
                                If ZMin < 0.0# Then
                                    ZMin = 1.0# - ZMin
                                End If
                                Call objCOMPONENTS(count).Shape.AddExtrusion()
                                Call objCOMPONENTS(count).Shape.AddZHeightData(swFeat.Name, ZMin, ZMax)
                                ' The ID is the model title for a part and the component's file
                                ' path in an assembly. The same rule is repeated for every
                                ' component built below.
                                If objCurrentComponent Is Nothing Then
                                    objCOMPONENTS(count).ID = objSWModel.GetTitle()
                                Else
                                    objCOMPONENTS(count).ID = objCurrentComponent.GetPathName()
                                End If
                                objCOMPONENTS(count).Name = swFeat.Name
                                count += 1
                            End If
                        Case "Cut"
                            ' Cut profiles always come from the first parent's sketch, with no
                            ' fallback. A parent without a sketch makes the cast throw, and the
                            ' throw ends the walk through the outer Catch.
                            If FeatureTypeFromName(swFeat.Name) = clsBaseComponent.ComponentType.Board Then
                                Dim ZMinMaxValues(1) As Double
                                Dim featType As clsBaseComponent.ComponentType
                                featType = FeatureTypeFromName(swFeat.Name)
                                Call GetZRange(objCurrentComponent, swFeat, featType, IsAssy, ZMax, ZMin, 0, 0)
                                ZMinMaxValues(0) = ZMax
                                ZMinMaxValues(1) = ZMin
                                objFeatureZheights.Add(swFeat.Name, ZMinMaxValues)

                                currentParentFeature = swFeat.GetParents()(0)
                                currentExtrusionSketch = currentParentFeature.GetSpecificFeature2
                                Dim CutlineSegments() As cwUDTDEF.clsLineSegment
                                CutlineSegments = GetLineSegmentsFromSketch(currentExtrusionSketch, objCurrentComponent, IsAssy)                 'Actual creation of silhouette of the feature
                                ' Cut segments are stored in their own dictionary, so the chamfer
                                ' and fillet handling above never alters them.
                                If Not dictionaryNonChamferExtrusionLineSegList.ContainsKey(swFeat.Name) AndAlso Not IsNothing(CutlineSegments) AndAlso CutlineSegments.Length > 0 Then
                                    dictionaryNonChamferExtrusionLineSegList.Add(swFeat.Name, CutlineSegments)
                                End If
                            End If


                    End Select
                End If

                ' objCurrentFeat ends up as the last feature visited, and its name is passed when
                ' the rollback bar is moved to the end.
                objCurrentFeat = swFeat
                swFeat = swFeat.GetNextFeature()
            End While
            ' move the rollback bar back to the end.
            If objFeatMan IsNot Nothing Then
                objFeatMan.EditRollback(swMoveRollbackBarTo_e.swMoveRollbackBarToEnd, objCurrentFeat.Name)
            End If

            ' Each board extrusion becomes its own component here. This happens only when combined
            ' mode did not merge them into objLineSegment.
            If Not dictionaryExtrusionLineSegList Is Nothing Then
                For Each item As KeyValuePair(Of String, cwUDTDEF.clsLineSegment()) In dictionaryExtrusionLineSegList
                    ReDim Preserve objCOMPONENTS(count)
                    Dim obLineSegments() As cwUDTDEF.clsLineSegment
                    Dim ZMinMaxArray(1) As Double
                    Dim featType As clsBaseComponent.ComponentType
                    featType = FeatureTypeFromName(item.Key)
                    obLineSegments = item.Value
                    Try
                        ' TryGetValue sets the array to Nothing when the name is missing. In that
                        ' case ZMin and ZMax keep the last values assigned, whether from GetZRange
                        ' or from an earlier lookup.
                        objFeatureZheights.TryGetValue(item.Key, ZMinMaxArray)
                        If ZMinMaxArray IsNot Nothing Then
                            ZMax = ZMinMaxArray(0)
                            ZMin = ZMinMaxArray(1)
                        End If
                    Catch ex As Exception
                    End Try
                    objCOMPONENTS(count) = New cwUDTDEF.clsBaseComponent
                    objCOMPONENTS(count).Type = featType
                    objCOMPONENTS(count).Shape.Source = clsBaseGeometry.SourceType.Silhouette
                    ' Extrusion outlines are added with the flags False and True, while cut
                    ' outlines below use True and False.
                    objCOMPONENTS(count).Shape.AddAndSortLineSegments(obLineSegments, False, True)
                    objCOMPONENTS(count).Shape.AddZHeightData(componentName, ZMin, ZMax)
                    If Not IsNothing(objCurrentComponent) Then
                        ' The rotation is taken only when a component exists. For a part it stays
                        ' 0.
                        totalRotation = ModeltoAssyRotation2(objCurrentComponent)
                    Else
                        totalRotation = 0
                    End If
                    If objCurrentComponent Is Nothing Then
                        objCOMPONENTS(count).ID = objSWModel.GetTitle()
                    Else
                        objCOMPONENTS(count).ID = objCurrentComponent.GetPathName()
                    End If

                    objCOMPONENTS(count).Name = componentName
                    ' Xpos and Ypos are never assigned in this method, so they are written as 0.
                    ' The rotation is rounded to keepDecimalPlaces (6) places.
                    objCOMPONENTS(count).Shape.Xpos = Math.Round(Xpos, keepDecimalPlaces)
                    objCOMPONENTS(count).Shape.Ypos = Math.Round(Ypos, keepDecimalPlaces)
                    objCOMPONENTS(count).Shape.Rotation = Math.Round(totalRotation, keepDecimalPlaces)
                    If featType = clsBaseComponent.ComponentType.Board Then
                        Dim NonChamferName As String = item.Key
                        ' nExtrusions - 1 selects the extrusion most recently added to this shape.
                        ' It is named after the source feature and marked as a changed shape with
                        ' owner EDA and status Ignore.
                        objCOMPONENTS(count).Shape.Extrusions(objCOMPONENTS(count).Shape.nExtrusions - 1).Name = NonChamferName
                        objCOMPONENTS(count).Shape.Extrusions(objCOMPONENTS(count).Shape.nExtrusions - 1).SingleInstance = New cwUDTDEF.clsInstance
                        objCOMPONENTS(count).Shape.Extrusions(objCOMPONENTS(count).Shape.nExtrusions - 1).SingleInstance.Changed = clsInstance.InstanceChanged.Shape
                        objCOMPONENTS(count).Shape.Extrusions(objCOMPONENTS(count).Shape.nExtrusions - 1).SingleInstance.Owner = clsInstance.InstanceOwner.EDA
                        objCOMPONENTS(count).Shape.Extrusions(objCOMPONENTS(count).Shape.nExtrusions - 1).SingleInstance.Status = clsInstance.RevisionStatus.Ignore

                    End If
                    objCOMPONENTS(count).Name = componentName

                    count += 1
                Next
            End If

            ' Board cuts become components in the same way as extrusions, but their segments never
            ' pass through the chamfer or fillet adjustment.
            If Not dictionaryNonChamferExtrusionLineSegList Is Nothing Then
                For Each item As KeyValuePair(Of String, cwUDTDEF.clsLineSegment()) In dictionaryNonChamferExtrusionLineSegList
                    ReDim Preserve objCOMPONENTS(count)
                    Dim ZMinMaxArray(1) As Double
                    Dim featType As clsBaseComponent.ComponentType
                    featType = FeatureTypeFromName(item.Key)
                    Try
                        objFeatureZheights.TryGetValue(item.Key, ZMinMaxArray)
                        If ZMinMaxArray IsNot Nothing Then
                            ZMax = ZMinMaxArray(0)
                            ZMin = ZMinMaxArray(1)
                        End If
                    Catch ex As Exception
                    End Try
                    Dim obLineSegments() As cwUDTDEF.clsLineSegment
                    objCOMPONENTS(count) = New cwUDTDEF.clsBaseComponent
                    objCOMPONENTS(count).Type = featType
                    objCOMPONENTS(count).Shape.Source = clsBaseGeometry.SourceType.Silhouette
                    obLineSegments = item.Value
                    objCOMPONENTS(count).Shape.AddAndSortLineSegments(obLineSegments, True, False)
                    objCOMPONENTS(count).Shape.AddZHeightData(componentName, ZMin, ZMax)
                    ' Unlike the extrusion loop, this call is not guarded by a Nothing check on
                    ' objCurrentComponent.
                    totalRotation = ModeltoAssyRotation2(objCurrentComponent)
                    If objCurrentComponent Is Nothing Then
                        objCOMPONENTS(count).ID = objSWModel.GetTitle()
                    Else
                        objCOMPONENTS(count).ID = objCurrentComponent.GetPathName()
                    End If
                    objCOMPONENTS(count).Name = componentName
                    objCOMPONENTS(count).Shape.Xpos = Math.Round(Xpos, keepDecimalPlaces)
                    objCOMPONENTS(count).Shape.Ypos = Math.Round(Ypos, keepDecimalPlaces)
                    objCOMPONENTS(count).Shape.Rotation = Math.Round(totalRotation, keepDecimalPlaces)
                    If featType = clsBaseComponent.ComponentType.Board Then
                        Dim NonChamferName As String = item.Key
                        objCOMPONENTS(count).Shape.Extrusions(objCOMPONENTS(count).Shape.nExtrusions - 1).Name = NonChamferName
                        objCOMPONENTS(count).Shape.Extrusions(objCOMPONENTS(count).Shape.nExtrusions - 1).SingleInstance = New cwUDTDEF.clsInstance
                        objCOMPONENTS(count).Shape.Extrusions(objCOMPONENTS(count).Shape.nExtrusions - 1).SingleInstance.Changed = clsInstance.InstanceChanged.Shape
                        objCOMPONENTS(count).Shape.Extrusions(objCOMPONENTS(count).Shape.nExtrusions - 1).SingleInstance.Owner = clsInstance.InstanceOwner.EDA
                        objCOMPONENTS(count).Shape.Extrusions(objCOMPONENTS(count).Shape.nExtrusions - 1).SingleInstance.Status = clsInstance.RevisionStatus.Ignore

                    End If
                    objCOMPONENTS(count).Name = componentName

                    count += 1
                Next
            End If
            ' objLineSegment is filled only in combined mode, so this single merged Board
            ' component appears only then.
            If objLineSegment IsNot Nothing Then
                ReDim Preserve objCOMPONENTS(count)
                objCOMPONENTS(count) = New cwUDTDEF.clsBaseComponent
                objCOMPONENTS(count).Type = clsBaseComponent.ComponentType.Board
                objCOMPONENTS(count).Shape.Source = clsBaseGeometry.SourceType.Silhouette
                objCOMPONENTS(count).Shape.AddAndSortLineSegments(objLineSegment, False, True)
                ' There is no per-feature lookup for the merged outline, so it takes whatever ZMin
                ' and ZMax were assigned last in this method.
                objCOMPONENTS(count).Shape.AddZHeightData(componentName, ZMin, ZMax)
                totalRotation = ModeltoAssyRotation2(objCurrentComponent)
                If objCurrentComponent Is Nothing Then
                    objCOMPONENTS(count).ID = objSWModel.GetTitle()
                Else
                    objCOMPONENTS(count).ID = objCurrentComponent.GetPathName()
                End If
                objCOMPONENTS(count).Name = componentName
                objCOMPONENTS(count).Shape.Xpos = Math.Round(Xpos, keepDecimalPlaces)
                objCOMPONENTS(count).Shape.Ypos = Math.Round(Ypos, keepDecimalPlaces)
                objCOMPONENTS(count).Shape.Rotation = Math.Round(totalRotation, keepDecimalPlaces)
                objCOMPONENTS(count).Name = componentName

                count += 1
            End If
        Catch
            ' Return the rollback bar to the end when the walk stops early.
            Try
                ' The rollback name is empty here because objCurrentFeat may not have been set.
                ' Errors while restoring the bar are ignored.
                If objFeatMan IsNot Nothing Then
                    objFeatMan.EditRollback(swMoveRollbackBarTo_e.swMoveRollbackBarToEnd, "")
                End If
            Catch
            End Try
        End Try
        ' After an exception this returns the components built before the failure, which may be
        ' none.
        Return objCOMPONENTS
    End Function

#End Region
End Class
