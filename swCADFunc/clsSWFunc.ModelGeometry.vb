' Builds SolidWorks features from board and component outline data held in cwUDTDEF shapes, plus a
' few helpers for decals and sketch snapping. CreateTracesDecal loads a traces bitmap and projects
' it as a planar decal onto the top or bottom face of the board, sized from that face's box while
' keeping the bitmap's aspect ratio. The ModelGeometry overloads chain down to one full version,
' which turns each extrusion's line segments into sketch lines, arcs and circles, then extrudes
' and colours them through ExtrudeAndColour. ModelGeometry2 does the same for holes, giving each
' segment its own sketch id. All of them work on the shared objSWModel and objSWApp, and read or
' fill the class-level maps for offset planes and sketch names.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Drawing
Imports System.Drawing.Imaging
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports belbeLor
Imports cwUDTDEF
Imports cwEDMDUDT

Imports SolidWorksTools
Imports System.Runtime.InteropServices.Marshal
Imports SolidWorks.Interop.SWRoutingLib

Imports System.Windows.Forms

Partial Public Class clsSWFunc

    ''' <summary>
    ''' Returns False when no bitmap can be found or any step throws. Otherwise it returns True once
    ''' AddDecal has been called, whatever AddDecal reports. objSWModel is reassigned to the active
    ''' document, so any later method using that field works on the same document.
    ''' </summary>
    Public Function CreateTracesDecal(ByVal tracesBMP As String, ByVal isTop As Boolean) As Boolean

        Dim status As Long = 0

        Dim boolstatus As Boolean
        Dim objSWExtension As SolidWorks.Interop.sldworks.ModelDocExtension
        Dim objSelMgr As SolidWorks.Interop.sldworks.SelectionMgr
        Dim objSWDecal As SolidWorks.Interop.sldworks.Decal
        Dim objSWMaterial As SolidWorks.Interop.sldworks.RenderMaterial
        Dim objFace As SolidWorks.Interop.sldworks.Face = Nothing
        Dim objEndFace As SolidWorks.Interop.sldworks.Face = Nothing

        Dim pBox As Object = Nothing

        Dim boxWidth As Double
        Dim boxHeight As Double
        Dim tracesPictureBox As System.Drawing.Bitmap
        Dim tracesPicAspectRatio As Double

        objSWModel = objSWApp.ActiveDoc

        Try
            Dim tempFolder As String
            ' The file attributes are set to Normal before loading. The aspect ratio is width over
            ' height, so an 800 by 400 bitmap gives 2.0, which later sets the decal's second side.
            If File.Exists(tracesBMP) Then
                File.SetAttributes(tracesBMP, IO.FileAttributes.Normal)

                tracesPictureBox = New Bitmap(tracesBMP)
                tracesPicAspectRatio = tracesPictureBox.Width / tracesPictureBox.Height
            Else

                tempFolder = IO.Path.GetTempPath

                ' When the bitmap is missing, a file with the same name in the temp folder is
                ' copied over tracesBMP. With no separator, LastIndexOf returns -1 and the whole
                ' string is used as the name.
                Dim firstIndexToSlash = tracesBMP.LastIndexOf(IO.Path.DirectorySeparatorChar)
                Dim tempBitmapPath = tracesBMP.Substring(firstIndexToSlash + 1)
                tempBitmapPath = tempFolder + tempBitmapPath

                If File.Exists(tempBitmapPath) Then
                    File.SetAttributes(tempBitmapPath, IO.FileAttributes.Normal)
                    ' The temp copy overwrites tracesBMP (overwrite flag True), and the bitmap is
                    ' then loaded from tracesBMP itself, so the decal below always refers to the
                    ' path the caller gave.
                    File.Copy(tempBitmapPath, tracesBMP, True)

                    tracesPictureBox = New Bitmap(tracesBMP)
                    tracesPicAspectRatio = tracesPictureBox.Width / tracesPictureBox.Height
                Else
                    ' Neither file exists, so the method leaves before touching the model.
                    CreateTracesDecal = False
                    Exit Function
                End If


            End If

            ' The document preference is only ever switched on here, never off, and only when
            ' storeDecalsInModel is set.
            If storeDecalsInModel Then
                If Not objSWModel.GetUserPreferenceToggle(swUserPreferenceToggle_e.swStoreDecalsInModelForDistribution) Then
                    Call objSWModel.SetUserPreferenceToggle(swUserPreferenceToggle_e.swStoreDecalsInModelForDistribution, True)
                End If

            End If
            objSWExtension = objSWModel.Extension
            objSelMgr = objSWModel.SelectionManager

            ' The new decal is also used as a RenderMaterial, which is where its texture, mapping
            ' and size properties are set. Option Strict Off allows this assignment without a
            ' cast.
            objSWDecal = objSWExtension.CreateDecal
            objSWMaterial = objSWDecal

            With objSWMaterial
                If isTop Then

                    ' GetFaces returns an array that is indexed directly, so the code expects at
                    ' least two faces. The top side takes face 0 unless its normal's Z component
                    ' is negative, in which case it takes face 1. With PADSOnlyTopAndBottomLayers
                    ' set, that face is taken from objBottomFace rather than objTopFace.
                    If cwOPTDEF.clsOptions.Instance.PADSOnlyTopAndBottomLayers Then
                        pBox = objBottomFace.GetFaces
                        objFace = pBox(0)

                        If objFace.Normal(2) < 0 Then
                            objFace = pBox(1)
                        End If
                    Else

                        pBox = objTopFace.GetFaces()
                        objFace = pBox(0)
                        If objFace.Normal(2) < 0 Then
                            objFace = pBox(1)
                        End If
                    End If

                    .AddEntity(objFace)

                Else

                    ' The bottom side picks the opposite way: face 1 unless its normal points up
                    ' (Z > 0), then face 0.
                    pBox = objBottomFace.GetFaces
                    objEndFace = pBox(1)

                    If objEndFace.Normal(2) > 0 Then
                        objEndFace = pBox(0)
                    End If

                    .AddEntity(objEndFace)

                End If

                ' The file name is cleared and the image is set as the texture, mapped planar
                ' against a reference plane.
                .FileName = ""
                .TextureFilename = tracesBMP

                .MappingType = swMappingType_e.swMapPlanar
                .ProjectionReference = swMapReferenceType_e.swMapReferencePlane

                ' When objTopFace is Nothing, the top decal is placed from objBottomFace's box
                ' instead.
                If isTop Then
                    If IsNothing(objTopFace) Then
                        objBottomFace.GetBox(pBox)

                    Else
                        objTopFace.GetBox(pBox)

                    End If

                Else
                    objBottomFace.GetBox(pBox)
                    ' Only the bottom decal is mirrored across its width, since that face is seen
                    ' from the opposite direction to the top.
                    .WidthMirror = True

                End If

                ' pBox is read as a box: indices 0 and 1 are the low x and y, 3 and 4 the high x
                ' and y. The decal is centred on it, so x from 0.01 to 0.11 gives XPosition 0.06.
                .XPosition = (pBox(3) - pBox(0)) / 2 + pBox(0)
                .YPosition = (pBox(4) - pBox(1)) / 2 + pBox(1)

                ' The longer side of the box gets a 10% margin, and the other side follows from
                ' the bitmap ratio. With a box 0.1 wide and 0.05 high and a ratio of 2.0, Width
                ' becomes 0.11 and Height 0.055. A square box takes the height branch.
                boxWidth = pBox(3) - pBox(0)
                boxHeight = pBox(4) - pBox(1)
                If boxHeight >= boxWidth Then
                    .Height = boxHeight * 1.1
                    .Width = .Height * tracesPicAspectRatio
                Else
                    If boxWidth > boxHeight Then
                        .Width = boxWidth * 1.1
                        .Height = .Width / tracesPicAspectRatio
                    End If
                End If

                ' The aspect ratio is fixed and both fit options are turned off, so the Width and
                ' Height computed above are kept as set.
                .FixedAspectRatio = True
                .FitHeight = False
                .FitWidth = False

            End With

            boolstatus = objSWExtension.AddDecal(objSWDecal, status)

            CreateTracesDecal = True


        Catch ex As Exception
            ' Any failure, including an unreadable bitmap or a missing face, is reported only as
            ' False.
            CreateTracesDecal = False
        End Try
    End Function


    ''' <summary>
    ''' Turns off sketch inference for the whole application, not per document. It does not record
    ''' the previous setting.
    ''' </summary>
    Public Sub disableSnapping()
        objSWApp.SetUserPreferenceToggle(swUserPreferenceToggle_e.swSketchInference, False)
    End Sub
    Public Sub enableSnapping()
        ' Saves the current setting before forcing it on. restoreSnapping writes this saved value
        ' back, so it gives the intended result only after enableSnapping has run.
        originalSketchSnappingOption = objSWApp.GetUserPreferenceToggle(swUserPreferenceToggle_e.swSketchInference)
        objSWApp.SetUserPreferenceToggle(swUserPreferenceToggle_e.swSketchInference, True)
    End Sub

    Public Sub restoreSnapping()
        objSWApp.SetUserPreferenceToggle(swUserPreferenceToggle_e.swSketchInference, originalSketchSnappingOption)
    End Sub

    Public Function ModelGeometry(ByRef GeometryIn As cwUDTDEF.clsBaseComponent, ByVal InsertNewSketch As Byte, ByVal OrientationIn As Byte, ByVal NameIn As String, ByVal Rval As Byte, ByVal Gval As Byte, ByVal Bval As Byte, ByVal Tval As Byte, ByVal ForceNegative As Boolean, Optional ByRef platedHoleString As String = "", Optional ByRef unplatedHoleString As String = "", Optional ByVal useCustomWorkflow As Boolean = False) As Boolean


        ' Passes zero x, y and z offsets to the overload below.
        Return ModelGeometry(GeometryIn, InsertNewSketch, OrientationIn, NameIn, Rval, Gval, Bval, Tval, 0, 0, 0, ForceNegative, platedHoleString, unplatedHoleString, useCustomWorkflow)
    End Function

    Public Function ModelGeometry(ByRef GeometryIn As cwUDTDEF.clsBaseComponent, ByVal InsertNewSketch As Byte, ByVal OrientationIn As Byte, ByVal NameIn As String, ByVal Rval As Byte, ByVal Gval As Byte, ByVal Bval As Byte, ByVal Tval As Byte, ByVal xOffset As Double, ByVal yOffset As Double, ByVal zOffset As Double, ByVal ForceNegative As Boolean, ByRef platedHoleString As String, ByRef unplatedHoleString As String, ByRef useCustomWorkflow As Boolean) As Boolean

        ' Passes onlyCuts as False, so every extrusion is drawn.
        Return ModelGeometry(GeometryIn, InsertNewSketch, OrientationIn, NameIn, Rval, Gval, Bval, Tval, xOffset, yOffset, zOffset, ForceNegative, False, platedHoleString, unplatedHoleString, useCustomWorkflow)

    End Function

    ' Places the drawing sketch
    Public Function ModelGeometry(ByRef GeometryIn As cwUDTDEF.clsBaseComponent, ByVal InsertNewSketch As Byte, ByVal OrientationIn As Byte, ByVal NameIn As String, ByVal Rval As Byte, ByVal Gval As Byte, ByVal Bval As Byte, ByVal Tval As Byte, ByVal xOffset As Double, ByVal yOffset As Double, ByVal zOffset As Double, ByVal ForceNegative As Boolean, ByVal onlyCuts As Boolean, ByRef platedHoleString As String, ByRef unplatedHoleString As String, Optional ByRef useCustomWorkflow As Boolean = False) As Boolean

        ' InsertNewSketch 1 opens one sketch before the loop, draws every extrusion into it and
        ' extrudes once with Extrusions(0) and NameIn. A value of 2 opens a sketch per extrusion
        ' and extrudes each under its own name. Any other value only draws into whatever sketch is
        ' already open. Returns False when nothing was drawn or anything throws.
        Dim cx, cy As Double                            'Hole centre x and y
        Dim hx1 As Double
        Dim hy1 As Double
        Dim hx2 As Double
        Dim hy2 As Double
        Dim isSketchAlive As Boolean
        Dim name As String = String.Empty
        Dim sketch As Object = Nothing
        Dim out_sName As String = ""
        ' prefixLength is one longer than prefix, so Substring(prefixLength) skips the prefix plus
        ' one separator character; "Board_Outline 3" yields "3".
        Dim prefixLength As Integer = 14
        Dim prefix = "Board_Outline"
        ' Ensures only the first ADD extrusion of an XSECTION receives NameIn unchanged.
        Dim step1 As Boolean = True

        Try
            Dim useConstrainedGeometry As Boolean = cwOPTDEF.clsOptions.Instance.ConstrainGeometry

            If InsertNewSketch = 1 Then
                ' A zero-height extrusion lying above z = 0 is sketched on an offset plane named
                ' after its zMin, for example "z=1.6". For IDX files a plane is always created.
                ' Otherwise an existing plane recorded in mapPlaneNameToZOffsetVal is selected
                ' again instead of being created twice.
                If GeometryIn.Shape.Extrusions(0).Height() = 0 And GeometryIn.Shape.Extrusions(0).zMin > 0 Then
                    If cwOPTDEF.clsOptions.Instance.IsIDXFile Then
                        CreateZOffsetPlane(GeometryIn.Shape.Extrusions(0).zMin, ("z=" & GeometryIn.Shape.Extrusions(0).zMin))
                    Else


                        Dim actualZOffsetVal = GeometryIn.Shape.Extrusions(0).zMin
                        Dim planeName As String = ("z=" & GeometryIn.Shape.Extrusions(0).zMin)
                        Dim found As Boolean = False

                        If mapPlaneNameToZOffsetVal.Count > 0 Then


                            ' Linear search; a match needs both the name and the stored value to
                            ' be equal. Any other case adds a new entry and creates a new plane.
                            For I = 0 To (mapPlaneNameToZOffsetVal.Count - 1)

                                If (mapPlaneNameToZOffsetVal(I).Key = planeName) Then
                                    If mapPlaneNameToZOffsetVal(I).Value = actualZOffsetVal Then
                                        found = True
                                        Exit For
                                    End If
                                End If
                            Next

                        Else
                            found = False
                        End If

                        If found = False Then
                            mapPlaneNameToZOffsetVal.Add(New KeyValuePair(Of String, Double)(planeName, actualZOffsetVal))
                            CreateZOffsetPlane(actualZOffsetVal, planeName)

                        Else
                            SelectPlaneByName(planeName)

                        End If
                    End If
                    InsertSketch(OrientationIn, False)
                Else
                    InsertSketch(OrientationIn, True)
                End If

            End If

            Dim nUnNamedExtrusions As Integer = 0


            ' Finds the highest number already used after the prefix, so that generated names
            ' continue from it. Names "Board_Outline 2" and "Board_Outline 5" leave 5, and the
            ' next unnamed extrusion becomes NameIn & " 6". Any name of 14 or more characters is
            ' tried, and TryParse drops the ones whose remainder is not a whole number.
            If GeometryIn.Type = cwUDTDEF.clsBaseComponent.ComponentType.XSECTION Then

                For Each extrusion As clsExtrusion In GeometryIn.Shape.Extrusions

                    Dim extrusionNameOrIdentifier As String = extrusion.Name
                    If String.IsNullOrEmpty(extrusionNameOrIdentifier) Then
                        extrusionNameOrIdentifier = extrusion.Identifier
                    End If

                    If Not (String.IsNullOrEmpty(extrusionNameOrIdentifier)) AndAlso (extrusionNameOrIdentifier.Length >= prefixLength) Then
                        Dim leftVal = extrusionNameOrIdentifier.Substring(prefixLength)
                        leftVal = leftVal.Trim()
                        Dim nameVal As Integer = 0
                        If Integer.TryParse(leftVal, nameVal) Then
                            If (nameVal > nUnNamedExtrusions) Then
                                nUnNamedExtrusions = nameVal
                            End If
                        End If
                    End If

                Next

            End If


            ' Counts every extrusion, including those skipped by onlyCuts or the filter, so
            ' nExtrusions - 1 is the current extrusion's index in Extrusions.
            Dim nExtrusions As Integer = 0


            For Each oExtrusion As cwUDTDEF.clsExtrusion In GeometryIn.Shape.Extrusions

                nExtrusions = nExtrusions + 1
                Dim nLines As Integer = 0
                Dim nArcs As Integer = 0

                If onlyCuts = False OrElse (oExtrusion.ExtrudeType = clsExtrusion.enmExtrudeType.CUT) Then
                    If Not oExtrusion.IsFilteredOut() Then


                        ' In per-extrusion mode the offset plane is created each time, with no
                        ' lookup in mapPlaneNameToZOffsetVal.
                        If InsertNewSketch = 2 Then
                            If GeometryIn.Shape.Extrusions(0).Height() = 0 And GeometryIn.Shape.Extrusions(0).zMin > 0 Then
                                CreateZOffsetPlane(GeometryIn.Shape.Extrusions(0).zMin, ("z=" & GeometryIn.Shape.Extrusions(0).zMin))
                            End If
                            InsertSketch(OrientationIn, True)
                        End If

                        ' Rotation is applied to the extrusion before its segment coordinates are
                        ' read below.
                        If oExtrusion.Rotation <> 0 Then
                            oExtrusion.Rotate(oExtrusion.Rotation)
                        End If
                        For nSegment As Integer = 0 To (oExtrusion.nLineSegments - 1)

                            ' Each point is the segment coordinate plus the caller's offset plus
                            ' the shape's position, divided by 1000 and rounded to 8 decimals. For
                            ' example, x1 10, xOffset 2 and Xpos 3 give 0.015. The cast to
                            ' clsLocation throws, and so returns False, if Shape is not a
                            ' clsLocation.
                            hx1 = (oExtrusion.LineSegments(nSegment).x1 + xOffset + CType(GeometryIn.Shape, clsLocation).Xpos) / 1000
                            hx1 = System.Math.Round(hx1, 8)
                            hy1 = (oExtrusion.LineSegments(nSegment).y1 + yOffset + CType(GeometryIn.Shape, clsLocation).Ypos) / 1000
                            hy1 = System.Math.Round(hy1, 8)

                            hx2 = (oExtrusion.LineSegments(nSegment).x2 + xOffset + CType(GeometryIn.Shape, clsLocation).Xpos) / 1000
                            hx2 = System.Math.Round(hx2, 8)
                            hy2 = (oExtrusion.LineSegments(nSegment).y2 + yOffset + CType(GeometryIn.Shape, clsLocation).Ypos) / 1000
                            hy2 = System.Math.Round(hy2, 8)

                            ' IsCircle takes precedence over segType; the literal 0 case handles
                            ' straight lines.
                            Select Case If(oExtrusion.LineSegments(nSegment).IsCircle, cwUDTDEF.clsLineSegment.enumsegType.Circle, oExtrusion.LineSegments(nSegment).segType)

                                Case 0
                                    DrawLine(hx1, hy1, hx2, hy2, useConstrainedGeometry, sketch, out_sName)
                                    nLines = nLines + 1

                                Case cwUDTDEF.clsLineSegment.enumsegType.Arc
                                    ' A negative included angle selects the opposite centre
                                    ' (direction -1) and the flag True in DrawArc. ArcCentre
                                    ' always receives the absolute angle and writes the centre
                                    ' into cx and cy.
                                    If oExtrusion.LineSegments(nSegment).IncludeAngle < 0 Then
                                        ArcCentre(hx1, hy1, hx2, hy2, Math.Abs(oExtrusion.LineSegments(nSegment).IncludeAngle), -1, cx, cy)
                                        DrawArc(hx1, hy1, hx2, hy2, cx, cy, True, useConstrainedGeometry, sketch, out_sName)
                                    Else
                                        ArcCentre(hx1, hy1, hx2, hy2, Math.Abs(oExtrusion.LineSegments(nSegment).IncludeAngle), 1, cx, cy)
                                        DrawArc(hx1, hy1, hx2, hy2, cx, cy, False, useConstrainedGeometry, sketch, out_sName)
                                    End If


                                    nArcs = nArcs + 1

                                Case cwUDTDEF.clsLineSegment.enumsegType.Circle
                                    ' A circle is centred on the segment's first point, and
                                    ' circles with a diameter of zero or less are not drawn.
                                    If oExtrusion.LineSegments(nSegment).Diameter > 0 Then
                                        DrawCircle(hx1, hy1, oExtrusion.LineSegments(nSegment).Diameter, useConstrainedGeometry, sketch)
                                    End If

                            End Select
                            ' Each segment is given the sketch name last written to out_sName by
                            ' DrawLine or DrawArc.
                            oExtrusion.LineSegments(nSegment).Name = out_sName

                            ' Set for any processed segment, even a circle that was not drawn. It
                            ' is never cleared between extrusions.
                            isSketchAlive = True
                        Next

                        ' Records the SolidWorks sketch feature name against the caller's name,
                        ' except for IDX files and the "component_outline" name in any letter
                        ' case. Entries are appended as pairs, so a repeated name adds another
                        ' pair.
                        If Not cwOPTDEF.clsOptions.Instance.IsIDXFile AndAlso Not String.IsNullOrEmpty(NameIn) AndAlso Not NameIn.ToLower().Equals("component_outline") Then
                            Dim currentSketch As SolidWorks.Interop.sldworks.Sketch = objSWModel.SketchManager.ActiveSketch
                            If currentSketch IsNot Nothing Then
                                Dim sketchFeat As SolidWorks.Interop.sldworks.Feature = CType(currentSketch, SolidWorks.Interop.sldworks.Feature)
                                If sketchFeat IsNot Nothing Then
                                    Dim swNewSketchName = sketchFeat.Name
                                    If Not String.IsNullOrEmpty(swNewSketchName) Then
                                        mapSWSketchNameToCWCADName.Add(New KeyValuePair(Of String, String)(swNewSketchName, NameIn))
                                    End If
                                End If
                            End If
                        End If

                        ' Drill and tool holes get their sketch id along with the plated or
                        ' unplated string. A cross-section made of exactly two lines and two arcs
                        ' gets tangent constraints; any other shape gets fixed constraints. Both
                        ' counts start again for each extrusion.
                        If GeometryIn.Type = cwUDTDEF.clsBaseComponent.ComponentType.DRILL Then
                            SetSketchId(GeometryIn, sketch, platedHoleString)
                        ElseIf GeometryIn.Type = cwUDTDEF.clsBaseComponent.ComponentType.TOOLHOLE Then
                            SetSketchId(GeometryIn, sketch, unplatedHoleString)
                        ElseIf GeometryIn.Type = cwUDTDEF.clsBaseComponent.ComponentType.XSECTION Then
                            If nArcs = 2 And nLines = 2 Then
                                CreateTangentConstraints(GeometryIn, nExtrusions - 1)
                            Else
                                CreateFixedConstraints(GeometryIn, nExtrusions - 1)
                            End If

                        End If

                        If InsertNewSketch = 2 Then

                            If isSketchAlive = True Then

                                ' The naming order is: a single extrusion takes NameIn; the custom
                                ' workflow takes the extrusion's own name; the first ADD extrusion
                                ' of an XSECTION takes NameIn. After that, an XSECTION uses the
                                ' extrusion's own name, then an identifier containing the prefix,
                                ' then a numbered NameIn. Other types with several extrusions keep
                                ' the empty name.
                                If GeometryIn.Shape.nExtrusions = 1 Then
                                    name = NameIn
                                ElseIf useCustomWorkflow Then
                                    name = oExtrusion.Name

                                ElseIf step1 And GeometryIn.Type = cwUDTDEF.clsBaseComponent.ComponentType.XSECTION And oExtrusion.ExtrudeType = clsExtrusion.enmExtrudeType.ADD Then
                                    name = NameIn
                                    step1 = False
                                ElseIf GeometryIn.Type = cwUDTDEF.clsBaseComponent.ComponentType.XSECTION Then

                                    If (String.IsNullOrEmpty(oExtrusion.Name)) Then

                                        If Not String.IsNullOrEmpty(oExtrusion.Identifier) AndAlso oExtrusion.Identifier.Contains(prefix) Then
                                            name = oExtrusion.Identifier
                                        End If

                                        If String.IsNullOrEmpty(name) Then
                                            nUnNamedExtrusions = nUnNamedExtrusions + 1
                                            name = NameIn & " " & nUnNamedExtrusions
                                        End If
                                    Else
                                        name = oExtrusion.Name
                                    End If

                                End If

                                ' The chosen name is written back to the extrusion. name is then
                                ' emptied so that the empty check above works for the next
                                ' extrusion.
                                oExtrusion.Name = name
                                ExtrudeAndColour(name, oExtrusion, Rval, Gval, Bval, Tval, zOffset, ForceNegative)

                                name = String.Empty
                            Else
                                ' Since isSketchAlive is never reset, this branch runs only while
                                ' no extrusion so far has had any segment. The open sketch is
                                ' closed before returning False.
                                ExitSketch()
                                ModelGeometry = False
                                Exit Function
                            End If
                        End If
                    End If
                End If
            Next

            If InsertNewSketch = 1 Then
                If isSketchAlive = True Then

                    ' The single shared sketch is extruded once, using the first extrusion's
                    ' settings for every profile in it.
                    ExtrudeAndColour(NameIn, GeometryIn.Shape.Extrusions(0), Rval, Gval, Bval, Tval, zOffset, ForceNegative)

                Else
                    Call ExitSketch()
                    ModelGeometry = False
                    Exit Function
                End If
            End If

            ModelGeometry = True
            Exit Function
        Catch ex As Exception
            ' Any exception, including an invalid cast or index, ends in False without closing the
            ' sketch.
            ModelGeometry = False
        Finally

        End Try

    End Function

    ''' <summary>
    ''' Works on holes in the same way as ModelGeometry, but with no plane reuse map and no
    ''' rounding. Each line and arc gets its own sketch id, and names are always NameIn plus a
    ''' counter. xOffset and yOffset are ByRef and are rewritten after each drawn circle, so the
    ''' caller and later segments see the adjusted values.
    ''' </summary>
    Public Function ModelGeometry2(ByRef GeometryIn As cwUDTDEF.clsBaseComponent, ByVal InsertNewSketch As Byte, ByVal OrientationIn As Byte, ByVal NameIn As String, ByVal Rval As Byte, ByVal Gval As Byte, ByVal Bval As Byte, ByVal Tval As Byte, ByRef xOffset As Double, ByRef yOffset As Double, ByVal zOffset As Double, ByVal ForceNegative As Boolean, ByVal onlyCuts As Boolean, ByRef platedHoleString As String, ByRef unplatedHoleString As String) As Boolean

        Dim cx, cy As Double                            'Hole centre x and y
        Dim hx1 As Double
        Dim hy1 As Double
        Dim hx2 As Double
        Dim hy2 As Double
        Dim isSketchAlive As Boolean
        Dim name As String
        Dim sketch As Object = Nothing
        Dim out_sName As String = ""
        Dim extraName As Integer = 1  ' For extra extrusions.

        Try
            Dim useConstrainedGeometry As Boolean = cwOPTDEF.clsOptions.Instance.ConstrainGeometry

            If InsertNewSketch = 1 Then
                If GeometryIn.Shape.Extrusions(0).Height() = 0 And GeometryIn.Shape.Extrusions(0).zMin > 0 Then
                    CreateZOffsetPlane(GeometryIn.Shape.Extrusions(0).zMin, ("z=" & GeometryIn.Shape.Extrusions(0).zMin))
                    InsertSketch(OrientationIn, False)
                Else
                    InsertSketch(OrientationIn, True)
                End If

            End If
            For Each oExtrusion As cwUDTDEF.clsExtrusion In GeometryIn.Shape.Extrusions
                If onlyCuts = False OrElse (oExtrusion.ExtrudeType = clsExtrusion.enmExtrudeType.CUT) Then
                    If Not oExtrusion.IsFilteredOut() Then

                        If InsertNewSketch = 2 Then
                            If GeometryIn.Shape.Extrusions(0).Height() = 0 And GeometryIn.Shape.Extrusions(0).zMin > 0 Then
                                CreateZOffsetPlane(GeometryIn.Shape.Extrusions(0).zMin, ("z=" & GeometryIn.Shape.Extrusions(0).zMin))
                            End If
                            InsertSketch(OrientationIn, True)
                        End If

                        ' For a hole whose first extrusion has more than one segment, the
                        ' extrusion is turned by 180 plus the hole's rotation, for example 90
                        ' gives 270. Single-segment holes and other geometry use the extrusion's
                        ' own Rotation.
                        If Not IsNothing(TryCast(GeometryIn, clsHole)) Then
                            Dim hole As clsHole = CType(GeometryIn, clsHole)
                            If (hole.Shape.Extrusions(0).nLineSegments > 1) Then
                                oExtrusion.Rotate(180 + hole.Rotation)
                            Else
                                If oExtrusion.Rotation <> 0 Then
                                    oExtrusion.Rotate(oExtrusion.Rotation)
                                End If
                            End If

                        Else
                            If oExtrusion.Rotation <> 0 Then
                                oExtrusion.Rotate(oExtrusion.Rotation)
                            End If
                        End If

                        For nSegment As Integer = 0 To (oExtrusion.nLineSegments - 1)

                            hx1 = (oExtrusion.LineSegments(nSegment).x1 + xOffset + CType(GeometryIn.Shape, clsLocation).Xpos) / 1000
                            hy1 = (oExtrusion.LineSegments(nSegment).y1 + yOffset + CType(GeometryIn.Shape, clsLocation).Ypos) / 1000
                            hx2 = (oExtrusion.LineSegments(nSegment).x2 + xOffset + CType(GeometryIn.Shape, clsLocation).Xpos) / 1000
                            hy2 = (oExtrusion.LineSegments(nSegment).y2 + yOffset + CType(GeometryIn.Shape, clsLocation).Ypos) / 1000

                            Select Case If(oExtrusion.LineSegments(nSegment).IsCircle, cwUDTDEF.clsLineSegment.enumsegType.Circle, oExtrusion.LineSegments(nSegment).segType)

                                Case 0
                                    ' A new object is created for each line or arc so that each
                                    ' segment stores its own sketch id. It is cleared afterwards
                                    ' so that the next segment does not reuse it.
                                    sketch = New Object
                                    DrawLine(hx1, hy1, hx2, hy2, useConstrainedGeometry, sketch, out_sName)
                                    oExtrusion.LineSegments(nSegment).SetSketchId(sketch)
                                    oExtrusion.LineSegments(nSegment).Name = out_sName
                                    sketch = Nothing

                                Case cwUDTDEF.clsLineSegment.enumsegType.Arc
                                    sketch = New Object
                                    If (oExtrusion.LineSegments(nSegment).IncludeAngle < 0) Then
                                        ArcCentre(hx1, hy1, hx2, hy2, Math.Abs(oExtrusion.LineSegments(nSegment).IncludeAngle), -1, cx, cy)
                                        DrawArc(hx1, hy1, hx2, hy2, cx, cy, True, useConstrainedGeometry, sketch, out_sName)
                                    Else
                                        ArcCentre(hx1, hy1, hx2, hy2, Math.Abs(oExtrusion.LineSegments(nSegment).IncludeAngle), 1, cx, cy)
                                        DrawArc(hx1, hy1, hx2, hy2, cx, cy, False, useConstrainedGeometry, sketch, out_sName)
                                    End If
                                    oExtrusion.LineSegments(nSegment).SetSketchId(sketch)
                                    oExtrusion.LineSegments(nSegment).Name = out_sName
                                    sketch = Nothing
                                Case cwUDTDEF.clsLineSegment.enumsegType.Circle
                                    If (oExtrusion.LineSegments(nSegment).Diameter > 0) Then
                                        DrawCircle2(hx1, hy1, oExtrusion.LineSegments(nSegment).Diameter, useConstrainedGeometry, sketch)
                                        ' Reverses the coordinate formula above to recover the
                                        ' offset from the circle's centre. For example, hx1 0.015,
                                        ' Xpos 3 and x1 10 give 2. Any change to hx1 or hy1 made
                                        ' by DrawCircle2 therefore carries into the offsets used
                                        ' by later segments and returned to the caller.
                                        xOffset = (hx1 * 1000 - CType(GeometryIn.Shape, clsLocation).Xpos) - oExtrusion.LineSegments(nSegment).x1
                                        yOffset = (hy1 * 1000 - CType(GeometryIn.Shape, clsLocation).Ypos) - oExtrusion.LineSegments(nSegment).y1

                                    End If

                            End Select

                            isSketchAlive = True
                        Next

                        ' Holes get tangent constraints on extrusion 0, after their sketch id has
                        ' been set with the plated or unplated string.
                        If GeometryIn.Type = cwUDTDEF.clsBaseComponent.ComponentType.DRILL Then
                            SetSketchId(GeometryIn, sketch, platedHoleString)
                            CreateTangentConstraints(CType(GeometryIn, clsHole), 0)
                        ElseIf GeometryIn.Type = cwUDTDEF.clsBaseComponent.ComponentType.TOOLHOLE Then
                            SetSketchId(GeometryIn, sketch, unplatedHoleString)
                            CreateTangentConstraints(CType(GeometryIn, clsHole), 0)
                        End If

                        If InsertNewSketch = 2 Then

                            If isSketchAlive = True Then

                                ' With several extrusions, names run NameIn & " 1", " 2" and so
                                ' on. Only extrusions that are actually extruded count, and the
                                ' name is not written back to the extrusion.
                                If GeometryIn.Shape.nExtrusions = 1 Then
                                    name = NameIn
                                Else
                                    name = NameIn & " " & extraName
                                    extraName += 1
                                End If
                                ExtrudeAndColour(name, oExtrusion, Rval, Gval, Bval, Tval, zOffset, ForceNegative)

                            Else
                                ExitSketch()
                                ModelGeometry2 = False
                                Exit Function
                            End If
                        End If
                    End If
                End If
            Next

            If InsertNewSketch = 1 Then
                If isSketchAlive = True Then

                    ' As in ModelGeometry, single-sketch mode extrudes once with the first
                    ' extrusion's settings and NameIn.
                    ExtrudeAndColour(NameIn, GeometryIn.Shape.Extrusions(0), Rval, Gval, Bval, Tval, zOffset, ForceNegative)

                Else
                    Call ExitSketch()
                    ModelGeometry2 = False
                    Exit Function
                End If
            End If

            ModelGeometry2 = True
            Exit Function
        Catch ex As Exception
            ' An exception returns False without calling ExitSketch.
            ModelGeometry2 = False
        Finally

        End Try

    End Function


End Class
