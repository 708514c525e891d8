' Builds a board's copper into the active SolidWorks part one layer pass at a time. Each pass
' picks a board-shape extrusion and derives the copper layer it faces. It makes a thin base body
' there with CreateBase and grows traces, pads and filled areas onto it. With asOneFeature off,
' each kind becomes its own feature, named by kind plus the layer number, and is then coloured.
' With it on, a layer's copper shares one body, which is intersected with a tall body built once
' and saved as features named after the layer, and the layer gets a coverage percentage. The loop
' index is rewritten inside the loop, and the revisions' build stage is polled so an undo or break
' can stop the work.
Imports swCADFunc.clsSWFunc
Imports cwLanguage.clsLanguage
Imports SolidWorks.Interop.swconst

Partial Public Class clsSWFunc
#Region "Traces pads - Sketches"

  ''' <summary>
  ''' Returns the build stage as an Integer. It is noError when the board has nothing to build and
  ''' break_Operation when a break request ends the build. An error stage from AddTracesToBody is
  ''' also returned.
  ''' </summary>
  Public Function ModelTracesPads(ByVal objRevisions As cwUDTDEF.clsECADRevisions,
                Optional ByVal Rval As Integer = 180, Optional ByVal GVal As Integer = 82,
                Optional ByVal BVal As Integer = 45, Optional ByVal TVal As Integer = 0,
                Optional ByVal asOneFeature As Boolean = False,
                Optional ByVal feedbackfunc As ShowFeedback = Nothing,
                Optional ByVal progbarFunc As ProgressBarValue = Nothing,
                Optional ByVal OnlyTopAndBottom As Boolean = False) As Integer

    Dim objECAD As cwUDTDEF.clsUDTDEF = objRevisions.objECAD
    Dim countL As Integer
    Dim extrusionsPerLayer() As cwUDTDEF.clsExtrusion
    Dim objTracesPadsBody As SolidWorks.Interop.sldworks.Body2 = Nothing
    Dim objVias As SolidWorks.Interop.sldworks.Body2 = Nothing
    Dim objPadsBody As SolidWorks.Interop.sldworks.Body2 = Nothing
    Dim objCopperAreas As SolidWorks.Interop.sldworks.Body2 = Nothing
    Dim layerOnAllExtrusions As Double = 0
    Dim objTraces() As cwUDTDEF.clsTrace = Nothing
    Dim objPads() As cwUDTDEF.clsPad = Nothing
    Dim objFilledAreas() As cwUDTDEF.clsFilledArea = Nothing
    Dim pBodyArr As Object = Nothing
    Dim selMgr As SolidWorks.Interop.sldworks.SelectionMgr = objSWModel.SelectionManager
    Dim pTargetPL As Integer
    Dim errorCode As Integer = 0
    Dim pPartDoc As SolidWorks.Interop.sldworks.PartDoc = objSWModel
    Dim pModelDoc As SolidWorks.Interop.sldworks.ModelDoc2 = pPartDoc
    Dim c As Double = Rval / 255
    Dim n As Double = GVal / 255
    Dim d As Double = BVal / 255
    Dim matProps As Object
    ' TVal is in thousandths, so 500 gives 0.5. The result is passed as the transparency of each
    ' coloured feature and of each feature made by CreateFeatureFromBody.
    Dim tv As Double = TVal / 1000
    ' Packs the colour as R + G*256 + B*65536. With the defaults 180, 82 and 45 this is 180 +
    ' 20992 + 2949120 = 2970292.
    Dim propstatval As Long = Rval + GVal * 256 + BVal * 65536
    Dim buildStage As cwUDTDEF.clsECADRevisions.eBuildStage = cwUDTDEF.clsECADRevisions.eBuildStage.noError
    Dim numLayers As Integer = objECAD.nLayers
    Dim prevThickConsumed As Double = 0
    Dim s1 As Integer = 0
    Dim s2 As Integer = 0
    Dim s3 As Integer = 0
    Dim bSuccess As Boolean
    Dim pId As Integer = 0
    Dim nCount As Integer = 0
    Dim bFirstRun As Boolean = True
    Dim curTraceBody As SolidWorks.Interop.sldworks.Body2 = Nothing
    Dim baseBodyIsNull As Boolean = False
    Dim baseVol As Double = 0
    Dim tracesHeight As Double = 0
    Dim conductiveCoreHeight As Double = 0
    Dim baseBodyOnly As SolidWorks.Interop.sldworks.Body = Nothing
    Dim zmin As Double = 0
    Dim zmax As Double = 0
    ' CInt rounds halves to even, so 3 layers give 2 and 1, while 5 layers give 2 and 3. These use
    ' nLayers before the zero guard below changes it.
    Dim halfLayersCount As Integer = CInt(numLayers / 2)
    Dim layerChunk As Integer = numLayers - halfLayersCount
    ' Gives how far countExtrusions moves per pass. For example, 6 board extrusions with a
    ' layerChunk of 2 give 3. Max guards against division by zero when there are no layers.
    Dim partialextrusioncount As Integer = CInt(objECAD.Boards(0).Shape.Extrusions.Count() / System.Math.Max(layerChunk, 1))
    Dim countExtrusions As Integer = 0
    Dim bFirstPass As Boolean = True

    Dim swModeler As SolidWorks.Interop.sldworks.Modeler = objSWApp.GetModeler
    Dim swMath As SolidWorks.Interop.sldworks.MathUtility = objSWApp.GetMathUtility

    baseBodyIsNull = (cwOPTDEF.clsOptions.Instance.ModelCopperFeaturesAs = 0) 'if 0 so the base is null   

    ' With zero layers the loop still runs once, for layer 0.
    If numLayers = 0 Then numLayers = 1

    ' With nothing to model, no bodies or features are made and noError is returned.
    If objRevisions.objECAD.Boards(0).nTraces = 0 And
              objRevisions.objECAD.Boards(0).nPads = 0 And
              objRevisions.objECAD.Boards(0).nVias = 0 And
              objRevisions.objECAD.Boards(0).nFilledAreas = 0 Then

      Return buildStage

    End If

    ' Read once. Indices 3 to 6 and 8 are reused as the lighting values for every coloured
    ' feature, while colour and transparency come from the arguments.
    matProps = pModelDoc.MaterialPropertyValues


    For countL = 0 To numLayers - 1
      ' Cleared per pass so each layer gets a fresh base, and the Nothing checks below create it.
      objTracesPadsBody = Nothing
      objCopperAreas = Nothing
      objPadsBody = Nothing

      ' bFirstRun is still set only if the first copper pass found something. Once the index
      ' passes 1, the walk restarts at layer 1 in non-first mode, except for OnlyTopAndBottom
      ' boards that don't have 3 layers.
      If bFirstRun And countL > 1 Then
        bFirstRun = False
        If OnlyTopAndBottom And numLayers <> 3 Then
        Else
          countL = 1
        End If
      End If


      ' For outer-only modelling every pass may fill in a missing conductive percentage first, but
      ' only layer 1 and layer numLayers-2 go on to build copper.
      If OnlyTopAndBottom Then
        If countL < numLayers Then


          If cwOPTDEF.clsOptions.Instance.ThermalSetBoardProperties Then

            ' A bare base body is built on first need and kept for all later layers of this call.
            If objRevisions.objECAD.Layers(countL).conductivePercentage = 0 Then
              If baseBodyOnly Is Nothing Then
                baseBodyOnly = CreateBase(objECAD.Boards(0), 1, prevThickConsumed, bSuccess, False, conductiveCoreHeight, swModeler, swMath, extrusionsPerLayer, Nothing, 0, 0)
              End If
              baseVol = baseBodyOnly.GetMassProperties(0.01)(3)

              If objRevisions.objECAD.Layers(countL).type = cwUDTDEF.clsLayer.layerType.Signal Then
                If baseVol <> 0 Then
                  ' Divides the base volume by the core height scaled by 1/1000 to get a face
                  ' area. For example, a volume of 0.000016 over a height of 1.6 gives 0.01, and a
                  ' layer surface area of 0.004 then stores 40.
                  Dim coreVol As Double = baseVol / (conductiveCoreHeight / 1000)
                  objRevisions.objECAD.Layers(countL).conductivePercentage = System.Math.Round(GetSurfaceAreaOfLayer(objRevisions.objECAD, countL, swModeler, swMath) / coreVol * 100, 2).ToString()
                End If

              End If
            End If

          End If

          ' On a 3-layer board the first visit to index 2 is turned back into layer 1, so that
          ' layer is handled a second time.
          If numLayers = 3 And countL = 2 And bFirstPass Then
            bFirstPass = False
            countL = 1
          Else
            ' Inner layers are skipped in this mode.
            If countL = 1 Or
               countL = numLayers - 2 Then
            Else
              Continue For
            End If
          End If
        End If
      Else
        ' Same one-time return to layer 1 for 3-layer boards when every layer is modelled.
        If numLayers = 3 And countL = 2 And bFirstPass Then
          bFirstPass = False
          countL = 1
        End If
      End If


      Dim conductiveBaseHeightSingleSide As Double = conductiveBaseHeight
      ' Board-shape extrusions that belong to this layer. A layer without any is skipped entirely.
      extrusionsPerLayer = GetExtrusionsByLayerNo(objECAD.Boards(0).Shape.Extrusions, countL, False, False)

      If Not extrusionsPerLayer Is Nothing Then

        If OnlyTopAndBottom Then
          ' Layer 1 takes the lower layer number of its first extrusion and the other outer layer
          ' takes the upper one. nCount then suffixes the feature names.
          If countL = 1 Then
            nCount = extrusionsPerLayer(0).zMinLayer
            pId = extrusionsPerLayer(0).zMinLayer
          Else
            nCount = extrusionsPerLayer(0).zMaxLayer
            pId = extrusionsPerLayer(0).zMaxLayer
          End If
        Else

          ' After the index was sent back to 1, the extrusion walk starts again from the first
          ' board extrusion.
          If countL = 1 And countExtrusions > 0 Then
            'reset to zero
            countExtrusions = 0
          End If

          nCount = objECAD.Boards(0).Shape.Extrusions(countExtrusions).zMinLayer
          pId = objECAD.Boards(0).Shape.Extrusions(countExtrusions).zMaxLayer


          ' Steps through the board extrusions in chunks, so consecutive passes read extrusions 0,
          ' 3, 6 and so on when the chunk is 3.
          countExtrusions += partialextrusioncount

        End If


        ' Moves the loop forward to the extrusion's upper layer, so the layers it spans are not
        ' revisited.
        If pId > countL Then
          countL = pId
        End If

        ' On the first pass the copper sits on the layer below, or above if that would be
        ' negative. Its offset is half the extrusion thickness less the conductive base height.
        If bFirstRun Then
          prevThickConsumed = ((extrusionsPerLayer(0).zMax - extrusionsPerLayer(0).zMin) / 2) - conductiveBaseHeight

          pTargetPL = countL - 1
          If pTargetPL < 0 Then pTargetPL = countL + 1


        Else

          If OnlyTopAndBottom Then
            ' Later passes offset by half the thickness of the first board extrusion, or of the
            ' extrusion this pass just consumed.
            prevThickConsumed = ((objECAD.Boards(0).Shape.Extrusions(0).zMax - objECAD.Boards(0).Shape.Extrusions(0).zMin) / 2)
          Else
            If countExtrusions > 0 Then
              prevThickConsumed = ((objECAD.Boards(0).Shape.Extrusions(countExtrusions - 1).zMax - objECAD.Boards(0).Shape.Extrusions(countExtrusions - 1).zMin) / 2)
            End If
          End If


          pTargetPL = countL + 1
          ' The copper layer above the last defined layer does not exist, so the pass is skipped.
          If pTargetPL >= objECAD.Layers.Length() Then Continue For
        End If

        feedbackfunc.Invoke(langStr(1561, pTargetPL.ToString()), 0)
        objTraces = GetTracesFromLayer2(objECAD.Layers, pTargetPL)
        objPads = GetPadsFromLayer2(objECAD.Layers, pTargetPL)
        objFilledAreas = GetFilledAreasFromLayer2(objECAD.Layers, pTargetPL)

        ' A layer with no copper ends first-run mode without building anything.
        If objTraces Is Nothing And objPads Is Nothing And objFilledAreas Is Nothing Then
          bFirstRun = False
        Else

          ' The tall body is built only once, with twice the summed layer heights (or twice the
          ' board height for a single layer). It is later used as the intersect tool in
          ' one-feature mode.
          If objVias Is Nothing Then
            If objECAD.nLayers > 1 Then
              For Each objLayer In objECAD.Layers
                layerOnAllExtrusions += objLayer.height
              Next
            Else
              layerOnAllExtrusions = objECAD.Boards(0).Height
            End If

            objVias = CreateBase(objECAD.Boards(0), countL, 0, bSuccess, baseBodyIsNull, conductiveCoreHeight, swModeler, swMath, extrusionsPerLayer, Nothing, layerOnAllExtrusions * 2, 0)

          End If

          Dim objTracesBody2 As SolidWorks.Interop.sldworks.Body2
          If Not objTraces Is Nothing Then
            If objTracesPadsBody Is Nothing Then

              ' Decals go on the bottom during the first run and on the top when the index is
              ' numLayers-2.
              If useTracesDecal Then
                If bFirstRun = True Then
                  CreateTracesDecal(bottomTracesBMP, False)
                ElseIf countL = numLayers - 2 Then
                  CreateTracesDecal(topTracesBMP, True)
                End If
              End If

              objTracesPadsBody = CreateBase(objECAD.Boards(0), countL, prevThickConsumed, bSuccess, True, conductiveCoreHeight, swModeler, swMath, extrusionsPerLayer, Nothing, 0, 0)

              If Not objTracesPadsBody Is Nothing Then
                baseVol = objTracesPadsBody.GetMassProperties(0.001)(3) 'volume

                ' zmin and zmax of this base are kept because the coverage calculation later needs
                ' the copper slab's position and thickness.
                GetFaceZs(objTracesPadsBody, zmin, zmax, cwOPTDEF.clsOptions.Instance.Orientation)
              End If

              pBodyArr = {objTracesPadsBody}

              If Not bSuccess Then
                feedbackfunc.Invoke(langStr(1543), 0)
              End If

            End If

            ' Without a base there is nothing to add the traces to, as for pads and filled areas.
            If Not objTracesPadsBody Is Nothing Then
              ' buildStage is passed along and checked right after, so an error or a cancel raised
              ' while adding traces ends the whole build.
              objTracesPadsBody = AddTracesToBody(objRevisions, objTracesPadsBody, objTraces, pId, nCount, -prevThickConsumed, buildStage, feedbackfunc, progbarFunc, OnlyTopAndBottom, tracesHeight, pTargetPL, swModeler, swMath)
            End If

            If buildStage <> cwUDTDEF.clsECADRevisions.eBuildStage.noError Then
              GoTo HandleError
            End If

            If pBodyArr Is Nothing Then
              Continue For
            End If

            ' The feature is made from the body the traces were added to.
            If Not asOneFeature AndAlso Not objTracesPadsBody Is Nothing Then
              ' Each traces body becomes a feature named TRACES plus the layer number. The pads
              ' and filled-area features below are named the same way.
              For Each objTracesBody2 In {objTracesPadsBody}
                Dim swFeature As SolidWorks.Interop.sldworks.Feature = pPartDoc.CreateFeatureFromBody3(objTracesBody2, True, 2)

                swFeature.Name = "TRACES" & nCount.ToString
              Next
            End If
          End If

          If Not objPads Is Nothing Then
            If objTracesPadsBody Is Nothing Then

              objTracesPadsBody = CreateBase(objECAD.Boards(0), countL, prevThickConsumed, bSuccess, True, conductiveCoreHeight, swModeler, swMath, extrusionsPerLayer, Nothing, 0, 0)

              If Not objTracesPadsBody Is Nothing Then
                baseVol = objTracesPadsBody.GetMassProperties(0.001)(3) 'volume

                GetFaceZs(objTracesPadsBody, zmin, zmax, cwOPTDEF.clsOptions.Instance.Orientation)
              End If

              pBodyArr = {objTracesPadsBody}

              If Not bSuccess Then
                feedbackfunc.Invoke(langStr(1543), 0)
              End If

            End If

            ' s1 counts pads handled, including filtered ones, for the progress bar. s2 counts
            ' successes and s3 is the total.
            s2 = 0 : s1 = 0
            s3 = objPads.Length
            feedbackfunc.Invoke(langStr(4, CStr(s3), False), 0)
            ' In one-feature mode pads grow straight into the traces body. Otherwise they grow
            ' into a copy so the traces feature stays separate.
            If asOneFeature Then
              objPadsBody = objTracesPadsBody
            ElseIf Not objTracesPadsBody Is Nothing Then
              objPadsBody = CType(objTracesPadsBody.Copy, SolidWorks.Interop.sldworks.Body2)
            End If


            If Not objPadsBody Is Nothing Then
              For Each curPad As cwUDTDEF.clsPad In objPads
                If curPad.IsFilteredOut Then
                  s1 += 1
                Else
                  ' The stage is polled before each pad, so an undo or break request stops the
                  ' loop at the next pad.
                  buildStage = GetBuildStage(objRevisions)
                  If buildStage <> cwUDTDEF.clsECADRevisions.eBuildStage.noError Then
                    Exit For
                  End If

                  extrusionsPerLayer = GetExtrusionsByLayerNo(curPad.Shape.Extrusions, pTargetPL, True, False)

                  If Not extrusionsPerLayer Is Nothing Then
                    ' Pads are placed at their X and Y positions and lowered by the same offset as
                    ' the traces. The returned array is what becomes the PADS features.
                    pBodyArr = AddExtrusionsToBody(objPadsBody, extrusionsPerLayer, curPad.Xpos, curPad.Ypos, -prevThickConsumed, False, (pTargetPL <> 0), bSuccess, 0, 0, curTraceBody, baseBodyIsNull, swModeler, swMath)

                    ' When AddExtrusionsToBody hands back a separate body, it gets its own feature
                    ' named after the layer and the pad.
                    If Not curTraceBody Is Nothing Then
                      CreateFeatureFromBody(pModelDoc, curTraceBody, objECAD.Layers(pTargetPL).name & "_" & curPad.Name, matProps, propstatval, tv, baseBodyIsNull)
                    End If

                    If Not bSuccess Then
                      feedbackfunc.Invoke(langStr(1545, s1.ToString(), curPad.Name), 0)
                    Else
                      s2 += 1
                    End If
                  Else
                    ' A pad with no extrusion on this layer still counts as a success.
                    s2 += 1
                  End If
                  s1 += 1
                  progbarFunc.Invoke(s1, s3)
                End If
              Next
              ' As one feature, the body the pads were added to is the layer's copper from here on.
              If asOneFeature Then objTracesPadsBody = objPadsBody

              Select Case buildStage
                Case cwUDTDEF.clsECADRevisions.eBuildStage.noError
                  feedbackfunc.Invoke(langStr(49, s2.ToString(), False), 20)
                Case cwUDTDEF.clsECADRevisions.eBuildStage.undo_Operation
                  feedbackfunc.Invoke(langStr(53, False), 0)
                  ' After an undo the revisions' stage is set back to noError, so the polling for
                  ' filled areas can carry on. A break returns at once.
                  objRevisions.BuildStage = cwUDTDEF.clsECADRevisions.eBuildStage.noError
                Case cwUDTDEF.clsECADRevisions.eBuildStage.break_Operation
                  feedbackfunc.Invoke(langStr(39, False), 0)
                  GoTo HandleError
              End Select
              If Not pBodyArr Is Nothing Then
                If Not asOneFeature Then
                  For Each padBody As SolidWorks.Interop.sldworks.Body2 In pBodyArr
                    Dim swFeature As SolidWorks.Interop.sldworks.Feature = pPartDoc.CreateFeatureFromBody3(padBody, True, 2)

                    swFeature.Name = "PADS" & nCount.ToString
                  Next
                End If

              End If


            End If
          End If

          If Not objFilledAreas Is Nothing Then
            If objTracesPadsBody Is Nothing Then

              objTracesPadsBody = CreateBase(objECAD.Boards(0), countL, prevThickConsumed, bSuccess, True, conductiveCoreHeight, swModeler, swMath, extrusionsPerLayer, Nothing, 0, 0)

              If Not objTracesPadsBody Is Nothing Then
                baseVol = objTracesPadsBody.GetMassProperties(0.001)(3) 'volume

                GetFaceZs(objTracesPadsBody, zmin, zmax, cwOPTDEF.clsOptions.Instance.Orientation)
              End If

              pBodyArr = {objTracesPadsBody}

              If Not bSuccess Then
                feedbackfunc.Invoke(langStr(1543), 0)
              End If

            End If

            s1 = 0 : s2 = 0
            s3 = objFilledAreas.Length
            feedbackfunc.Invoke(langStr(35, CStr(s3), False), 0)
            If asOneFeature Then
              ' Filled areas follow the same rules as pads: they share the body in one-feature
              ' mode and use a copy otherwise.
              objCopperAreas = objTracesPadsBody
            ElseIf Not objTracesPadsBody Is Nothing Then
              objCopperAreas = CType(objTracesPadsBody.Copy, SolidWorks.Interop.sldworks.Body2)
            End If

            If Not objCopperAreas Is Nothing Then
              For Each curFilledArea As cwUDTDEF.clsFilledArea In objFilledAreas
                If curFilledArea.IsFilteredOut Then
                  s1 += 1
                Else
                  buildStage = GetBuildStage(objRevisions)
                  If buildStage <> cwUDTDEF.clsECADRevisions.eBuildStage.noError Then
                    Exit For
                  End If
                  extrusionsPerLayer = GetExtrusionsByLayerNo(curFilledArea.Shape.Extrusions, pTargetPL, False, False)

                  ' Unlike pads, a filled area with no extrusion on this layer is not counted as a
                  ' success.
                  If Not extrusionsPerLayer Is Nothing Then
                    pBodyArr = AddExtrusionsToBody(objCopperAreas, extrusionsPerLayer, curFilledArea.Xpos, curFilledArea.Ypos, -prevThickConsumed, False, (pTargetPL <> 0), bSuccess, 0, 0, curTraceBody, baseBodyIsNull, swModeler, swMath)

                    If Not curTraceBody Is Nothing Then
                      CreateFeatureFromBody(pModelDoc, curTraceBody, objECAD.Layers(pTargetPL).name & "_" & curFilledArea.Name, matProps, propstatval, tv, baseBodyIsNull)
                    End If

                    If Not bSuccess Then
                      feedbackfunc.Invoke(langStr(1546, s1.ToString(), curFilledArea.Name), 0)
                    Else
                      s2 += 1
                    End If
                  End If
                  s1 += 1
                  progbarFunc.Invoke(s1, s3)
                End If
              Next
              If asOneFeature Then objTracesPadsBody = objCopperAreas

              Select Case buildStage
                Case cwUDTDEF.clsECADRevisions.eBuildStage.noError
                  feedbackfunc.Invoke(langStr(36, CStr(s2), False), 21)
                Case cwUDTDEF.clsECADRevisions.eBuildStage.undo_Operation
                  feedbackfunc.Invoke(langStr(38, False), 0)
                  objRevisions.BuildStage = cwUDTDEF.clsECADRevisions.eBuildStage.noError
                Case cwUDTDEF.clsECADRevisions.eBuildStage.break_Operation
                  feedbackfunc.Invoke(langStr(31, False), 0)
                  GoTo HandleError
              End Select
              If Not pBodyArr Is Nothing Then
                If Not asOneFeature Then
                  For Each copperBody As SolidWorks.Interop.sldworks.Body2 In pBodyArr
                    Dim swFeature As SolidWorks.Interop.sldworks.Feature = pPartDoc.CreateFeatureFromBody3(copperBody, True, 2)

                    swFeature.Name = "COPPERS" & nCount.ToString
                  Next
                End If

              End If

            End If
          End If

          pModelDoc.ClearSelection2(True)

          If asOneFeature = False Then
            pModelDoc.Extension.SelectByID2("TRACES" & nCount.ToString, "REFSURFACE", 0, 0, 0, False, 0, Nothing, 0)
            ' Gives each of the layer's named features the argument colour and transparency with
            ' the part's lighting values. The last two flags keep the features' own properties and
            ' leave them unsuppressed.
            pModelDoc.SelectedFeatureProperties(propstatval, matProps(3), matProps(4), matProps(5), matProps(6), tv, matProps(8), False, False, "TRACES" & nCount.ToString)
            pModelDoc.ClearSelection2(True)

            pModelDoc.Extension.SelectByID2("COPPERS" & nCount.ToString, "REFSURFACE", 0, 0, 0, False, 0, Nothing, 0)
            pModelDoc.SelectedFeatureProperties(propstatval, matProps(3), matProps(4), matProps(5), matProps(6), tv, matProps(8), False, False, "COPPERS" & nCount.ToString)
            pModelDoc.ClearSelection2(True)

            pModelDoc.Extension.SelectByID2("VIAS" & nCount.ToString, "REFSURFACE", 0, 0, 0, False, 0, Nothing, 0)
            pModelDoc.SelectedFeatureProperties(propstatval, matProps(3), matProps(4), matProps(5), matProps(6), tv, matProps(8), False, False, "VIAS" & nCount.ToString)
            pModelDoc.ClearSelection2(True)

            pModelDoc.Extension.SelectByID2("PADS" & nCount.ToString, "REFSURFACE", 0, 0, 0, False, 0, Nothing, 0)
            pModelDoc.SelectedFeatureProperties(propstatval, matProps(3), matProps(4), matProps(5), matProps(6), tv, matProps(8), False, False, "PADS" & nCount.ToString)
            pModelDoc.ClearSelection2(True)


          Else
            If Not objTracesPadsBody Is Nothing Then

              Try
                ' The layer's copper is intersected with a copy of the tall body. If that fails,
                ' the reverse order is tried. If both fail, the copper body is used unchanged and
                ' message 1543 is shown.
                pBodyArr = objVias.Copy.Operations2(swBodyOperationType_e.SWBODYINTERSECT, objTracesPadsBody, errorCode)

              Catch ex As Exception
                pBodyArr = Nothing
              End Try

              If pBodyArr Is Nothing Then
                Try
                  pBodyArr = objTracesPadsBody.Operations2(CType(swBodyOperationType_e.SWBODYINTERSECT, Integer), objVias, errorCode)
                Catch ex As Exception
                  pBodyArr = Nothing
                End Try

                If pBodyArr Is Nothing Then
                  ReDim pBodyArr(0)

                  pBodyArr(0) = objTracesPadsBody

                  feedbackfunc.Invoke(langStr(1543), 0)
                End If

              End If
            End If

            ' With no base there is no copper body to measure or to make a feature from.
            If Not pBodyArr Is Nothing AndAlso Not objTracesPadsBody Is Nothing Then
              For Each b2 As SolidWorks.Interop.sldworks.Body2 In pBodyArr

                Dim strLayerName As String = objECAD.Layers(pTargetPL).name

                Try
                  ' Coverage is measured over the slab between the stored zmin and zmax with the
                  ' vias' area passed in. Any exception leaves the previous percentage in place.
                  objRevisions.objECAD.Layers(pTargetPL).conductivePercentage = System.Math.Round(GetPercentageCoverageOfBody(b2, zmin, zmax - zmin, cwOPTDEF.clsOptions.Instance.Orientation, GetSurfaceAreaOfVias(objECAD, pTargetPL)), 2)

                Catch ex As Exception
                End Try


                ' Every resulting body becomes its own feature, each named after the target layer.
                CreateFeatureFromBody(pModelDoc, b2, strLayerName, matProps, propstatval, tv, baseBodyIsNull)


              Next
            End If
          End If

          ' Cleared so the next layer's pass starts without this layer's bodies.
          pBodyArr = Nothing

        End If
      End If
    Next


    Return buildStage

' Reached after a break or an error stage. It returns the stage that ended the build.
HandleError:
    Return buildStage
  End Function
#End Region

End Class
