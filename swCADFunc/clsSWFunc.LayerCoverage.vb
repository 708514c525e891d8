' Builds and measures copper-layer geometry for a board model in SolidWorks. CreateBase passes a
' board outline and the pad, via and hole shapes of neighbouring layers to AddExtrusionsToBody to
' form a body, and can intersect that body with another body. GetSurfaceAreaOfLayer and
' GetSurfaceAreaOfVias add up the copper area of one layer from traces, vias, pads and filled
' areas, using GetViasThruLayer and the per-layer lookup helpers. GetPercentageCoverageOfBody and
' GetFaceZs read planar faces of a body along an axis chosen by the orientation, to find the
' coverage and the height range.
Imports System.Math
Imports System.Runtime.InteropServices
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.SWRoutingLib
Imports cwEDMDUDT
Imports cwOPTDEF

Partial Public Class clsSWFunc

    ''' <summary>
    ''' Builds a body for layerNo in two steps: first from boardExtrusions at the board position,
    ''' then, when createHoles is set, from the extrusions of every unfiltered pad, via and hole.
    ''' Each AddExtrusionsToBody call overwrites tmp, so the body returned at the end is element 0
    ''' of the array from the last call that ran. zHeight and zOffset start from the two override
    ''' values before they are passed on, and success reports whether a body came out.
    ''' </summary>
    Private Function CreateBase(board As cwUDTDEF.clsBoard, layerNo As Integer, offset As Double, ByRef success As Boolean, createHoles As Boolean, ByRef zHeight As Double, ByRef swModeler As Modeler, ByRef swMathUtility As MathUtility, ByRef boardExtrusions() As cwUDTDEF.clsExtrusion, Optional baseToIntersect As Body2 = Nothing, Optional zHeightOverride As Double = 0, Optional zOffsetOverride As Double = 0) As Body2
        Dim swResultBody As Body2 = Nothing
        Dim successThisTime As Boolean
        Dim padExtrusions() As cwUDTDEF.clsExtrusion
        Dim tmp() As Object = Nothing
        Dim result As Integer

        Dim zOffset As Double = zOffsetOverride
        zHeight = zHeightOverride

        If boardExtrusions IsNot Nothing Then

            tmp = Me.AddExtrusionsToBody(swResultBody, _
                                         boardExtrusions, _
                                         board.Xpos, board.Ypos, _
                                         offset, True, _
                                         True, _
                                         successThisTime, _
                                         zHeight, zOffset, _
                                         Nothing, createHoles, swModeler, swMathUtility)

            'Cut with optional baseToIntersect
            If baseToIntersect IsNot Nothing And tmp IsNot Nothing Then
                ' When a body to intersect is given, all the hole cutting below is skipped: the
                ' board body is intersected and returned at once.
                swResultBody = tmp(0)
                ' SWBODYINTERSECT keeps only the volume shared with baseToIntersect, and the first
                ' body of the returned array is taken.
                tmp = swResultBody.Operations2(swBodyOperationType_e.SWBODYINTERSECT, baseToIntersect, result)
                If tmp IsNot Nothing Then
                    swResultBody = tmp(0)
                    success = swResultBody IsNot Nothing
                End If
                Return swResultBody
            End If

        End If


        '-----cut all pads, vias and holes----
        If createHoles Then

            If board.Pads IsNot Nothing Then

                For Each pad1 In board.Pads
                    'Skip pads on layers which are filtered out
                    If Not pad1.IsFilteredOut Then

                        ' Top pads take the extrusions selected for layerNo + 1 and other pads
                        ' those for layerNo - 1. For example, at layerNo 2 a top pad reads layer 3
                        ' and a bottom pad reads layer 1.
                        If pad1.OnTop Then
                            padExtrusions = Me.GetExtrusionsByLayerNo(pad1.Shape.Extrusions, layerNo + 1, True, True)
                        Else
                            padExtrusions = Me.GetExtrusionsByLayerNo(pad1.Shape.Extrusions, layerNo - 1, True, True)
                        End If

                        ' Pads with no extrusions for the chosen layer are skipped.
                        If Not padExtrusions Is Nothing Then
                            tmp = Me.AddExtrusionsToBody(swResultBody, _
                                             padExtrusions, pad1.Xpos, pad1.Ypos, _
                                             offset, True, _
                                             True, _
                                             successThisTime, _
                                             zHeight, zOffset, _
                                             Nothing, createHoles, swModeler, swMathUtility)

                            If Not successThisTime Then
                                successThisTime = successThisTime
                            End If

                        End If

                    End If
                Next
            End If

            '-----cut all vias------
            If board.Vias IsNot Nothing And cwOPTDEF.clsOptions.Instance.PADSCreateViaHoles Then
                ' Via holes are cut only when the PADSCreateViaHoles option is on. Unlike pads,
                ' every via uses the extrusions for layerNo + 1 whatever its side.
                For Each via In board.Vias
                    'Skip vias on layers which are filtered out
                    If Not via.IsFilteredOut Then

                        padExtrusions = Me.GetExtrusionsByLayerNo(via.Shape.Extrusions, layerNo + 1, True, True)
                        If Not padExtrusions Is Nothing Then


                            tmp = Me.AddExtrusionsToBody(swResultBody, _
                                                     padExtrusions, via.Xpos, via.Ypos, _
                                                     offset, True, _
                                                     True, _
                                                     successThisTime, _
                                                     zHeight, zOffset, _
                                                     Nothing, createHoles, swModeler, swMathUtility)
                        End If
                    End If
                Next
            End If

            '-----cut all non-plated holes-----
            If board.NonPlatedHoles IsNot Nothing Then
                ' Non-plated holes, like the plated holes below, follow the via rule and read the
                ' extrusions for layerNo + 1.
                For Each hole In board.NonPlatedHoles
                    'Skip holes on layers which are filtered out
                    If Not hole.IsFilteredOut Then

                        padExtrusions = Me.GetExtrusionsByLayerNo(hole.Shape.Extrusions, layerNo + 1, True, True)
                        If Not padExtrusions Is Nothing Then

                            tmp = Me.AddExtrusionsToBody(swResultBody, _
                                     padExtrusions, hole.Xpos, hole.Ypos, _
                                     offset, True, _
                                     True, _
                                     successThisTime, _
                                     zHeight, zOffset, _
                                     Nothing, createHoles, swModeler, swMathUtility)
                        End If
                    End If
                Next
            End If

            '-----cut all plated holes-----
            If board.PlatedHoles IsNot Nothing Then
                For Each hole In board.PlatedHoles
                    'Skip holes on layers which are filtered out
                    If Not hole.IsFilteredOut Then

                        padExtrusions = Me.GetExtrusionsByLayerNo(hole.Shape.Extrusions, layerNo + 1, True, True)
                        If Not padExtrusions Is Nothing Then
                            tmp = Me.AddExtrusionsToBody(swResultBody, _
                             padExtrusions, hole.Xpos, hole.Ypos, _
                             offset, True, _
                             True, _
                             successThisTime, _
                             zHeight, zOffset, _
                             Nothing, createHoles, swModeler, swMathUtility)
                        End If
                    End If
                Next
            End If
        End If

        ' Only the first element of the most recently returned array becomes the result.
        If tmp IsNot Nothing Then
            swResultBody = tmp(0)
        End If

        success = (swResultBody IsNot Nothing)

        Return swResultBody


    End Function

    ''' <summary>
    ''' Returns the pads stored on exactly the layer at layerNo, as the same array the layer holds.
    ''' </summary>
    Private Function GetPadsFromLayer2(Layers() As cwUDTDEF.clsLayer, layerNo As Integer) As cwUDTDEF.clsPad()
        Return Layers(layerNo).Pads
    End Function

    ''' <summary>
    ''' Joins the pads of the layers just below and just above layerNo, so layerNo must leave room
    ''' for both neighbours in Layers. Sizes come from nPads, not from the array lengths. For
    ''' example, 3 pads below and 2 above give 5 entries, with the upper ones at indices 3 and 4. If
    ''' the lower layer has no array, the upper layer's array is returned as it is, which may be
    ''' Nothing.
    ''' </summary>
    Private Function GetPadsFromLayer(Layers() As cwUDTDEF.clsLayer, layerNo As Integer) As cwUDTDEF.clsPad()
        Dim newArray() As cwUDTDEF.clsPad
        newArray = Layers(layerNo - 1).Pads
        If newArray IsNot Nothing Then
            If Layers(layerNo + 1).nPads > 0 Then
                Array.Resize(newArray, Layers(layerNo - 1).nPads + Layers(layerNo + 1).nPads)
                Array.Copy(Layers(layerNo + 1).Pads, 0, newArray, Layers(layerNo - 1).nPads, Layers(layerNo + 1).nPads)
            End If
        Else
            newArray = Layers(layerNo + 1).Pads
        End If

        Return newArray
    End Function

    ''' <summary>
    ''' Returns the filled areas stored on exactly the layer at layerNo.
    ''' </summary>
    Private Function GetFilledAreasFromLayer2(Layers() As cwUDTDEF.clsLayer, layerNo As Integer) As cwUDTDEF.clsFilledArea()
        Return Layers(layerNo).FilledAreas
    End Function

    ''' <summary>
    ''' Joins filled areas the same way GetPadsFromLayer joins pads: lower layer first, then upper,
    ''' sized by nFilledAreas.
    ''' </summary>
    Private Function GetFilledAreasFromLayer(Layers() As cwUDTDEF.clsLayer, layerNo As Integer) As cwUDTDEF.clsFilledArea()
        Dim newArray() As cwUDTDEF.clsFilledArea
        newArray = Layers(layerNo - 1).FilledAreas
        If newArray IsNot Nothing Then
            If Layers(layerNo + 1).nFilledAreas > 0 Then
                Array.Resize(newArray, Layers(layerNo - 1).nFilledAreas + Layers(layerNo + 1).nFilledAreas)
                Array.Copy(Layers(layerNo + 1).FilledAreas, 0, newArray, Layers(layerNo - 1).nFilledAreas, Layers(layerNo + 1).nFilledAreas)
            End If
        Else
            newArray = Layers(layerNo + 1).FilledAreas
        End If

        Return newArray
    End Function

    ''' <summary>
    ''' Returns the traces stored on exactly the layer at layerNo.
    ''' </summary>
    Private Function GetTracesFromLayer2(Layers() As cwUDTDEF.clsLayer, layerNo As Integer) As cwUDTDEF.clsTrace()
        Return Layers(layerNo).Traces
    End Function

    ''' <summary>
    ''' Joins traces the same way GetPadsFromLayer joins pads, sized by nTraces.
    ''' </summary>
    Private Function GetTracesFromLayer(Layers() As cwUDTDEF.clsLayer, layerNo As Integer) As cwUDTDEF.clsTrace()
        Dim newArray() As cwUDTDEF.clsTrace

        newArray = Layers(layerNo - 1).Traces
        If newArray IsNot Nothing Then
            If Layers(layerNo + 1).nTraces > 0 Then
                Array.Resize(newArray, Layers(layerNo - 1).nTraces + Layers(layerNo + 1).nTraces)
                Array.Copy(Layers(layerNo + 1).Traces, 0, newArray, Layers(layerNo - 1).nTraces, Layers(layerNo + 1).nTraces)
            End If
        Else
            newArray = Layers(layerNo + 1).Traces
        End If

        Return newArray
    End Function

    ''' <summary>
    ''' Sums the area of vias that pass strictly through copperlayerNo and do not start or end on
    ''' it. The factor 0.000001 scales each value, so a via area of 500 adds 0.0005. The result is 0
    ''' when no via qualifies.
    ''' </summary>
    Public Function GetSurfaceAreaOfVias(ByVal objECAD As cwUDTDEF.clsUDTDEF, copperlayerNo As Integer) As Double
        Dim Vias() As cwUDTDEF.clsVia = Nothing
        Dim Area As Double = 0

        Vias = Me.GetViasThruLayer(objECAD, copperlayerNo, True)
        If Vias IsNot Nothing Then
            For Each v In Vias
                Area += v.GetSurfaceArea * 0.000001     'Area in m^2
            Next
        End If

        Return Area
    End Function


    ''' <summary>
    ''' Adds up the copper area of one layer. Traces and every via touching the layer are scaled by
    ''' 0.000001, as in GetSurfaceAreaOfVias. Pads and filled areas are measured differently: a flat
    ''' trimmed sheet is built for each extrusion at the layer's height, and element 3 of its
    ''' mass-property array, computed with density 0.001, is added or subtracted.
    ''' </summary>
    Public Function GetSurfaceAreaOfLayer(objECAD As cwUDTDEF.clsUDTDEF, copperlayerNo As Integer, ByRef swModeler As Modeler, ByRef swMathUtility As MathUtility) As Double

        Dim Layers() As cwUDTDEF.clsLayer
        Dim Hatches() As cwUDTDEF.clsTrace
        Dim Pads() As cwUDTDEF.clsPad
        Dim FilledAreas() As cwUDTDEF.clsFilledArea
        Dim Vias() As cwUDTDEF.clsVia
        Dim Area As Double = 0
        Dim swSurface As Surface = Nothing
        Dim CurvesArray() As Curve
        Dim layerBody As Body

        Layers = objECAD.Layers

        ' Traces & Planes
        Hatches = GetTracesFromLayer2(Layers, copperlayerNo)
        ' Pads
        Pads = GetPadsFromLayer2(Layers, copperlayerNo)
        FilledAreas = GetFilledAreasFromLayer2(Layers, copperlayerNo)

        ' Unlike GetSurfaceAreaOfVias, this includes vias that start or end on this layer.
        Vias = Me.GetViasThruLayer(objECAD, copperlayerNo, False)


        If Hatches IsNot Nothing Then
            For Each h In Hatches
                ' Traces report their own area through GetSurfaceArea(False), scaled the same way
                ' as vias.
                Area += h.GetSurfaceArea(False) * 0.000001     'Area in m^2
            Next
        End If

        If Vias IsNot Nothing Then
            For Each v In Vias
                Area += v.GetSurfaceArea * 0.000001     'Area in m^2
            Next
        End If


        If Pads IsNot Nothing Then
            For Each p As cwUDTDEF.clsPad In Pads
                If p.Shape.Extrusions IsNot Nothing Then
                    For Each ext As cwUDTDEF.clsExtrusion In p.Shape.Extrusions
                        ' GetTrimCurves fills swSurface through its argument and returns the
                        ' outline curves. The boolean passed is True only for layer 0, and the
                        ' sheet is placed at Layers(copperlayerNo).height.
                        CurvesArray = GetTrimCurves(ext, 0, 0, False, copperlayerNo = 0, 0, Nothing, swSurface, Layers(copperlayerNo).height, 0, swModeler, swMathUtility)
                        If swSurface IsNot Nothing And CurvesArray IsNot Nothing Then
                            layerBody = swSurface.CreateTrimmedSheet4(CurvesArray, False)
                            If layerBody IsNot Nothing Then
                                ' ADD extrusions add their sheet's value and any other extrusion
                                ' type subtracts it, so a cut-out inside a pad lowers the total.
                                If ext.ExtrudeType = cwUDTDEF.clsExtrusion.enmExtrudeType.ADD Then
                                    Area += layerBody.GetMassProperties(0.001)(3)
                                Else
                                    Area -= layerBody.GetMassProperties(0.001)(3)
                                End If
                            End If
                            ' Clearing swSurface makes the next GetTrimCurves call start from
                            ' Nothing instead of the previous extrusion's surface.
                            swSurface = Nothing
                        End If
                    Next


                End If
            Next
        End If

        If FilledAreas IsNot Nothing Then
            For Each p As cwUDTDEF.clsFilledArea In FilledAreas
                If p.Shape.Extrusions IsNot Nothing Then
                    For Each ext As cwUDTDEF.clsExtrusion In p.Shape.Extrusions
                        ' Filled areas go through the same sheet-building steps as pads. Each
                        ' Nothing argument passes the default value of its parameter's type.
                        CurvesArray = GetTrimCurves(ext, Nothing, Nothing, False, copperlayerNo = 0, Nothing, Nothing, swSurface, Layers(copperlayerNo).height, Nothing, swModeler, swMathUtility)
                        If swSurface IsNot Nothing And CurvesArray IsNot Nothing Then
                            layerBody = swSurface.CreateTrimmedSheet4(CurvesArray, False)
                            If layerBody IsNot Nothing Then
                                If ext.ExtrudeType = cwUDTDEF.clsExtrusion.enmExtrudeType.ADD Then
                                    Area += layerBody.GetMassProperties(0.001)(3)
                                Else
                                    Area -= layerBody.GetMassProperties(0.001)(3)
                                End If
                            End If
                            swSurface = Nothing
                        End If
                    Next


                End If
            Next
        End If

        Return Area

    End Function

    ''' <summary>
    ''' Collects vias of the first board only, judging each one by the layer range of its first
    ''' extrusion. With onlyInside the range must strictly contain layerNo; otherwise it may also
    ''' begin or end there. For example, a via spanning layers 1 to 4 matches layers 2 and 3 when
    ''' onlyInside is True, and layers 1 to 4 when it is False. The array grows by one per match and
    ''' stays Nothing when nothing matches.
    ''' </summary>
    Private Function GetViasThruLayer(ByVal objECAD As cwUDTDEF.clsUDTDEF, layerNo As Integer, onlyInside As Boolean) As cwUDTDEF.clsVia()
        Dim Vias() As cwUDTDEF.clsVia = Nothing, nVias As Integer = 0

        If objECAD.Boards(0).Vias IsNot Nothing Then
            For Each v In objECAD.Boards(0).Vias
                If onlyInside Then
                    If v.Shape.Extrusions(0).zMinLayer < layerNo And v.Shape.Extrusions(0).zMaxLayer > layerNo Then
                        Array.Resize(Vias, nVias + 1)
                        Vias(nVias) = v
                        nVias += 1
                    End If
                Else
                    If v.Shape.Extrusions(0).zMinLayer <= layerNo And v.Shape.Extrusions(0).zMaxLayer >= layerNo Then
                        Array.Resize(Vias, nVias + 1)
                        Vias(nVias) = v
                        nVias += 1
                    End If
                End If
            Next
        End If

        Return Vias
    End Function

    ''' <summary>
    ''' Compares the total area of planar faces at zPos with the total at zPos + baseHeight along
    ''' the orientation axis. It returns the difference plus viaArea as a percentage of the larger
    ''' total. For example, 100 at zPos, 60 at the upper level and viaArea 5 give (100 - 60 + 5) /
    ''' 100 * 100 = 45. If either level has no face, or an exception is shown, the function ends
    ''' without Return and yields 0.
    ''' </summary>
    Private Function GetPercentageCoverageOfBody(body As Body, zPos As Double, baseHeight As Double, orientation As Byte, viaArea As Double) As Double
        Dim pFaceBase1 As Face2     'This is face under the cuboid (layer with traces)
        Dim pFaceBase2 As Face2 = Nothing      'This is face on top of cuboid (layer without traces)
        Dim pFaceOnSurface As Face2 = Nothing      'This is face selection entity
        Dim normal() As Double
        Dim index As Integer
        Dim swSurface As Surface = Nothing
        Dim parameters As Object
        Dim FacesArea1 As Double = 0
        Dim FacesArea2 As Double = 0
        Dim Coverage As Double


        Try

            normal = GetNormalFromOrientation(orientation)    'Get normal
            ' PlaneParams lists the normal in elements 0 to 2 and a point on the plane in elements
            ' 3 to 5. So TOP reads the point's z, SIDE its y, and any other orientation its x.
            If orientation = cwOPTDEF.clsOptions.enmOrientation.TOP Then
                index = 5
            ElseIf orientation = cwOPTDEF.clsOptions.enmOrientation.SIDE Then
                index = 4
            Else
                index = 3
            End If

            ' Traverse faces
            pFaceBase1 = body.GetFirstFace

            ' Walks every face of the body once through GetFirstFace and GetNextFace, keeping a
            ' running total for each of the two levels.
            Do Until (pFaceBase1 Is Nothing)

                swSurface = pFaceBase1.GetSurface()

                If Not swSurface Is Nothing Then
                    parameters = swSurface.PlaneParams

                    ' Now that we got the plane parameters, we need to find the
                    '  orientation. Currently the orientation of the face is not
                    '  necessary the same coming to surface normal computation; 
                    '  we need to align the face's orientation with the surface 
                    '  normal orientation.

                    If ((parameters(0) = -normal(0) And parameters(1) = -normal(1) And parameters(2) = -normal(2)) Or _
                        (parameters(0) = normal(0) And parameters(1) = normal(1) And parameters(2) = normal(2))) Then
                        ' Only faces whose normal matches the orientation normal, in either
                        ' direction, reach this test. Levels are compared after rounding to six
                        ' decimals, so coordinates that differ only beyond the sixth decimal count
                        ' as the same level.
                        If Round(parameters(index), 6) = Round(zPos, 6) Then
                            pFaceBase2 = pFaceBase1
                            FacesArea2 += pFaceBase1.GetArea
                        ElseIf Round(parameters(index), 6) = Round(zPos + baseHeight, 6) Then
                            FacesArea1 += pFaceBase1.GetArea
                            pFaceOnSurface = pFaceBase1
                        End If
                    End If
                End If

                pFaceBase1 = pFaceBase1.GetNextFace
            Loop

            ' Both levels need at least one face, and the larger of the two totals is used as the
            ' denominator.
            If pFaceBase2 IsNot Nothing And pFaceOnSurface IsNot Nothing Then
                If FacesArea2 > FacesArea1 Then
                    Coverage = (FacesArea2 - FacesArea1 + viaArea) / FacesArea2 * 100
                    Return Coverage
                Else
                    Coverage = (FacesArea1 - FacesArea2 + viaArea) / FacesArea1 * 100
                    Return Coverage
                End If
            End If

        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

    End Function

    ''' <summary>
    ''' Finds the lowest and highest plane coordinate along the orientation axis among faces whose
    ''' normal is parallel to that axis. It picks the PlaneParams element the same way
    ''' GetPercentageCoverageOfBody does. Both bounds start at 0, so they stay 0 when no face
    ''' matches.
    ''' </summary>
    Private Sub GetFaceZs(body As Body2, ByRef zMin As Double, ByRef zMax As Double, orientation As Byte)
        Dim faces As Object
        Dim Face As Face2
        Dim firstFace As Boolean
        Dim parameters As Object
        Dim tmp As Double
        Dim normal() As Double = GetNormalFromOrientation(orientation)
        Dim index As Integer

        zMin = 0
        zMax = 0
        If orientation = cwOPTDEF.clsOptions.enmOrientation.TOP Then
            index = 5
        ElseIf orientation = cwOPTDEF.clsOptions.enmOrientation.SIDE Then
            index = 4
        Else
            index = 3
        End If

        If body IsNot Nothing Then
            faces = body.GetFaces
            If faces IsNot Nothing Then
                For Each Face In faces
                    parameters = DirectCast(Face.GetSurface, Surface).PlaneParams

                    ' Now that we got the plane parameters, we need to find the
                    '  orientation. Currently the orientation of the face is not
                    '  necessary the same coming to surface normal computation; 
                    '  we need to align the face's orientation with the surface 
                    '  normal orientation.

                    If ((parameters(0) = -normal(0) And parameters(1) = -normal(1) And parameters(2) = -normal(2)) Or _
                        (parameters(0) = normal(0) And parameters(1) = normal(1) And parameters(2) = normal(2))) Then
                        ' The first matching face sets both bounds, and every later matching face
                        ' widens them, so zMin and zMax are the lowest and highest faces.
                        If firstFace = False Then
                            zMin = parameters(index)
                            zMax = parameters(index)
                            firstFace = True
                        Else
                            zMin = Math.Min(zMin, CDbl(parameters(index)))
                            zMax = Math.Max(zMax, CDbl(parameters(index)))
                        End If
                    End If
                Next
            End If
        End If

        ' A single matching face gives zMin and zMax both at its value. For example, a single
        ' face at 1.6 gives zMin 1.6 and zMax 1.6. A body of Nothing gives 0 and 0.
        If zMin > zMax Then
            tmp = zMin
            zMin = zMax
            zMax = tmp
        End If

    End Sub

End Class
