' Walks the feature tree of one component, or of the open model when IsAssy is False, and turns
' each unsuppressed pattern, hole-wizard, sketch or extrusion-type feature whose name classifies
' to a component type into a clsBaseComponent. Each entry holds the feature's outline segments, Z
' range, ID, name and placement. One growing array is filled through cptIndex: an entry is created
' at cptIndex, kept by advancing the index, or dropped by leaving the index so the next feature
' overwrites that slot, and an unused final slot is trimmed before returning. Board-type features
' widen the class fields BoardZMin and BoardZMax, and a coordinate system named as in the options
' feeds the caller's offset parameters.
Option Strict Off
Option Explicit On

Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.VisualBasic.Strings
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.SWRoutingLib

Imports cwDPIHelper
Imports cwEDMDUDT
Imports cwLanguage
Imports cwOPTDEF
Imports cwUDTDEF
Imports cwUDTTreeCtl

Imports DevComponents
Imports DevComponents.DotNetBar
Imports swFileType = SolidWorks.Interop.swconst.swDocumentTypes_e
Imports swProcessFor = SolidWorks.Interop.swconst.swDimensionProcessFor_e
Imports cwPropertiesCtl
Imports System.IO

Partial Public Class clsSWFunc
	'Board's Z-Height variables

	'The main function for assemblies, simplifies assembly and calls parallel sub-function for parts.  If lightweight is true then it returns the same geometries with all cut/patterns/Etc and does not create a shape, just generates ID's.  If boardonly is true then only board geometry is returned.
	Private Function GetGeometryFromComponentsFeatures(ByRef objCurrentComponent As Component2, ByVal CptOrientation As Byte, ByVal IsAssy As Boolean, ByVal BoardOnly As Boolean, ByVal Lightweight As Boolean, ByRef UserDefinedOffset As Byte, ByRef xOffset As Double, ByRef yOffset As Double, ByRef zValue As Double, ByRef RotOffset As Double, ByRef UpsideDown As Boolean) As clsBaseComponent()
		'************************************************************
		'ENTER: Connection to SolidWorks Assembly Document (AsmDoc)
		'DO:
		'1> If the part has a outside shape cut extrusion feature
		'then set the other extrusions to inactive so they are not
		'read into the boardOutlineExtrusion() structure.
		'2> Go through each Component of the AsmDoc in a loop.
		'3> Determine if the Component is a assembly or part and
		'if it is a part then call the function ComponentFunction().
		'4> Get the filename and placement of each part.
		'5> Insert the data into CptList structure.
		'
		'EXIT: Returns CptList array structure with each component's
		'data in it.
		'************************************************************
		' Declare variables.
		Dim CptList() As clsBaseComponent = Nothing, cptIndex As Integer : cptIndex = 0
		Dim FeatureType As clsBaseComponent.ComponentType 'The feature expressed as PCB Feature.  Includes PCB specific information such as drill diameter
		Dim ComponentName As String 'Comp name including Configuration
		Dim objFeature As Feature 'SolidWorks Parent Feature Class
		Dim aComponentDef As WizardHoleFeatureData2 'SolidWorks Definition data of Wizard Holes
		Dim cLineSegment() As clsLineSegment = Nothing, cpValue As CoordinateSystemFeatureData
		Dim sKetch As Sketch, objParentFeat As Feature, objSketchblocks As Object, iSketchBlock As Long, iSketchBlockLineSegments() As clsLineSegment = Nothing
		Dim lArraySize As Integer, lMergedSize As Integer
		Dim dX As Double, dY As Double, dAngle As Double, DimPrecision As Integer = 6, DimLabel As New List(Of String), CptLineSegment() As clsLineSegment = Nothing, SliceLineSegment() As clsLineSegment = Nothing
		Dim BoardZMax As Double, BoardZMin As Double 'Z-range of the current feature
		Dim CutExtruded As Boolean = False

		' Any exception ends the feature walk silently; the entries built up to that point are
		' still trimmed below and returned.
		Try
			' Stays 0 when no matching coordinate system is found; the CoordSys case sets 1 when
			' ProcessUserDefinedCoordSys succeeds and 2 when it fails.
			UserDefinedOffset = 0

			'Loop through each feature in an assembly
			If IsAssy = True Then
				' With IsAssy False the walk runs over the open model's features instead of the
				' component's, and the name comes from the model title.
				objFeature = objCurrentComponent.FirstFeature
				ComponentName = StripSuffix(objCurrentComponent.Name, "-", "")
			Else
				objFeature = objSWModel.FirstFeature
				ComponentName = objSWModel.GetTitle
			End If

			If ComponentName.Contains("/") Then ComponentName = StripSuffix(ComponentName, "/")

			' Board-only extraction skips the feature walk, and its Z range replaces the
			' class-wide BoardZMin and BoardZMax outright, whereas the walk below only widens
			' them. With BoardOnly and Lightweight both set, the walk runs but adds nothing, since
			' every geometry case requires BoardOnly to be False and the CoordSys case requires
			' Lightweight to be False.
			If BoardOnly = True And Lightweight = False Then
				SetBoardExtrusionToSingle(objCurrentComponent, objFeature, IsAssy)
				CptList = GetGeometriesForBoardEntities(objCurrentComponent, objFeature, IsAssy, Lightweight, BoardZMin, BoardZMax, UserDefinedOffset)
				Me.BoardZMax = BoardZMax
				Me.BoardZMin = BoardZMin
				Return CptList
			End If

			While Not objFeature Is Nothing
				' No feature takes its origin from the one before it: only a keep hole sketch sets one below.
				dX = 0 : dY = 0
				objFeature.GetTypeName()

				' Suppressed features are passed over; GetNextFeature at the bottom still advances
				' the walk.
				If objFeature.IsSuppressed = False Then
					Select Case objFeature.GetTypeName
						Case "LPattern", "CirPattern", "SketchPattern", "CurvePattern", "TablePattern", "MirrorPattern"
							' FeatureTypeFromName maps the feature's name to a component type; 0
							' means the feature is not read at all.
							If FeatureTypeFromName(objFeature.Name) <> 0 And BoardOnly = False Then
								FeatureType = FeatureTypeFromName(objFeature.Name)
								' Reset for each feature so no earlier feature's value reaches
								' AddAndSortLineSegments.
								CutExtruded = False
								' The slot at cptIndex is filled now but only kept once cptIndex
								' is advanced; if the pattern yields no segments, the next kept
								' feature reuses the slot or the final trim removes it.
								ReDim Preserve CptList(cptIndex)
								CptList(cptIndex) = New clsBaseComponent
								CptList(cptIndex).Type = FeatureType
								CptList(cptIndex).Shape.Source = 1
								GetZRange(objCurrentComponent, objFeature, FeatureType, IsAssy, BoardZMax, BoardZMin, 0, 0)
								cLineSegment = GetLineSegmentsFromPattens(CptList, objFeature, objCurrentComponent, IsAssy, CutExtruded)
								If Not cLineSegment Is Nothing Then
									If FeatureType = clsBaseComponent.ComponentType.KeepinHole Or FeatureType = clsBaseComponent.ComponentType.KeepoutHole Then
										For iSketchBlockLineSegmentsindex = 0 To UBound(cLineSegment)
											With cLineSegment(iSketchBlockLineSegmentsindex)
												.x1 = .x1 - dX
												.x2 = .x2 - dX
												.y1 = .y1 - dY
												.y2 = .y2 - dY
											End With
										Next
									End If

									CptList(cptIndex).Shape.AddAndSortLineSegments(cLineSegment, CutExtruded, False)

									CptList(cptIndex).Shape.AddZHeightData(ComponentName, BoardZMin, BoardZMax)

									' The ID is the component path for sub-components and the
									' model title at top level; the name ends up as the feature
									' name, replacing the component name set just above.
									dAngle = ModeltoAssyRotation2(objCurrentComponent)
									If objCurrentComponent Is Nothing Then		'Top level component(s) might create IDs that are different between resources and the layout
										CptList(cptIndex).ID = objSWModel.GetTitle
									Else		'Sub-level component(s) will have same ID every time
										CptList(cptIndex).ID = objCurrentComponent.GetPathName
									End If
									CptList(cptIndex).Name = ComponentName
									CptList(cptIndex).Shape.Xpos = Math.Round(dX, DimPrecision)
									CptList(cptIndex).Shape.Ypos = Math.Round(dY, DimPrecision)
									CptList(cptIndex).Shape.Rotation = Math.Round(dAngle, DimPrecision)
									CptList(cptIndex).Name = objFeature.Name

									cptIndex = cptIndex + 1
								End If
							End If
						Case "HoleWzd"
							If FeatureTypeFromName(objFeature.Name) <> 0 And BoardOnly = False Then
								CutExtruded = False
								FeatureType = FeatureTypeFromName(objFeature.Name)
								ReDim Preserve CptList(cptIndex)
								CptList(cptIndex) = New clsBaseComponent
								CptList(cptIndex).Type = FeatureType
								CptList(cptIndex).Shape.Source = 1
								GetZRange(objCurrentComponent, objFeature, FeatureType, IsAssy, BoardZMax, BoardZMin, 0, 0)
								aComponentDef = objFeature.GetDefinition
								cLineSegment = GetLineSegmentsFromHoleWizard(objFeature, objCurrentComponent, IsAssy, CutExtruded)
								If Not cLineSegment Is Nothing Then

									If FeatureType = clsBaseComponent.ComponentType.KeepinHole Or FeatureType = clsBaseComponent.ComponentType.KeepoutHole Then
										For iSketchBlockLineSegmentsindex = 0 To UBound(cLineSegment)
											With cLineSegment(iSketchBlockLineSegmentsindex)
												.x1 = .x1 - dX
												.x2 = .x2 - dX
												.y1 = .y1 - dY
												.y2 = .y2 - dY
											End With
										Next
									End If
									CptList(cptIndex).Shape.AddAndSortLineSegments(cLineSegment, CutExtruded, False)
									CptList(cptIndex).Shape.AddZHeightData(ComponentName, BoardZMin, BoardZMax)
									dAngle = ModeltoAssyRotation2(objCurrentComponent)
									If objCurrentComponent Is Nothing Then		'Top level component(s) might create IDs that are different between resources and the layout
										CptList(cptIndex).ID = objSWModel.GetTitle
									Else		'Sub-level component(s) will have same ID every time
										CptList(cptIndex).ID = objCurrentComponent.GetPathName
									End If
									CptList(cptIndex).Name = ComponentName
									CptList(cptIndex).Shape.Xpos = Math.Round(dX, DimPrecision)
									CptList(cptIndex).Shape.Ypos = Math.Round(dY, DimPrecision)
									CptList(cptIndex).Shape.Rotation = Math.Round(dAngle, DimPrecision)
									CptList(cptIndex).Name = objFeature.Name

									cptIndex = cptIndex + 1
								End If
							End If
						' ProfileFeature and SMBaseFlange take their sketch from the feature
						' itself; extrusions, cuts, bosses and sketch holes take it from their
						' first parent.
						Case "ProfileFeature", "Extrusion", "Cut", "Boss", "SMBaseFlange", "SketchHole"
							If FeatureTypeFromName(objFeature.Name) <> 0 And BoardOnly = False Then
								FeatureType = FeatureTypeFromName(objFeature.Name)
								' Each feature starts its own outline.
								cLineSegment = Nothing : lArraySize = 0
								If objFeature.GetTypeName = "Extrusion" Or objFeature.GetTypeName = "Cut" Or objFeature.GetTypeName = "SketchHole" Or objFeature.GetTypeName = "Boss" Then
									objParentFeat = objFeature.GetParents(0)
									sKetch = objParentFeat.GetSpecificFeature2
									' If the parent's own name already classifies to the same
									' type, the parent can be read as an entry of its own. This
									' feature is then skipped with a warning before any slot is
									' created.
									If FeatureTypeFromName(objParentFeat.Name) = FeatureType Then
										RaiseEvent SendFeedback(clsLanguage.langStr(1417, objFeature.Name, objParentFeat.Name), swSaveEventType_e.Warning)
										Exit Select
									End If
								Else
									sKetch = objFeature.GetSpecificFeature2
								End If

								ReDim Preserve CptList(cptIndex)
								CptList(cptIndex) = New clsBaseComponent
								CptList(cptIndex).Type = FeatureType
								CptList(cptIndex).Shape.Source = 1
								' Keep holes get their Z range without the component orientation;
								' every other type passes CptOrientation.
								If FeatureType = clsBaseComponent.ComponentType.KeepinHole Or FeatureType = clsBaseComponent.ComponentType.KeepoutHole Then
									GetZRange(objCurrentComponent, objFeature, FeatureType, IsAssy, BoardZMax, BoardZMin, 0, 0)
								Else
									GetZRange(objCurrentComponent, objFeature, FeatureType, IsAssy, BoardZMax, BoardZMin, CptOrientation, 0)
								End If

								' Segments from the sketch's block instances go in first, and the
								' sketch's own segments are appended after them below.
								objSketchblocks = sKetch.GetSketchBlockInstances

								'create array of Linesegments to be inserted into CptList

								If Not IsNothing(objSketchblocks) Then
									With objSketchblocks
										For iSketchBlock = 0 To UBound(objSketchblocks)

											Dim objSketchBlock As SketchBlockInstance = Nothing
											objSketchBlock = objSketchblocks(iSketchBlock)
											iSketchBlockLineSegments = GetLineSegmentsfromSketchBlocks(objSketchBlock, objCurrentComponent, IsAssy)

											' lArraySize is the running total, so each block is
											' copied in after the previous ones. Blocks of 4 and
											' then 3 segments give a 7-slot array, with the second
											' block starting at index 4.
											lArraySize = lArraySize + iSketchBlockLineSegments.Length
											Dim arrayStartIndex As Integer = 0
											If Not IsNothing(cLineSegment) Then
												arrayStartIndex = lArraySize - iSketchBlockLineSegments.Length
											End If

											ReDim Preserve cLineSegment(lArraySize - 1)
											iSketchBlockLineSegments.CopyTo(cLineSegment, arrayStartIndex)

										Next
									End With
								End If
								' In lightweight mode a keep hole gets an empty extrusion carrying
								' only its Z range; its sketch segments are not read and no origin
								' shift is applied.
								If Lightweight = True And (FeatureType = clsBaseComponent.ComponentType.KeepinHole Or FeatureType = clsBaseComponent.ComponentType.KeepoutHole) Then
									CptList(cptIndex).Shape.AddExtrusion()
									Dim extIndex As Integer = CptList(cptIndex).Shape.Extrusions.Count
									CptList(cptIndex).Shape.Extrusions(extIndex - 1).zMax = BoardZMax
									CptList(cptIndex).Shape.Extrusions(extIndex - 1).zMin = BoardZMin
								Else
									' Features named NPTH or PTH drop their block segments, so
									' only their sketch segments are used.
									If objFeature.Name = "NPTH" Or objFeature.Name = "PTH" Then
										cLineSegment = Nothing
									End If

									' A Cut that has block segments also gets its sketch segments
									' appended after them. Otherwise the sketch segments are
									' appended to the block segments, if any.
									If Not cLineSegment Is Nothing And objFeature.GetTypeName = "Cut" Then
										SliceLineSegment = GetLineSegmentsFromSketch(sKetch, objCurrentComponent, IsAssy)
										If Not SliceLineSegment Is Nothing Then
											Dim CptArraySize As Integer = 0
											CptArraySize = cLineSegment.Length
											lMergedSize = CptArraySize + SliceLineSegment.Length
											ReDim Preserve cLineSegment(lMergedSize - 1)
											SliceLineSegment.CopyTo(cLineSegment, CptArraySize)
										End If
									Else
										CptLineSegment = GetLineSegmentsFromSketch(sKetch, objCurrentComponent, IsAssy)
										If Not CptLineSegment Is Nothing Then
											Dim CptArraySize As Integer = 0
											If Not cLineSegment Is Nothing Then CptArraySize = cLineSegment.Length
											lMergedSize = CptArraySize + CptLineSegment.Length
											ReDim Preserve cLineSegment(lMergedSize - 1)
											CptLineSegment.CopyTo(cLineSegment, CptArraySize)
										End If
									End If

									If FeatureType = clsBaseComponent.ComponentType.KeepinHole Or FeatureType = clsBaseComponent.ComponentType.KeepoutHole Then
										' Keep holes are stored relative to their sketch origin,
										' which SketchtoGlobalCoords is used to fill into dX and
										' dY; these become OriginX and OriginY and, unless set
										' otherwise, Xpos and Ypos. A segment end at (12, 7) with
										' origin (10, 5) is stored as (2, 2).
										Call SketchtoGlobalCoords(IsAssy, objCurrentComponent, sKetch, dX, dY, 0)
										CptList(cptIndex).OriginX = dX
										CptList(cptIndex).OriginY = dY

										' The If gives an upper bound of -1 when there are no
										' segments, so the loop body never touches Nothing.
										For iSketchBlockLineSegmentsindex = 0 To If(cLineSegment Is Nothing, -1, UBound(cLineSegment))
											With cLineSegment(iSketchBlockLineSegmentsindex)
												.x1 = .x1 - dX
												.x2 = .x2 - dX
												.y1 = .y1 - dY
												.y2 = .y2 - dY
											End With
										Next

									End If

								End If
								' With no segments the entry is abandoned: cptIndex is not
								' advanced, so the next kept feature overwrites this slot or the
								' end-of-walk trim removes it.
								If cLineSegment Is Nothing Then
									Exit Select
								Else
									If objFeature.GetTypeName = "Cut" Or objFeature.GetTypeName = "SketchHole" Then
										CptList(cptIndex).Shape.AddAndSortLineSegments(cLineSegment, False, False)
										' Under the newer IDX3 option, an outline that mixes
										' single-segment extrusions (treated here as text
										' graphics) with four-segment ones is split. Every
										' extrusion without exactly one segment moves into an
										' entry of its own, and each multi-segment extrusion is
										' then centred and turned to its own axes.
										If cwOPTDEF.clsOptions.Instance.UseNewIDX3Project = True Then
											Dim singleGraphicExists As Boolean = False
											Dim multipleGraphicExists As Boolean = False
											For Each ext In CptList(cptIndex).Shape.Extrusions
												If ext.nLineSegments = 1 Then
													singleGraphicExists = True
												ElseIf ext.nLineSegments = 4 Then
													multipleGraphicExists = True
												End If
											Next
											Dim SingleGraphicContainerNumber As Integer = 0
											If singleGraphicExists = True And multipleGraphicExists = True Then
												Dim objCpt As Integer = cptIndex
												' The For limit is evaluated once, so removing an
												' extrusion does not shorten the loop; objExtruded
												' tracks the shrinking count and the check below
												' stops the loop when the index reaches it. With
												' [text, rect, rect], index 1 moves the first rect
												' and steps back, index 1 moves the second, then
												' index 1 equals the new count 1 and the loop exits.
												Dim objExtruded As Integer = CptList(objCpt).Shape.nExtrusions

												For iExtrusion = 0 To objExtruded - 1
													If iExtrusion = objExtruded Then Exit For 'this breaks loop if it goes too far from iExtrusions - 1

													Dim singleGraphicExtText As clsExtrusion = CptList(objCpt).Shape.Extrusions(iExtrusion)
													If singleGraphicExtText.nLineSegments <> 1 Then 'Only a text graphic should have a linesegment count of 1
														SingleGraphicContainerNumber = SingleGraphicContainerNumber + 1
														' Each moved extrusion is copied into a new entry of
														' the same type, and SingleGraphicContainerNumber
														' counts these so the pass below can walk back over
														' them.
														cptIndex = cptIndex + 1
														ReDim Preserve CptList(cptIndex)
														CptList(cptIndex) = New clsBaseComponent
														CptList(cptIndex).Type = FeatureType
														CptList(cptIndex).Shape.Source = 1
														CptList(cptIndex).Shape.AddExtrusion()
														CptList(cptIndex).Shape.Extrusions(0) = singleGraphicExtText.Copy()

														Dim listExtrusions As List(Of cwUDTDEF.clsExtrusion) = CptList(objCpt).Shape.Extrusions.ToList
														listExtrusions.RemoveAt(iExtrusion)
														objExtruded = objExtruded - 1
														' Stepping the index back makes the loop re-examine
														' this position, which now holds the extrusion that
														' followed the removed one.
														iExtrusion = iExtrusion - 1

														CptList(objCpt).Shape.Extrusions = listExtrusions.ToArray
														CptList(objCpt).Shape.nExtrusions = listExtrusions.Count

													End If
												Next
											End If

											' Visits the entry at cptIndex and the
											' SingleGraphicContainerNumber entries before it,
											' which are the split-off entries and the original
											' one; without a split only the current entry is
											' visited.
											For i = 0 To SingleGraphicContainerNumber
												Dim componentBase As clsBaseComponent = CptList(cptIndex - i)
												componentBase.Name = objFeature.Name
												For Each extr In componentBase.Shape.Extrusions
													If extr.nLineSegments > 1 Then
														If extr.nLineSegments > 1 Then
															Dim LSegMinX As Double = Nothing
															Dim LSegMinY As Double = Nothing
															Dim LSegMaxX As Double = Nothing
															Dim LSegMaxY As Double = Nothing

															' The centre is the middle of the bounding box of
															' all segment endpoints: a rectangle from (0, 0) to
															' (4, 2) gives (2, 1).
															LSegMinX = extr.LineSegments(0).x1
															LSegMaxX = extr.LineSegments(0).x1
															LSegMinY = extr.LineSegments(0).y1
															LSegMaxY = extr.LineSegments(0).y1

															For iSegment = 0 To extr.nLineSegments - 1
																If extr.LineSegments(iSegment).x1 < LSegMinX Then LSegMinX = extr.LineSegments(iSegment).x1
																If extr.LineSegments(iSegment).x2 < LSegMinX Then LSegMinX = extr.LineSegments(iSegment).x2
																If extr.LineSegments(iSegment).x1 > LSegMaxX Then LSegMaxX = extr.LineSegments(iSegment).x1
																If extr.LineSegments(iSegment).x2 > LSegMaxX Then LSegMaxX = extr.LineSegments(iSegment).x2
																If extr.LineSegments(iSegment).y1 < LSegMinY Then LSegMinY = extr.LineSegments(iSegment).y1
																If extr.LineSegments(iSegment).y2 < LSegMinY Then LSegMinY = extr.LineSegments(iSegment).y2
																If extr.LineSegments(iSegment).y1 > LSegMaxY Then LSegMaxY = extr.LineSegments(iSegment).y1
																If extr.LineSegments(iSegment).y2 > LSegMaxY Then LSegMaxY = extr.LineSegments(iSegment).y2
															Next

															Dim xCentroid As Double = Nothing
															Dim yCentroid As Double = Nothing

															yCentroid = LSegMinY + (LSegMaxY - LSegMinY) / 2
															xCentroid = LSegMinX + (LSegMaxX - LSegMinX) / 2
															' The rotation follows the longer of the first two
															' segments, so a 4 by 2 rectangle takes the angle of
															' its long side.
															If extr.LineSegments(0).Length() > extr.LineSegments(1).Length() Then
																componentBase.Shape.Rotation = extr.LineSegments(0).AbsAngle()
															Else
																componentBase.Shape.Rotation = extr.LineSegments(1).AbsAngle()
															End If

															' When one entry holds several multi-segment
															' extrusions, its Xpos, Ypos and Rotation end up
															' from the last of them, while each extrusion keeps
															' its own values in its slot fields.
															componentBase.Shape.Xpos = xCentroid
															componentBase.Shape.Ypos = yCentroid
															extr.slotX = xCentroid
															extr.slotY = yCentroid
															' AbsAngle is mirrored about 180, so this gives the
															' edge's own angle: a 30 degree edge gives 30.
															componentBase.Shape.Rotation = 180 - componentBase.Shape.Rotation
															extr.slotRotation = componentBase.Shape.Rotation

															'convert linesegments to local coordinates!
															For iSegment = 0 To UBound(extr.LineSegments)
																extr.LineSegments(iSegment).x1 = extr.LineSegments(iSegment).x1 - xCentroid
																extr.LineSegments(iSegment).x2 = extr.LineSegments(iSegment).x2 - xCentroid
																extr.LineSegments(iSegment).y1 = extr.LineSegments(iSegment).y1 - yCentroid
																extr.LineSegments(iSegment).y2 = extr.LineSegments(iSegment).y2 - yCentroid
															Next

														End If
														extr.Rotate(-componentBase.Shape.Rotation)
													End If
												Next
											Next
										End If
									Else
										CptList(cptIndex).Shape.AddAndSortLineSegments(cLineSegment, False, True)
									End If
								End If

								CptList(cptIndex).Shape.AddZHeightData(ComponentName, BoardZMin, BoardZMax)
								' ModeltoAssyRotation2 is called only with a component here; at
								' top level the angle is 0.
								If IsNothing(objCurrentComponent) = False Then
									dAngle = ModeltoAssyRotation2(objCurrentComponent)
								Else
									dAngle = 0
								End If

								If objCurrentComponent Is Nothing Then		'Top level component(s) might create IDs that are different between resources and the layout
									CptList(cptIndex).ID = objSWModel.GetTitle
								Else		'Sub-level component(s) will have same ID every time
									CptList(cptIndex).ID = objCurrentComponent.GetPathName
								End If

								' Under the newer IDX3 option, name and placement come from the
								' sketch origin and the component angle only if the centring step
								' left Xpos, Ypos and Rotation all at zero; otherwise the centroid
								' placement is kept.
								If cwOPTDEF.clsOptions.Instance.UseNewIDX3Project = True Then
									If CptList(cptIndex).Shape.Xpos = 0 And CptList(cptIndex).Shape.Ypos = 0 And CptList(cptIndex).Shape.Rotation = 0 Then
										CptList(cptIndex).Name = ComponentName
										CptList(cptIndex).Shape.Xpos = Math.Round(dX, DimPrecision)
										CptList(cptIndex).Shape.Ypos = Math.Round(dY, DimPrecision)
										CptList(cptIndex).Shape.Rotation = Math.Round(dAngle, DimPrecision)
									End If
								Else
									CptList(cptIndex).Name = ComponentName
									CptList(cptIndex).Shape.Xpos = Math.Round(dX, DimPrecision)
									CptList(cptIndex).Shape.Ypos = Math.Round(dY, DimPrecision)
									CptList(cptIndex).Shape.Rotation = Math.Round(dAngle, DimPrecision)
								End If

								' Keep holes are the only types not renamed here, so they keep the
								' component name; board-type and other features end up named after
								' the feature.
								Select Case FeatureType
									Case clsBaseComponent.ComponentType.Board, clsBaseComponent.ComponentType.KeepinBoard, clsBaseComponent.ComponentType.KeepoutBoard
										' This feature's range widens the class-wide Z range, so
										' those fields end with the extremes over all board-type
										' features read.
										If BoardZMin < Me.BoardZMin Then Me.BoardZMin = BoardZMin
										If BoardZMax > Me.BoardZMax Then Me.BoardZMax = BoardZMax
										CptList(cptIndex).Name = objFeature.Name
									Case clsBaseComponent.ComponentType.KeepinHole, clsBaseComponent.ComponentType.KeepoutHole
										' Keep hole outlines are turned back by dAngle, the same
										' angle Shape.Rotation receives when it is filled from
										' dAngle above.
										CptList(cptIndex).Shape.RotateExtrusions(-dAngle)

									Case Else
										CptList(cptIndex).Name = objFeature.Name
								End Select
								' An entry that ended with no extrusions is not kept: the ReDim
								' leaves the array as it is and cptIndex stays, so the next kept
								' feature overwrites the slot.
								If CptList(cptIndex).Shape.nExtrusions = 0 Then
									ReDim Preserve CptList(cptIndex)
								Else
									cptIndex = cptIndex + 1
								End If
							End If
						Case "CoordSys"
							' Only the coordinate system whose upper-cased name equals the UCSName
							' option is read, and not in lightweight mode. The caller's xOffset,
							' yOffset, zValue, RotOffset and UpsideDown are handed on to
							' ProcessUserDefinedCoordSys.
							If objFeature.Name.ToUpper = cwOPTDEF.clsOptions.Instance.UCSName And Lightweight = False Then
								cpValue = objFeature.GetDefinition
								If ProcessUserDefinedCoordSys(objCurrentComponent, cpValue, CptOrientation, xOffset, yOffset, zValue, RotOffset, UpsideDown) = True Then
									UserDefinedOffset = 1
								Else
									UserDefinedOffset = 2
									RaiseEvent SendFeedback(clsLanguage.langStr(1209, ComponentName), swSaveEventType_e.Warning)
								End If
							End If
					End Select
				End If
				' GetNextFeature returns Nothing after the last feature, which ends the walk.
				objFeature = objFeature.GetNextFeature
			End While
		Catch ex As Exception
		End Try

		' The array is longer than cptIndex when the last created entry was dropped; that slot is
		' trimmed, and an empty result becomes Nothing. For example, cptIndex 3 with 4 slots
		' returns 3 entries.
		If Not CptList Is Nothing AndAlso CptList.Length > cptIndex Then
			If cptIndex = 0 Then
				CptList = Nothing
			Else
				ReDim Preserve CptList(cptIndex - 1)
			End If
		End If
		GetGeometryFromComponentsFeatures = CptList

	End Function

End Class
