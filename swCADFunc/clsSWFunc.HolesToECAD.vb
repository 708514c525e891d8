' Turns geometry taken from a SolidWorks model into records in the ECAD data object: plated and
' non-plated holes, keepout and keepin outlines, and note annotations, all attached to the first
' board. Hole conversion needs a board to exist; if none does yet, the geometry is parked in the
' cached hole fields for a later pass. Hole and keepout settings are first taken from option
' defaults and then overridden by entries in the modified-hole and modified-keepout lists, matched
' by feature or keepout name. RotatePoint, ArcCos and DegToRad are degree-based helpers for
' rotating a point about the origin. Hole conversion shifts the caller's segment coordinates in
' place in some cases.
Imports System.IO
Imports System.Windows.Forms
Imports cwEDMDUDT
Imports cwUDTDEF
Imports cwUDTDEF.clsBaseComponent
Imports cwUDTTreeCtl.clsECADVersion
Imports cwLanguage
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Partial Public Class clsSWFunc

    ' ***************************************************************************************************************
    ' * Function Name: AddHolestoObjecad
    ' *
    ' * Description: Adds a shape component to the ECAD data. 
    ' *
    ' * 6/11/12: created and modified from AddShapetoObjecad
    ' *
    ' * Input Arguments: object that holds all ECAD data, Board Component, shape component,
    ' *                   list of file names that may include refarray and hole sizes,
    ' *                   Plated true/false, Board Z min and max
    ' *
    ' * Output Arguments: TRUE if shape is already processed, false otherwise
    ' *
    ' * Change History: 2019-03-18 - Changed MultiLine object to LineSegment
    ' ***************************************************************************************************************
    Private Function AddHolestoObjECAD(ByRef objECAD As cwUDTDEF.clsUDTDEF, ByRef objGeometryIn As cwUDTDEF.clsBaseComponent, ByRef objHolesList As List(Of cwUDTDEF.clsHolesInfo),
                                       ByVal Plated As Boolean) As Boolean
        ' Each extrusion that has line segments becomes one hole on board 0, unless the holes list
        ' marks it as excluded. Extrusions are matched to list entries by the exportedName of
        ' their first segment. Processed is never set to True, so every path returns False.
        Dim Processed As Boolean = False
        Dim holeIndex As Integer = 1
        Dim newHole As cwUDTDEF.clsHole
        Dim newExtrusion As cwUDTDEF.clsExtrusion
        Dim LayerZMax As Double
        Dim LayerZMin As Double
        Dim mlo As cwUDTDEF.clsLineSegment
        Dim sketchId As String = ""
        Dim sketchidNonPlated As String = ""

        ' When there are no boards, the whole shape is stored for its plating kind and nothing is
        ' added. Each call overwrites that kind's cached shape, so only the latest one is kept.
        ' The Nothing test must come before the Length test below, because Length on Nothing would
        ' throw.
        If objECAD.Boards Is Nothing Then
            If Plated = True Then
                cachedPlatedHoles = objGeometryIn
            Else
                cachedUnplatedHoles = objGeometryIn
            End If
            Processed = False
            Return Processed
        End If

        ' An empty board array is handled the same way as a missing one: the shape is cached and
        ' False is returned.
        If objECAD.Boards.Length = 0 Then
            If Plated = True Then
                cachedPlatedHoles = objGeometryIn
            Else
                cachedUnplatedHoles = objGeometryIn
            End If
            Processed = False
            Return Processed
        End If

        ' With more than one layer, the bounds come from index 1 and index nLayers - 2, so the
        ' first and last entries of the layer arrays are skipped. With 6 layers, zMin comes
        ' from layer 1 and zMax from layer 4. With one layer or none, the board Z range is
        ' used instead. These bounds decide below whether a hole is full-span.
        If objECAD.nLayers > 1 Then
            LayerZMin = objECAD.LayerZmin(1)
            LayerZMax = objECAD.LayerZmax(objECAD.nLayers - 2)
        Else
            LayerZMin = BoardZMin
            LayerZMax = BoardZMax
        End If

        ' ***************************************************************************************************************
        ' * Loop through the extrusions that form each component of the shape.
        ' * If an exrtusion has more than one multilineobject then a new component is created
        ' ***************************************************************************************************************
        For extLoop% = 0 To objGeometryIn.Shape.nExtrusions - 1
            ' ***************************************************************************************************************
            ' * Verify that the current extrusion has multilineobject(s) to process. Extrusions that contain only
            ' * faces are ignored. Faces are required to be part of ODB++ generation but are not needed for IDX or the
            ' * CADL files.
            ' ***************************************************************************************************************
            If objGeometryIn.Shape.Extrusions(extLoop%).nLineSegments > 0 Then
                ' Every list entry whose feature name matches is checked, and the scan does not
                ' stop early. So if any matching entry has include = False, the hole is dropped,
                ' even when another matching entry includes it.
                Dim excludeHole As Boolean = False
                Dim hasModifiedHole As Boolean = False
                Dim testLayerZmax, testLayerZmin As Double
                For j As Integer = 0 To objHolesList.Count - 1
                    If objHolesList(j).CircuitWorksFeatureName = objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(0).exportedName Then
                        If objHolesList(j).include = False Then
                            excludeHole = True
                        End If
                    End If
                Next

                If Not excludeHole Then
                    newHole = CType(objECAD.Boards(0).AddHole(Plated), cwUDTDEF.clsHole)

                    ' Slots and other multi-segment holes take their position and rotation from
                    ' the extrusion's slot fields. In the new IDX3 mode, the zero-offset branch
                    ' below overwrites these with the computed centre.
                    If objGeometryIn.Shape.Extrusions(extLoop%).nLineSegments > 1 Then
                        newHole.Xpos = objGeometryIn.Shape.Extrusions(extLoop%).slotX
                        newHole.Ypos = objGeometryIn.Shape.Extrusions(extLoop%).slotY
                        newHole.Rotation = objGeometryIn.Shape.Extrusions(extLoop%).slotRotation
                    End If

                    ' Only the first matching entry is used. If its userDefinedName is Nothing,
                    ' the loop ends there, later duplicates are never consulted, and customName is
                    ' set to an empty string below.
                    For n As Integer = 0 To objHolesList.Count - 1
                        If objHolesList(n).CircuitWorksFeatureName = objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(0).exportedName Then
                            If objHolesList(n).userDefinedName Is Nothing Then Exit For
                            newHole.customName = objHolesList(n).userDefinedName
                            hasModifiedHole = True
                            Exit For
                        End If
                    Next
                    If Not hasModifiedHole Then newHole.customName = ""

                    ' Option defaults are set first, so a hole with no entry in the modified list
                    ' still gets a type and an owner.
                    newHole.HoleType = CType(cwOPTDEF.clsOptions.Instance.DefaultHoleType, cwUDTDEF.clsHole.enmHoleType)
                    newHole.HoleOwner = CType(cwOPTDEF.clsOptions.Instance.DefaultHoleOwner, cwUDTDEF.clsHole.enmHoleOwner)
                    newHole.ParentFeature = objGeometryIn.Name


                    If Plated = True Then
                        ' ***********************************************************************************************************************
                        ' * Check if hole data comes from modified hole
                        ' **********************************************************************************************************************
                        For h As Integer = 0 To ObjModifiedHoleParameterList.listPlatedHoles.Count - 1
                            ' Plated holes take an override only on an exact feature-name match,
                            ' and the first match wins.
                            If ObjModifiedHoleParameterList.listPlatedHoles(h).CircuitWorksFeatureName = objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(0).exportedName Then
                                newHole.HoleType = ObjModifiedHoleParameterList.listPlatedHoles(h).HoleType
                                newHole.HoleOwner = ObjModifiedHoleParameterList.listPlatedHoles(h).HoleOwner
                                newHole.AssociatedPart = ObjModifiedHoleParameterList.listPlatedHoles(h).AssociatedPart
                                Exit For
                            End If
                        Next
                    Else
                        ' ***********************************************************************************************************************
                        ' * Check if hole data comes from modified hole
                        ' **********************************************************************************************************************
                        Dim partialMatch As Boolean = False
                        ' For non-plated holes, an exact match applies and ends the loop.
                        ' Otherwise, the first entry whose name appears inside the exported name,
                        ' ignoring case, is applied, and the loop keeps going. A later exact match
                        ' can therefore still replace it. With entries "Hole" then "Hole1" and
                        ' exported name "Hole1", the "Hole" values are applied first and then
                        ' replaced by the "Hole1" values.
                        For h As Integer = 0 To ObjModifiedHoleParameterList.listNonPlatedHoles.Count - 1
                            If ObjModifiedHoleParameterList.listNonPlatedHoles(h).CircuitWorksFeatureName = objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(0).exportedName Then
                                newHole.HoleType = ObjModifiedHoleParameterList.listNonPlatedHoles(h).HoleType
                                newHole.HoleOwner = ObjModifiedHoleParameterList.listNonPlatedHoles(h).HoleOwner
                                newHole.AssociatedPart = ObjModifiedHoleParameterList.listNonPlatedHoles(h).AssociatedPart
                                Exit For
                            ElseIf Not partialMatch AndAlso objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(0).exportedName.ToLower.Contains(ObjModifiedHoleParameterList.listNonPlatedHoles(h).CircuitWorksFeatureName.ToLower) Then
                                newHole.HoleType = ObjModifiedHoleParameterList.listNonPlatedHoles(h).HoleType
                                newHole.HoleOwner = ObjModifiedHoleParameterList.listNonPlatedHoles(h).HoleOwner
                                newHole.AssociatedPart = ObjModifiedHoleParameterList.listNonPlatedHoles(h).AssociatedPart
                                partialMatch = True
                            End If
                        Next
                    End If

                    newExtrusion = CType(newHole.Shape.AddExtrusion(), cwUDTDEF.clsExtrusion)
                    ' Both distances are rounded to 4 decimals before the comparison, so the real
                    ' tolerance is set by the rounding. A gap of 0.00004 rounds to 0 and counts as
                    ' on the bound. A gap of 0.00006 rounds to 0.0001, which is above 0.00001, so
                    ' the hole gets type 1.
                    Const zTolerance As Double = 0.00001
                    Dim ZMaxEpsilon As Double = Math.Abs(objGeometryIn.Shape.Extrusions(extLoop%).zMax - LayerZMax)
                    Dim ZMinEpsilon As Double = Math.Abs(objGeometryIn.Shape.Extrusions(extLoop%).zMin - LayerZMin)
                    ZMaxEpsilon = Math.Round(ZMaxEpsilon, 4)
                    ZMinEpsilon = Math.Round(ZMinEpsilon, 4)
                    ' Type 2 is used only when both ends sit on the layer bounds. Any other
                    ' hole is written as type 1. Either way the hole keeps its own zMin and zMax.
                    If ZMaxEpsilon <= zTolerance And ZMinEpsilon <= zTolerance Then
                        newExtrusion.ExtrudeType = 2
                    Else
                        newExtrusion.ExtrudeType = 1
                    End If
                    newExtrusion.zMin = objGeometryIn.Shape.Extrusions(extLoop%).zMin
                    newExtrusion.zMax = objGeometryIn.Shape.Extrusions(extLoop%).zMax

                    ' A single arc segment is placed directly: its x1,y1 plus the shape offset
                    ' becomes the hole position.
                    If objGeometryIn.Shape.Extrusions(extLoop%).nLineSegments = 1 And
                       objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(0).segType = cwUDTDEF.clsLineSegment.enumsegType.ArcSegment Then


                        newHole.Xpos = objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(0).x1 + objGeometryIn.Shape.Xpos
                        newHole.Ypos = objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(0).y1 + objGeometryIn.Shape.Ypos

                        ' After the segment is added, the start point of the returned segment is
                        ' zeroed. This makes the arc relative to the hole position just set.
                        mlo = CType(newExtrusion.AddExistingLineSegment(objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(0)), cwUDTDEF.clsLineSegment)

                        mlo.x1 = 0
                        mlo.y1 = 0
                        ' The plated and non-plated paths each pass their own sketch id variable
                        ' to SetSketchId.
                        If Plated = True Then
                            SetSketchId(newHole, objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(0).SWSketchId, sketchId)
                        Else
                            SetSketchId(newHole, objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(0).SWSketchId, sketchidNonPlated)
                        End If
                    Else
                        ' The bounding box starts from the first segment's start point and is then
                        ' widened by both endpoints of every segment.
                        Dim minx As Double = objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(0).x1
                        Dim maxx As Double = objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(0).x1
                        Dim miny As Double = objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(0).y1
                        Dim maxy As Double = objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(0).y1
                        Dim Holeoffestx, Holeoffesty As Double
                        '*********************************
                        ' Apply new rule to export use holeoffset only if the whole shape is exported if not shift signal by the shape offeset
                        ' ********************************
                        If Not cwOPTDEF.clsOptions.Instance.UseNewIDX3Project Then
                            ' In this mode the bounding box is always computed, whether or not the
                            ' shape has an offset or rotation.
                            For segIndex As Integer = 0 To objGeometryIn.Shape.Extrusions(extLoop%).nLineSegments - 1
                                If objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(segIndex).x1 < minx Then minx = objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(segIndex).x1
                                If objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(segIndex).x2 < minx Then minx = objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(segIndex).x2
                                If objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(segIndex).x1 > maxx Then maxx = objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(segIndex).x1
                                If objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(segIndex).x2 > maxx Then maxx = objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(segIndex).x2
                                If objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(segIndex).y1 < miny Then miny = objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(segIndex).y1
                                If objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(segIndex).y2 < miny Then miny = objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(segIndex).y2
                                If objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(segIndex).y1 > maxy Then maxy = objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(segIndex).y1
                                If objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(segIndex).y2 > maxy Then maxy = objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(segIndex).y2
                            Next
                            ' The box centre becomes the hole offset. For example, x running from
                            ' -2 to 6 gives 2, and y from 1 to 3 gives 2.
                            Holeoffestx = minx + (maxx - minx) / 2
                            Holeoffesty = miny + (maxy - miny) / 2
                            ' Only a single-segment hole gets the centre plus the shape offset. A
                            ' multi-segment hole keeps the slot position set earlier.
                            If objGeometryIn.Shape.Extrusions(extLoop%).nLineSegments = 1 Then
                                newHole.Xpos = Holeoffestx + objGeometryIn.Shape.Xpos
                                newHole.Ypos = Holeoffesty + objGeometryIn.Shape.Ypos
                            End If

                            ' The centring writes back into the input geometry's segments, so
                            ' the caller's shape is left shifted after this call. In this
                            ' branch a single-segment hole is placed at the centre, and only
                            ' the slot values set above place a multi-segment hole.
                            For segindex As Integer = 0 To objGeometryIn.Shape.Extrusions(extLoop%).nLineSegments - 1
                                objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(segindex).x1 =
            objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(segindex).x1 - Holeoffestx
                                objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(segindex).x2 =
            objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(segindex).x2 - Holeoffestx
                                objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(segindex).y1 =
            objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(segindex).y1 - Holeoffesty
                                objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(segindex).y2 =
            objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(segindex).y2 - Holeoffesty
                                newExtrusion.AddExistingLineSegment(objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(segindex))
                            Next
                        Else
                            ' In the new IDX3 mode, centring happens only for a shape with no
                            ' offset and no rotation. Any other shape keeps its segments
                            ' unchanged.
                            If objGeometryIn.Shape.Xpos = 0 And objGeometryIn.Shape.Ypos = 0 And objGeometryIn.Shape.Rotation = 0 Then

                                For segIndex As Integer = 0 To objGeometryIn.Shape.Extrusions(extLoop%).nLineSegments - 1
                                    If objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(segIndex).x1 < minx Then minx = objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(segIndex).x1
                                    If objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(segIndex).x2 < minx Then minx = objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(segIndex).x2
                                    If objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(segIndex).x1 > maxx Then maxx = objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(segIndex).x1
                                    If objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(segIndex).x2 > maxx Then maxx = objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(segIndex).x2
                                    If objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(segIndex).y1 < miny Then miny = objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(segIndex).y1
                                    If objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(segIndex).y2 < miny Then miny = objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(segIndex).y2
                                    If objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(segIndex).y1 > maxy Then maxy = objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(segIndex).y1
                                    If objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(segIndex).y2 > maxy Then maxy = objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(segIndex).y2
                                Next
                                Holeoffestx = minx + (maxx - minx) / 2
                                Holeoffesty = miny + (maxy - miny) / 2

                                ' No shape offset is added here, because this branch runs only
                                ' when the offset is zero. The centre replaces the slot position
                                ' even for multi-segment holes.
                                newHole.Xpos = Holeoffestx
                                newHole.Ypos = Holeoffesty

                                ' As in the other mode, the input segments are shifted by the
                                ' centre before being added, so the caller's geometry changes.
                                For segindex As Integer = 0 To objGeometryIn.Shape.Extrusions(extLoop%).nLineSegments - 1
                                    objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(segindex).x1 =
                objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(segindex).x1 - Holeoffestx
                                    objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(segindex).x2 =
                objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(segindex).x2 - Holeoffestx
                                    objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(segindex).y1 =
                objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(segindex).y1 - Holeoffesty
                                    objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(segindex).y2 =
                objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(segindex).y2 - Holeoffesty
                                    newExtrusion.AddExistingLineSegment(objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(segindex))
                                Next
                            Else
                                ' For an offset or rotated shape, a single-segment hole takes the
                                ' shape's position and rotation. A multi-segment hole keeps its
                                ' slot values.
                                If objGeometryIn.Shape.Extrusions(extLoop%).nLineSegments = 1 Then

                                    newHole.Xpos = objGeometryIn.Shape.Xpos
                                    newHole.Ypos = objGeometryIn.Shape.Ypos
                                    newHole.Rotation = objGeometryIn.Shape.Rotation

                                End If

                                ' The segments are added without recentring, so they stay in the
                                ' shape's own frame.
                                For segindex As Integer = 0 To objGeometryIn.Shape.Extrusions(extLoop%).nLineSegments - 1
                                    newExtrusion.AddExistingLineSegment(objGeometryIn.Shape.Extrusions(extLoop%).LineSegments(segindex))
                                Next

                            End If

                        End If

                    End If

                    holeIndex += 1
                End If
            End If
        Next
        ' Excluded holes and extrusions without segments add nothing to the board.
        Return Processed
    End Function

    ''' <summary>
    ''' Creates a keepout of the geometry's component type on board 0, with a single ECAD-owned
    ''' instance. The layer side is taken from keywords in the feature name, then from the
    ''' instance's side, and then replaced by any matching entry in the modified-keepout list. Board
    ''' 0 must already exist.
    ''' </summary>
    Private Sub AddOutlinetoObjECAD(ByRef objECAD As cwUDTDEF.clsUDTDEF, ByRef objGeometryIn As cwUDTDEF.clsBaseComponent, ByRef FeatureName As String)
        Dim keepout As cwUDTDEF.clsKeepout
        Dim keepin As cwUDTDEF.clsKeepin
        Dim StartSign As String

        Dim newInstance As cwUDTDEF.clsInstance
        Dim LayerZmax As Double
        Dim LayerZmin As Double
        Dim IsRoutingKeepout As Boolean = False

        keepout = CType(objECAD.Boards(0).AddKeepout(objGeometryIn.Type), cwUDTDEF.clsKeepout)

        keepout.Owner = cwUDTDEF.clsKeepout.KeepoutOwner.ECAD
        ' The name is the feature name with the CAD feature-type text removed, ignoring case, and
        ' leading spaces trimmed. For example, "Keepout TOP 1" with type text "Keepout" gives "TOP
        ' 1". If nothing is left, the type text itself is used.
        StartSign = Replace(FeatureName, cwOPTDEF.clsOptions.Instance.GetCADFeatureName(objGeometryIn.Type), "", , , CompareMethod.Text)
        StartSign = StartSign.TrimStart(" "c)
        If StartSign = "" Then StartSign = cwOPTDEF.clsOptions.Instance.GetCADFeatureName(objGeometryIn.Type)
        keepout.Name = StartSign
        ' Only these outline and routing types read a layer keyword from the feature name. All
        ' other types get their side from the instance placement.
        If objGeometryIn.Type = clsBaseComponent.ComponentType.ROUTE_KEEPOUT Or
            objGeometryIn.Type = clsBaseComponent.ComponentType.ROUTE_KEEPIN Or
            objGeometryIn.Type = clsBaseComponent.ComponentType.THICKENED_ISLAND_KEEPOUT Or
            objGeometryIn.Type = clsBaseComponent.ComponentType.DECOMPOSED_BOARD_OUTLINE Or
            objGeometryIn.Type = clsBaseComponent.ComponentType.ROUTE_OUTLINE Or
            objGeometryIn.Type = clsBaseComponent.ComponentType.BOARD_OUTLINE Or
            objGeometryIn.Type = clsBaseComponent.ComponentType.THICKENED_BOARD_OUTLINE Or
            objGeometryIn.Type = clsBaseComponent.ComponentType.DECOMPOSED_CAVITY_OUTLINE Then

            ' The keywords are tested in this order, and the first one found wins. A name
            ' containing both "TOP" and "ALL" gets TopLayers, and the test matches substrings, so
            ' "STOP" also counts as TOP.
            If FeatureName.ToUpper.Contains("TOP") Then
                keepout.RoutingLayerType = clsKeepout.RoutingLayers.TopLayers
                IsRoutingKeepout = True
            ElseIf FeatureName.ToUpper.Contains("BOTTOM") Then
                keepout.RoutingLayerType = clsKeepout.RoutingLayers.BottomLayers
                IsRoutingKeepout = True
            ElseIf FeatureName.ToUpper.Contains("BOTH") Then
                keepout.RoutingLayerType = clsKeepout.RoutingLayers.TopAndBottomLayers
                IsRoutingKeepout = True
            ElseIf FeatureName.ToUpper.Contains("INNER") Then
                keepout.RoutingLayerType = clsKeepout.RoutingLayers.InnerLayers
                IsRoutingKeepout = True
            ElseIf FeatureName.ToUpper.Contains("ALL") Then
                keepout.RoutingLayerType = clsKeepout.RoutingLayers.AllLayers
                IsRoutingKeepout = True
            End If
        End If
        ' The instance takes the shape's offset, and the keepout uses the geometry's shape as its
        ' outline.
        newInstance = CType(keepout.AddInstance(), cwUDTDEF.clsInstance)
        newInstance.Owner = cwUDTDEF.clsInstance.InstanceOwner.ECAD
        newInstance.Xpos = objGeometryIn.Shape.Xpos
        newInstance.Ypos = objGeometryIn.Shape.Ypos
        newInstance.PartNumber = objGeometryIn.Name
        newInstance.ID = StartSign
        keepout.Shape = objGeometryIn.Shape
        ' SetZHeightAndLayer sets the instance's OnTop. That value chooses top or bottom routing
        ' only when no keyword matched above.
        SetZHeightAndLayer(objECAD, objGeometryIn, newInstance, LayerZmin, LayerZmax, False)
        If IsRoutingKeepout = False Then
            If newInstance.OnTop = True Then
                keepout.RoutingLayerType = clsKeepout.RoutingLayers.TopLayers
            Else
                keepout.RoutingLayerType = clsKeepout.RoutingLayers.BottomLayers
            End If
        End If
        ' The first entry in the modified-keepout list with the same name replaces the side, and
        ' only if the geometry has a shape.
        For Index As Integer = 0 To objModifiedKeepoutsList.listModifedKeepouts.Count - 1
            ' ***********************************************************************************************************************
            ' * Check if keepout has a modified layer setting
            ' **********************************************************************************************************************
            If objGeometryIn.Name = objModifiedKeepoutsList.listModifedKeepouts(Index).KeepoutName AndAlso objGeometryIn.Shape IsNot Nothing Then
                ' The list's OnTop is applied before the side check. A BoardSide that matches none
                ' of the five language strings still changes OnTop and leaves the routing type as
                ' it was.
                keepout.OnTop = objModifiedKeepoutsList.listModifedKeepouts(Index).OnTop
                objGeometryIn.Shape.OnTop = objModifiedKeepoutsList.listModifedKeepouts(Index).OnTop
                ' Each language-table string maps to one routing type. Only the bottom mapping
                ' sets OnTop to False; inner, both and all are marked as top.
                If objModifiedKeepoutsList.listModifedKeepouts(Index).BoardSide = clsLanguage.langStr(409) Then
                    keepout.RoutingLayerType = clsKeepout.RoutingLayers.TopLayers
                    keepout.OnTop = True
                    objGeometryIn.Shape.OnTop = True
                ElseIf objModifiedKeepoutsList.listModifedKeepouts(Index).BoardSide = clsLanguage.langStr(412) Then
                    keepout.RoutingLayerType = clsKeepout.RoutingLayers.BottomLayers
                    keepout.OnTop = False
                    objGeometryIn.Shape.OnTop = False
                ElseIf objModifiedKeepoutsList.listModifedKeepouts(Index).BoardSide = clsLanguage.langStr(441) Then
                    keepout.RoutingLayerType = clsKeepout.RoutingLayers.InnerLayers
                    keepout.OnTop = True
                    objGeometryIn.Shape.OnTop = True
                ElseIf objModifiedKeepoutsList.listModifedKeepouts(Index).BoardSide = clsLanguage.langStr(440) Then
                    keepout.RoutingLayerType = clsKeepout.RoutingLayers.TopAndBottomLayers
                    keepout.OnTop = True
                    objGeometryIn.Shape.OnTop = True
                ElseIf objModifiedKeepoutsList.listModifedKeepouts(Index).BoardSide = clsLanguage.langStr(442) Then
                    keepout.RoutingLayerType = clsKeepout.RoutingLayers.AllLayers
                    keepout.OnTop = True
                    objGeometryIn.Shape.OnTop = True
                End If
                Exit For
            End If
        Next

        ' The rotation is reset after the instance has been placed, so the outline is written
        ' unrotated.
        keepout.Shape.Rotation = 0
    End Sub

    ''' <summary>
    ''' Rotates a point about the origin by Angle degrees, in place. It converts the point to a
    ''' radius and an angle, adds Angle, and converts back. For example, (0,1) rotated by 90 gives R
    ''' = 1, a start angle of 90, a new angle of 180, and the result (-1, about 0).
    ''' </summary>
    Private Sub RotatePoint(ByRef xVal As Double, ByRef yVal As Double, Angle As Double)
        Dim R As Double = Math.Sqrt(xVal * xVal + yVal * yVal)
        ' A point at the origin is left unchanged, which also avoids dividing by zero below.
        If R = 0 Then Return
        ' ArcCos of |x|/R gives an angle from 0 to 90 degrees. The sign tests then place it in the
        ' right quadrant, giving a full 0 to 360 degree angle. For example, (-1,-1) gives 45, then
        ' 180 + 45 = 225.
        Dim axa As Double = ArcCos(Math.Abs(xVal) / R)
        If xVal < 0 Then
            If yVal < 0 Then
                axa = 180 + axa
            Else
                axa = 180 - axa
            End If
        ElseIf yVal < 0 Then
            axa = 360 - axa
        End If
        axa = axa + Angle
        xVal = Math.Cos(DegToRad(axa)) * R
        yVal = Math.Sin(DegToRad(axa)) * R
    End Sub

    ''' <summary>
    ''' The result is rounded to 6 decimals. Math.Acos returns NaN for inputs outside -1 to 1.
    ''' </summary>
    Private Function ArcCos(ByVal x As Double) As Double
        ' Calculates inverse of the trig Cosine function. Returns result in degrees. Also note that the
        ' input argument, x, must be expressed as a ratio and not as a percent
        Return Math.Round(Math.Acos(x) * 180 / Math.PI, 6)
    End Function

    ''' <summary>
    ''' For example, 90 degrees gives 90 / 180 * π = π/2.
    ''' </summary>
    Private Function DegToRad(ByVal Degrees As Double) As Double
        ' Returns the angle, expressed in radians, that corresponds to the angle argument which is expressed
        ' in degrees

        Return ((Degrees / 180) * Math.PI)
    End Function

    ''' <summary>
    ''' Walks every annotation in the model and copies each note onto board 0 as an ECAD note with
    ''' position, line length, character height and text. Other annotation types are skipped. If no
    ''' board exists yet, one is created.
    ''' </summary>
    Private Sub GetComponentAnnotations(ByRef objECAD As cwUDTDEF.clsUDTDEF, ByRef objCurrentModel As ModelDoc2)

        Dim swAnnotation As Annotation
        Dim swSelMgr As SelectionMgr
        Dim swSelData As SelectData = Nothing
        Dim ann As Object

        swSelMgr = objCurrentModel.SelectionManager
        swAnnotation = CType(objCurrentModel.GetFirstAnnotation2, Annotation)

        ' GetNext3 at the end of the loop moves to the next annotation, and the loop ends when it
        ' returns Nothing.
        Do While Not swAnnotation Is Nothing
            If swAnnotation.GetType = swAnnotationType_e.swNote Then
                Dim pos As Object
                Dim swTextFormat As TextFormat
                Dim x As Double
                Dim y As Double
                Dim z As Double
                Dim newNote As cwUDTDEF.clsNote

                pos = swAnnotation.GetPosition
                x = pos(0)
                y = pos(1)
                z = pos(2)
                ' The note is selected, replacing the current selection, so that the selection
                ' manager can return the note object whose text is read below.
                swAnnotation.Select3(False, swSelData)

                ann = swSelMgr.GetSelectedObject(1)

                ' The board is created only when a note is found, so a model without notes adds no
                ' board.
                If objECAD.nBoards = 0 Then
                    objECAD.AddBoard()
                End If

                newNote = CType(objECAD.Boards(0).AddNote(), cwUDTDEF.clsNote)
                ' SolidWorks positions are in metres and are scaled by 1000. The assembly
                ' alignment chooses which model axes become the note's X and Y. Cases 2 and 5 use
                ' x and -z, cases 3 and 6 use -z and y, and all others use x and y. For example, z
                ' = 0.01 in case 2 gives Ypos = -10.
                Select Case AssyAlignment
                    Case 2, 5
                        newNote.Xpos = Math.Round(x * 1000, 4)
                        newNote.Ypos = Math.Round(-z * 1000, 4)
                    Case 3, 6
                        newNote.Xpos = Math.Round(-z * 1000, 4)
                        newNote.Ypos = Math.Round(y * 1000, 4)
                    Case Else
                        newNote.Xpos = Math.Round(x * 1000, 4)
                        newNote.Ypos = Math.Round(y * 1000, 4)
                End Select

                ' Line length and character height come from the format for all lines and are
                ' scaled by 1000 like the position.
                swTextFormat = CType(swAnnotation.GetTextFormat(0), TextFormat)    ' 0-All lines

                newNote.Length = Math.Round(swTextFormat.LineLength * 1000, 4)
                newNote.Height = Math.Round(swTextFormat.CharHeight * 1000, 4)
                ' GetText is a late-bound call on the selected object, so it fails only at run
                ' time if that object has no GetText member.
                newNote.Text = ann.GetText
            End If

            swAnnotation = CType(swAnnotation.GetNext3(), Annotation)
        Loop
    End Sub

End Class
