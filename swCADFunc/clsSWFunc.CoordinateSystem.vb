' Reads SolidWorks component placement and user-defined coordinate systems into the program's own
' geometry, and finds or marks the board component of an assembly. GetComponentOrientation reduces
' a component's transform to an orientation code from 1 to 6 (0 when no case matches).
' ProcessUserDefinedCoordSys uses that code to pull offsets, a rotation and a flip flag out of a
' coordinate system's transform, which ApplyUserDefinedOffsetXY and ApplyUserDefinedOffsetZ then
' apply to the first extrusion of a geometry. Board detection accepts a "CW_Board" custom property
' of "Yes" or a feature named after the configured board feature name, and MarkAsBoardComponent
' writes that property.
#Region "Imports"

Imports System.Math

Imports swCADFunc.clsSWFunc
Imports SolidWorks.Interop.sldworks
Imports System.Runtime.InteropServices
Imports SolidWorks.Interop.swconst
Imports SolidWorksTools
Imports System.IO.MemoryStream
Imports cwUDTDEF
Imports cwOPTDEF
Imports System.Drawing

#End Region

Partial Public Class clsSWFunc


#Region "User Defined Coordinate System Functions"
    ''' <summary>
    ''' Reads the MathTransform ArrayData layout, where 0 to 8 are the rotation matrix and 9 to 11
    ''' the translation in metres, scaled by 1000 here. Returns False without touching any ByRef
    ''' output when the expected matrix element is not +1 or -1 after rounding to 4 places, which
    ''' means the coordinate system is not aligned with the component's vertical axis.
    ''' </summary>
    Private Function ProcessUserDefinedCoordSys(ByRef objComponent As Component2, ByRef cSysData As CoordinateSystemFeatureData, CptOrientation As Byte, ByRef xOffset As Double, ByRef yOffset As Double, ByRef zValue As Double, ByRef Rotation As Double, ByRef Flipped As Boolean) As Boolean
        Dim swTransform As MathTransform
        Dim xScale As Double
        Dim yScale As Double
        Dim zScale As Double

        swTransform = cSysData.Transform
        ' Selection access is released as soon as the transform is held, so the feature data is
        ' not left open while the rest of the method runs.
        cSysData.ReleaseSelectionAccess()

        ' Codes 1 and 4 are top, 2 and 5 front, 3 and 6 side, as produced by
        ' GetComponentOrientation. Any other code skips every case but still reaches the zValue
        ' step below and returns True.
        Select Case CptOrientation
            Case 1, 4

                ' Example: an unrotated system has ArrayData(8) = 1, and a translation of (0.01,
                ' 0.02, 0.005) m gives xOffset 10 and yOffset 20. The zValue set in each case is
                ' replaced later.
                xScale = Round(swTransform.ArrayData(8), 4)
                If xScale = 1 Then

                    xOffset = swTransform.ArrayData(9) * 1000
                    yOffset = swTransform.ArrayData(10) * 1000
                    zValue = swTransform.ArrayData(11) * 1000
                    Rotation = ArcCos(swTransform.ArrayData(0))
                    ' Codes 4 to 6 are the upside-down placements, so a +1 axis means Flipped only
                    ' for those, and a -1 axis reverses the result.
                    If CptOrientation = 1 Then
                        Flipped = False
                    Else
                        Flipped = True
                    End If

                ElseIf xScale = -1 Then


                    xOffset = -1 * (swTransform.ArrayData(9)) * 1000
                    yOffset = (swTransform.ArrayData(10)) * 1000
                    zValue = -1 * (swTransform.ArrayData(11)) * 1000
                    Rotation = ArcCos(swTransform.ArrayData(4))

                    If CptOrientation = 1 Then
                        Flipped = True
                    Else
                        Flipped = False
                    End If
                Else

                    Return False
                End If

            Case 2, 5

                yScale = Round(swTransform.ArrayData(7), 4)
                If yScale = 1 Then

                    xOffset = swTransform.ArrayData(9) * 1000
                    yOffset = -1 * swTransform.ArrayData(11) * 1000
                    zValue = (swTransform.ArrayData(10)) * 1000
                    Rotation = ArcCos(swTransform.ArrayData(0))
                    If CptOrientation = 2 Then
                        Flipped = False
                    Else
                        Flipped = True
                    End If

                ElseIf yScale = -1 Then


                    xOffset = -1 * (swTransform.ArrayData(9)) * 1000
                    yOffset = -1 * (swTransform.ArrayData(11)) * 1000
                    zValue = (-1 * swTransform.ArrayData(10)) * 1000
                    Rotation = (180) + ArcCos(swTransform.ArrayData(0))

                    If CptOrientation = 2 Then
                        Flipped = True
                    Else
                        Flipped = False
                    End If
                Else

                    Return False
                End If

            Case 3, 6

                zScale = Round(swTransform.ArrayData(6), 4)
                If zScale = 1 Then

                    xOffset = -1 * (swTransform.ArrayData(11) * 1000)
                    yOffset = swTransform.ArrayData(10) * 1000
                    zValue = (swTransform.ArrayData(9) * 1000)
                    Rotation = ArcCos(swTransform.ArrayData(4))
                    If CptOrientation = 3 Then
                        Flipped = False
                    Else
                        Flipped = True
                    End If

                ElseIf zScale = -1 Then


                    xOffset = (swTransform.ArrayData(11)) * 1000
                    yOffset = (swTransform.ArrayData(10)) * 1000
                    zValue = (-1 * (swTransform.ArrayData(9))) * 1000
                    Rotation = ArcCos(swTransform.ArrayData(2))

                    If CptOrientation = 3 Then
                        Flipped = True
                    Else
                        Flipped = False
                    End If
                Else

                    Return False
                End If

        End Select


        ' The zValue from the case above is discarded: the translation is passed through
        ' ModeltoGlobalCoords2 for this component and its z is used as is, without the 1000
        ' factor.
        Dim x As Double = (swTransform.ArrayData(9))
        Dim y As Double = (swTransform.ArrayData(10))
        Dim z As Double = (swTransform.ArrayData(11))

        ModeltoGlobalCoords2(objComponent, x, y, z, True)
        zValue = z

        Return True
    End Function

    ''' <summary>
    ''' Only Extrusions(0) is changed, and nothing is done when there are no extrusions, though True
    ''' is still returned. Segment points are shifted locally by the offsets, while Xpos and Ypos
    ''' move by the same offset rotated by the geometry's Rotation in degrees. For example, Rotation
    ''' 90 with xOffset 10 and yOffset 0 adds 10 to Ypos and 0 to Xpos.
    ''' </summary>
    Private Function ApplyUserDefinedOffsetXY(ByRef objGeometry As clsBaseGeometry, xOffset As Double, yOffset As Double, RotOffset As Double, UpsideDown As Boolean) As Boolean
        Dim n As Integer
        If objGeometry.nExtrusions > 0 Then
            For n = 0 To objGeometry.Extrusions(0).nLineSegments - 1
                objGeometry.Extrusions(0).LineSegments(n).x1 -= xOffset
                objGeometry.Extrusions(0).LineSegments(n).x2 -= xOffset
                objGeometry.Extrusions(0).LineSegments(n).y1 -= (yOffset)
                objGeometry.Extrusions(0).LineSegments(n).y2 -= (yOffset)
            Next

            objGeometry.Ypos += ((Cos(DegToRad(objGeometry.Rotation))) * yOffset + (Sin(DegToRad(objGeometry.Rotation))) * (xOffset))
            ' For upside-down geometry the x term is subtracted instead of added, mirroring the x
            ' shift.
            If UpsideDown Then
                objGeometry.Xpos -= ((Cos(DegToRad(objGeometry.Rotation))) * xOffset - (Sin(DegToRad(objGeometry.Rotation))) * (yOffset))
            Else
                objGeometry.Xpos += (((Cos(DegToRad(objGeometry.Rotation))) * xOffset) - ((Sin(DegToRad(objGeometry.Rotation))) * (yOffset)))
            End If

            ' Segments are always turned by -RotOffset. Rotation is adjusted by +RotOffset for
            ' parent orientations 1 to 3 and by -RotOffset for 4 to 6. Any other orientation
            ' leaves Rotation unchanged even though the segments were turned.
            If RotOffset <> 0 Then

                For n = 0 To objGeometry.Extrusions(0).nLineSegments - 1
                    RotatePoint(objGeometry.Extrusions(0).LineSegments(n).x1, objGeometry.Extrusions(0).LineSegments(n).y1, -RotOffset)
                    RotatePoint(objGeometry.Extrusions(0).LineSegments(n).x2, objGeometry.Extrusions(0).LineSegments(n).y2, -RotOffset)
                Next
                If objGeometry.parentComponent.Orientation = 1 Or objGeometry.parentComponent.Orientation = 2 Or objGeometry.parentComponent.Orientation = 3 Then
                    objGeometry.Rotation += RotOffset
                ElseIf objGeometry.parentComponent.Orientation = 4 Or objGeometry.parentComponent.Orientation = 5 Or objGeometry.parentComponent.Orientation = 6 Then
                    objGeometry.Rotation -= RotOffset
                End If

            End If
        End If

        Return True
    End Function
    ''' <summary>
    ''' Sets only one bound of the first extrusion: zMax when flipped, otherwise zMin. The other
    ''' bound keeps its value. Geometry without extrusions is left as it is.
    ''' </summary>
    Private Function ApplyUserDefinedOffsetZ(ByRef objGeometry As clsBaseComponent, zValue As Double, UpsideDown As Boolean) As Boolean

        If objGeometry.Shape.nExtrusions > 0 Then
            If UpsideDown Then 'Flipped Transform
                objGeometry.Shape.Extrusions(0).zMax = zValue
            Else
                objGeometry.Shape.Extrusions(0).zMin = zValue
            End If


        End If

        Return True
    End Function
#End Region


    ''' <summary>
    ''' Transforms the origin and the unit points on X, Y and Z into global coordinates and compares
    ''' only their z values, rounded to 6 places so that float noise does not break the equality
    ''' tests. Example: transformed z values of 0, 0, 0 and 1 mean the X and Y points are level with
    ''' the origin and Z is above, giving Top and code 1. A tilted component matches no case and
    ''' returns 0.
    ''' </summary>
    Private Function GetComponentOrientation(objComponent As Component2, Use6Axis As Boolean) As Byte
        Dim lOrientation As Byte
        Dim xDir As Double = 0.0
        Dim yDir As Double = 0.0
        Dim zDir As Double = 0.0
        Dim xDirScale As Double = 1.0
        Dim yDirY As Double = 0.0
        Dim yDirZ As Double = 0.0
        Dim yDirScale As Double = 1.0
        Dim zDirX As Double = 0.0
        Dim zDirY As Double = 1.0
        Dim zDirScale As Double = 0.0
        Dim xScale As Double = 0.0
        Dim yScale As Double = 0.0
        Dim zScale As Double = 1.0

        ' A missing component falls back to the AssyAlignment value.
        If objComponent Is Nothing Then
            Return AssyAlignment

        End If

        ModeltoGlobalCoords2(objComponent, xDir, yDir, zDir, True)
        ModeltoGlobalCoords2(objComponent, xDirScale, yDirY, yDirZ, True)
        ModeltoGlobalCoords2(objComponent, zDirX, zDirY, zDirScale, True)
        ModeltoGlobalCoords2(objComponent, xScale, yScale, zScale, True)
        xDir = Round(xDir, 6)
        yDir = Round(yDir, 6)
        zDir = Round(zDir, 6)

        xDirScale = Round(xDirScale, 6)
        yDirY = Round(yDirY, 6)
        yDirZ = Round(yDirZ, 6)

        zDirX = Round(zDirX, 6)
        zDirY = Round(zDirY, 6)
        zDirScale = Round(zDirScale, 6)
        xScale = Round(xScale, 6)
        yScale = Round(yScale, 6)
        zScale = Round(zScale, 6)


        ' The cases are tested in the order Top, Front, Side, so the first pair of level axes
        ' wins. In each case the remaining axis pointing below the origin selects the upside-down
        ' code 4 to 6, but only when Use6Axis is set.
        If zDir = yDirZ And zDir = zDirScale Then ' Top

            If zScale > zDir Or Use6Axis = False Then
                lOrientation = 1
            Else
                lOrientation = 4

            End If

        ElseIf zDir = yDirZ And zDir = zScale Then ' Front
            If zDirScale > zDir Or Use6Axis = False Then
                lOrientation = 2
            Else
                lOrientation = 5

            End If
        ElseIf zDir = zDirScale And zDir = zScale Then ' Side

            If yDirZ > zDir Or Use6Axis = False Then
                lOrientation = 3
            Else
                lOrientation = 6

            End If
        End If


        Return lOrientation

    End Function

    ''' <summary>
    ''' Returns False only when the component has no model document. AddCustomInfo3 returns False
    ''' when the property already exists, and the value is then overwritten. The exception path
    ''' makes the same assignment, and both paths flag the document for saving.
    ''' </summary>
    Private Function MarkAsBoardComponent(ComponentIn As Component2) As Boolean
        Dim objmodDoc As ModelDoc2

        objmodDoc = ComponentIn.GetModelDoc
        If objmodDoc Is Nothing Then Return False
        Try

            If Not objmodDoc.AddCustomInfo3("", "CW_Board", swCustomInfoType_e.swCustomInfoText, "Yes") Then
                objmodDoc.CustomInfo2("", "CW_Board") = "Yes"
            End If
            SetSaveFlag(objmodDoc)


        Catch ex As Exception
            objmodDoc.CustomInfo2("", "CW_Board") = "Yes"
            SetSaveFlag(objmodDoc)
        End Try


        Return True

    End Function

    ''' <summary>
    ''' Replaces the shared objSWModel with the active document, and for assemblies also objSWAssy.
    ''' GetComponents(True) lists only top-level components, and the first one that passes
    ''' IsBoardComponent or has a feature named exactly as the board feature wins. A part or drawing
    ''' returns its title with boardCmp unchanged, and any exception returns "".
    ''' </summary>
    Public Function GetBoardComponentName(Optional ByRef boardCmp As Object = Nothing) As String

        Try

            objSWModel = objSWApp.ActiveDoc

            If objSWModel Is Nothing Then
                Return ""
            End If

            If objSWModel.GetType = swDocumentTypes_e.swDocASSEMBLY Then

                objSWAssy = CType(objSWModel, AssemblyDoc)
                Dim swComponents As Object = objSWAssy.GetComponents(True)

                If Not swComponents Is Nothing Then
                    For Each objChildComponent As Component2 In swComponents

                        If IsBoardComponent(objChildComponent) Then
                            boardCmp = objChildComponent
                            Return objChildComponent.Name2
                        End If

                        If Not objChildComponent.FeatureByName(clsOptions.Instance.GetCADFeatureName(clsBaseComponent.ComponentType.swCptBoard)) Is Nothing Then
                            boardCmp = objChildComponent
                            Return objChildComponent.Name2
                        End If

                    Next
                End If
                Return ""
            End If
            Return objSWModel.GetTitle

        Catch
            Return ""
        End Try

    End Function


    ''' <summary>
    ''' Walks the active document's top-level feature chain and compares names case-insensitively,
    ''' stopping at the first match. Any failure, including having no active document, reports
    ''' False.
    ''' </summary>
    Public Sub FindFeatureName(featureNameIn As String, ByRef Found As Boolean)

        Try
            Dim thisFeature As Feature
            thisFeature = CType(objSWApp.ActiveDoc, ModelDoc2).FirstFeature

            While Not thisFeature Is Nothing

                If String.Compare(thisFeature.Name, featureNameIn, True) = 0 Then
                    Found = True
                    Exit Sub
                End If

                thisFeature = thisFeature.GetNextFeature
            End While
            Found = False

        Catch
            Found = False
            Exit Sub
        End Try


    End Sub

    ''' <summary>
    ''' Collects every feature whose name matches featName as a Like pattern, growing the array by
    ''' one element per match. Returns Nothing rather than an empty array when the document is
    ''' missing, the name is empty or no feature matches.
    ''' </summary>
    Private Function GetFeaturesByName(modDoc As ModelDoc2, featName As String) As Feature()
        Dim objFeatures As Object
        Dim objFeature As Feature
        Dim FeaturesList() As Feature = Nothing
        Dim m As Integer = 0

        If Not modDoc Is Nothing And featName <> "" Then
            objFeatures = CType(modDoc.FeatureManager.GetFeatures(False), Object)
            If Not objFeatures Is Nothing Then
                For Each objFeature In objFeatures
                    If objFeature.Name Like featName Then
                        Array.Resize(FeaturesList, m + 1)
                        FeaturesList(m) = objFeature
                        m += 1
                    End If
                Next
            End If
        End If

        Return FeaturesList
    End Function

    ''' <summary>
    ''' Uses Like matching only when featName contains "*", and plain equality otherwise. Returns
    ''' the first match in GetFeatures order, or Nothing.
    ''' </summary>
    Private Function GetFeatureByName(modDoc As ModelDoc2, featName As String) As Feature
        Dim objFeatures As Object
        Dim objFeature As Feature


        If Not modDoc Is Nothing And featName <> "" Then
            objFeatures = CType(modDoc.FeatureManager.GetFeatures(False), Object)
            If Not objFeatures Is Nothing Then
                For Each objFeature In objFeatures

                    If featName.Contains("*") Then
                        If objFeature.Name Like featName Then
                            Return objFeature
                        End If

                    Else
                        If objFeature.Name = featName Then
                            Return objFeature
                        End If
                    End If

                Next
            End If

        End If

        Return Nothing


    End Function

    ''' <summary>
    ''' A Nothing component counts as the board, while a component without a loaded model document
    ''' does not. Either a "CW_Board" property equal to "Yes" or a feature whose name starts with
    ''' the board feature name qualifies. Exceptions from the property read or the feature search
    ''' are swallowed and give False.
    ''' </summary>
    Private Function IsBoardComponent(ComponentIn As Component2) As Boolean
        Dim objmodDoc As ModelDoc2

        If ComponentIn Is Nothing Then
            Return True

        Else


            objmodDoc = ComponentIn.GetModelDoc
            If objmodDoc Is Nothing Then Return False

            Try
                If objmodDoc.CustomInfo2("", "CW_Board") = "Yes" Then
                    Return True
                End If

                If Not GetFeatureByName(objmodDoc, clsOptions.Instance.GetCADFeatureName(clsBaseComponent.ComponentType.swCptBoard) & "*") Is Nothing Then
                    Return True
                End If
            Catch

            End Try

        End If
        Return False

    End Function

End Class
