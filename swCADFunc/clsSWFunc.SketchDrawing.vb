' Builds SolidWorks sketch geometry from board, track and box form shapes, records which sketch
' belongs to which hole, sets the part colour and runs the upload to the 3DEXPERIENCE platform.
' SketchShape opens a sketch through InsertSketch, either on the default plane or on a face of the
' body picked by GetLargestBodyByExtents whose normal matches the orientation. It converts each
' segment into sketch coordinates and passes it to DrawLine, DrawArc or DrawCircle. The constraint
' helpers select named sketch segments on the shared objSWModel document and add fixed or tangent
' relations. Hole-to-sketch links are kept in one "id=sketchId|..." string that AddSketchId builds
' and GetSketchId parses.
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.sldworks
Imports System.Runtime.InteropServices
Imports cwUDTDEF

Partial Public Class clsSWFunc

    ''' <summary>
    ''' Looks up the sketch id stored for a hole in the attribute string. For example, with the
    ''' string "H1=12|H2=34" and h.ID "H2", it returns "34". It returns "" for a null hole, an empty
    ''' ID, a missing attribute or no match.
    ''' </summary>
    Public Function GetSketchId(h As clsHole) As String
        If h Is Nothing Then
            GetSketchId = ""
            Exit Function
        End If
        If h.ID = "" Then
            GetSketchId = ""
            Exit Function
        End If
        Dim isBoxForm As Boolean = h.Type = clsBaseComponent.ComponentType.BoxForm
        Dim strSketchId As String
        Dim a As SolidWorks.Interop.sldworks.Attribute
        Dim sk As Sketch = Nothing
        ' The box-form flag picks which sketch attribute is read. The sketch is returned through
        ' sk but is not used here.
        a = GetSketchAttribute(isBoxForm, sk)
        If Not a Is Nothing Then
            strSketchId = GetSketchIdsFromAttribute(a)
            If strSketchId <> "" Then
                Dim sketchIdArray() As String = strSketchId.Split("|"c)
                For Each sketchStr As String In sketchIdArray
                    ' Matching on ID plus "=" stops "H1" from matching an entry such as "H10=56".
                    If sketchStr.StartsWith(h.ID & "=") Then
                        Dim smallArray() As String = sketchStr.Split("="c)
                        GetSketchId = smallArray(smallArray.Length - 1) 'Just in case sketch id has = in it.
                        Exit Function
                    End If
                Next
            End If
        End If
        GetSketchId = ""
    End Function

    ''' <summary>
    ''' Appends "ID=SWSketchId" to the ByRef string and puts "|" before it when the string is not
    ''' empty. Starting from "", H1 with sketch 12 gives "H1=12", and then H2 with sketch 34 gives
    ''' "H1=12|H2=34". If either id is empty, the string is left unchanged and the result is False.
    ''' </summary>
    Private Function AddSketchId(h As clsHole, ByRef sketchStr As String) As Boolean
        If h Is Nothing Then
            AddSketchId = False
            Exit Function
        End If
        If h.ID = "" Or h.SWSketchId = "" Then
            AddSketchId = False
            Exit Function
        End If
        If sketchStr <> "" Then
            sketchStr = sketchStr & "|" 'Separate the items in the attribute
        End If
        sketchStr = sketchStr & h.ID & "=" & h.SWSketchId
        AddSketchId = True
    End Function
    ''' <summary>
    ''' Adds a tangent relation between the segment at iLineIndex and each arc in the extrusion.
    ''' Each pass selects the line as a new selection, adds the arc to it, applies the relation and
    ''' clears the selection. The result is the selection result for the last arc, or False when
    ''' there are no arcs.
    ''' </summary>
    Public Function AddTangentConstraint(ByRef Extrude As clsExtrusion, ByRef iLineIndex As Integer) As Boolean
        Dim constraintName As String = Extrude.LineSegments(iLineIndex).Name
        Dim tangentConstraintName As String = ""
        Dim bRet As Boolean = False
        For i = 0 To Extrude.nLineSegments - 1
            If Extrude.LineSegments(i).segType = clsLineSegment.enumsegType.Arc Then
                tangentConstraintName = Extrude.LineSegments(i).Name
                'Select the name of line segment
                bRet = objSWModel.Extension.SelectByID2(constraintName, "SKETCHSEGMENT", Extrude.LineSegments(iLineIndex).x1, Extrude.LineSegments(iLineIndex).y1, 0, False, 0, Nothing, 0)
                bRet = objSWModel.Extension.SelectByID2(tangentConstraintName, "SKETCHSEGMENT", Extrude.LineSegments(i).x1, Extrude.LineSegments(i).y1, 0, True, 0, Nothing, 0)
                ' SketchAddConstraints acts on the current selection, so the two selections above
                ' must be made first.
                objSWModel.SketchAddConstraints("sgTANGENT")
                objSWModel.ClearSelection2(True)
            End If
        Next
        Return bRet
    End Function

    ''' <summary>
    ''' Add fixed sketch constraints between the line segments of an extrusion and the arc segments that connect to them
    ''' </summary>
    ''' <param name="h"> Board form geometry</param>
    ''' <param name="extrudeIndex"> The extrusion to operate on</param>
    ''' <returns>True if a constraint was added</returns>
    Public Function CreateFixedConstraints(ByRef h As clsBaseComponent, Optional extrudeIndex As Integer = 0) As Boolean
        Dim bReturn As Boolean = False
        ' Tolerance for treating two endpoints as the same point. For example, a line end at (10,
        ' 0) and an arc start at (10, 0.00000005) differ by 5e-8, which is below 1e-7, so they
        ' count as connected.
        Const shapeExtent As Double = 0.0000001
        ' Only board forms are handled. The same type test at 84 is therefore always true once
        ' this point is passed.
        If h.Type <> clsBaseComponent.ComponentType.BoardForm Then
            Return bReturn
        End If
        Dim Extrude As clsExtrusion = h.Shape.Extrusions(extrudeIndex)
        If h.Type = clsBaseComponent.ComponentType.BoardForm Then
            Dim i As Integer = 0

            ' Compares every line with every arc. A pair counts as joined when any of the four
            ' start/end pairings coincide within shapeExtent.
            For i = 0 To Extrude.nLineSegments - 1 'Find the line segments
                If Extrude.LineSegments(i).segType = clsLineSegment.enumsegType.Line Then
                    Dim circleSegmentName As String = Extrude.LineSegments(i).Name
                    Dim tangentSegmentName As String = ""

                    Dim bConnectsToCircle As Boolean = False
                    For j = 0 To Extrude.nLineSegments - 1
                        If Extrude.LineSegments(j).segType = clsLineSegment.enumsegType.Arc Then
                            tangentSegmentName = Extrude.LineSegments(j).Name
                            'Check if the arc really does connect to the line
                            bConnectsToCircle = False

                            If Math.Abs(Extrude.LineSegments(i).x1 - Extrude.LineSegments(j).x1) < shapeExtent And Math.Abs(Extrude.LineSegments(i).y1 - Extrude.LineSegments(j).y1) < shapeExtent Then
                                bConnectsToCircle = True
                            ElseIf Math.Abs(Extrude.LineSegments(i).x1 - Extrude.LineSegments(j).x2) < shapeExtent And Math.Abs(Extrude.LineSegments(i).y1 - Extrude.LineSegments(j).y2) < shapeExtent Then
                                bConnectsToCircle = True
                            ElseIf Math.Abs(Extrude.LineSegments(i).x2 - Extrude.LineSegments(j).x1) < shapeExtent And Math.Abs(Extrude.LineSegments(i).y2 - Extrude.LineSegments(j).y1) < shapeExtent Then
                                bConnectsToCircle = True
                            ElseIf Math.Abs(Extrude.LineSegments(i).x2 - Extrude.LineSegments(j).x2) < shapeExtent And Math.Abs(Extrude.LineSegments(i).y2 - Extrude.LineSegments(j).y2) < shapeExtent Then
                                bConnectsToCircle = True
                            End If


                            ' A fixed relation is added to both joined segments, and the result
                            ' becomes True as soon as any pair is joined.
                            If bConnectsToCircle Then
                                'Select the name of line segments to be joined
                                objSWModel.Extension.SelectByID2(circleSegmentName, "SKETCHSEGMENT", Extrude.LineSegments(i).x1, Extrude.LineSegments(i).y1, 0, False, 0, Nothing, 0)
                                objSWModel.Extension.SelectByID2(tangentSegmentName, "SKETCHSEGMENT", Extrude.LineSegments(j).x1, Extrude.LineSegments(j).y1, 0, True, 0, Nothing, 0)
                                objSWModel.SketchAddConstraints("sgFIXED")
                                objSWModel.ClearSelection2(True)
                                bReturn = True
                            End If
                        End If

                    Next
                End If
            Next
        End If
        Return bReturn
    End Function

    ''' <summary>
    ''' Add tangent constraints between the line segments and arc segments of a four segment extrusion
    ''' </summary>
    ''' <param name="h">Board form geometry</param>
    ''' <param name="extrudeIndex">The extrusion to operate on</param>
    Public Function CreateTangentConstraints(ByRef h As clsBaseComponent, Optional extrudeIndex As Integer = 0) As Boolean
        ' Applies only to board, track and box forms, and only when the chosen extrusion has
        ' exactly four segments. Other shapes return False.
        Dim bReturn As Boolean = False
        If h.Type <> clsBaseComponent.ComponentType.BoardForm And
           h.Type <> clsBaseComponent.ComponentType.TrackForm And
           h.Type <> clsBaseComponent.ComponentType.BoxForm Then
            Return bReturn
        End If
        If h.Shape.Extrusions(extrudeIndex).nLineSegments = 4 Then
            Dim seg1 As Integer = 0
            Dim i As Integer = 0
            ' Each line segment calls AddTangentConstraint, which ties that line to every arc. The
            ' result reflects the last line processed.
            For i = 0 To h.Shape.Extrusions(extrudeIndex).nLineSegments - 1
                If h.Shape.Extrusions(extrudeIndex).LineSegments(i).segType = clsLineSegment.enumsegType.Line Then
                    seg1 = i
                    bReturn = AddTangentConstraint(h.Shape.Extrusions(extrudeIndex), seg1)
                End If
            Next
        End If
        Return bReturn
    End Function

    ''' <summary>
    ''' A string sketchId is stored directly, and any other type is passed to the hole's own
    ''' SetSketchId. A null sketchId keeps the hole's existing SWSketchId. The id is then appended
    ''' to sketchStr.
    ''' </summary>
    Public Function SetSketchId(h As clsHole, sketchId As Object, ByRef sketchStr As String) As Boolean
        If sketchId IsNot Nothing Then
            If sketchId.GetType Is GetType(String) Then
                h.SWSketchId = CType(sketchId, String)
            Else
                h.SetSketchId(sketchId)
            End If
        End If
        Return AddSketchId(h, sketchStr)

    End Function
    ''' <summary>
    ''' Returns False if nothing was drawn when a sketch was opened, or if any exception is raised;
    ''' otherwise it returns True.
    ''' </summary>
    Public Function SketchShape(ByRef ShapeIn As cwUDTDEF.clsBaseGeometry, InsertNewSketch As Byte, OrientationIn As Byte,
                                NameIn As String, Rval As Byte, Gval As Byte, Bval As Byte, Tval As Byte, xOffset As Double, yOffset As Double, zOffset As Double, ForceNegative As Boolean) As Boolean
        'This will sketch a board form on a plane. The InsertNewSketch value determines whether a
        'new sketch should be entered

        Dim DrawNewSketch As Boolean
        Dim ArcCentreXm As Double
        Dim ArcCentreYm As Double
        Try
            Dim LineSegStartXm As Double
            Dim LineSegStartYm As Double
            Dim LineSegEndXm As Double
            Dim LineSegEndYm As Double
            Dim bConstrainGeometry As Boolean = cwOPTDEF.clsOptions.Instance.ConstrainGeometry
            ' InsertNewSketch 1 opens one sketch for all extrusions and 2 opens one per extrusion.
            ' Any other value draws into whatever sketch is already open.
            If InsertNewSketch = 1 Then
                ' A positive zOffset with a flat first extrusion (zMax 0) sketches on the matching
                ' board face, or on the top plane at zOffset if no face matches. The sketch is
                ' then inserted without reselecting the default plane.
                If zOffset > 0 And ShapeIn.Extrusions(0).zMax = 0 Then
                    If SelectBoardFace(OrientationIn) = False Then
                        SelectBoardTopPlane(zOffset)
                    End If
                    InsertSketch(OrientationIn, False)
                Else
                    InsertSketch(OrientationIn, True)
                End If
            End If
            For Each Extrude As clsExtrusion In ShapeIn.Extrusions
                If Not Extrude.IsFilteredOut Then
                    If InsertNewSketch = 2 Then
                        InsertSketch(OrientationIn, True)
                    End If
                    If Extrude.Rotation <> 0 Then Extrude.Rotate(Extrude.Rotation)
                    For lineInt = 0 To Extrude.nLineSegments - 1
                        ' Adds the shape position and offset, then divides by 1000. For example,
                        ' x1 = 50, Xpos = 100 and xOffset = 0 give 0.15 in the sketch.
                        LineSegStartXm = (Extrude.LineSegments(lineInt).x1 + ShapeIn.Xpos + xOffset) / 1000
                        LineSegStartYm = (Extrude.LineSegments(lineInt).y1 + ShapeIn.Ypos + yOffset) / 1000
                        LineSegEndXm = (Extrude.LineSegments(lineInt).x2 + ShapeIn.Xpos + xOffset) / 1000
                        LineSegEndYm = (Extrude.LineSegments(lineInt).y2 + ShapeIn.Ypos + yOffset) / 1000
                        Select Case Extrude.LineSegments(lineInt).segType
                            Case clsLineSegment.enumsegType.Line
                                DrawLine(LineSegStartXm,
                                            LineSegStartYm,
                                            LineSegEndXm,
                                            LineSegEndYm, bConstrainGeometry)
                            Case clsLineSegment.enumsegType.Arc
                                ' A negative included angle gives a centre computed with direction
                                ' -1 and a clockwise arc. A positive angle uses +1 and a
                                ' counter-clockwise arc. The magnitude of the angle is used in
                                ' both cases.
                                If Extrude.LineSegments(lineInt).IncludeAngle < 0 Then
                                    ArcCentre(LineSegStartXm,
                                                LineSegStartYm,
                                                LineSegEndXm,
                                                LineSegEndYm,
                                                Math.Abs(Extrude.LineSegments(lineInt).IncludeAngle), -1, ArcCentreXm, ArcCentreYm)

                                    DrawArc(LineSegStartXm,
                                                LineSegStartYm,
                                                LineSegEndXm,
                                                LineSegEndYm,
                                                ArcCentreXm,
                                                ArcCentreYm, True, bConstrainGeometry)
                                Else
                                    ArcCentre(LineSegStartXm,
                                                LineSegStartYm,
                                                LineSegEndXm,
                                                LineSegEndYm,
                                                Math.Abs(Extrude.LineSegments(lineInt).IncludeAngle), 1, ArcCentreXm, ArcCentreYm)
                                    DrawArc(LineSegStartXm,
                                                LineSegStartYm,
                                                LineSegEndXm,
                                                LineSegEndYm,
                                                ArcCentreXm,
                                                ArcCentreYm, False, bConstrainGeometry)
                                End If
                            Case clsLineSegment.enumsegType.Circle
                                ' Circles with a diameter of zero or less are skipped, but they
                                ' still count as drawn for the DrawNewSketch check.
                                If Extrude.LineSegments(lineInt).Diameter > 0 Then
                                    DrawCircle(LineSegStartXm,
                                               LineSegStartYm,
                                               Extrude.LineSegments(lineInt).Diameter, bConstrainGeometry)
                                End If

                        End Select
                        ' The flag is set once any segment has been processed and is not reset
                        ' between extrusions. In mode 2, the check below therefore only exits when
                        ' no earlier extrusion produced a segment.
                        DrawNewSketch = True
                    Next lineInt
                    If InsertNewSketch = 2 Then
                        If DrawNewSketch = False Then
                            'Didn't draw the sketch - there is no point in continuing
                            ExitSketch()
                            Return False
                        End If
                    End If
                End If
            Next
            If InsertNewSketch = 1 Then
                If DrawNewSketch = False Then
                    'Didn't draw the sketch - there is no point in continuing
                    ExitSketch()
                    Return False
                End If
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Selects the face found for this orientation as a new selection. False tells SketchShape to
    ''' fall back to SelectBoardTopPlane.
    ''' </summary>
    Private Function SelectBoardFace(ByRef Orientation As Byte) As Boolean

        Dim face As SolidWorks.Interop.sldworks.Entity
        face = GetFaceFromOrientation(Orientation, CType(objSWModel, SolidWorks.Interop.sldworks.PartDoc))
        If Not face Is Nothing Then
            face.Select(False)
            Return True
        Else
            Return False
        End If

    End Function

    Private Function GetFaceFromOrientation(Orientation As Byte, part As SolidWorks.Interop.sldworks.PartDoc) As SolidWorks.Interop.sldworks.Entity
        'Returns a SolidWorks.Interop.sldworks.Face2 that belongs to the largest body. 
        Dim body As Body2 = GetLargestBodyByExtents(part, Orientation)
        Dim v
        Dim normal As Double() = GetNormalFromOrientation(Orientation) 'Array of 3 numbers
        If body IsNot Nothing Then
            v = body.GetFaces()

            If v IsNot Nothing Then
                ' Face normals are compared exactly with the unit vector for the orientation. The
                ' empty catch skips any face whose normal cannot be indexed.
                For Each face As SolidWorks.Interop.sldworks.Face2 In v
                    Dim normIn 'Array of 3 numbers
                    normIn = face.Normal
                    Try
                        If normIn(0) = normal(0) And normIn(1) = normal(1) And normIn(2) = normal(2) Then
                            Return face
                        End If
                    Catch ex As Exception

                    End Try
                Next face
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Maps orientation codes 1 to 6 to axis-aligned unit normals. Any other code leaves the vector
    ''' at (0, 0, 0).
    ''' </summary>
    Private Function GetNormalFromOrientation(Orientation As Byte) As Double()
        Dim arrNormal(2) As Double
        Select Case Orientation
            Case 1 'Top
                arrNormal(0) = 0
                arrNormal(1) = 0
                arrNormal(2) = 1
            Case 2 'Front
                arrNormal(0) = 0
                arrNormal(1) = 1
                arrNormal(2) = 0
            Case 3 'Right
                arrNormal(0) = 1
                arrNormal(1) = 0
                arrNormal(2) = 0
            Case 4 'Bottom
                arrNormal(0) = 0
                arrNormal(1) = 0
                arrNormal(2) = -1
            Case 5 'Back
                arrNormal(0) = 0
                arrNormal(1) = -1
                arrNormal(2) = 0
            Case 6 'Left
                arrNormal(0) = -1
                arrNormal(1) = 0
                arrNormal(2) = 0
        End Select
        Return arrNormal
    End Function
    Public Function InsertSketch(OrientationIn As Byte, SelectDefaultPlane As Boolean) As Boolean
        Try
            ' InsertSketch toggles sketch mode, so an open sketch is closed first and the
            ' following call then opens a fresh one.
            If objSWModel.GetActiveSketch2() IsNot Nothing Then
                objSWModel.SketchManager.InsertSketch(False)
            End If
            ' When no default plane is wanted, the new sketch is placed on whatever was selected
            ' beforehand, such as the board face or the top plane.
            If SelectDefaultPlane Then
                ' The plane name is filled from the options orientation the first time it is
                ' needed.
                If SketchPlaneName = "" Then
                    SetSketchPlaneName(cwOPTDEF.clsOptions.Instance.Orientation)
                End If
                SelectPlaneByName(SketchPlaneName)
            End If
            objSWModel.SketchManager.InsertSketch(True)
            objSWModel.ClearSelection2(True)
            Return True
        Catch
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Draws a line at z = 0. sketchID is filled only when the caller passed a non-null object, and
    ''' Name receives the segment's name. When Constrain is set, a fixed relation is applied to the
    ''' current selection.
    ''' </summary>
    Private Sub DrawLine(x1 As Double, y1 As Double, x2 As Double, y2 As Double, Constrain As Boolean,
                        Optional ByRef sketchID As Object = Nothing, Optional ByRef Name As String = "")
        Dim line As SolidWorks.Interop.sldworks.SketchSegment
        line = objSWModel.SketchManager.CreateLine(x1, y1, 0, x2, y2, 0)
        If Not IsNothing(sketchID) Then
            sketchID = line.GetID()
        End If
        If Constrain Then
            objSWModel.SketchAddConstraints("sgFIXED")
        End If
        If Not IsNothing(line) Then
            Name = line.GetName()
        End If
    End Sub

    ''' <summary>
    ''' CreateArc takes the centre, start and end points. The last argument is -1 for clockwise and
    ''' 1 for counter-clockwise, so Clockwise decides which way the arc runs from (x1, y1) to (x2,
    ''' y2).
    ''' </summary>
    Private Sub DrawArc(x1 As Double, y1 As Double, x2 As Double, y2 As Double, CtrX As Double, CtrY As Double, Clockwise As Boolean, Constrain As Boolean,
                        Optional ByRef sketchId As Object = Nothing, Optional ByRef Name As String = "")
        Dim arc As SolidWorks.Interop.sldworks.SketchSegment
        If Clockwise Then
            arc = objSWModel.SketchManager.CreateArc(CtrX, CtrY, 0, x1, y1, 0, x2, y2, 0, -1)
        Else
            arc = objSWModel.SketchManager.CreateArc(CtrX, CtrY, 0, x1, y1, 0, x2, y2, 0, 1)
        End If
        If Not IsNothing(arc) Then
            Name = arc.GetName()
        End If
        If Not IsNothing(sketchId) Then
            sketchId = arc.GetID()
        End If
        If Constrain Then
            objSWModel.SketchAddConstraints("sgFIXED")
        End If
    End Sub

    Private Sub DrawCircle(CtrX As Double, CtrY As Double, DiameterIn As Double, Constrain As Boolean, Optional ByRef sketchId As Object = Nothing)

        Dim circle As SolidWorks.Interop.sldworks.SketchSegment
        ' The diameter is halved and divided by 1000 to give the radius. For example, a diameter
        ' of 20 gives a radius of 0.01. Unlike DrawLine, sketchId is set whenever a circle is
        ' created.
        circle = objSWModel.SketchManager.CreateCircleByRadius(CtrX, CtrY, 0, DiameterIn / 2000)
        If circle IsNot Nothing Then
            sketchId = circle.GetID()
        End If

        If Constrain Then
            objSWModel.SketchAddConstraints("sgFIXED")
        End If

    End Sub
    ''' <summary>
    ''' Like DrawCircle, but it also reads the created circle's centre point back into the ByRef
    ''' CtrX and CtrY. The caller therefore sees the coordinates SolidWorks actually placed.
    ''' </summary>
    Private Sub DrawCircle2(ByRef CtrX As Double, ByRef CtrY As Double, DiameterIn As Double, Constrain As Boolean, Optional ByRef sketchId As Object = Nothing)

        Dim circle As SolidWorks.Interop.sldworks.SketchSegment
        circle = objSWModel.SketchManager.CreateCircleByRadius(CtrX, CtrY, 0, DiameterIn / 2000)
        If circle IsNot Nothing Then
            sketchId = circle.GetID()
        End If

        Dim cPt As SolidWorks.Interop.sldworks.SketchPoint
        cPt = DirectCast(circle, SolidWorks.Interop.sldworks.SketchArc).GetCenterPoint2()
        Dim ccX As Double = cPt.X
        Dim ccY As Double = cPt.Y
        CtrX = ccX
        CtrY = ccY
        If Constrain Then
            objSWModel.SketchAddConstraints("sgFIXED")
        End If

    End Sub
    ''' <summary>
    ''' Calls InsertSketch2 late-bound through CObj to close the active sketch, and does nothing
    ''' when no document is held.
    ''' </summary>
    Public Sub ExitSketch()
        If objSWModel IsNot Nothing Then
            CObj(objSWModel.SketchManager).InsertSketch2(True)
        End If
    End Sub
    ''' <summary>
    ''' Rebinds objSWModel to the active document and edits its material property array. Colour
    ''' channels become 0 to 1 by dividing by 255, so 255 gives 1.0. Transparency, at index 7, is
    ''' divided by 100, so 50 gives 0.5. Documents that are not parts return False.
    ''' </summary>
    Public Function SetPartColour(RVal As Double, GVal As Double, BVal As Double, Transp As Double) As Boolean

        Dim AppearanceArray As Object

        objSWModel = objSWApp.ActiveDoc
        If objSWModel Is Nothing Then
            Return False
        End If

        If objSWModel.GetType = 1 Then  'swDocPART
            AppearanceArray = objSWModel.MaterialPropertyValues

            AppearanceArray(0) = RVal / 255
            AppearanceArray(1) = GVal / 255
            AppearanceArray(2) = BVal / 255
            AppearanceArray(7) = Transp / 100

            objSWModel.MaterialPropertyValues = AppearanceArray
            Return True

        End If

        Return False

    End Function

    ''' <summary>
    ''' Returns True unless the database update throws.
    ''' </summary>
    Public Function AddPLMIDTo3DXTables(ByRef documentName As String, ByRef plmID As String, IsBoard As Boolean) As Boolean
        Try
            objDatabase.UpdatePLMIDForDocument(documentName, plmID, IsBoard)
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns the database result, or False if the update throws.
    ''' </summary>
    Public Function AddNewPathTo3DXTable(ByRef plmID As String, ByRef documentPath As String, IsBoard As Boolean) As Boolean
        Dim bAddNewPath As Boolean = False
        Try
            bAddNewPath = objDatabase.UpdatePathForDocument(plmID, documentPath, IsBoard)
        Catch
            Return False
        End Try
        Return bAddNewPath
    End Function

    ''' <summary>
    ''' Saves the part under documentName, reopens it and saves it to the 3DEXPERIENCE platform. It
    ''' then reads back the PLM id, downloads the file into cachePath, records the id and deletes
    ''' the local file. The result is True only when a non-empty PLM id is obtained. If the model
    ''' has no extension object, the function ends with its default False.
    ''' </summary>
    Public Function UploadModelTo3dExperiecne(ByRef documentName As String, ByRef plmIDOut As String, IsBoard As Boolean, ByRef cachePath As String) As Boolean
        Dim bResult As Boolean = False
        Dim uploadedfile As String = ""
        objSWModel = objSWApp.ActiveDoc 'Assume that if the model exists then we are already logged in
        If (objSWModel Is Nothing) Then
            'Upload is only for boards, so open the most recently created board
            Dim dirlist As String() = System.IO.Directory.GetDirectories(uploadedfilePath)
            Dim recentDir As String = ""
            For Each dir As String In dirlist
                If recentDir.Length() = 0 Then
                    recentDir = dir
                ElseIf (IO.Directory.GetLastWriteTime(dir) > IO.Directory.GetLastWriteTime(recentDir)) Then
                    recentDir = dir
                End If
            Next
            If recentDir.Length() = 0 Then
                UploadModelTo3dExperiecne = False
                Exit Function
            End If
            Dim strList As String() = System.IO.Directory.GetFiles(recentDir, "*.sldprt")
            Dim iCount As Integer = strList.Count

            If iCount = 0 Then
                UploadModelTo3dExperiecne = False
                Exit Function
            End If
            uploadedfile = strList(0)

            objSWApp.OpenDoc(strList(0), swDocumentTypes_e.swDocPART)
            objSWModel = objSWApp.ActiveDoc
        End If

        bResult = Instance().SaveFileOnDisk(documentName)

        ' Only a part opened here is closed, and any error from closing it is ignored.
        If uploadedfile.Length > 0 Then
            Try
                objSWApp.CloseDoc(uploadedfile)
            Catch
            End Try
        End If
        If Not bResult Then
            Return False
        End If
        Dim error1 As Integer
        Dim warning1 As Integer

        objSWApp.OpenDoc(documentName, swDocumentTypes_e.swDocPART)
        objSWModel = objSWApp.ActiveDoc
        If (objSWModel Is Nothing) Then
            Return False
        End If

        Dim pnnn As String = ""
        Dim modelExt As SolidWorks.Interop.sldworks.ModelDocExtension = objSWModel.Extension
        Dim SWSTD3DXPOPTIONS As SolidWorks.Interop.sldworks.SaveTo3DExperienceOptions = objSWApp.GetSaveTo3DExperienceOptions()
        If modelExt IsNot Nothing Then
            ' The platform file name is the base name without its extension. Boards are recorded
            ' in the table under that base name, while other documents use the base name plus
            ' ".sldprt".
            pnnn = System.IO.Path.GetFileNameWithoutExtension(documentName)
            SWSTD3DXPOPTIONS.FileName = pnnn
            pnnn = pnnn + ".sldprt"
            modelExt.SaveTo3DExperience(SWSTD3DXPOPTIONS, error1, warning1)
            plmIDOut = modelExt.GetPLMID()
            If (IsBoard) Then
                pnnn = System.IO.Path.GetFileNameWithoutExtension(documentName)
            End If

            Instance().DownloadFileFromPlatform(plmIDOut, cachePath)
            ' An empty cachePath after the download is treated as failure. The document is closed
            ' before returning False.
            If String.IsNullOrEmpty(cachePath) Then
                CloseActiveDoc(False)
                UploadModelTo3dExperiecne = False
                Exit Function
            End If
            AddPLMIDTo3DXTables(pnnn, plmIDOut, IsBoard)
            CloseActiveDoc(False)
            ' The local file is deleted only after the PLM id has been recorded and the document
            ' closed.
            If IO.File.Exists(documentName) Then
                IO.File.Delete(documentName)
            End If
            If plmIDOut = "" Then

                UploadModelTo3dExperiecne = False
                Exit Function
            Else
                UploadModelTo3dExperiecne = True
            End If
        End If
    End Function

End Class
