' Drives SolidWorks through its interop API to manage board and component models in the active
' assembly. It finds top-level child components by name or by a reference designator read from
' their attributes, and deletes components or the features of a board part. It sketches and
' extrudes component outlines on a named plane, and points a component at a configuration that
' matches a requested height. The methods share the class fields objSWApp, objSWModel,
' objSWBoardModel and objSWAssy, and several of them reassign objSWModel to the active document,
' so later calls act on whatever document an earlier call activated. Most failures are caught and
' reported as a False or Nothing result instead of being thrown.
Imports swCADFunc.cwUDTDEF
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic
Imports System.Math
Imports swCADFunc.cwUDTTreeCtl
Imports System.Collections.Generic
Imports swCADFunc.EventHandler
Imports SolidWorks.Interop.SWRoutingLib

Partial Public Class clsSWFunc

    '========================================
    Private Function GetFeatureName(ByVal featureType As cwUDTDEF.clsBaseComponent.ComponentType,
                                    ByVal featureNames As List(Of String),
                                    ByVal nameSuffix As String) As String
        '========================================

        Dim NewName As String
        ' Builds a feature name that is not yet in featureNames. The comparison uppercases only
        ' the candidate, so featureNames must already hold uppercase names. For example, with base
        ' "Pad" and a list holding "PAD" and "PAD_1", the loop tries "Pad", then "Pad_1", and
        ' returns "Pad_2".
        Dim baseName As String
        Dim suffix As Integer

        suffix = 1

        baseName = cwOPTDEF.clsOptions.Instance.GetCADFeatureName(featureType)

        ' The optional suffix is joined with a space before any numeric "_n" suffix is added,
        ' giving names such as "Pad top_1".
        If nameSuffix <> "" Then baseName &= " " & nameSuffix

        NewName = baseName

        Do While featureNames.Contains(NewName.ToUpper())
            NewName = baseName & "_" & suffix
            suffix += 1
        Loop
        Return NewName
    End Function

    '========================================
    Public Function DeleteComponentsFeatures(BoardFileName As String) As Boolean
        '========================================
        Dim objComponent As SolidWorks.Interop.sldworks.Component2
        ' Deletes every feature that comes after the origin profile in the named board part,
        ' leaving the features up to and including it. Returns whether the board component was
        ' found; if it was not, nothing is changed.
        Dim lngErr As Long
        Dim bFound As Boolean
        Dim feat As SolidWorks.Interop.sldworks.Feature
        Dim recalc As Boolean

        recalc = False

        ' Passing True also clears the sketch constraints in the assembly and in the board's own
        ' model before its features are removed.
        objComponent = GetComponentByName(BoardFileName, bFound, True)

        If bFound Then
            objSWModel = objComponent.GetModelDoc
            ' Activating the board document makes objSWModel refer to the board part rather than
            ' the assembly, and it stays that way after this method returns.
            objSWModel = objSWApp.ActivateDoc2(objSWModel.GetPathName, True, lngErr)

            ' Notifications are suspended so the bulk deletion does not fire assembly event
            ' handling one feature at a time; they are switched back on at the end.
            If Not AssyEventHandler Is Nothing Then AssyEventHandler.SuspendNotifications = True

            ' The select-and-delete pass runs twice, so any feature still present after the first
            ' EditDelete is selected and deleted again.
            For idx As Byte = 1 To 2
                feat = objSWModel.FirstFeature
                While Not feat Is Nothing
                    ' recalc becomes True on the origin profile feature, but the Select call runs
                    ' on the next iteration, so only features after it are appended to the
                    ' selection.
                    If recalc Then
                        feat.Select(True)
                    End If
                    If Not feat Is Nothing Then
                        If feat.GetTypeName() = "OriginProfileFeature" Then
                            recalc = True
                        End If
                    End If


                    feat = feat.GetNextFeature()
                End While

                ' Deletes everything selected in this pass at once.
                objSWModel.EditDelete()

                ' Resetting the flag makes the second pass again skip everything up to the origin
                ' profile.
                recalc = False
            Next

            If Not AssyEventHandler Is Nothing Then AssyEventHandler.SuspendNotifications = False

        End If


        Return bFound
    End Function

    ''' <summary>
    ''' Single-component form: it wraps the component in a one-element array so that the array
    ''' overload does the sketching and extrusion.
    ''' </summary>
    Private Function ModelGeometry(ByRef baseComponentIn As cwUDTDEF.clsBaseComponent,
                                  orientationIn As Byte,
                                  nameIn As String,
                                  rVal As Byte,
                                  gVal As Byte,
                                  bVal As Byte,
                                  tVal As Byte,
                                  fullPlaneName As String) As Boolean

        Dim component(0) As cwUDTDEF.clsBaseComponent
        component(0) = baseComponentIn

        Return ModelGeometry(component, orientationIn, nameIn, rVal, gVal, bVal, tVal, fullPlaneName)

    End Function

    ''' <summary>
    ''' Opens a sketch on the plane named by fullPlaneName, draws the outline of each component that
    ''' is not filtered out at its Xpos/Ypos, and extrudes and colours the result as one feature
    ''' named nameIn. The extrusion data and the Zpos come from element 0, even when that element is
    ''' filtered out. An empty array leaves the loop body unrun, so the method exits the sketch and
    ''' returns False.
    ''' </summary>
    Private Function ModelGeometry(ByRef baseComponentsIn() As cwUDTDEF.clsBaseComponent,
                                  orientationIn As Byte,
                                  nameIn As String,
                                  rVal As Byte,
                                  gVal As Byte,
                                  bVal As Byte,
                                  tVal As Byte,
                                  fullPlaneName As String) As Boolean

        Dim blnOK As Boolean
        Dim blnResult As Boolean
        blnResult = False
        Dim component As cwUDTDEF.clsBaseComponent

        Try
            'Open sketch on plane
            blnOK = objSWModel.Extension.SelectByID2(fullPlaneName, "PLANE", 0, 0, 0, False, 0, Nothing, 0)
            ' Inserting a sketch while the plane is selected opens the new sketch on that plane;
            ' the selection is then cleared so the drawing calls start with nothing selected.
            objSWModel.SketchManager.InsertSketch(True)
            'sketch should now be active on this plane

            objSWModel.ClearSelection2(True)

            ' An error while drawing one component is shown in a message box and the loop moves on
            ' to the next, so one bad outline does not stop the others.
            For idx As Integer = 0 To UBound(baseComponentsIn)
                component = baseComponentsIn(idx)
                If Not component.IsFilteredOut Then
                    blnOK = False
                    Try
                        blnOK = ModelGeometry(component, 0, orientationIn, baseComponentsIn(idx).Name, rVal, gVal, bVal, tVal, component.Xpos, component.Ypos, 0, False, "", "", False)
                    Catch ex As Exception
                        MsgBox(ex.ToString)
                    End Try
                    If blnOK Then blnResult = True
                End If
            Next


            ' One component drawn successfully is enough to extrude; when none were drawn, the
            ' empty sketch is closed instead.
            If blnResult Then
                'Extrude
                ExtrudeAndColour(nameIn, baseComponentsIn(0).Shape.Extrusions(0), rVal, gVal, bVal, tVal, CType(baseComponentsIn(0).Shape, cwUDTDEF.clsLocation).Zpos, False)
                'exit sketch
                Return True
            Else
                ExitSketch()
                Return False
            End If

        Catch ex As Exception
            MsgBox(ex.ToString)
            Return False
        End Try

    End Function

    '========================================
    Private Function DeleteActiveSketchEntities() As Boolean
        '========================================

        'Delete the sketch elements
        Dim segs As Object
        ' Puts the active sketch of objSWModel into edit mode, selects all of its segments with
        ' append selection, and deletes them. The Absorbed and Children options also remove
        ' dependent items. When there is no active sketch, the cast yields Nothing, the segment
        ' call throws, and the result is False.
        Dim iSeg As SketchSegment
        Dim selMgr As SelectionMgr

        Try
            'Edit sketch
            objSWModel.EditSketch()
            segs = CType(CType(objSWModel.GetActiveSketch2, Sketch).GetSketchSegments, Object)
            objSWModel.ClearSelection2(True)
            'Select all sketch segments
            If Not segs Is Nothing Then
                For Each iSeg In segs
                    iSeg.Select(True)
                Next iSeg
            End If

            'Get selection manager
            selMgr = objSWModel.SelectionManager
            'Delete sketch segments
            objSWModel.Extension.DeleteSelection2(swDeleteSelectionOptions_e.swDelete_Absorbed Or swDeleteSelectionOptions_e.swDelete_Children)

            Return True

        Catch
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Same procedure as DeleteActiveSketchEntities, applied to the active sketch of
    ''' objSWBoardModel instead of objSWModel.
    ''' </summary>
    Private Function DeleteActiveBoardSketchEntities() As Boolean
        '========================================

        'Delete the sketch elements
        Dim segs As Object
        Dim iSeg As SketchSegment
        Dim selMgr As SelectionMgr

        Try
            'Edit sketch
            objSWBoardModel.EditSketch()
            segs = CType(CType(objSWBoardModel.GetActiveSketch2, Sketch).GetSketchSegments, Object)
            objSWBoardModel.ClearSelection2(True)
            'Select all sketch segments
            If Not segs Is Nothing Then
                For Each iSeg In segs
                    iSeg.Select(True)
                Next iSeg
            End If

            'Get selection manager
            selMgr = objSWBoardModel.SelectionManager
            'Delete sketch segments
            objSWBoardModel.Extension.DeleteSelection2(swDeleteSelectionOptions_e.swDelete_Absorbed Or swDeleteSelectionOptions_e.swDelete_Children)

            Return True

        Catch
            Return False
        End Try


    End Function

    '========================================
    Private Function DrawSketchElements(ByRef shapeIn As cwUDTDEF.clsBaseGeometry,
                                        xOffset As Double,
                                        yOffset As Double) As Boolean
        '========================================

        Dim idx As Integer
        ' Draws every line segment of every extrusion of shapeIn into the open sketch, shifted by
        ' the offsets and the shape's own position. Whether geometry is constrained follows the
        ' global option. Any exception stops the drawing and returns False, and the entities
        ' already drawn stay in the sketch.
        Dim idx2 As Integer
        Dim x1 As Double
        Dim x2 As Double
        Dim y1 As Double
        Dim y2 As Double
        Dim xc As Double
        Dim yc As Double
        Dim constrainGeom As Boolean
        constrainGeom = cwOPTDEF.clsOptions.Instance.ConstrainGeometry

        Try
            For idx = 0 To shapeIn.nExtrusions - 1
                For idx2 = 0 To shapeIn.Extrusions(idx).nLineSegments - 1

                    ' The SolidWorks API takes lengths in metres, so the summed coordinate is
                    ' divided by 1000. For example, x1 = 2.5 with xOffset 10 and Xpos 0 gives
                    ' 0.0125.
                    x1 = (shapeIn.Extrusions(idx).LineSegments(idx2).x1 + xOffset + shapeIn.Xpos) / 1000
                    y1 = (shapeIn.Extrusions(idx).LineSegments(idx2).y1 + yOffset + shapeIn.Ypos) / 1000
                    x2 = (shapeIn.Extrusions(idx).LineSegments(idx2).x2 + xOffset + shapeIn.Xpos) / 1000
                    y2 = (shapeIn.Extrusions(idx).LineSegments(idx2).y2 + yOffset + shapeIn.Ypos) / 1000
                    Select Case shapeIn.Extrusions(idx).LineSegments(idx2).segType
                        Case cwUDTDEF.clsLineSegment.enumsegType.line
                            DrawLine(x1, y1, x2, y2, constrainGeom, Nothing, "")

                        Case cwUDTDEF.clsLineSegment.enumsegType.arc
                            ' The sign of IncludeAngle sets the arc direction. A negative angle
                            ' passes -1 to ArcCentre and True to DrawArc, while zero or positive
                            ' passes 1 and False. Only the magnitude is used as the angle.
                            ' ArcCentre fills xc and yc, which then give the centre to DrawArc.
                            If shapeIn.Extrusions(idx).LineSegments(idx2).IncludeAngle < 0 Then
                                ArcCentre(x1, y1, x2, y2, Abs(shapeIn.Extrusions(idx).LineSegments(idx2).IncludeAngle), -1, xc, yc)
                                DrawArc(x1, y1, x2, y2, xc, yc, True, constrainGeom, Nothing, "")
                            Else
                                ArcCentre(x1, y1, x2, y2, Abs(shapeIn.Extrusions(idx).LineSegments(idx2).IncludeAngle), 1, xc, yc)
                                DrawArc(x1, y1, x2, y2, xc, yc, False, constrainGeom, Nothing, "")
                            End If

                        Case cwUDTDEF.clsLineSegment.enumsegType.circle
                            ' For a circle, (x1, y1) is the centre, and a diameter of zero or less
                            ' is skipped rather than drawn.
                            If shapeIn.Extrusions(idx).LineSegments(idx2).Diameter > 0 Then
                                DrawCircle(x1, y1, shapeIn.Extrusions(idx).LineSegments(idx2).Diameter, constrainGeom, Nothing)
                            Else
                                'Circles of zero diameter not shown
                            End If
                    End Select
                Next
            Next
            Return True
        Catch
            Return False
        End Try

    End Function

#Region "Component Properties"

    '=======================
    Public Function CheckCWX(ByRef objComponent As cwUDTDEF.clsComponent) As Boolean
        'checks that the component model can be configured
        '=======================
        Dim bFound As Boolean
        Dim editComponent As SolidWorks.Interop.sldworks.Component2

        bFound = False
        ' Only the first instance's reference designator is used to find the assembly component.
        editComponent = GetComponentByRefDes(objComponent.Instances(0).RefDes, bFound)

        If bFound Then
            'Check that can configure
            If editComponent.IsSuppressed Then editComponent.SetSuppression2(swComponentSuppressionState_e.swComponentResolved)
            ' A suppressed component is first set to resolved so its features can be read, and it
            ' stays resolved afterwards. The result is True only when the component has a feature
            ' with the UCS name from the options.
            If Not editComponent.FeatureByName(cwOPTDEF.clsOptions.Instance.UCSName) Is Nothing Then Return True
        End If
        Return False

    End Function


    ''' <summary>
    ''' Deletes the first top-level assembly component whose reference designator matches. Returns
    ''' False when there is no match or when any call throws.
    ''' </summary>
    Public Function DeleteComponentByRefDes(ByVal RefDes As String) As Boolean
        Dim bFound As Boolean
        Dim objComponent As SolidWorks.Interop.sldworks.Component2

        Try
            objComponent = GetComponentByRefDes(RefDes, bFound)

            If bFound Then
                ' Select(False) replaces the current selection, so EditDelete removes only this
                ' component. objSWModel is reset to the active document first.
                objComponent.Select(False)
                objSWModel = objSWApp.ActiveDoc
                objSWModel.EditDelete()
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Points one instance of a component at a configuration of its part whose outline dimension
    ''' matches desiredInstanceHeight in millimetres, adding such a configuration when none matches.
    ''' It then rewrites that configuration's height custom property. Returns False on any
    ''' exception. If no component has the reference designator, editComponent is Nothing, so the
    ''' assignment to ReferencedConfiguration throws and the method returns False through the catch.
    ''' </summary>
    Public Function ChangeConfigurationByRefDes(ByRef ComponentIn As cwUDTDEF.clsComponent, instanceNo As Integer, desiredInstanceHeight As Double) As Boolean
        'Check cwDoc has a configuration corresponding to instance height

        Dim bFound As Boolean
        Dim bFound2 As Boolean
        Dim editComponent As SolidWorks.Interop.sldworks.Component2
        Dim aConfNames() As String
        Dim editDoc As SolidWorks.Interop.sldworks.ModelDoc2
        Dim lngErr As Long
        Dim lngwarn As Long
        bFound = False
        bFound2 = False
        objSWApp.GetDocumentVisible(1)
        Dim makeInvisible As Boolean = False

        Dim thisConfig As SolidWorks.Interop.sldworks.Configuration = Nothing

        Try
            editComponent = GetComponentByRefDes((CType(ComponentIn, cwUDTDEF.clsBaseComponent).Instances(instanceNo).RefDes), bFound)

            ' The part is reused if it is already open. Otherwise part windows are hidden and it
            ' is opened silently, and makeInvisible records that it must be closed again with
            ' visibility restored, on both the normal path and the error path.
            editDoc = objSWApp.GetOpenDocumentByName(CType(ComponentIn, cwUDTDEF.clsBaseComponent).CADPath)

            If IsNothing(editDoc) Then
                objSWApp.DocumentVisible(False, swDocumentTypes_e.swDocPART)
                editDoc = objSWApp.OpenDoc6(CType(ComponentIn, cwUDTDEF.clsBaseComponent).CADPath,
                                            CInt(swDocumentTypes_e.swDocPART),
                                            CInt(swOpenDocOptions_e.swOpenDocOptions_Silent),
                                            "",
                                            lngErr,
                                            lngwarn)

                makeInvisible = True
            End If

            ' Configurations are checked in order, and the outer loop stops at the first whose
            ' "D1@Component_Outline" value matches.
            aConfNames = editDoc.GetConfigurationNames
            'Check whether any configuration parameter matches
            For idx As Integer = 0 To aConfNames.Count - 1
                If bFound2 Then Exit For
                Dim thiscon As SolidWorks.Interop.sldworks.Configuration = editDoc.GetConfigurationByName(aConfNames(idx))
                Dim Units() As Short
                Units = editDoc.GetUnits

                ' These two-element arrays are placeholders that GetParameters replaces with the
                ' configuration's actual parameter lists.
                Dim paramNames() As String = New String(1) {}
                Dim paramValues() As String = New String(1) {}
                thiscon.GetParameters(paramNames, paramValues)

                For idx2 As Integer = 0 To paramNames.Count - 1
                    If paramNames(idx2) = "D1@Component_Outline" Then
                        Dim value As Double = Convert.ToDouble(paramValues(idx2))
                        ' The value is converted to millimetres from the part's length unit: cm is
                        ' multiplied by 10 and metres by 1000, so 0.25 inches becomes 6.35 mm.
                        ' Other units are compared unconverted.
                        Select Case Units(0)
                            Case swLengthUnit_e.swMM
                                value = value
                            Case swLengthUnit_e.swCM
                                value = value / 0.1
                            Case swLengthUnit_e.swMETER
                                value = value / 0.001
                            Case swLengthUnit_e.swINCHES
                                value = value * 25.4
                        End Select
                        ' Heights within 0.01 mm count as a match, so 6.35 matches a requested
                        ' 6.355.
                        If Abs(value - desiredInstanceHeight) < 0.01 Then
                            bFound2 = True
                            thisConfig = thiscon
                            Exit For
                        End If
                    End If
                Next idx2
            Next idx

            If bFound2 And Not IsNothing(thisConfig) Then
                'change component configuration
                CType(editComponent, IComponent2).ReferencedConfiguration = thisConfig.Name

                ' The height property is deleted before it is added, so the configuration ends up
                ' with a single current value. A value is stored as given when the display units
                ' option is millimetres, and divided by 0.0254 otherwise.
                CType(thisConfig.CustomPropertyManager, ICustomPropertyManager).Delete(cwOPTDEF.clsOptions.Instance.PropCompHeight)

                If cwOPTDEF.clsOptions.Instance.DisplayUnits = swLengthUnit_e.swMM Then
                    editDoc.AddCustomInfo3(thisConfig.Name, cwOPTDEF.clsOptions.Instance.PropCompHeight, swCustomInfoType_e.swCustomInfoDouble, CStr(desiredInstanceHeight))
                Else
                    editDoc.AddCustomInfo3(thisConfig.Name, cwOPTDEF.clsOptions.Instance.PropCompHeight, swCustomInfoType_e.swCustomInfoDouble, CStr(desiredInstanceHeight / 0.0254))
                End If

            Else
                'add a configuration
                Dim ParamNames(1) As String
                Dim ParamValues(1) As String

                Dim thisN As SolidWorks.Interop.sldworks.Configuration
                ' The new configuration is named by the height text, for example "3.2", and
                ' created without being activated in the part. Its outline dimension is set to
                ' "<height> mm" so the model takes that height. The component then references it
                ' by that same name.
                thisN = editDoc.AddConfiguration3(desiredInstanceHeight.ToString, "Height", "Comp_Height", swConfigurationOptions2_e.swConfigOption_DontActivate)
                ParamNames(0) = "D1@Component_Outline"
                ParamValues(0) = desiredInstanceHeight.ToString & " mm"
                thisN.SetParameters(ParamNames, ParamValues)

                'change component configuration
                CType(editComponent, IComponent2).ReferencedConfiguration = desiredInstanceHeight.ToString
                CType(thisN.CustomPropertyManager, ICustomPropertyManager).Delete(cwOPTDEF.clsOptions.Instance.PropCompHeight)
                If cwOPTDEF.clsOptions.Instance.DisplayUnits = swLengthUnit_e.swMM Then
                    editDoc.AddCustomInfo3(desiredInstanceHeight.ToString, cwOPTDEF.clsOptions.Instance.PropCompHeight, swCustomInfoType_e.swCustomInfoDouble, CStr(desiredInstanceHeight))
                Else
                    editDoc.AddCustomInfo3(desiredInstanceHeight.ToString, cwOPTDEF.clsOptions.Instance.PropCompHeight, swCustomInfoType_e.swCustomInfoDouble, CStr(desiredInstanceHeight / 0.0254))
                End If
            End If
            ' A part opened here only for this change is closed again, and part documents are made
            ' visible once more.
            If makeInvisible Then
                objSWApp.CloseDoc(ComponentIn.CADPath)
                objSWApp.DocumentVisible(True, swDocumentTypes_e.swDocPART)
            End If

        Catch ex As Exception
            If makeInvisible Then
                objSWApp.CloseDoc(ComponentIn.CADPath)
                objSWApp.DocumentVisible(True, swDocumentTypes_e.swDocPART)
            End If
            Return False
        End Try

        Return True


    End Function

    ''' <summary>
    ''' Forces a rebuild of objSWModel. The True argument limits the forced rebuild to the top
    ''' level, and any exception gives False.
    ''' </summary>
    Public Function RebuildAssembly() As Boolean

        Try
            objSWModel.ForceRebuild3(True)

        Catch ex As Exception
            Return False
        End Try

        Return True

    End Function

    '=========================
    Public Function DeleteComponentByName(ByVal Name As String) As Boolean
        'Deletes the Board by filename
        '=========================
        Dim bFound As Boolean
        Dim objComponent As SolidWorks.Interop.sldworks.Component2

        Try
            objComponent = GetComponentByName(Name, bFound)

            If bFound Then
                objComponent.Select(False)
                objSWModel = objSWApp.ActiveDoc
                objSWModel.EditDelete()
                ' Unlike DeleteComponentByRefDes, this also detaches the part document event
                ' handlers once the component is gone.
                If Not PartDocEventHandler Is Nothing Then PartDocEventHandler.DetachEventHandlers()
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Return False

        End Try


    End Function

    ''' <summary>
    ''' Searches only the direct children of the active assembly's root component for one whose Name
    ''' exactly matches NameIn, and returns the first match. Found is set False when the active
    ''' document is not an assembly or nothing matches. On an exception, Nothing is returned and
    ''' Found keeps its previous value. An assembly with no children makes UBound throw, which ends
    ''' up in that same path.
    ''' </summary>
    Private Function GetComponentByName(ByVal NameIn As String, ByRef Found As Boolean, Optional DeleteConstraints As Boolean = False) As SolidWorks.Interop.sldworks.Component2
        'Parent component must be activated

        Dim idx As Integer
        Dim objModel As SolidWorks.Interop.sldworks.ModelDoc2
        Dim aChildrenObjects As Object
        Dim oChild As SolidWorks.Interop.sldworks.Component2 = Nothing
        Dim nChildren As Integer = 0

        Try
            objModel = objSWApp.ActiveDoc

            ' Document type 2 is an assembly; for any other document type, the search is skipped.
            If objModel.GetType = 2 Then
                'For assemblies only
                aChildrenObjects = CType(objModel.GetActiveConfiguration.GetRootComponent, SolidWorks.Interop.sldworks.Component2).GetChildren
                ' GetChildren returns a zero-based array, so its upper bound plus one is the
                ' number of children.
                nChildren = UBound(aChildrenObjects) + 1
                'if a UI_Template then clear all the constraints
                If DeleteConstraints Then
                    ' Failures while clearing constraints are ignored, so the lookup still runs.
                    Try
                        objModel.SketchConstraintsDelAll()
                    Catch ex As Exception

                    End Try
                End If

                For idx = 1 To nChildren
                    oChild = CType(aChildrenObjects(idx - 1), SolidWorks.Interop.sldworks.Component2)
                    If oChild.Name = NameIn Then
                        Found = True
                        'Delete the component constraints if boards
                        If DeleteConstraints Then
                            Try
                                ' Constraints are also cleared inside the matched child's own
                                ' model, again ignoring errors.
                                CType(oChild.GetModelDoc, SolidWorks.Interop.sldworks.ModelDoc2).SketchConstraintsDelAll()
                            Catch ex As Exception
                            End Try

                        End If
                        Return oChild
                    End If
                Next idx
            End If
            Found = False
            Return Nothing


        Catch ex As Exception
            Return Nothing
        Finally
            objModel = Nothing
        End Try


    End Function

    ''' <summary>
    ''' Same search as GetComponentByName, except that each direct child's reference designator is
    ''' read from its attributes and compared exactly with RefDesIn. The first match wins.
    ''' </summary>
    Private Function GetComponentByRefDes(ByVal RefDesIn As String, ByRef Found As Boolean) As SolidWorks.Interop.sldworks.Component2

        Dim idx As Integer
        Dim objModel As SolidWorks.Interop.sldworks.ModelDoc2
        Dim aChildrenObjects As Object
        Dim oChild As SolidWorks.Interop.sldworks.Component2 = Nothing
        Dim sName As String = ""
        Dim sNumber As String = ""
        Dim sDescription As String = ""
        Dim sRefDes As String = ""


        Try
            objModel = objSWApp.ActiveDoc

            If objModel.GetType = 2 Then
                'For assemblies only
                aChildrenObjects = CType(objModel.GetActiveConfiguration.GetRootComponent, SolidWorks.Interop.sldworks.Component2).GetChildren
                Dim nComps As Integer = UBound(aChildrenObjects) + 1

                For idx = 1 To nComps
                    oChild = CType(aChildrenObjects(idx - 1), SolidWorks.Interop.sldworks.Component2)

                    ' GetComponentAttribute fills the four strings for this child; only sRefDes is
                    ' used for the match.
                    GetComponentAttribute(oChild, sName, sNumber, sRefDes, sDescription)

                    If sRefDes = RefDesIn Then
                        Found = True
                        Return oChild
                    End If
                Next
            End If
            Found = False
            Return Nothing

        Catch ex As Exception
            Return Nothing
        Finally
            objModel = Nothing
        End Try


    End Function

    '=================================================
    Public Function GetSelectedItemProperties(ByRef Name As String, _
                                              ByRef Number As String, _
                                              ByRef RefDes As String, _
                                              ByRef Identifier As String, _
                                              ByRef SWName As String) As Boolean
        '=================================================
        Dim objSelMgr As SolidWorks.Interop.sldworks.SelectionMgr
        ' Fills the caller's variables from the component that owns the first selected object in
        ' the active assembly. The Identifier argument receives the attribute passed in the
        ' description position. If the active document is not an assembly, nothing is filled and
        ' the function returns its default of False.
        Dim objSelectedComponent As SolidWorks.Interop.sldworks.Component2

        Try
            objSWModel = objSWApp.ActiveDoc
            ' objSWModel and objSWAssy are both set to the active document here, so later calls
            ' use it.
            If objSWModel.GetType = 2 Then
                objSWAssy = objSWApp.ActiveDoc

                objSelMgr = objSWAssy.SelectionManager
                objSelMgr.GetSelectedObject5(1)
                objSelectedComponent = objSelMgr.GetSelectedObjectsComponent2(1)
                ' When the selection has no owning component, only Name, Number and RefDes are
                ' cleared, while Identifier and SWName keep their previous values.
                If objSelectedComponent Is Nothing Then
                    'User may have clicked on an assembly face or plane
                    Name = ""
                    Number = ""
                    RefDes = ""
                    Return False
                End If

                GetComponentAttribute(objSelectedComponent, Name, Number, RefDes, Identifier)
                ' SWName is the assembly's own name for the component instance, as distinct from
                ' the attribute values filled just before.
                SWName = objSelectedComponent.Name
                Return True

            End If

        Catch ex As Exception
            Return False
        End Try


    End Function


#End Region

End Class
