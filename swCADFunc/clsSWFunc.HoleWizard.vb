' Turns hole-wizard features, feature patterns and cut or profile sketches of a SolidWorks model
' into symbol records built from clsLineSegment arrays, for name generation.
' GetGeometryForNameGeneration walks the feature tree from the first feature. It maps each feature
' name through a rename dictionary and FeatureTypeFromName, then dispatches on the feature's type
' name. Hole-wizard features go through GetLineSegmentsFromHoleWizard, which sizes each hole with
' GetDiameterOfHoleWizard or hands slot types to GetLineSegmentsFromSlots. Cut sketches contribute
' arcs from sketch block instances via GetLineSegmentsfromSketchBlocks, plus their plain sketch
' geometry. The segment and symbol arrays built here grow with ReDim Preserve.
Imports System.Math
Imports cwEDMDUDT._DM
Imports cwUDTDEF
Imports cwLanguage.clsLanguage
Imports Microsoft.Win32
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SWRouting = SolidWorks.Interop.SWRoutingLib

Partial Public Class clsSWFunc

#Region "Variables"
#End Region

    ''' <summary>
    ''' For Slots the Center Points are returned for the Sketch Blocks
    ''' </summary>
    ''' <param name="objSketchBlockInstance"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetLineSegmentsfromSketchBlocks(ByRef objSketchBlockInstance As SketchBlockInstance, ByRef objComponent As Component2, ByVal InAssy As Boolean) As clsLineSegment()
        ' Returns one full 360 degree arc segment per arc of the block definition. GetArcs gives
        ' one flat Double array, read in groups of 16 values per arc. The points at offsets 6, 9
        ' and 12 of each group are mapped from block space into the sketch with the instance's
        ' BlockToSketchTransform.
        Dim objSegment As clsLineSegment()
        Dim intLoopCount As Integer
        Dim currentArcObj As Object
        Dim intArcCount As Integer
        Dim myTransform As MathTransform
        Dim dblCenter(2) As Double
        Dim dblCenterP(2) As Double
        Dim dblEndP(2) As Double
        Dim x1 As Double
        Dim y1 As Double
        Dim x2 As Double
        Dim y2 As Double
        Dim xEnd As Double
        Dim yEnd As Double
        Dim indexPoint As Integer = 0
        Dim indexArc As Integer = 0
        Dim swMathUtility As MathUtility
        Dim swMathPoint As MathPoint
        Dim BlockDef As SketchBlockDefinition
        Dim objSketch As Sketch
        Dim highLightPoint(2) As Double
        ' intLoopCount is still 0, so the array starts with one empty slot; with no arcs the loop
        ' is skipped and the caller gets that single Nothing entry.
        ReDim objSegment(intLoopCount)

        swMathUtility = objSWApp.GetMathUtility
        BlockDef = objSketchBlockInstance.Definition
        currentArcObj = BlockDef.GetArcs

        intArcCount = BlockDef.GetArcCount

        myTransform = objSketchBlockInstance.BlockToSketchTransform
        objSketch = objSketchBlockInstance.GetSketch
        Dim count As Integer = intArcCount - 1

        indexPoint = 0
        For indexArc = 0 To count
            ' indexPoint is the start of the current arc's group, so for the third arc (indexArc
            ' 2, indexPoint 32) this reads elements 38 to 40.
            dblCenter(0) = currentArcObj(indexPoint + 6)
            dblCenter(1) = currentArcObj(indexPoint + 7)
            dblCenter(2) = currentArcObj(indexPoint + 8)
            swMathPoint = swMathUtility.CreatePoint(dblCenter)
            swMathPoint = swMathPoint.MultiplyTransform(myTransform)
            ' The transformed first point is kept both as x1/y1, used for the diameter, and as the
            ' seed of the highlight point.
            x1 = swMathPoint.ArrayData(0)
            y1 = swMathPoint.ArrayData(1)
            highLightPoint(0) = swMathPoint.ArrayData(0) 'Will return non-Transform Coordinates here
            highLightPoint(1) = swMathPoint.ArrayData(1)
            highLightPoint(2) = swMathPoint.ArrayData(2)
            dblCenterP(0) = currentArcObj(indexPoint + 9)
            dblCenterP(1) = currentArcObj(indexPoint + 10)
            dblCenterP(2) = currentArcObj(indexPoint + 11)

            ' The second point is transformed and passed through SketchtoGlobalCoords like the
            ' others, but no field of the segment is set from it.
            swMathPoint = swMathUtility.CreatePoint(dblCenterP)
            swMathPoint = swMathPoint.MultiplyTransform(myTransform)
            x2 = swMathPoint.ArrayData(0)
            y2 = swMathPoint.ArrayData(1)

            'X,Y,Z of Start Point
            dblEndP(0) = currentArcObj(indexPoint + 12)
            dblEndP(1) = currentArcObj(indexPoint + 13)
            dblEndP(2) = currentArcObj(indexPoint + 14)
            'Multiply by Transform to yield GCS
            swMathPoint = swMathUtility.CreatePoint(dblEndP)
            swMathPoint = swMathPoint.MultiplyTransform(myTransform)
            xEnd = swMathPoint.ArrayData(0)
            yEnd = swMathPoint.ArrayData(1)
            'Highlight Point

            GetHighLightPoint(objSketch, highLightPoint(0), highLightPoint(1), highLightPoint(2), highLightPoint)
            ' highLightPoint goes in both as three separate coordinates and as the array itself;
            ' whatever GetHighLightPoint and ConvertTo3DPlanePoint leave in that array becomes the
            ' segment's highlight coordinates.
            ConvertTo3DPlanePoint(highLightPoint)
            ' The three points go to SketchtoGlobalCoords with z fixed at 0; the distance and
            ' stored coordinates below use the variables as they stand after these calls.
            SketchtoGlobalCoords(InAssy, objComponent, objSketch, x1, y1, 0)
            SketchtoGlobalCoords(InAssy, objComponent, objSketch, x2, y2, 0)
            SketchtoGlobalCoords(InAssy, objComponent, objSketch, xEnd, yEnd, 0)

            Dim objLineSegment = New clsLineSegment
            ReDim Preserve objSegment(intLoopCount)
            objSegment(intLoopCount) = objLineSegment
            ' The segment's x1/y1 hold the point read at offset 12, not the first point, and x2/y2
            ' are zeroed as for hole-wizard circles.
            objLineSegment.x1 = xEnd
            objLineSegment.y1 = yEnd
            Dim objpt1 = New Point(x1, y1)
            Dim objpt2 = New Point(xEnd, yEnd)
            ' Diameter is twice the distance from the first point to the offset-12 point: points
            ' (0.010, 0.020) and (0.013, 0.024) are 0.005 apart, giving 0.01. Unlike the
            ' hole-wizard path, no scaling by 1000 or rounding is applied.
            objLineSegment.Diameter = objpt1.GetDistance(objpt2) * 2
            objLineSegment.highlightX = highLightPoint(0)
            objLineSegment.highlightY = highLightPoint(1)
            objLineSegment.highlightZ = highLightPoint(2)
            objLineSegment.x2 = 0
            objLineSegment.y2 = 0
            objLineSegment.IncludeAngle = 360
            objLineSegment.segType = clsLineSegment.enumsegType.arc

            intLoopCount += 1
            indexPoint = indexPoint + 16 'Each set of Geometric Information has 16 doubles in the Array for ArcSegments
        Next indexArc

        Return objSegment
    End Function
    ''' <summary>
    ''' For Now we will Only Extract the Hole Diameter and the Center Points of the Holes
    ''' </summary>
    ''' <param name="objFeature"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetLineSegmentsFromHoleWizard(ByRef objFeature As Feature, ByRef objComponent As Component2, ByVal InAssy As Boolean, ByRef slotDirection As Boolean) As clsLineSegment()
        ' Returns one full-circle segment per sketch point placing the feature, all sharing one
        ' diameter. For slot hole types it returns whatever GetLineSegmentsFromSlots gives.
        ' slotDirection is passed by reference only to that call and is left untouched for other
        ' hole types.
        Dim objSegment As clsLineSegment() = Nothing
        Dim intLoopCount As Integer
        Dim dblDiameter As Double
        Dim objHoleWItera As Object
        Dim swFaceObj As SketchPoint
        Dim intRoundTo As Integer = 8
        Dim objSketch As Sketch
        Dim highLightPoint(2) As Double
        Dim objHolewizardData As WizardHoleFeatureData2
        Dim isSlots As Boolean = False
        objHolewizardData = objFeature.GetDefinition

        ' Hole types 57 to 79 are treated as slots and leave before any sketch point is read;
        ' GetDiameterOfHoleWizard maps the same range to ThruHoleDiameter.
        Select Case objHolewizardData.Type
            Case 57 To 79 ' "Hole Types related slots
                isSlots = True
        End Select

        If isSlots Then
            objSegment = GetLineSegmentsFromSlots(objFeature, slotDirection)
            Return objSegment
        End If

        ' Starts as one empty slot, as in GetLineSegmentsfromSketchBlocks, so a feature whose
        ' point list is empty yields a one-element array holding Nothing.
        ReDim objSegment(intLoopCount)

        objHoleWItera = objHolewizardData.GetSketchPoints
        For Each swFaceObj In objHoleWItera
            objSketch = swFaceObj.GetSketch
            Dim objLineSegment = New clsLineSegment
            ReDim Preserve objSegment(intLoopCount)
            objSegment(intLoopCount) = objLineSegment
            ' The diameter depends only on the feature data, so every iteration gets the same
            ' value.
            dblDiameter = GetDiameterOfHoleWizard(objHolewizardData)
            objLineSegment.x1 = swFaceObj.X
            objLineSegment.y1 = swFaceObj.Y
            GetHighLightPoint(objSketch, swFaceObj.X, swFaceObj.Y, 0, highLightPoint)
            ConvertTo3DPlanePoint(highLightPoint)
            objLineSegment.highlightX = highLightPoint(0)
            objLineSegment.highlightY = highLightPoint(1)
            objLineSegment.highlightZ = highLightPoint(2)
            ' SolidWorks API lengths are in metres, so multiplying by 1000 gives millimetres,
            ' rounded to 8 decimals; a value of 0.0066 becomes 6.6.
            dblDiameter = dblDiameter * 1000
            objLineSegment.Diameter = Math.Round(dblDiameter, intRoundTo)
            objLineSegment.x2 = 0
            objLineSegment.y2 = 0
            objLineSegment.IncludeAngle = 360
            objLineSegment.segType = clsLineSegment.enumsegType.arc
            ' The conversion runs after x1/y1 were set from the sketch point, while the highlight
            ' point above was computed from the raw sketch coordinates.
            SketchtoGlobalCoords(InAssy, objComponent, objSketch, objLineSegment.x1, objLineSegment.y1, 0)

            intLoopCount += 1
        Next
        Return objSegment

    End Function
    ''' <summary>
    ''' Picks which hole-wizard dimension stands for the hole size by Type range. Types outside the
    ''' listed ranges, such as 10 to 13 or 31 to 45, fall to Case Else and return 0, the Double
    ''' default.
    ''' </summary>
    Private Function GetDiameterOfHoleWizard(ByRef objHoleWizard As WizardHoleFeatureData2) As Double
        Dim dblDiameter As Double
        Select Case objHoleWizard.Type
            Case 0 To 9
                dblDiameter = objHoleWizard.Diameter
            Case 14 To 21 ' Counter Bore 
                dblDiameter = objHoleWizard.CounterBoreDiameter
            Case 22 To 28 ' Counter Sink
                dblDiameter = objHoleWizard.NearCounterSinkDiameter
                ' A countersink with no near countersink diameter falls back to the through-hole
                ' diameter, so it returns 0 only when both are 0.
                If dblDiameter = 0 Then dblDiameter = objHoleWizard.ThruHoleDiameter
            Case 29, 30 'Straight Hole
                dblDiameter = objHoleWizard.ThruHoleDiameter
            Case 46, 47  ' Tapped Holes
                dblDiameter = objHoleWizard.TapDrillDiameter
            Case 57 To 79  ' Slots
                dblDiameter = objHoleWizard.ThruHoleDiameter
            Case Else

        End Select
        Return dblDiameter


    End Function

    ''' <summary>
    ''' Walks every feature of the component's model, or of the active document when no component is
    ''' given. It builds one clsBaseComponent per hole-wizard, pattern or cut/profile feature whose
    ''' possibly renamed name gives a nonzero FeatureTypeFromName. intSymbolCount is both the next
    ''' free index and the count of symbols kept.
    ''' </summary>
    Private Function GetGeometryForNameGeneration(ByRef objCurrentComponent As Component2, ByRef ObjDictionary As Dictionary(Of String, String)) As clsBaseComponent()
        Dim intSymbolCount As Integer
        Dim objSymbols() As clsBaseComponent
        Dim strName As String
        Dim objSegment() As clsLineSegment = Nothing
        Dim swComponentType As clsBaseComponent.ComponentType

        Dim objSketch As Sketch
        Dim SketchBlockObj As Object
        Dim intLoopCount As Long
        Dim intcount As Integer
        Dim objSegArc() As clsLineSegment = Nothing
        Dim objFirstFeature As Feature
        Dim nameTemp As String
        Dim objSegment_cut() As clsLineSegment = Nothing
        Dim objSegment_base() As clsLineSegment = Nothing

        Try
            Dim swModel As ModelDoc2
            If objCurrentComponent Is Nothing = False Then
                swModel = objCurrentComponent.GetModelDoc2
            Else
                swModel = GetActiveModelDoc2()
            End If
            objFirstFeature = swModel.FirstFeature
            strName = swModel.GetTitle
            If strName.Contains("/") Then StripSuffix(strName, "/", strName)
            Do Until objFirstFeature Is Nothing
                objFirstFeature.GetTypeName()
                nameTemp = objFirstFeature.Name
                ' Suppressed features jump to skip, the only place GetNextFeature is called, so
                ' every path through the body has to reach it or the loop would stay on the same
                ' feature.
                If objFirstFeature.IsSuppressed Then GoTo skip
                'Name change
                If ObjDictionary.ContainsKey(nameTemp) Then
                    Dim tempeditname As String = ""
                    ObjDictionary.TryGetValue(nameTemp, tempeditname)
                    nameTemp = tempeditname
                End If

                Select Case objFirstFeature.GetTypeName
                    Case "HoleWzd" 'Hole diameter and center point
                        If FeatureTypeFromName(nameTemp) <> 0 Then
                            Dim innerdiameter As Boolean = False
                            swComponentType = FeatureTypeFromName(nameTemp)
                            ' The slot is allocated before segments are read; if
                            ' GetLineSegmentsFromHoleWizard returns Nothing, intSymbolCount is not
                            ' advanced, so the next symbol reuses that index and the partly filled
                            ' entry remains only if none follows.
                            ReDim Preserve objSymbols(intSymbolCount)
                            objSymbols(intSymbolCount) = New clsBaseComponent
                            objSymbols(intSymbolCount).Type = swComponentType
                            objSymbols(intSymbolCount).Shape.Source = clsBaseGeometry.SourceType.SWSketchFeature
                            ' innerdiameter starts False and can only change through the slot path
                            ' of GetLineSegmentsFromHoleWizard before it reaches
                            ' AddAndSortLineSegments.
                            objSegment = GetLineSegmentsFromHoleWizard(objFirstFeature, objCurrentComponent, isAssy, innerdiameter)
                            If objSegment Is Nothing Then GoTo skip
                            objSymbols(intSymbolCount).Shape.AddAndSortLineSegments(objSegment, innerdiameter, False)
                            objSymbols(intSymbolCount).Name = nameTemp
                            intSymbolCount += 1
                        End If
                        GoTo skip
                    Case "LPattern", "CirPattern", "SketchPattern", "CurvePattern", "TablePattern", "MirrorPattern"
                        If FeatureTypeFromName(nameTemp) <> 0 Then
                            swComponentType = FeatureTypeFromName(nameTemp)
                            Dim innerdiameter As Boolean = False
                            ReDim Preserve objSymbols(intSymbolCount)
                            objSymbols(intSymbolCount) = New clsBaseComponent
                            objSymbols(intSymbolCount).Type = swComponentType
                            objSymbols(intSymbolCount).Shape.Source = clsBaseGeometry.SourceType.SWSketchFeature
                            ' GetLineSegmentsFromPattens also receives the symbol array itself,
                            ' which already holds the new entry at intSymbolCount.
                            objSegment = GetLineSegmentsFromPattens(objSymbols, objFirstFeature, objCurrentComponent, isAssy, innerdiameter)
                            If objSegment Is Nothing Then GoTo skip
                            objSymbols(intSymbolCount).Shape.AddAndSortLineSegments(objSegment, innerdiameter, False)
                            objSymbols(intSymbolCount).Name = nameTemp
                            intSymbolCount += 1
                        End If
                        GoTo skip
                    Case "Cut", "SketchHole", "ProfileFeature"
                        If FeatureTypeFromName(nameTemp) <> 0 Then
                            swComponentType = FeatureTypeFromName(nameTemp)
                            objSegment = Nothing
                            intcount = 0
                            If objFirstFeature.GetTypeName = "Cut" Or objFirstFeature.GetTypeName = "SketchHole" Then
                                Dim refFeature As Feature
                                ' For Cut and SketchHole the sketch comes from the first parent
                                ' feature. If that parent's name maps to the same component type,
                                ' feedback text 1417 is sent at level 7 and the feature is skipped
                                ' before any symbol slot is allocated.
                                refFeature = objFirstFeature.GetParents()(0)

                                objSketch = refFeature.GetSpecificFeature2()
                                If FeatureTypeFromName(refFeature.Name) = swComponentType Then
                                    RaiseEvent SendFeedback(langStr(1417, objFirstFeature.Name, refFeature.Name), 7)
                                    GoTo skip
                                End If
                            Else
                                objSketch = objFirstFeature.GetSpecificFeature2()
                            End If

                            ReDim Preserve objSymbols(intSymbolCount)
                            objSymbols(intSymbolCount) = New clsBaseComponent
                            objSymbols(intSymbolCount).Type = swComponentType
                            objSymbols(intSymbolCount).Shape.Source = clsBaseGeometry.SourceType.SWSketchFeature

                            ' Arcs from each block instance are appended in order: with blocks
                            ' returning 3 then 2 segments, intcount goes 3 then 5, the first block
                            ' is copied at index 0 into an array of 3, the second at index 3 into
                            ' an array of 5.
                            SketchBlockObj = objSketch.GetSketchBlockInstances
                            If IsNothing(SketchBlockObj) = False Then
                                Dim arraySize As Long = UBound(SketchBlockObj)
                                For intLoopCount = 0 To arraySize
                                    Dim objSketchBlockInstance As SketchBlockInstance = Nothing
                                    objSketchBlockInstance = SketchBlockObj(intLoopCount)
                                    objSegArc = GetLineSegmentsfromSketchBlocks(objSketchBlockInstance, objCurrentComponent, isAssy)
                                    intcount += objSegArc.Length
                                    Dim stratIndex As Integer = 0
                                    If Not IsNothing(objSegment) Then stratIndex = intcount - objSegArc.Length
                                    ReDim Preserve objSegment(intcount - 1)
                                    objSegArc.CopyTo(objSegment, stratIndex)
                                Next intLoopCount
                            End If
                            ' Both branches append GetLineSegmentsFromSketch output after any
                            ' block segments. The first covers a Cut that already has block
                            ' segments; the Else branch covers every other case, including no
                            ' blocks. And evaluates both tests.
                            If Not objSegment Is Nothing And objFirstFeature.GetTypeName = "Cut" Then

                                objSegment_cut = GetLineSegmentsFromSketch(objSketch, objCurrentComponent, isAssy)

                                If Not objSegment_cut Is Nothing Then
                                    Dim cut_size As Integer = 0
                                    cut_size = objSegment.Length
                                    Dim cut_end As Integer = cut_size + objSegment_cut.Length
                                    ReDim Preserve objSegment(cut_end - 1)
                                    objSegment_cut.CopyTo(objSegment, cut_size)
                                End If
                            Else
                                objSegment_base = GetLineSegmentsFromSketch(objSketch, objCurrentComponent, isAssy)
                                If Not objSegment_base Is Nothing Then
                                    Dim base_start As Integer = 0
                                    If Not objSegment Is Nothing Then
                                        base_start = objSegment.Length
                                    End If
                                    Dim base_end As Integer = base_start + objSegment_base.Length
                                    ReDim Preserve objSegment(base_end - 1)
                                    objSegment_base.CopyTo(objSegment, base_start)
                                End If
                            End If
                            ' objSegment is still Nothing here when the sketch gave neither block
                            ' arcs nor sketch geometry, and it is passed on as is.
                            objSymbols(intSymbolCount).Shape.AddAndSortLineSegments(objSegment, False, False)
                            ' Only cut and profile symbols get an ID here: the title of objSWModel
                            ' when no component is given, otherwise the component's path name.
                            If objCurrentComponent Is Nothing Then
                                objSymbols(intSymbolCount).ID = objSWModel.GetTitle
                            Else
                                objSymbols(intSymbolCount).ID = objCurrentComponent.GetPathName
                            End If
                            objSymbols(intSymbolCount).Name = nameTemp
                            intSymbolCount += 1
                        End If
                    Case Else

                End Select
skip:
                objFirstFeature = objFirstFeature.GetNextFeature()
            Loop
        Catch
            RaiseEvent SendFeedback(langStr(610, nameTemp), MessageType.ERRR)
        End Try
        ' Any exception stops the feature walk and reports the feature being read as failed. The
        ' symbols collected up to then are still returned, and the result is Nothing when none was
        ' added.
        Return objSymbols

    End Function
End Class
