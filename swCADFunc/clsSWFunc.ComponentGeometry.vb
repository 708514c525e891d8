' Converts the geometry of a SolidWorks part, or of one assembly component, into entries on an
' objECAD data object. The main function resolves the component and gets its feature geometries
' and offsets. When no usable geometry or board feature comes back, it may trace a silhouette
' instead. It then names the hole outlines and sends each geometry, by type, to the board,
' component, hole, layer or outline adder. A separate routine walks the feature tree looking for a
' chamfer or fillet that depends on more than one board extrusion, and records this in the shared
' CombinedBoardExtrusionsToSingle flag.
Imports cwDPIHelper
Imports cwLanguage
Imports cwLanguage.clsLanguage
Imports cwOPTDEF
Imports cwUDTDEF
Imports Microsoft.VisualBasic.Logging
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports System.IO
Imports cwUDTTreeCtl.clsTreeOperations


Partial Public Class clsSWFunc
#Region "Geometry Exchange for other Programs"

    ''' <summary>
    ''' Returns True only if the last result assignment in the dispatch loop was True. It returns
    ''' False on an unhandled suppression state, on a geometry error, when nothing is added, or on
    ''' any exception. BoardOnly splits the work: board and layer geometry are handled only when it
    ''' is True, and every other type only when it is False.
    ''' </summary>
    Private Function AddComponentsGeometryToObjECAD(ByRef objECAD As clsUDTDEF, ByRef objCurrentComponent As Component2, ByVal BoardOnly As Boolean, ByVal Lightweight As Boolean, ByVal SilhouetteEdges As Byte) As Boolean
        Dim objGeometries() As clsBaseComponent
        Dim objUDFText As String = ""
        Dim ComponentOrientation As Byte
        Dim nCount As Byte
        Dim IsAssembly As Boolean
        Dim BoardFeat As Boolean = False

        Try
            ' Assemblies work on the given component and its suppression state. A part document
            ' uses its own title and the current assembly alignment instead.
            If objSWModel.GetType = swDocumentTypes_e.swDocASSEMBLY Then
                objUDFText = StripSuffix(objCurrentComponent.Name2, "-")
                IsAssembly = True
                Select Case objCurrentComponent.GetSuppression
                    Case swComponentSuppressionState_e.swComponentLightweight
                        RaiseEvent SendFeedback(langStr(607), MessageType.INFO) 'resolve all light weight components
                        ' Resolves every lightweight component in the whole model, not just this
                        ' one, so its features can be read before geometry is gathered.
                        CObj(objSWModel).ResolveAllLightWeightComponents(False)
                        If Not BoardOnly Then _
                        RaiseEvent SendFeedback(langStr(1202, objUDFText), MessageType.DEBG) 'Processing

                    Case swComponentSuppressionState_e.swComponentFullyResolved
                        If Not BoardOnly Then _
                        RaiseEvent SendFeedback(langStr(1202, objUDFText), MessageType.DEBG) 'Processing
                    Case Else
                        If Not BoardOnly Then _
                        RaiseEvent SendFeedback(langStr(608, objUDFText), MessageType.WARN) 'Do nothing for this type
                        ' The result has not been assigned yet, so leaving here returns False.
                        Exit Function
                End Select

                ComponentOrientation = GetComponentOrientation(objCurrentComponent, True)

            Else
                ' The part name is the document title with the ".sldprt" suffix stripped.
                objUDFText = StripSuffix(objSWModel.GetTitle, ".sldprt")
                ComponentOrientation = GetCurrentAssyAlignment()
                IsAssembly = False
            End If

            'grab geometries
            Dim xOffset As Double
            Dim yOffset As Double
            Dim UserDefinedOffsetZ As Double
            Dim dblCutOutOffsetWidth As Double
            Dim BoardThickness As Boolean
            Dim OffsetApplied As Boolean
            ' nCount, the offsets, the cut-out width and BoardThickness are read after this call,
            ' so the call has to set them.
            objGeometries = GetGeometryFromComponentsFeatures(objCurrentComponent, ComponentOrientation, IsAssembly, BoardOnly, Lightweight, nCount, xOffset, yOffset, UserDefinedOffsetZ, dblCutOutOffsetWidth, BoardThickness)

            ' A value of 2 in nCount signals an error. A value of 1 enables the Z offset step
            ' further down.
            If nCount = 2 Then 'there were some errors
                Return False
            End If

            If IsBoardComponent(objCurrentComponent) Then
                If BoardOnly Then
                    objBoardComponent = objCurrentComponent
                End If

                BoardFeat = True
            End If

            ' And binds tighter than Or, so tracing runs when there is no geometry at all, or when
            ' a board component returned no ctBoard entry. Or does not short-circuit, so
            ' ContainsBoardFeature also runs on Nothing, which it handles by returning False.
            If objGeometries Is Nothing Or BoardFeat = True And Not ContainsBoardFeature(objGeometries) Then 'This component may be suppressed, but is it part of a reconstructed silhouette? Show anyway?

                'just trace silhouette for all features

                Select Case SilhouetteEdges
                    ' Modes 0 and 1 both trace. Mode 0 always reports it, while mode 1 stays quiet
                    ' in board-only runs.
                    Case 0 'Ask always
                        RaiseEvent SendFeedback(langStr(1205, objUDFText), MessageType.INFO) 'Tracing Silhouette
                        GetGeometryFromComponentsSilhouette(objGeometries, objCurrentComponent, ComponentOrientation, IsAssembly, BoardFeat, Lightweight)
                    Case 1 'Yes, do this

                        If Not BoardOnly Then _
                        RaiseEvent SendFeedback(langStr(1205, objUDFText), MessageType.INFO) 'Tracing Silhouette
                        GetGeometryFromComponentsSilhouette(objGeometries, objCurrentComponent, ComponentOrientation, IsAssembly, BoardFeat, Lightweight)
                    Case Else ' 2 no - do nothing
                        RaiseEvent SendFeedback(langStr(609, objUDFText), MessageType.INFO) 'Do nothing for this component
                End Select
            End If

            ' Tracing can still leave the array empty, so it is checked again before naming and
            ' dispatch.
            If objGeometries IsNot Nothing Then
                AssignNamesTolineSegments(objGeometries)

                For Each objComponent In objGeometries


                    Select Case objComponent.Type

                        Case clsBaseComponent.ComponentType.ctBoard
                            'only import board for single component exports
                            If BoardOnly Then
                                objBoardComponent = objCurrentComponent
                                AddBoardtoObjECAD(objECAD, objComponent)
                                AddComponentsGeometryToObjECAD = True
                            End If

                        Case clsBaseComponent.ComponentType.ctPart, clsBaseComponent.ComponentType.ctAssembly, clsBaseComponent.ComponentType.Component
                            If Not BoardOnly Then
                                ' The Z offset applies only when the feature pass set nCount to 1
                                ' and the run is not lightweight. In every other case
                                ' OffsetApplied stays False and is passed on that way.
                                If nCount = 1 And Not Lightweight Then
                                    RaiseEvent SendFeedback(langStr(1207, objUDFText), MessageType.INFO) 'offsetting
                                    OffsetApplied = ApplyUserDefinedOffsetZ(objComponent, UserDefinedOffsetZ, BoardThickness)
                                    If OffsetApplied = False Then
                                        RaiseEvent SendFeedback(langStr(1208, objUDFText), MessageType.ERRR) 'skipping
                                        ' This geometry is skipped and the result is set to False.
                                        ' A later geometry that is added sets the result back to
                                        ' True.
                                        AddComponentsGeometryToObjECAD = False
                                        Continue For
                                    End If
                                End If
                                ' Every component-type geometry carries the orientation worked out
                                ' above for the whole component.
                                objComponent.Orientation = ComponentOrientation
                                AddComponenttoObjECAD(objECAD, objCurrentComponent, objComponent, IsAssembly, OffsetApplied, xOffset, yOffset, dblCutOutOffsetWidth, BoardThickness)
                                AddComponentsGeometryToObjECAD = True
                            End If

                        Case clsBaseComponent.ComponentType.ctHole_NPTH
                            If Not BoardOnly Then
                                ' Non-plated holes go into the non-plated list with the plated
                                ' flag False. Plated holes below use the plated list with True.
                                AddHolestoObjECAD(objECAD, objComponent, objModifiedHolesList.listNonPlatedHoles, False)
                                AddComponentsGeometryToObjECAD = True
                            End If

                        Case clsBaseComponent.ComponentType.ctHole_PTH
                            If Not BoardOnly Then
                                AddHolestoObjECAD(objECAD, objComponent, objModifiedHolesList.listPlatedHoles, True)
                                AddComponentsGeometryToObjECAD = True
                            End If

                        ' Layer geometry is exported only in board-only runs.
                        Case clsBaseComponent.ComponentType.ctMiscLayer, clsBaseComponent.ComponentType.ctOutlineLayer ' <- on IDF version 3 - Cannot be added to an IDF Version 2 file, diplay an alert with Geometry Type + file name.
                            If BoardOnly Then
                                AddLayertoObjECAD(objECAD, objComponent)
                                AddComponentsGeometryToObjECAD = True
                            End If

                        ' Any type not matched above is added as a named outline, in normal runs
                        ' only.
                        Case Else
                            If Not BoardOnly Then
                                AddOutlinetoObjECAD(objECAD, objComponent, objComponent.Name)
                                AddComponentsGeometryToObjECAD = True
                            End If

                    End Select

                Next
            End If

            Return AddComponentsGeometryToObjECAD


        Catch ex As Exception
            RaiseEvent SendFeedback(langStr(610, objUDFText), MessageType.INFO) ' failed
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Plated and non-plated holes are numbered by two separate counters. Each counter starts at 1
    ''' and runs across all geometries in the array. An extrusion with 1 segment gets the text of
    ''' language string 1571 plus its number. An extrusion with 4 segments gives all four segments
    ''' the same language string 1572 name. Any other segment count is left unnamed and does not use
    ''' up a number.
    ''' </summary>
    Private Sub AssignNamesTolineSegments(ByRef objGeometries() As clsBaseComponent)

        Dim nCount As Integer = 1
        Dim nCount1 As Integer = 1

        If objGeometries IsNot Nothing Then

            For Each objGeometry In objGeometries
                If objGeometry.Type = clsBaseComponent.ComponentType.ctHole_NPTH Then
                    For j As Integer = 0 To objGeometry.Shape.nExtrusions - 1
                        Dim nLSegments As Integer = 0
                        nLSegments = objGeometry.Shape.Extrusions(j).nLineSegments
                        Dim lSegments() As clsLineSegment = objGeometry.Shape.Extrusions(j).LineSegments

                        ' For example, non-plated extrusions with 1, 4 and 1 segments are numbered
                        ' 1, 2 (on all four segments) and 3.
                        If nLSegments = 1 Then
                            objGeometry.Shape.Extrusions(j).LineSegments(0).exportedName = langStr(1571) & " " & nCount

                            nCount += 1

                        ElseIf nLSegments = 4 Then

                            objGeometry.Shape.Extrusions(j).LineSegments(0).exportedName = langStr(1572) & " " & nCount
                            objGeometry.Shape.Extrusions(j).LineSegments(1).exportedName = langStr(1572) & " " & nCount
                            objGeometry.Shape.Extrusions(j).LineSegments(2).exportedName = langStr(1572) & " " & nCount
                            objGeometry.Shape.Extrusions(j).LineSegments(3).exportedName = langStr(1572) & " " & nCount

                            nCount += 1

                        End If
                    Next
                End If

                ' Plated holes use nCount1, so their numbering does not depend on how many
                ' non-plated holes were named.
                If objGeometry.Type = clsBaseComponent.ComponentType.ctHole_PTH Then
                    For j As Integer = 0 To objGeometry.Shape.nExtrusions - 1

                        Dim lSegments() As clsLineSegment = objGeometry.Shape.Extrusions(j).LineSegments
                        Dim nLSegments As Integer = 0
                        nLSegments = objGeometry.Shape.Extrusions(j).nLineSegments

                        If nLSegments = 1 Then
                            objGeometry.Shape.Extrusions(j).LineSegments(0).exportedName = langStr(1571) & " " & nCount1

                            nCount1 += 1

                        ElseIf nLSegments = 4 Then

                            objGeometry.Shape.Extrusions(j).LineSegments(0).exportedName = langStr(1572) & " " & nCount1
                            objGeometry.Shape.Extrusions(j).LineSegments(1).exportedName = langStr(1572) & " " & nCount1
                            objGeometry.Shape.Extrusions(j).LineSegments(2).exportedName = langStr(1572) & " " & nCount1
                            objGeometry.Shape.Extrusions(j).LineSegments(3).exportedName = langStr(1572) & " " & nCount1

                            nCount1 += 1

                        End If
                    Next
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns True as soon as any entry is of board type. An array of Nothing counts as having no
    ''' board.
    ''' </summary>
    Private Function ContainsBoardFeature(ByRef objGeometries() As clsBaseComponent) As Boolean
        If objGeometries Is Nothing Then Return False
        For Each objGeometry In objGeometries
            If objGeometry.Type = clsBaseComponent.ComponentType.ctBoard Then Return True
        Next
        Return False

    End Function

    ''' <summary>
    ''' Walks the feature list from the first feature. It stops once CombinedBoardExtrusionsToSingle
    ''' is True, so the by-reference swFeat ends on the feature where the walk stopped, or on
    ''' Nothing when the list runs out. The flag is never cleared here, so if it is already True on
    ''' entry, the walk stops after the first feature. Any exception is caught and ignored.
    ''' </summary>
    Private Sub SetBoardExtrusionToSingle(ByRef objCurrentComponent As Component2, ByRef swFeat As Feature, ByVal IsAssy As Boolean)
        Dim fm As FeatureManager
        Try
            If GetActiveModelDoc2() IsNot Nothing Then fm = GetActiveModelDoc2().FeatureManager
            Dim fName As String

            ' In an assembly the walk starts at the component's own first feature. Otherwise it
            ' starts at the model's first feature.
            If IsAssy Then
                swFeat = objCurrentComponent.FirstFeature
                fName = StripSuffix(objCurrentComponent.Name, "-")

            Else
                swFeat = objSWModel.FirstFeature
                fName = objSWModel.GetTitle

            End If

            If fName.Contains("/") = True Then StripSuffix(fName, "/", fName)

            While swFeat IsNot Nothing

                Dim tempName As String = swFeat.GetTypeName
                ' Suppressed features are skipped straight to the stop check and the step to the
                ' next feature.
                If swFeat.IsSuppressed Then
                    GoTo skipFeat
                End If

                Select Case swFeat.GetTypeName

                    ' Only chamfers and fillets are checked, because they are the features whose
                    ' parents here are tested for board extrusions.
                    Case "Chamfer", "Fillet"

                        'Get the parent of feature 'swFeat'.
                        Dim count As Integer = swFeat.IGetParentCount()
                        Dim parents As Object = swFeat.GetParents()
                        Dim parent As Feature
                        Dim i As Integer

                        ' The match count restarts for each chamfer or fillet, so two board
                        ' parents must belong to the same feature.
                        Dim FoundCount As Integer = 0

                        'Check if parent is board extrusion
                        For i = 0 To count - 1
                            parent = parents(i)

                            Dim TypeName As clsBaseComponent.ComponentType = FeatureTypeFromName(parent.GetTypeName2)
                            ' A parent counts as a board extrusion when FeatureTypeFromName maps
                            ' the parent's name, not its type name, to ctBoard.
                            Dim bname As clsBaseComponent.ComponentType = FeatureTypeFromName(parent.Name)

                            If bname = clsBaseComponent.ComponentType.ctBoard Then FoundCount += 1
                            ' A second board parent proves the edge feature spans more than one
                            ' board extrusion. The shared flag is then set and the parent loop
                            ' ends.
                            If FoundCount > 1 Then
                                CombinedBoardExtrusionsToSingle = True
                                Exit For
                            End If
                        Next
                End Select
skipFeat:
                ' Checked after every feature, including skipped ones, so the walk ends right
                ' after the flag is set.
                If CombinedBoardExtrusionsToSingle = True Then
                    Exit Sub
                End If

                swFeat = swFeat.GetNextFeature
            End While

            Exit Sub
        Catch

        End Try
        Exit Sub
    End Sub

#End Region


End Class
