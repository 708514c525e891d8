' Mirrors the first board of an ECAD revision set to its opposite side, working in place on the
' objects held by objRevisions. RotateAllBoardEntities walks the board outline, holes, component
' groups, every keep-in and keep-out list, other outlines and components, and passes each
' coordinate pair to RotateSegment with a rotation angle of 0. Because of that angle,
' RotateSegment only negates x, flips the arc include angle and rounds through Single. For
' side-dependent items the walk also swaps the OnTop flag and restacks the z range against the
' opposite face. The new z values come from BoardZMin and BoardZMax, so these must describe the
' board's faces before the walk starts.
Imports belbeLor
Imports cwDPIHelper
Imports cwEDMDUDT
Imports cwLanguage
Imports cwOPTDEF
Imports cwUDTDEF
Imports cwUDTTreeCtl
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorksTools
Partial Public Class clsSWFunc


    ''' <summary>
    ''' Mirrors every entity of Boards(0) in place and turns side-dependent items over. Each call to
    ''' RotateSegment on the same data negates x again, so running this twice returns outlines to
    ''' their first x values (rounded to Single) and puts OnTop flags back. Only the first board is
    ''' touched; any others in Boards are left as they are.
    ''' </summary>
    Private Sub RotateAllBoardEntities(ByRef objRevisions As clsECADRevisions)

        ' With no board collection there is nothing to mirror, so the revisions are returned
        ' unchanged.
        If IsNothing(objRevisions.objECAD.Boards) = True Then
            Return
        Else
            Dim objLineSegment() As clsLineSegment
            Dim nBrdCount As Integer
            Dim i As Integer
            Dim j As Integer
            Dim k As Integer
            Dim x As Integer

            Dim BoardMinY As Double = 0
            Dim BoardMaxY As Double = 0
            Dim BoardMinX As Double = 0
            Dim BoardMaxX As Double = 0

            objLineSegment = Nothing
            ' The board outline can hold several extrusions, so this loop covers all of them. The
            ' entity loops further down read only Extrusions(0).
            x = objRevisions.objECAD.Boards(0).Shape.Extrusions.Count() - 1
            i = 0
            For i = 0 To x
                objLineSegment = Nothing
                ' LineSegments() is read once per extrusion. RotateSegment then writes through
                ' ByRef into each element's x1, y1, x2, y2 and IncludeAngle.
                objLineSegment = objRevisions.objECAD.Boards(0).Shape.Extrusions(i).LineSegments()
                If objLineSegment Is Nothing Then
                Else
                    For j = 0 To objLineSegment.Length - 1
                        ' An angle of 0 leaves the rotation as identity, so the only effect is the
                        ' mirror: for example (10, 4)-(20, 4) with IncludeAngle 0 becomes (-10,
                        ' 4)-(-20, 4).
                        RotateSegment(objLineSegment(j).x1, objLineSegment(j).y1, objLineSegment(j).x2, objLineSegment(j).y2, objLineSegment(j).IncludeAngle, 0)
                    Next j
                End If
            Next i


            ' n-counts are item totals, so subtracting 1 gives the last index. A count of 0 gives
            ' an upper bound of -1 and the loop body does not run.
            nBrdCount = objRevisions.objECAD.Boards(0).nNonPlatedHoles() - 1
            i = 0
            For i = 0 To nBrdCount
                ' Holes are single points, so only the first pair carries data. The trailing zeros
                ' go in as literals and nothing comes back from them; only Xpos is negated (after
                ' Single rounding), and Ypos keeps its value.
                RotateSegment(objRevisions.objECAD.Boards(0).NonPlatedHoles(i).Xpos, objRevisions.objECAD.Boards(0).NonPlatedHoles(i).Ypos, 0, 0, 0, 0)
            Next i

            nBrdCount = objRevisions.objECAD.Boards(0).nPlatedHoles() - 1
            i = 0
            For i = 0 To nBrdCount

                ' Plated holes are mirrored the same way as non-plated holes. Neither list has an
                ' OnTop flag or z range to change.
                RotateSegment(objRevisions.objECAD.Boards(0).PlatedHoles(i).Xpos, objRevisions.objECAD.Boards(0).PlatedHoles(i).Ypos, 0, 0, 0, 0)
            Next i

            'Rotate Board Component Entities
            nBrdCount = objRevisions.objECAD.Boards(0).nCompGroups - 1
            i = 0
            For i = 0 To nBrdCount
                objLineSegment = Nothing
                ' Only the first extrusion of each component group is mirrored, and no Nothing
                ' check is made on Extrusions here.
                objLineSegment = objRevisions.objECAD.Boards(0).CompGroups(i).Shape.Extrusions(0).LineSegments()
                If objLineSegment Is Nothing Then
                Else
                    For j = 0 To objLineSegment.Length - 1
                        RotateSegment(objLineSegment(j).x1, objLineSegment(j).y1, objLineSegment(j).x2, objLineSegment(j).y2, objLineSegment(j).IncludeAngle, 0)
                    Next j
                End If
                ' Groups take their height from the group itself, while the lists below use
                ' Extrusions(0).Height(). The thickness is read before zMin and zMax are
                ' overwritten.
                Dim Height As Double = objRevisions.objECAD.Boards(0).CompGroups(i).Height

                ' A top item is moved under the board so that its top touches BoardZMin. For
                ' example, with BoardZMin = 0, BoardZMax = 1.6 and Height = 5, a top group ends
                ' with zMax = 0 and zMin = -5.
                If objRevisions.objECAD.Boards(0).CompGroups(i).OnTop = True Then
                    objRevisions.objECAD.Boards(0).CompGroups(i).OnTop = False
                    objRevisions.objECAD.Boards(0).CompGroups(i).Shape.Extrusions(0).zMax = BoardZMin
                    objRevisions.objECAD.Boards(0).CompGroups(i).Shape.Extrusions(0).zMin = BoardZMin - Height
                Else
                    'Bottom::::::
                    objRevisions.objECAD.Boards(0).CompGroups(i).OnTop = True
                    ' A bottom item is moved onto the top face. With the same numbers it ends at
                    ' zMin = 1.6 and zMax = 6.6, so the height is kept and only the face changes.
                    objRevisions.objECAD.Boards(0).CompGroups(i).Shape.Extrusions(0).zMax = BoardZMax + Height
                    objRevisions.objECAD.Boards(0).CompGroups(i).Shape.Extrusions(0).zMin = BoardZMax
                End If
            Next i

            'Rotate Board Shape Entities
            nBrdCount = objRevisions.objECAD.Boards(0).nCompKeepIns - 1

            i = 0
            For i = 0 To nBrdCount
                objLineSegment = Nothing

                ' Component keep-ins follow the same pattern as the groups: mirror the first
                ' extrusion's outline, then swap side and restack its z range.
                objLineSegment = objRevisions.objECAD.Boards(0).CompKeepIns(i).Shape.Extrusions(0).LineSegments()
                If objLineSegment Is Nothing Then
                Else
                    For j = 0 To objLineSegment.Length - 1
                        RotateSegment(objLineSegment(j).x1, objLineSegment(j).y1, objLineSegment(j).x2, objLineSegment(j).y2, objLineSegment(j).IncludeAngle, 0)
                    Next j
                End If

                ' This height is read from the extrusion before its zMin and zMax are replaced.
                Dim Height As Double = objRevisions.objECAD.Boards(0).CompKeepIns(i).Shape.Extrusions(0).Height()

                If objRevisions.objECAD.Boards(0).CompKeepIns(i).OnTop = True Then
                    objRevisions.objECAD.Boards(0).CompKeepIns(i).OnTop = False
                    objRevisions.objECAD.Boards(0).CompKeepIns(i).Shape.Extrusions(0).zMax = BoardZMin
                    objRevisions.objECAD.Boards(0).CompKeepIns(i).Shape.Extrusions(0).zMin = BoardZMin - Height
                Else
                    'Bottom::::::
                    objRevisions.objECAD.Boards(0).CompKeepIns(i).OnTop = True
                    objRevisions.objECAD.Boards(0).CompKeepIns(i).Shape.Extrusions(0).zMax = BoardZMax + Height
                    objRevisions.objECAD.Boards(0).CompKeepIns(i).Shape.Extrusions(0).zMin = BoardZMax
                End If
            Next i

            'Rotate Board Shape CompKeepOuts
            nBrdCount = objRevisions.objECAD.Boards(0).nCompKeepOuts - 1
            i = 0
            For i = 0 To nBrdCount
                objLineSegment = Nothing
                objLineSegment = objRevisions.objECAD.Boards(0).CompKeepOuts(i).Shape.Extrusions(0).LineSegments()
                If objLineSegment Is Nothing Then
                Else
                    For j = 0 To objLineSegment.Length - 1
                        RotateSegment(objLineSegment(j).x1, objLineSegment(j).y1, objLineSegment(j).x2, objLineSegment(j).y2, objLineSegment(j).IncludeAngle, 0)
                    Next j
                End If

                ' The z restacking below depends on this value, so it has to be read before zMax
                ' is overwritten.
                Dim Height As Double = objRevisions.objECAD.Boards(0).CompKeepOuts(i).Shape.Extrusions(0).Height()

                If objRevisions.objECAD.Boards(0).CompKeepOuts(i).OnTop = True Then
                    objRevisions.objECAD.Boards(0).CompKeepOuts(i).OnTop = False
                    objRevisions.objECAD.Boards(0).CompKeepOuts(i).Shape.Extrusions(0).zMax = BoardZMin
                    objRevisions.objECAD.Boards(0).CompKeepOuts(i).Shape.Extrusions(0).zMin = BoardZMin - Height
                Else
                    'Bottom::::::
                    objRevisions.objECAD.Boards(0).CompKeepOuts(i).OnTop = True
                    objRevisions.objECAD.Boards(0).CompKeepOuts(i).Shape.Extrusions(0).zMax = BoardZMax + Height
                    objRevisions.objECAD.Boards(0).CompKeepOuts(i).Shape.Extrusions(0).zMin = BoardZMax
                End If
            Next i

            'Rotate Board Shape Hole KeepOuts
            nBrdCount = objRevisions.objECAD.Boards(0).nHoleKeepOuts - 1
            i = 0
            For i = 0 To nBrdCount
                objLineSegment = Nothing
                objLineSegment = objRevisions.objECAD.Boards(0).HoleKeepOuts(i).Shape.Extrusions(0).LineSegments()
                If objLineSegment Is Nothing Then
                Else
                    For j = 0 To objLineSegment.Length - 1
                        RotateSegment(objLineSegment(j).x1, objLineSegment(j).y1, objLineSegment(j).x2, objLineSegment(j).y2, objLineSegment(j).IncludeAngle, 0)
                    Next j
                End If

                Dim Height As Double = objRevisions.objECAD.Boards(0).HoleKeepOuts(i).Shape.Extrusions(0).Height()

                If objRevisions.objECAD.Boards(0).HoleKeepOuts(i).OnTop = True Then
                    objRevisions.objECAD.Boards(0).HoleKeepOuts(i).OnTop = False
                    objRevisions.objECAD.Boards(0).HoleKeepOuts(i).Shape.Extrusions(0).zMax = BoardZMin
                    objRevisions.objECAD.Boards(0).HoleKeepOuts(i).Shape.Extrusions(0).zMin = BoardZMin - Height
                Else
                    'Bottom::::::
                    objRevisions.objECAD.Boards(0).HoleKeepOuts(i).OnTop = True
                    objRevisions.objECAD.Boards(0).HoleKeepOuts(i).Shape.Extrusions(0).zMax = BoardZMax + Height
                    objRevisions.objECAD.Boards(0).HoleKeepOuts(i).Shape.Extrusions(0).zMin = BoardZMax
                End If
            Next i

            ' Other outlines are mirrored and turned over exactly like the keep-out lists.
            nBrdCount = objRevisions.objECAD.Boards(0).nOtherOutlines - 1
            i = 0
            For i = 0 To nBrdCount
                objLineSegment = Nothing
                objLineSegment = objRevisions.objECAD.Boards(0).OtherOutlines(i).Shape.Extrusions(0).LineSegments()
                If objLineSegment Is Nothing Then
                Else
                    For j = 0 To objLineSegment.Length - 1
                        RotateSegment(objLineSegment(j).x1, objLineSegment(j).y1, objLineSegment(j).x2, objLineSegment(j).y2, objLineSegment(j).IncludeAngle, 0)
                    Next j
                End If

                Dim Height As Double = objRevisions.objECAD.Boards(0).OtherOutlines(i).Shape.Extrusions(0).Height()

                If objRevisions.objECAD.Boards(0).OtherOutlines(i).OnTop = True Then
                    objRevisions.objECAD.Boards(0).OtherOutlines(i).OnTop = False
                    objRevisions.objECAD.Boards(0).OtherOutlines(i).Shape.Extrusions(0).zMax = BoardZMin
                    objRevisions.objECAD.Boards(0).OtherOutlines(i).Shape.Extrusions(0).zMin = BoardZMin - Height
                Else
                    'Bottom::::::
                    objRevisions.objECAD.Boards(0).OtherOutlines(i).OnTop = True
                    objRevisions.objECAD.Boards(0).OtherOutlines(i).Shape.Extrusions(0).zMax = BoardZMax + Height
                    objRevisions.objECAD.Boards(0).OtherOutlines(i).Shape.Extrusions(0).zMin = BoardZMax
                End If
            Next i

            'Rotate Board Shape RouteKeepIns
            nBrdCount = objRevisions.objECAD.Boards(0).nRouteKeepIns - 1
            i = 0
            For i = 0 To nBrdCount
                objLineSegment = Nothing
                ' Route keep-ins carry side data in three places: their own OnTop flag, the OnTop
                ' of their Shape seen as clsLocation, and RoutingLayerType. All three are switched
                ' together so they keep agreeing.
                objLineSegment = objRevisions.objECAD.Boards(0).RouteKeepIns(i).Shape.Extrusions(0).LineSegments()
                If objLineSegment Is Nothing Then
                Else
                    For j = 0 To objLineSegment.Length - 1
                        RotateSegment(objLineSegment(j).x1, objLineSegment(j).y1, objLineSegment(j).x2, objLineSegment(j).y2, objLineSegment(j).IncludeAngle, 0)
                    Next j
                End If

                Dim Height As Double = objRevisions.objECAD.Boards(0).RouteKeepIns(i).Shape.Extrusions(0).Height()

                If objRevisions.objECAD.Boards(0).RouteKeepIns(i).OnTop = True Then
                    objRevisions.objECAD.Boards(0).RouteKeepIns(i).OnTop = False
                    ' The Shape is cast to clsLocation to reach its own OnTop flag. That flag is
                    ' kept in step with the keep-in's flag.
                    CType(objRevisions.objECAD.Boards(0).RouteKeepIns(i).Shape, clsLocation).OnTop = False
                    ' The routing layer follows the new side, so a top keep-in becomes bottom-side
                    ' routing.
                    objRevisions.objECAD.Boards(0).RouteKeepIns(i).RoutingLayerType = clsKeepout.RoutingLayers.eBottomSide
                    objRevisions.objECAD.Boards(0).RouteKeepIns(i).Shape.Extrusions(0).zMax = BoardZMin
                    objRevisions.objECAD.Boards(0).RouteKeepIns(i).Shape.Extrusions(0).zMin = BoardZMin - Height
                Else
                    'Bottom::::::
                    objRevisions.objECAD.Boards(0).RouteKeepIns(i).OnTop = True
                    ' The bottom-to-top branch sets all three side markers the other way, to top
                    ' side.
                    CType(objRevisions.objECAD.Boards(0).RouteKeepIns(i).Shape, clsLocation).OnTop = True
                    objRevisions.objECAD.Boards(0).RouteKeepIns(i).RoutingLayerType = clsKeepout.RoutingLayers.eTopSide
                    objRevisions.objECAD.Boards(0).RouteKeepIns(i).Shape.Extrusions(0).zMax = BoardZMax + Height
                    objRevisions.objECAD.Boards(0).RouteKeepIns(i).Shape.Extrusions(0).zMin = BoardZMax
                End If
            Next i

            'Rotate Board Shape Route KeepOuts
            nBrdCount = objRevisions.objECAD.Boards(0).nRouteKeepOuts - 1
            i = 0
            For i = 0 To nBrdCount
                objLineSegment = Nothing
                ' Route keep-outs get the same three-way side switch as route keep-ins.
                objLineSegment = objRevisions.objECAD.Boards(0).RouteKeepOuts(i).Shape.Extrusions(0).LineSegments()
                If objLineSegment Is Nothing Then
                Else
                    For j = 0 To objLineSegment.Length - 1
                        RotateSegment(objLineSegment(j).x1, objLineSegment(j).y1, objLineSegment(j).x2, objLineSegment(j).y2, objLineSegment(j).IncludeAngle, 0)
                    Next j
                End If

                Dim Height As Double = objRevisions.objECAD.Boards(0).RouteKeepOuts(i).Shape.Extrusions(0).Height()

                If objRevisions.objECAD.Boards(0).RouteKeepOuts(i).OnTop = True Then
                    objRevisions.objECAD.Boards(0).RouteKeepOuts(i).OnTop = False
                    CType(objRevisions.objECAD.Boards(0).RouteKeepOuts(i).Shape, clsLocation).OnTop = False
                    objRevisions.objECAD.Boards(0).RouteKeepOuts(i).RoutingLayerType = clsKeepout.RoutingLayers.eBottomSide
                    objRevisions.objECAD.Boards(0).RouteKeepOuts(i).Shape.Extrusions(0).zMax = BoardZMin
                    objRevisions.objECAD.Boards(0).RouteKeepOuts(i).Shape.Extrusions(0).zMin = BoardZMin - Height
                Else
                    'Bottom::::::
                    objRevisions.objECAD.Boards(0).RouteKeepOuts(i).OnTop = True
                    CType(objRevisions.objECAD.Boards(0).RouteKeepOuts(i).Shape, clsLocation).OnTop = True
                    objRevisions.objECAD.Boards(0).RouteKeepOuts(i).RoutingLayerType = clsKeepout.RoutingLayers.eTopSide
                    objRevisions.objECAD.Boards(0).RouteKeepOuts(i).Shape.Extrusions(0).zMax = BoardZMax + Height
                    objRevisions.objECAD.Boards(0).RouteKeepOuts(i).Shape.Extrusions(0).zMin = BoardZMax
                End If
            Next i

            'Rotate Board Shape Silk KeepOuts
            nBrdCount = objRevisions.objECAD.Boards(0).nSilkKeepOuts - 1
            i = 0
            For i = 0 To nBrdCount
                objLineSegment = Nothing
                ' Silk keep-outs, like the test-point, trace, via and solder-mask lists after
                ' them, change only OnTop and their z range. None of them gets a routing layer
                ' update.
                objLineSegment = objRevisions.objECAD.Boards(0).SilkKeepOuts(i).Shape.Extrusions(0).LineSegments()
                If objLineSegment Is Nothing Then
                Else
                    For j = 0 To objLineSegment.Length - 1
                        RotateSegment(objLineSegment(j).x1, objLineSegment(j).y1, objLineSegment(j).x2, objLineSegment(j).y2, objLineSegment(j).IncludeAngle, 0)
                    Next j
                End If

                Dim Height As Double = objRevisions.objECAD.Boards(0).SilkKeepOuts(i).Shape.Extrusions(0).Height()

                If objRevisions.objECAD.Boards(0).SilkKeepOuts(i).OnTop = True Then
                    objRevisions.objECAD.Boards(0).SilkKeepOuts(i).OnTop = False
                    objRevisions.objECAD.Boards(0).SilkKeepOuts(i).Shape.Extrusions(0).zMax = BoardZMin
                    objRevisions.objECAD.Boards(0).SilkKeepOuts(i).Shape.Extrusions(0).zMin = BoardZMin - Height
                Else
                    'Bottom::::::
                    objRevisions.objECAD.Boards(0).SilkKeepOuts(i).OnTop = True
                    objRevisions.objECAD.Boards(0).SilkKeepOuts(i).Shape.Extrusions(0).zMax = BoardZMax + Height
                    objRevisions.objECAD.Boards(0).SilkKeepOuts(i).Shape.Extrusions(0).zMin = BoardZMax
                End If
            Next i

            'Rotate Board Shape TestPointKeepOuts
            nBrdCount = objRevisions.objECAD.Boards(0).nTestPKeepOuts - 1
            i = 0
            For i = 0 To nBrdCount
                objLineSegment = Nothing
                ' Test-point keep-outs: the outline is mirrored, then the item is restacked on the
                ' opposite face.
                objLineSegment = objRevisions.objECAD.Boards(0).TestPKeepOuts(i).Shape.Extrusions(0).LineSegments()
                If objLineSegment Is Nothing Then
                Else
                    For j = 0 To objLineSegment.Length - 1
                        RotateSegment(objLineSegment(j).x1, objLineSegment(j).y1, objLineSegment(j).x2, objLineSegment(j).y2, objLineSegment(j).IncludeAngle, 0)
                    Next j
                End If

                Dim Height As Double = objRevisions.objECAD.Boards(0).TestPKeepOuts(i).Shape.Extrusions(0).Height()

                If objRevisions.objECAD.Boards(0).TestPKeepOuts(i).OnTop = True Then
                    objRevisions.objECAD.Boards(0).TestPKeepOuts(i).OnTop = False
                    objRevisions.objECAD.Boards(0).TestPKeepOuts(i).Shape.Extrusions(0).zMax = BoardZMin
                    objRevisions.objECAD.Boards(0).TestPKeepOuts(i).Shape.Extrusions(0).zMin = BoardZMin - Height
                Else
                    'Bottom::::::
                    objRevisions.objECAD.Boards(0).TestPKeepOuts(i).OnTop = True
                    objRevisions.objECAD.Boards(0).TestPKeepOuts(i).Shape.Extrusions(0).zMax = BoardZMax + Height
                    objRevisions.objECAD.Boards(0).TestPKeepOuts(i).Shape.Extrusions(0).zMin = BoardZMax
                End If
            Next i

            'Rotate Board Shape Trace KeepOuts
            nBrdCount = objRevisions.objECAD.Boards(0).nTraceKeepOuts - 1
            i = 0
            For i = 0 To nBrdCount
                objLineSegment = Nothing
                ' Trace keep-outs are handled the same way: mirror the outline, then swap side and
                ' z range.
                objLineSegment = objRevisions.objECAD.Boards(0).TraceKeepOuts(i).Shape.Extrusions(0).LineSegments()
                If objLineSegment Is Nothing Then
                Else
                    For j = 0 To objLineSegment.Length - 1
                        RotateSegment(objLineSegment(j).x1, objLineSegment(j).y1, objLineSegment(j).x2, objLineSegment(j).y2, objLineSegment(j).IncludeAngle, 0)
                    Next j
                End If

                Dim Height As Double = objRevisions.objECAD.Boards(0).TraceKeepOuts(i).Shape.Extrusions(0).Height()

                If objRevisions.objECAD.Boards(0).TraceKeepOuts(i).OnTop = True Then
                    objRevisions.objECAD.Boards(0).TraceKeepOuts(i).OnTop = False
                    objRevisions.objECAD.Boards(0).TraceKeepOuts(i).Shape.Extrusions(0).zMax = BoardZMin
                    objRevisions.objECAD.Boards(0).TraceKeepOuts(i).Shape.Extrusions(0).zMin = BoardZMin - Height
                Else
                    'Bottom::::::
                    objRevisions.objECAD.Boards(0).TraceKeepOuts(i).OnTop = True
                    objRevisions.objECAD.Boards(0).TraceKeepOuts(i).Shape.Extrusions(0).zMax = BoardZMax + Height
                    objRevisions.objECAD.Boards(0).TraceKeepOuts(i).Shape.Extrusions(0).zMin = BoardZMax
                End If
            Next i

            'Rotate Board Shape Via KeepOuts
            nBrdCount = objRevisions.objECAD.Boards(0).nViaKeepOuts - 1
            i = 0
            For i = 0 To nBrdCount
                objLineSegment = Nothing
                ' Via keep-outs: mirror, then swap side and z range.
                objLineSegment = objRevisions.objECAD.Boards(0).ViaKeepOuts(i).Shape.Extrusions(0).LineSegments()
                If objLineSegment Is Nothing Then
                Else
                    For j = 0 To objLineSegment.Length - 1
                        RotateSegment(objLineSegment(j).x1, objLineSegment(j).y1, objLineSegment(j).x2, objLineSegment(j).y2, objLineSegment(j).IncludeAngle, 0)
                    Next j
                End If

                Dim Height As Double = objRevisions.objECAD.Boards(0).ViaKeepOuts(i).Shape.Extrusions(0).Height()

                If objRevisions.objECAD.Boards(0).ViaKeepOuts(i).OnTop = True Then
                    objRevisions.objECAD.Boards(0).ViaKeepOuts(i).OnTop = False
                    objRevisions.objECAD.Boards(0).ViaKeepOuts(i).Shape.Extrusions(0).zMax = BoardZMin
                    objRevisions.objECAD.Boards(0).ViaKeepOuts(i).Shape.Extrusions(0).zMin = BoardZMin - Height
                Else
                    'Bottom::::::
                    objRevisions.objECAD.Boards(0).ViaKeepOuts(i).OnTop = True
                    objRevisions.objECAD.Boards(0).ViaKeepOuts(i).Shape.Extrusions(0).zMax = BoardZMax + Height
                    objRevisions.objECAD.Boards(0).ViaKeepOuts(i).Shape.Extrusions(0).zMin = BoardZMax
                End If
            Next i

            'Rotate Board Shape Soldermask KeepOuts
            nBrdCount = objRevisions.objECAD.Boards(0).nSoldermaskKeepOuts - 1
            i = 0
            For i = 0 To nBrdCount
                objLineSegment = Nothing
                ' Solder-mask keep-outs are the last list that gets the side swap and z
                ' restacking.
                objLineSegment = objRevisions.objECAD.Boards(0).SoldermaskKeepOuts(i).Shape.Extrusions(0).LineSegments()
                If objLineSegment Is Nothing Then
                Else
                    For j = 0 To objLineSegment.Length - 1
                        RotateSegment(objLineSegment(j).x1, objLineSegment(j).y1, objLineSegment(j).x2, objLineSegment(j).y2, objLineSegment(j).IncludeAngle, 0)
                    Next j
                End If

                Dim Height As Double = objRevisions.objECAD.Boards(0).SoldermaskKeepOuts(i).Shape.Extrusions(0).Height()

                If objRevisions.objECAD.Boards(0).SoldermaskKeepOuts(i).OnTop = True Then
                    objRevisions.objECAD.Boards(0).SoldermaskKeepOuts(i).OnTop = False
                    objRevisions.objECAD.Boards(0).SoldermaskKeepOuts(i).Shape.Extrusions(0).zMax = BoardZMin
                    objRevisions.objECAD.Boards(0).SoldermaskKeepOuts(i).Shape.Extrusions(0).zMin = BoardZMin - Height
                Else
                    'Bottom::::::
                    objRevisions.objECAD.Boards(0).SoldermaskKeepOuts(i).OnTop = True
                    objRevisions.objECAD.Boards(0).SoldermaskKeepOuts(i).Shape.Extrusions(0).zMax = BoardZMax + Height
                    objRevisions.objECAD.Boards(0).SoldermaskKeepOuts(i).Shape.Extrusions(0).zMin = BoardZMax
                End If
            Next i


            Dim Extr() As clsExtrusion
            'Rotate Board Shape Components-
            Dim nBoardCompCount As Integer
            ' Components are only mirrored in outline here. Their OnTop flag and z range are not
            ' changed in this loop.
            nBoardCompCount = objRevisions.objECAD.Boards(0).nComponents - 1
            For k = 0 To nBoardCompCount
                ' Erase sets the array variable to Nothing. This stops a previous component's
                ' segments from being mirrored again if the read below is skipped.
                Erase objLineSegment
                ' Entries in Components can be Nothing, and those are skipped. Components with no
                ' extrusions are skipped too.
                If objRevisions.objECAD.Boards(0).Components(k) Is Nothing = False Then
                    If objRevisions.objECAD.Boards(0).Components(k).Shape.Extrusions Is Nothing = False Then
                        ' Only the first extrusion of a component is mirrored, even if it has
                        ' more.
                        objLineSegment = objRevisions.objECAD.Boards(0).Components(k).Shape.Extrusions(0).LineSegments()
                        If objLineSegment Is Nothing Then
                        Else
                            For j = 0 To objLineSegment.Length - 1
                                RotateSegment(objLineSegment(j).x1, objLineSegment(j).y1, objLineSegment(j).x2, objLineSegment(j).y2, objLineSegment(j).IncludeAngle, 0)
                            Next j
                        End If
                    End If
                End If
            Next k
        End If

    End Sub

    ''' <summary>
    ''' Rotates a segment about the origin by RotationAngle degrees, counter-clockwise for positive
    ''' angles, then mirrors it across the Y axis. Results are written back through the ByRef
    ''' arguments. For example, with an angle of 90, the point (3, 2) first rotates to (-2, 3) and
    ''' is then mirrored to (2, 3).
    ''' </summary>
    Private Sub RotateSegment(ByRef x1 As Double, ByRef y1 As Double, ByRef x2 As Double, ByRef y2 As Double, ByRef IncludeAngle As Double, ByVal RotationAngle As Double)
        ' This flag starts False and is never changed in this method, so the mirror branch below
        ' runs on every call that gets past the 360 check.
        Dim boYFlipped As Boolean = False
        ' Exactly 360 returns straight away and skips the mirror too, so the arguments are left
        ' untouched. Other multiples of 360 still go through the full path.
        If RotationAngle = 360 Then Exit Sub
        ' Degrees are converted to radians because Math.Cos and Math.Sin expect radians; for
        ' example, 90 becomes π/2.
        RotationAngle = RotationAngle / 180 * Math.PI
        ' Each rotated value is rounded through CSng. Even with an angle of 0, the coordinates
        ' lose precision beyond Single before they are stored back.
        Dim rx1 As Double = CSng((x1 * Math.Cos(RotationAngle)) - (y1 * Math.Sin(RotationAngle)))
        Dim ry1 As Double = CSng((y1 * Math.Cos(RotationAngle)) + (x1 * Math.Sin(RotationAngle)))
        Dim rx2 As Double = CSng((x2 * Math.Cos(RotationAngle)) - (y2 * Math.Sin(RotationAngle)))
        Dim ry2 As Double = CSng((y2 * Math.Cos(RotationAngle)) + (x2 * Math.Sin(RotationAngle)))
        ' Mirroring is applied after rotation, so a non-zero angle rotates first and mirrors
        ' second; with angle 0 only the mirror has an effect.
        If boYFlipped = False Then
            rx1 = -rx1
            rx2 = -rx2
            ' Mirroring reverses orientation, so the arc include angle changes sign. An arc drawn
            ' with +90 is stored as -90 and keeps the same shape on the mirrored side.
            IncludeAngle = -IncludeAngle
        End If
        ' The arguments are written back only after all four new values are computed. Writing x1
        ' earlier would corrupt ry1, which reads the original x1.
        x1 = rx1
        y1 = ry1
        x2 = rx2
        y2 = ry2
    End Sub

End Class
