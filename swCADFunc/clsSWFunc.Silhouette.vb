' Turns SolidWorks part and assembly geometry into the program's own component records and picks
' the side a keepout belongs on. GetGeometryFromComponentsSilhouette appends one or two entries to
' the caller's objGeometries array per call, using GetLargestBodyCoordinatesManually for the
' reference bounding box. It also writes the shared fields BoardZMin, BoardZMax and
' currentBoardAlignment. GetCurrentKeepoutSide picks a keepout's side either from a stored custom
' value or by comparing feature heights, and GetLineSegmentsForCutFeatures gathers sketch segments
' behind board cut features. InsertChildFeaturesToList builds a name list of dependent features,
' which UnSupressedFeatures uses to unsuppress matching features. Most methods end in empty Catch
' blocks, so a failure gives partial or unchanged results rather than an exception.
Option Strict Off
Option Explicit On

Imports swCADFunc.clsSWFunc
Imports System.IO

Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorksTools

Imports cwSWTools.clsSWTools
Imports cwOPTDEF.clsOptions
Imports cwOPTDEF
Imports cwUDTDEF
Imports cwUDTDEF.cwUDT_MODULE
Imports cwUDTDEF.clsBaseComponent
Imports cwDataManager.clsDataMan
Imports cwSWConstants.cwSWConstants_MODULE
Imports cwLanguage.clsLanguage

Partial Public Class clsSWFunc

    ''' <summary>
    ''' Sets BoardIndex from a custom value stored under the keepout's name when that value is
    ''' present, and otherwise from a height comparison over the model's features; on any failure
    ''' BoardIndex keeps whatever the caller passed in.
    ''' </summary>
    Private Sub GetCurrentKeepoutSide(ByRef objCurrentComponent As Component2, ByRef currKeepoutName As String, ByRef BoardIndex As Integer)

        Dim swModel2 As ModelDoc2
        Dim swFeat2 As Feature
        Dim bboxArray() As Double ' Output
        Dim swFeatName As String
        Dim partTitle As String
        Dim result As String
        Dim KeepoutSide As String
        Dim sAlignment As Byte

        Dim Name As String

        Dim KeepoutSide2delete As Boolean = False
        Dim KeepoutSide1 As String = ""
        Dim KeepOutSideValue As String = ""
        Dim ID As Boolean
        Dim MaxZ As Double = 0
        Dim MaxZ1 As Double = 0
        Dim MaxArea As Double = 0
        Dim tmpArea As Double = 0

        swModel2 = objSWApp.ActiveDoc

        Name = currKeepoutName & "_ExportedName"
        ' The value is read from the active document, even when objCurrentComponent is given.
        GetCustomValueFromFile(swModel2, Name, KeepOutSideValue, KeepoutSide1)
        ' Each localized side name maps to an index from 1 to 5; a value matching none of the five
        ' leaves BoardIndex unchanged.
        If KeepoutSide1 = "True" Then
            If KeepOutSideValue = cwLanguage.clsLanguage.langStr(409) Then
                BoardIndex = 1
            ElseIf KeepOutSideValue = cwLanguage.clsLanguage.langStr(412) Then
                BoardIndex = 2
            ElseIf KeepOutSideValue = cwLanguage.clsLanguage.langStr(441) Then
                BoardIndex = 3
            ElseIf KeepOutSideValue = cwLanguage.clsLanguage.langStr(440) Then
                BoardIndex = 4
            ElseIf KeepOutSideValue = cwLanguage.clsLanguage.langStr(442) Then
                BoardIndex = 5
            End If
        End If

        ' The geometric fallback runs only when the flag is exactly "False", so any other flag
        ' text leaves BoardIndex untouched.
        If KeepoutSide1 = "False" Then
            Try
                If Not objCurrentComponent Is Nothing Then
                    swModel2 = objCurrentComponent.GetModelDoc2
                Else
                    swModel2 = GetActiveModelDoc2()
                End If

                swFeat2 = swModel2.FirstFeature

                partTitle = swModel2.GetTitle
                If partTitle.Contains("/") Then
                    StripSuffix(partTitle, "/", partTitle)
                End If

                ' An empty CW_Orientation means alignment 1; a non-numeric value makes CByte
                ' throw, which the empty Catch swallows.
                KeepoutSide = GetCustomProperty("", "CW_Orientation", ID)
                If KeepoutSide = "" Then
                    sAlignment = 1
                Else
                    sAlignment = CByte(KeepoutSide)
                End If

                Do Until swFeat2 Is Nothing
                    result = swFeat2.GetTypeName()
                    swFeatName = swFeat2.Name
                    If Not swFeat2.IsSuppressed() Then
                        Select Case swFeat2.GetTypeName()
                            Case "Extrusion", "Boss", "ProfileFeature"

                                Dim bbox_Var As Object = Nothing
                                swFeat2.GetBox(bbox_Var)
                                ' GetBox fills six values, xmin, ymin, zmin, xmax, ymax, zmax, in
                                ' metres, so the indexes below pick one axis's minimum and
                                ' maximum.
                                bboxArray = bbox_Var

                                tmpArea = GetBoundingBoxAreaByOrientation(bbox_Var, sAlignment)

                                '====================================================================
                                '====================================================================
                                If tmpArea >= MaxArea Then 'currently get the bigger area and from ther bigger area we will find out the bigger Z (height)
                                    Dim tmpZ1 As Double = 0.0
                                    Dim tmpZ2 As Double = 0.0


                                    ' The alignment picks the height axis: Y for 2 and 5, X for 3
                                    ' and 6, Z for 1 and 4, scaled to millimetres; e.g. alignment
                                    ' 1 with zmin 0.0016 and zmax 0.0036 gives tmpZ1 1.6 and tmpZ2
                                    ' 3.6. Any other alignment leaves both at 0, so nothing is
                                    ' recorded.
                                    Select Case sAlignment
                                        Case 2, 5
                                            tmpZ1 = bboxArray(1) * 1000
                                            tmpZ2 = bboxArray(4) * 1000
                                        Case 3, 6
                                            tmpZ1 = bboxArray(0) * 1000
                                            tmpZ2 = bboxArray(3) * 1000
                                        Case 1, 4
                                            tmpZ1 = bboxArray(2) * 1000
                                            tmpZ2 = bboxArray(5) * 1000
                                    End Select

                                    ' MaxArea and MaxZ move only for a feature with nonzero extent
                                    ' along the height axis, so a flat feature cannot become the
                                    ' reference even if its area is largest.
                                    If tmpZ2 <> tmpZ1 And Math.Abs(tmpZ2 - tmpZ1) > 0 Then
                                        MaxArea = tmpArea
                                        MaxZ = tmpZ2
                                    End If

                                End If

                                ' The keepout's own feature stores its upper coordinate in MaxZ1;
                                ' if it is also the largest feature, it sets MaxZ too.
                                If swFeatName = currKeepoutName Then 'actually exists a keepout with both sides but final decision will depend at the max height
                                    KeepoutSide2delete = True
                                    Select Case sAlignment

                                        Case 2, 5
                                            Dim tmpZ1 As Double = bboxArray(1)
                                            MaxZ1 = bboxArray(4) * 1000

                                        Case 3, 6
                                            Dim tmpZ1 As Double = bboxArray(0)
                                            MaxZ1 = bboxArray(3) * 1000

                                        Case 1, 4
                                            Dim tmpZ1 As Double = bboxArray(2)
                                            MaxZ1 = bboxArray(5) * 1000

                                    End Select


                                End If
                        End Select
                    End If
                    swFeat2 = swFeat2.GetNextFeature()
                Loop

                If KeepoutSide2delete Then

                    ' A keepout whose top is at or above the largest feature's top gets side 1,
                    ' otherwise side 2; if the keepout feature was not found at all, side 1 is
                    ' used.
                    If MaxZ1 >= MaxZ Then
                        BoardIndex = 1
                    Else
                        BoardIndex = 2
                    End If
                Else
                    BoardIndex = 1

                End If


            Catch


            End Try
        End If
    End Sub

    ''' <summary>
    ''' Returns the six-value bounding box of the unsuppressed extrusion or boss with the largest
    ''' area for AssyAlignment, or Nothing when no such feature exists or the first step fails.
    ''' </summary>
    Private Function GetLargestBodyCoordinatesManually(objCurrentComponent As Component2) As Double()

        Dim swModel2 As ModelDoc2 = Nothing
        Dim swFeat2 As Feature = Nothing
        Dim swFeatName As String = ""
        Dim partTitle As String
        Dim result As String
        Dim tmpArea As Double = 0
        Dim MaxArea As Double = 0

        Try

            If Not objCurrentComponent Is Nothing Then
                swModel2 = objCurrentComponent.GetModelDoc2
            Else
                swModel2 = GetActiveModelDoc2()
            End If

            swFeat2 = swModel2.FirstFeature

            partTitle = swModel2.GetTitle
            If partTitle.Contains("/") Then
                StripSuffix(partTitle, "/", partTitle)
            End If

            Do Until swFeat2 Is Nothing
                result = swFeat2.GetTypeName()
                swFeatName = swFeat2.Name
                If Not swFeat2.IsSuppressed() Then
                    Select Case swFeat2.GetTypeName()
                        Case "Extrusion", "Boss"

                            Dim bbox_Var As Object = Nothing
                            swFeat2.GetBox(bbox_Var)

                            tmpArea = GetBoundingBoxAreaByOrientation(bbox_Var, AssyAlignment)

                            ' With >= a later feature wins a tie, and even a zero-area first
                            ' feature is taken, because MaxArea starts at 0.
                            If tmpArea >= MaxArea Then 'currently get the bigger area and from ther bigger area we will find out the bigger Z (height)
                                MaxArea = tmpArea
                                GetLargestBodyCoordinatesManually = bbox_Var
                            End If
                    End Select
                End If

                swFeat2 = swFeat2.GetNextFeature()
            Loop

        Catch


        End Try

    End Function

    ''' <summary>
    ''' Appends a component record for the board, the part or the assembly to objGeometries, and for
    ''' a board may add a second record holding cut outlines. Returns True only when usable geometry
    ''' was found.
    ''' </summary>
    Private Function GetGeometryFromComponentsSilhouette(ByRef objGeometries() As clsBaseComponent, ByRef objCurrentComponent As Component2, _
    CptOrientation As Byte, IsAssy As Boolean, IsBoard As Boolean, Lightweight As Boolean) As Boolean

        Dim returnVal As Boolean
        Dim Index As Integer
        Dim tmpLineSegments() As clsLineSegment = Nothing
        Dim tmpLineSegmentsCut() As clsLineSegment = Nothing
        Dim ZMin, ZMax, BorCX, BorCY, ModelRot As Double
        Dim swBody As Body2 = Nothing
        Dim tmpBodyArr() As Double = Nothing
        Dim gmType As clsBaseComponent.ComponentType

        Dim gmName As String = ""
        Dim CutSTL As Boolean = False
        Dim roundPlace As Integer = 6

        Try
            ' The board path needs a real component that is the shared board component, and it
            ' reads the cylinder-height features from that component.
            If objCurrentComponent Is objBoardComponent And Not objCurrentComponent Is Nothing Then
                '1) Extract as board if something exists
                gmType = ComponentType.Board
                tmpBodyArr = GetLargestBodyCoordinatesManually(objCurrentComponent)
                If objBoardComponent.FeatureByName(clsOptions.Instance.GetCADFeatureName(ComponentType.UpperCylinderHeight).ToUpper) Is Nothing Then
                    If objBoardComponent.FeatureByName(clsOptions.Instance.GetCADFeatureName(ComponentType.LowerCylinderHeight).ToUpper) Is Nothing Then
                        ' CutSTL is set only when neither the upper nor the lower cylinder-height
                        ' feature exists; the cut record is then added near the end.
                        CutSTL = True
                    End If
                End If
            ElseIf Not IsAssy Then
                '2) Extract as non board component
                gmType = ComponentType.Board
                ' A single part is also typed as Board, but its feature lookup goes through
                ' objSWModel rather than a component.
                tmpBodyArr = GetLargestBodyCoordinatesManually(objCurrentComponent)

                If objSWModel.FeatureByName(clsOptions.Instance.GetCADFeatureName(ComponentType.UpperCylinderHeight).ToUpper) Is Nothing Then
                    If objSWModel.FeatureByName(clsOptions.Instance.GetCADFeatureName(ComponentType.LowerCylinderHeight).ToUpper) Is Nothing Then
                        CutSTL = True
                    End If
                End If
            Else
                '3) Extract as assembly
                gmType = ComponentType.Assembly
            End If

            ' The array grows by one slot; a Nothing array starts at index 0, and existing entries
            ' are kept by ReDim Preserve.
            Index = If(objGeometries Is Nothing, 0, UBound(objGeometries) + 1)

            ReDim Preserve objGeometries(Index)
            objGeometries(Index) = New clsBaseComponent

            objGeometries(Index).Type = gmType
            objGeometries(Index).Shape.Source = clsBaseGeometry.SourceType.SolidWorks

            ' Without a component, the document title gives both name and ID; otherwise the
            ' instance name before its "-" suffix is the name, and the file path is the ID.
            If objCurrentComponent Is Nothing Then
                gmName = StripSuffix(objSWModel.GetTitle, ".sldprt", "")
                objGeometries(Index).ID = objSWModel.GetTitle
            Else
                gmName = StripSuffix(objCurrentComponent.Name, "-", "")
                objGeometries(Index).ID = objCurrentComponent.GetPathName
            End If

            objGeometries(Index).Name = gmName

            If IsBoard Then
                'In case the board has a different orientation in the assembly than the one used in geometry extraction
                currentBoardAlignment = CptOrientation
                GetZRange2(objCurrentComponent, gmType, IsAssy, ZMax, ZMin, tmpBodyArr, currentBoardAlignment)
            Else
                GetZRange2(objCurrentComponent, gmType, IsAssy, ZMax, ZMin, tmpBodyArr, 0)
            End If

            ' get the line segments of the component ((If the component is a board, then we need the orientations of the board in the assembly for the silhouette extraction
            If Not objCurrentComponent Is objBoardComponent Then
                If Not Lightweight Then
                    ' Segments for a component that is not the board are skipped in lightweight
                    ' mode and collect no cut outlines. When objCurrentComponent and
                    ' objBoardComponent are both Nothing, the Is test treats the call as the
                    ' board.
                    tmpLineSegments = GetLineSegmentsFromComponent(GetComponentOrientation(objCurrentComponent, True), objCurrentComponent, Nothing, Nothing)
                End If
            Else
                ' Only this path passes tmpLineSegmentsCut, so it is the only source of the second
                ' cut record.
                tmpLineSegments = GetLineSegmentsFromComponent(GetComponentOrientation(objCurrentComponent, False), objCurrentComponent, swBody, tmpLineSegmentsCut)
            End If

            ' check if the ZMax is greather than ZMin, if yes there should be geometries for process (just to run it again with different orientation ..eg it could be an environment or keepout and we run it with the geometry in same direction..)

            If Lightweight Then

                ' Lightweight mode has no segments to check, so success means a nonzero Z range
                ' instead.
                If ZMax <> ZMin Then
                    returnVal = True
                End If

            ElseIf Not tmpLineSegments Is Nothing AndAlso tmpLineSegments.Length > 0 Then
                returnVal = True
            End If

            'add and complement the Z data of the geometries from the solidworks file


            If Lightweight Then
                ' Lightweight records get an extrusion plus Z data but no position or rotation,
                ' which stay at their defaults.
                objGeometries(Index).Shape.AddExtrusion()
            Else
                'add the line segments of for the component

                objGeometries(Index).Shape.AddAndSortLineSegments(tmpLineSegments, False, True)
            End If

            objGeometries(Index).Shape.AddZHeightData(gmName, ZMin, ZMax)

            If Not Lightweight Then

                If Not IsNothing(objCurrentComponent) Then
                    ' A missing component is treated as already in model axes, so rotation is 0.
                    ModelRot = ModeltoAssyRotation2(objCurrentComponent)
                Else
                    ModelRot = 0.0
                End If

                ' Position and rotation are rounded to six decimal places to drop floating-point
                ' noise.
                ModeltoGlobalCoords2(objCurrentComponent, BorCX, BorCY, 0, True)
                objGeometries(Index).Shape.Xpos = Math.Round((BorCX), roundPlace)
                objGeometries(Index).Shape.Ypos = Math.Round((BorCY), roundPlace)

                objGeometries(Index).Shape.Rotation = Math.Round((ModelRot), roundPlace)


            End If

            If gmType = ComponentType.Board Then
                ' BoardZMin and BoardZMax are shared state that other methods of the class can
                ' read after this call.
                BoardZMin = ZMin
                BoardZMax = ZMax

                ' The rotation is applied to the extrusions and then reset to 0, so the board
                ' record is stored already rotated and is not rotated again downstream.
                If Not objGeometries(Index).Shape.Rotation = 0 Then
                    objGeometries(Index).Shape.RotateExtrusions(objGeometries(Index).Shape.Rotation)
                    objGeometries(Index).Shape.Rotation = 0
                End If

                ' The cut record reuses the board's Z range, position and rotation. In lightweight
                ' mode BorCX, BorCY and ModelRot are still 0, so it sits at the origin.
                If CutSTL And Not tmpLineSegmentsCut Is Nothing Then
                    Index = Index + 1

                    ReDim Preserve objGeometries(Index)
                    objGeometries(Index) = New clsBaseComponent
                    objGeometries(Index).Type = ComponentType.UpperCylinderHeight
                    objGeometries(Index).Shape.Source = clsBaseGeometry.SourceType.SolidWorks

                    objGeometries(Index).Shape.AddAndSortLineSegments(tmpLineSegmentsCut, False, False)
                    objGeometries(Index).Shape.AddZHeightData(gmName, ZMin, ZMax)
                    If objCurrentComponent Is Nothing Then
                        ' The cut record's ID is the title for a part but the stripped name, not
                        ' the path, for a component.
                        objGeometries(Index).ID = objSWModel.GetTitle
                    Else
                        objGeometries(Index).ID = gmName
                    End If
                    objGeometries(Index).Name = clsOptions.Instance.GetCADFeatureName(ComponentType.UpperCylinderHeight).ToUpper

                    objGeometries(Index).Shape.Xpos = Math.Round((BorCX), roundPlace)

                    objGeometries(Index).Shape.Ypos = Math.Round((BorCY), roundPlace)

                    objGeometries(Index).Shape.Rotation = Math.Round((ModelRot), roundPlace)

                    If Not objGeometries(Index).Shape.Rotation = 0 Then
                        objGeometries(Index).Shape.RotateExtrusions(objGeometries(Index).Shape.Rotation)
                        objGeometries(Index).Shape.Rotation = 0
                    End If

                End If
            End If

            ' A failed search still leaves the new record(s) in objGeometries; only the feedback
            ' message and the False result report it.
            If returnVal Then
                Return True
            Else
                RaiseEvent SendFeedback(langStr(609, gmName), 0)
                Return False
            End If

        Catch ex As Exception
            ' An exception can also leave a partly filled record appended to the caller's array.
            RaiseEvent SendFeedback(langStr(610, gmName), 0)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Collects sketch line segments behind every unsuppressed cut feature whose name maps to
    ''' Board, in feature-tree order, and returns Nothing if there are none.
    ''' </summary>
    Private Function GetLineSegmentsForCutFeatures(ByRef objCurrentComponent As Component2, ByRef swFeat As SolidWorks.Interop.sldworks.Feature, IsAssy As Boolean, Lightweight As Boolean _
    , ByRef ZMin As Double, ByRef ZMax As Double, ByRef UserDefinedOffset As Byte) As clsLineSegment()

        Dim Index, ssize As Integer
        Dim FeatSketch As Sketch
        Dim tmpType As cwUDTDEF.clsBaseComponent.ComponentType
        Dim tmpLineSegments() As clsLineSegment = Nothing
        Dim compName As String

        Try
            ' UserDefinedOffset is reset to 0 here and not changed afterwards.
            UserDefinedOffset = 0
            ' swFeat is ByRef, so after a full walk the caller's variable ends as Nothing.
            If IsAssy Then
                swFeat = objCurrentComponent.FirstFeature
                compName = StripSuffix(objCurrentComponent.Name, "-", "")
            Else
                swFeat = objSWModel.FirstFeature
                compName = objSWModel.GetTitle
            End If

            If compName.Contains("/") Then
                StripSuffix(compName, "/", compName)
            End If

            Do Until swFeat Is Nothing
                swFeat.GetTypeName()

                If Not swFeat.IsSuppressed() Then
                    Select Case swFeat.GetTypeName()
                        Case "Cut"
                            If FeatureTypeFromName(swFeat.Name) = ComponentType.Board Then
                                tmpType = FeatureTypeFromName(swFeat.Name)
                                ' ZMin and ZMax are overwritten for each matching cut, so the last
                                ' matching cut's range is what the caller receives.
                                GetZRange(objCurrentComponent, swFeat, tmpType, IsAssy, ZMax, ZMin, 0, 0)

                                'process lines which are on the same plane
                                FeatSketch = CType(swFeat.GetParents(0), Feature).GetSpecificFeature2
                                Dim tmpLineSegments2() As clsLineSegment = GetLineSegmentsFromSketch(FeatSketch, objCurrentComponent, IsAssy)

                                If Not IsNothing(tmpLineSegments2) Then
                                    ' ssize is the running total and Index the old total, e.g. 4
                                    ' segments then 3 give a copy at 0 into 4 slots, then a copy
                                    ' at 4 into 7 slots.
                                    ssize = ssize + tmpLineSegments2.Length

                                    If Not IsNothing(tmpLineSegments) Then
                                        Index = ssize - tmpLineSegments2.Length
                                    End If

                                    ReDim Preserve tmpLineSegments(ssize - 1)
                                    tmpLineSegments2.CopyTo(tmpLineSegments, Index)
                                End If
                            End If
                    End Select
                End If

                swFeat = swFeat.GetNextFeature()
            Loop

        Catch
        End Try

        ' The segments gathered before any exception are still returned.
        Return tmpLineSegments

    End Function

    ''' <summary>
    ''' Walks objSWModel's features and unsuppresses each suppressed feature whose name is in
    ''' FeaturesList, once a board-named extrusion or boss has been reached.
    ''' </summary>
    Private Sub UnSupressedFeatures(ByRef objCurrentComponent As Component2, ByRef swFeat As SolidWorks.Interop.sldworks.Feature, ByRef FeaturesList As List(Of String))

        Dim partTitle As String
        Dim value As Boolean = False

        Try

            If Not GetActiveModelDoc2() Is Nothing Then
                Dim swDesignFeature As FeatureManager = GetActiveModelDoc2().FeatureManager
            End If

            swFeat = objSWModel.FirstFeature
            partTitle = objSWModel.GetTitle
            If partTitle.Contains("/") Then
                StripSuffix(partTitle, "/", partTitle)
            End If

            Do Until swFeat Is Nothing
                ' value is never reset inside the loop, so after the first board-named extrusion
                ' or boss, every later feature is checked against FeaturesList, including that
                ' feature itself.
                Select Case swFeat.GetTypeName2
                    Case "Extrusion", "Boss"
                        If FeatureTypeFromName(swFeat.Name) = ComponentType.Board Then
                            value = True
                        End If
                    Case Else
                End Select
                If swFeat.IsSuppressed = True And value = True Then
                    If FeaturesList.Contains(swFeat.Name) Then
                        ' Unsuppressing changes the model during the walk; GetNextFeature is still
                        ' taken from the same feature object.
                        swFeat.SetSuppression(swFeatureSuppressionAction_e.swUnSuppressFeature)
                    End If
                End If
                swFeat = swFeat.GetNextFeature()
            Loop

        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Appends the names of swFeat's direct children to FeaturesList, going deeper only through
    ''' cut, hole, fillet and chamfer children.
    ''' </summary>
    Private Sub InsertChildFeaturesToList(ByRef swFeat As SolidWorks.Interop.sldworks.Feature, ByRef FeaturesList As List(Of String))

        Try
            Dim swSubFeat As SolidWorks.Interop.sldworks.Feature
            Dim ChildFeature As Object = swFeat.GetChildren
            Dim ChildFeatCntr As Integer
            ' A feature with no children gives a count of 0, so the loop never reads ChildFeature.
            For ChildFeatCntr = 0 To swFeat.IGetChildCount() - 1
                swSubFeat = ChildFeature(ChildFeatCntr)
                Select Case swSubFeat.GetTypeName
                    ' The recursion runs before the insert, so a child's own descendants are
                    ' listed ahead of it, e.g. a fillet on a cut gives "Fillet", then "Cut".
                    Case "Cut", "HoleWzd", "Fillet", "Chamfer"
                        InsertChildFeaturesToList(swSubFeat, FeaturesList)
                        ' Names are not checked for duplicates, so a feature reached through two
                        ' parents appears twice; inserting at Count is the same as appending.
                        FeaturesList.Insert(FeaturesList.Count(), swSubFeat.Name)
                    Case Else
                        ' Other child types are listed, but their own children are not visited.
                        FeaturesList.Insert(FeaturesList.Count(), swSubFeat.Name)
                End Select
            Next

        Catch ex As Exception
        End Try
    End Sub

End Class
