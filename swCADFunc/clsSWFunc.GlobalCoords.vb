' Converts points from SolidWorks sketch or component model space into the program's global frame.
' SolidWorks API values are in metres, so most results are scaled by 1000 to millimetres, and axes
' are swapped or negated according to the shared AssyAlignment code. Sketch points are first
' mapped back to model space with the inverse of the sketch's model-to-sketch transform. In an
' assembly, they are then mapped through the component's Transform2 into top-level assembly space.
' Results come back through the ByRef coordinates or array. GetHighLightPoint is the only routine
' here that refreshes AssyAlignment; the others read whatever value it already holds.
Imports System.Runtime.InteropServices
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Partial Public Class clsSWFunc

    ''' <summary>
    ''' Takes a sketch-space point in metres and returns global millimetres in the same three ByRef
    ''' variables. For example, with the default alignment, a model point of (0.01, 0.02, 0.03)
    ''' becomes X = -30, Y = 20, Z = 10.
    ''' </summary>
    Private Sub SketchtoGlobalCoords(ByVal InAssy As Boolean, ByRef objCurrentComponent As Component2, ByRef objSketch As Sketch, _
                                   ByRef XVal As Double, ByRef YVal As Double, ByRef ZVal As Double)
        Dim swMath As MathUtility
        Dim MathTrans2 As MathTransform
        Dim MathPoint2 As MathPoint
        Dim pntArray(2) As Double
        Dim pntArrayData As Object
        Dim ArrayObject As Object
        swMath = objSWApp.GetMathUtility()
        pntArray(0) = XVal
        pntArray(1) = YVal
        pntArray(2) = ZVal
        Dim pntMath As MathPoint = swMath.CreatePoint(pntArray)
        pntArrayData = pntMath.ArrayData

        MathTrans2 = objSketch.ModelToSketchTransform
        ' ModelToSketchTransform maps model space into sketch space, so its inverse is needed to
        ' bring the sketch point back out to model space.
        MathTrans2 = MathTrans2.Inverse
        pntArrayData = pntMath.MultiplyTransform(MathTrans2).ArrayData

        If InAssy = True Then
            'points need to be transformed relative to the top level assembly
            MathTrans2 = objCurrentComponent.Transform2
            ' ArrayData comes back as an Object, so its values are copied into the Double array
            ' before a new MathPoint is built for the component transform.
            pntArray(0) = pntArrayData(0)
            pntArray(1) = pntArrayData(1)
            pntArray(2) = pntArrayData(2)
            ArrayObject = pntArray
            MathPoint2 = swMath.CreatePoint(ArrayObject)
            MathPoint2 = MathPoint2.MultiplyTransform(MathTrans2)
            ' Code 1 keeps the axes. Code 2 swaps Y and Z and negates the new Y. Any other code,
            ' including 4 to 6, takes the front mapping, which swaps X and Z and negates the new
            ' X.
            Select Case AssyAlignment
                Case 1
                    'convert back to swAlignmentFront
                    XVal = MathPoint2.ArrayData(0) * 1000
                    YVal = MathPoint2.ArrayData(1) * 1000
                    ZVal = MathPoint2.ArrayData(2) * 1000
                Case 2
                    XVal = MathPoint2.ArrayData(0) * 1000
                    YVal = -(MathPoint2.ArrayData(2) * 1000)
                    ZVal = MathPoint2.ArrayData(1) * 1000
                Case Else 'swalignmentFront
                    XVal = -(MathPoint2.ArrayData(2) * 1000)
                    YVal = MathPoint2.ArrayData(1) * 1000
                    ZVal = MathPoint2.ArrayData(0) * 1000
            End Select


        Else
            ' Outside an assembly, the model-space point is used directly and objCurrentComponent
            ' is not touched.
            Select Case AssyAlignment
                Case 1
                    'convert back to swAlignmentFront
                    XVal = pntArrayData(0) * 1000
                    YVal = pntArrayData(1) * 1000
                    ZVal = pntArrayData(2) * 1000
                Case 2
                    XVal = pntArrayData(0) * 1000
                    YVal = -(pntArrayData(2) * 1000)
                    ZVal = pntArrayData(1) * 1000
                Case Else 'swalignmentFront
                    XVal = -(pntArrayData(2) * 1000.0#)
                    YVal = pntArrayData(1) * 1000.0#
                    ZVal = pntArrayData(0) * 1000.0#
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Converts a component model-space point, in metres, to global millimetres. CptOrientation
    ''' defaults to 0, which means the shared AssyAlignment is used. Alignment codes outside 1 to 6
    ''' match no case, so all three outputs become 0.
    ''' </summary>
    Private Sub ModeltoGlobalCoords(ByRef objComponent As Component2, ByRef XVal As Double, ByRef YVal As Double, ByRef ZVal As Double, _
                                    Optional ByVal CptOrientation As Byte = Nothing)
        Dim swMath As MathUtility
        Dim MathTrans2 As MathTransform
        Dim MathPoint2 As MathPoint
        Dim pntArray(2) As Double
        Dim pntArrayData As Object
        Dim x As Double
        Dim y As Double
        Dim z As Double
        Dim Alignment As Byte = AssyAlignment
        ' Only assembly documents apply the component transform. For any other document type, the
        ' input is treated as already global.
        If objSWModel.GetType = swDocumentTypes_e.swDocASSEMBLY Then
            'need to convert to global coords
            swMath = objSWApp.GetMathUtility()
            MathTrans2 = objComponent.Transform2
            pntArray(0) = XVal
            pntArray(1) = YVal
            pntArray(2) = ZVal
            pntArrayData = pntArray
            MathPoint2 = swMath.CreatePoint(pntArrayData)
            MathPoint2 = MathPoint2.MultiplyTransform(MathTrans2)
            ' The override affects only the assembly branch; the non-assembly branch below always
            ' uses AssyAlignment.
            If CptOrientation <> 0 Then Alignment = CptOrientation 'Overrides method default which simply takes the current assembly alignment
            Select Case Alignment
                Case 1, 4
                    x = MathPoint2.ArrayData(0) * 1000
                    y = MathPoint2.ArrayData(1) * 1000
                    z = MathPoint2.ArrayData(2) * 1000
                Case 2, 5
                    x = MathPoint2.ArrayData(0) * 1000
                    y = -(MathPoint2.ArrayData(2) * 1000)
                    z = MathPoint2.ArrayData(1) * 1000
                Case 3, 6
                    'front
                    x = -(MathPoint2.ArrayData(2) * 1000)
                    y = MathPoint2.ArrayData(1) * 1000
                    z = MathPoint2.ArrayData(0) * 1000
            End Select
        Else
            Select Case AssyAlignment
                Case 1, 4
                    x = XVal * 1000
                    y = YVal * 1000
                    z = ZVal * 1000
                Case 2, 5
                    x = XVal * 1000
                    y = -(ZVal * 1000)
                    z = YVal * 1000
                Case 3, 6
                    'front
                    x = -(ZVal * 1000)
                    y = YVal * 1000
                    z = XVal * 1000
            End Select
        End If
        ' Results are written back only after both branches finish. This matters because the
        ' swapped mappings read XVal or ZVal after computing a different axis. For example, code 3
        ' computes z from XVal, which must still hold the original input.
        XVal = x
        YVal = y
        ZVal = z
    End Sub
    ''' <summary>
    ''' Like ModeltoGlobalCoords, but the axis remapping is optional. It is applied only when
    ''' InCWCoords is true and only in assemblies; otherwise the values are just scaled to
    ''' millimetres. With InCWCoords true, codes outside 1 to 6 leave the outputs at 0.
    ''' </summary>
    Private Sub ModeltoGlobalCoords2(ByRef objComponent As Component2, ByRef XVal As Double, ByRef YVal As Double, ByRef ZVal As Double, ByVal InCWCoords As Boolean)
        Dim swMath As MathUtility
        Dim MathTrans2 As MathTransform
        Dim MathPoint2 As MathPoint
        Dim pntArray(2) As Double
        Dim pntArrayData As Object
        Dim x As Double
        Dim y As Double
        Dim z As Double
        If objSWModel.GetType = swDocumentTypes_e.swDocASSEMBLY Then
            'need to convert to global coords
            swMath = objSWApp.GetMathUtility()
            MathTrans2 = objComponent.Transform2
            pntArray(0) = XVal
            pntArray(1) = YVal
            pntArray(2) = ZVal
            pntArrayData = pntArray
            MathPoint2 = swMath.CreatePoint(pntArrayData)
            MathPoint2 = MathPoint2.MultiplyTransform(MathTrans2)
            If InCWCoords = True Then
                Select Case AssyAlignment
                    Case 1, 4
                        x = MathPoint2.ArrayData(0) * 1000
                        y = MathPoint2.ArrayData(1) * 1000
                        z = MathPoint2.ArrayData(2) * 1000
                    Case 2, 5
                        x = MathPoint2.ArrayData(0) * 1000
                        y = -(MathPoint2.ArrayData(2) * 1000)
                        z = MathPoint2.ArrayData(1) * 1000
                    Case 3, 6
                        x = -(MathPoint2.ArrayData(2) * 1000)
                        y = MathPoint2.ArrayData(1) * 1000
                        z = MathPoint2.ArrayData(0) * 1000
                End Select
            Else
                ' Without remapping, the top-level assembly coordinates are returned as they are,
                ' only scaled to millimetres.
                x = MathPoint2.ArrayData(0) * 1000
                y = MathPoint2.ArrayData(1) * 1000
                z = MathPoint2.ArrayData(2) * 1000
            End If

        Else
            ' Non-assembly documents never apply an alignment mapping here, unlike
            ' ModeltoGlobalCoords.
            x = XVal * 1000
            y = YVal * 1000
            z = ZVal * 1000
        End If
        XVal = x
        YVal = y
        ZVal = z
    End Sub
    ''' <summary>
    ''' Maps a sketch point to model space as SketchtoGlobalCoords does, but applies no component
    ''' transform and no millimetre scaling, so HighlightPoint receives metres. The caller's array
    ''' must have at least three elements.
    ''' </summary>
    Private Sub GetHighLightPoint(ByRef ObjSketch As Sketch, ByRef CoordsInX As Double, ByRef CoordsInY As Double, ByRef CoordsInZ As Double, ByRef HighlightPoint() As Double)
        Dim swMath As MathUtility
        Dim MathTrans2 As MathTransform
        Dim MathPoint2 As MathPoint
        Dim pntArray(2) As Double
        Dim pntArrayData As Object
        swMath = objSWApp.GetMathUtility()
        pntArray(0) = CoordsInX
        pntArray(1) = CoordsInY
        pntArray(2) = CoordsInZ
        MathPoint2 = swMath.CreatePoint(pntArray)
        pntArrayData = MathPoint2.ArrayData
        MathTrans2 = ObjSketch.ModelToSketchTransform
        MathTrans2 = MathTrans2.Inverse
        pntArrayData = MathPoint2.MultiplyTransform(MathTrans2).ArrayData

        'convert to global coordinates based on current orientation
        AssyAlignment = GetCurrentAssyAlignment()
        ' The freshly read alignment is stored in the shared field, so later sketch and model
        ' conversions use this value too.
        Select Case AssyAlignment
            Case 1
                HighlightPoint(0) = pntArrayData(0)
                HighlightPoint(1) = pntArrayData(1)
                HighlightPoint(2) = pntArrayData(2)
            Case 2
                HighlightPoint(0) = pntArrayData(0)
                HighlightPoint(1) = -pntArrayData(2)
                HighlightPoint(2) = pntArrayData(1)
            Case Else
                'assume front
                HighlightPoint(0) = -pntArrayData(2)
                HighlightPoint(1) = pntArrayData(1)
                HighlightPoint(2) = pntArrayData(0)
        End Select
    End Sub
End Class
