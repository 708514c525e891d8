Imports cwUDTDEF
Imports System.IO
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorksTools
Imports SolidWorksTools.File
Imports cwOPTDEF
Imports cwLanguage.clsLanguage
Imports Microsoft.Win32

Partial Public Class clsSWFunc


    '******************************************************************************************************
    '**  The Add components function is used to add the specified SolidWorks components to the current   **
    '**  assembly. The components are added at the same location as the mounting holes for on-board      **
    '**  components or the end faces for off-board components                                            **
    '******************************************************************************************************
    Public Function AddComponentsToAssembly(ByRef ComponentsIn() As clsBaseComponent, ByVal SystemName As String,
                                            ByVal ShowProgress As Boolean, ByVal CWFilename As String,
                                            ByVal NewInstancesOnly As Boolean, ByVal Updating As Boolean, Optional ByVal IsIDXFile As Boolean = False) As Boolean

        Dim Component As clsBaseComponent = Nothing
        Dim ComponentObj As Object
        Dim swComp As Component2
        Dim strComps() As String = Nothing
        Dim strConfigs() As String = Nothing
        Dim strLabels() As String = Nothing
        Dim strCompKeys() As String = Nothing
        Dim strRefDes() As String = Nothing
        Dim strInstConfig() As String = Nothing
        Dim strMappingConfig() As String = Nothing
        Dim dblPoint() As Double = Nothing
        Dim i As Integer = 0
        Dim ComponentIDs As New List(Of clsBaseComponent)
        ' PtID always points at the last slot of the current 16-double block, so each instance
        ' fills dblPoint(PtID-15) to dblPoint(PtID). The first instance uses 0..15, the second
        ' 16..31, and so on.
        Dim PtID As Integer = 15
        Dim Quality As Boolean
        Dim EnableRebuild As Byte
        Dim p As Integer
        Dim strDefaultAssyConfig As String = ""
        Dim m_blnHasCWXFeature As Boolean = False
        Dim SetConfigurationToPart As Boolean = cwOPTDEF.clsOptions.Instance.SetConfigurationToPart
        Dim UseInstanceConfig As Boolean = cwOPTDEF.clsOptions.Instance.UseInstanceConfig
        Dim swMathUtil As MathUtility = objSWApp.GetMathUtility

        Try
            'Select the current assembly
            objSWAssy = objSWApp.ActiveDoc

            'Save the User Preferences and then set the required values
            Quality = objSWApp.GetUserPreferenceToggle(18)
            objSWApp.SetUserPreferenceToggle(18, False)

            'Set the default assembly orientation (this is only really relevant for DXF file imports).
            EnableRebuild = GetCurrentAssyAlignment()
            If EnableRebuild = 0 Then EnableRebuild = cwOPTDEF.clsOptions.Instance.Orientation 'Don't allow the alignment to be set to 0 as this is meaningless.

            'This method can also be called from the import function of the library manager,
            'so parts and assemblies are opened invisibly while the components are added
            objSWApp.DocumentVisible(False, swDocumentTypes_e.swDocPART)
            objSWApp.DocumentVisible(False, swDocumentTypes_e.swDocASSEMBLY)

            p = UBound(ComponentsIn)
            For n As Integer = 0 To p
                Component = ComponentsIn(n)
                m_blnHasCWXFeature = False
                ' Each component starts with a fresh all-zero transform. It is only used when a
                ' matching coordinate system was found below.
                Dim PartTransform(15) As Double
                Dim ErrorMessages As Integer, Warnings As Integer

                ' Only types 3 and 4 that are not in-house and whose file exists are opened to
                ' look for the configured coordinate system.
                If Not m_blnHasCWXFeature And Not Component.InHouseComponent AndAlso ((Component.Type = 3) Or (Component.Type = 4)) Then
                    If System.IO.File.Exists(Component.CADPath) Then
                        If Component.CADPath.EndsWith("sldasm", StringComparison.InvariantCultureIgnoreCase) Then
                            Dim swModel As ModelDoc2
                            ' The file is opened silently only to read the coordinate system
                            ' transform, and is closed again before placement.
                            swModel = objSWApp.OpenDoc6(Component.CADPath, CInt(swDocumentTypes_e.swDocASSEMBLY), CInt(swOpenDocOptions_e.swOpenDocOptions_Silent), "", Warnings, ErrorMessages)
                            Dim featFeatures = If(swModel IsNot Nothing, swModel.FeatureManager.GetFeatures(True), Nothing)
                            If featFeatures IsNot Nothing Then
                                For Each Feature As Feature In featFeatures
                                    ' The name match ignores case, and a suppressed coordinate
                                    ' system is passed over. The first match wins.
                                    If Feature.Name.ToUpper = cwOPTDEF.clsOptions.Instance.UCSName.ToUpper And Not Feature.IsSuppressed Then
                                        m_blnHasCWXFeature = True
                                        PartTransform = swModel.GetCoordinateSystemXformByName(Feature.Name)
                                        Exit For
                                    End If
                                Next
                            End If
                            Component.HasCWX = m_blnHasCWXFeature
                            objSWApp.CloseDoc(Component.CADPath)
                        Else
                            Dim swModel As ModelDoc2
                            swModel = objSWApp.OpenDoc6(Component.CADPath, CInt(swDocumentTypes_e.swDocPART), CInt(swOpenDocOptions_e.swOpenDocOptions_Silent), "", Warnings, ErrorMessages)
                            Dim featFeatures = If(swModel IsNot Nothing, swModel.FeatureManager.GetFeatures(False), Nothing)
                            If featFeatures IsNot Nothing Then
                                For Each Feature As Feature In featFeatures
                                    If Feature.Name.ToUpper = cwOPTDEF.clsOptions.Instance.UCSName.ToUpper And Not Feature.IsSuppressed Then
                                        m_blnHasCWXFeature = True
                                        PartTransform = swModel.GetCoordinateSystemXformByName(Feature.Name)
                                        Exit For
                                    End If
                                Next
                            End If
                            Component.HasCWX = m_blnHasCWXFeature
                            objSWApp.CloseDoc(Component.CADPath)
                        End If
                    End If
                End If

                ' Filtered-out instances are never placed. When NewInstancesOnly is set, only
                ' instances marked ichNew are placed.
                For j As Integer = 0 To Component.nInstances - 1
                    If Not Component.Instances(j).IsFilteredOut Then
                        If NewInstancesOnly = False OrElse Component.Instances(j).Changed = clsInstance.InstanceChanged.ichNew Then
                            ' ComponentIDs gets one entry per placed instance, not per component,
                            ' so ComponentIDs(n) lines up with the other arrays at index n.
                            ComponentIDs.Add(Component)
                            ' These seven arrays are kept parallel at index i. Every one must grow
                            ' here, even the entries left unset below, or the second loop will
                            ' index past the end.
                            ReDim Preserve strComps(i), strConfigs(i), strLabels(i), strInstConfig(i), strCompKeys(i), strRefDes(i), strMappingConfig(i)
                            ' This grows dblPoint to 16*(i+1) doubles, which is the flat layout
                            ' AddComponents expects: one 4x4 block per path in strComps.
                            ReDim Preserve dblPoint(PtID)

                            'Create the 4x4 transformation matrix
                            ' As in UpdateComponentPosition, a top-side instance without a height of its own sits on the board:
                            ' the one in the list, else (an update adding instances) the board last read from the assembly.
                            Dim objPlaced As clsInstance = Component.Instances(j)
                            If objPlaced.OnTop And objPlaced.Zpos = 0 And Component.Type <> clsBaseComponent.ComponentType.Board Then objPlaced = objPlaced.CopyOf : objPlaced.Zpos = ComponentsIn.Where(Function(c) c.Type = clsBaseComponent.ComponentType.Board).Select(Function(c) c.Height).DefaultIfEmpty(BoardZMax).First()
                            Dim transform() As Double = objPlaced.GetTransform(EnableRebuild, cwOPTDEF.clsOptions.Instance.IsUndersideRotationClockwise(SystemName), IsIDXFile)

                            If m_blnHasCWXFeature Then
                                Dim instanceTransform As MathTransform = swMathUtil.CreateTransform(transform)
                                ' The part's coordinate system transform is multiplied by the
                                ' instance transform, in that order. This places the component by
                                ' that coordinate system rather than by the part origin. Swapping
                                ' the operands gives a different placement.
                                Dim resultTransform As MathTransform = CType(swMathUtil.CreateTransform(PartTransform), MathTransform).Multiply(instanceTransform)
                                Dim genericInstanceTransform(15) As Double

                                genericInstanceTransform = DirectCast(resultTransform, MathTransform).ArrayData

                                dblPoint(PtID - 15) = genericInstanceTransform(0)
                                dblPoint(PtID - 14) = genericInstanceTransform(1)
                                dblPoint(PtID - 13) = genericInstanceTransform(2)
                                dblPoint(PtID - 12) = genericInstanceTransform(3)
                                dblPoint(PtID - 11) = genericInstanceTransform(4)
                                dblPoint(PtID - 10) = genericInstanceTransform(5)
                                dblPoint(PtID - 9) = genericInstanceTransform(6)
                                dblPoint(PtID - 8) = genericInstanceTransform(7)
                                dblPoint(PtID - 7) = genericInstanceTransform(8)
                                dblPoint(PtID - 6) = genericInstanceTransform(9)
                                dblPoint(PtID - 5) = genericInstanceTransform(10)
                                dblPoint(PtID - 4) = genericInstanceTransform(11)
                                dblPoint(PtID - 3) = genericInstanceTransform(12)
                                dblPoint(PtID - 2) = genericInstanceTransform(13)
                                dblPoint(PtID - 1) = genericInstanceTransform(14)
                                dblPoint(PtID) = genericInstanceTransform(15)

                            Else
                                'Add the transform to the array
                                dblPoint(PtID - 15) = transform(0)
                                dblPoint(PtID - 14) = transform(1)
                                dblPoint(PtID - 13) = transform(2)
                                dblPoint(PtID - 12) = transform(3)
                                dblPoint(PtID - 11) = transform(4)
                                dblPoint(PtID - 10) = transform(5)
                                dblPoint(PtID - 9) = transform(6)
                                dblPoint(PtID - 8) = transform(7)
                                dblPoint(PtID - 7) = transform(8)
                                dblPoint(PtID - 6) = transform(9)
                                dblPoint(PtID - 5) = transform(10)
                                dblPoint(PtID - 4) = transform(11)
                                dblPoint(PtID - 3) = transform(12)
                                dblPoint(PtID - 2) = transform(13)
                                dblPoint(PtID - 1) = transform(14)
                                dblPoint(PtID) = transform(15)
                            End If

                            strComps(i) = Component.CADPath          'Component Cadpath
                            strLabels(i) = Component.Name            'Label
                            ' Boards always take their own CADConfig, whatever the configuration
                            ' options say.
                            If Component.Type = clsBaseComponent.ComponentType.Board Then
                                strInstConfig(i) = Component.CADConfig
                            ElseIf SetConfigurationToPart Or UseInstanceConfig Then
                                If SetConfigurationToPart Then
                                    'The part number will have already been set in terms of which board contains a component when the component was added to the list, so no need to check here
                                    strInstConfig(i) = Component.CADConfig 'Part number
                                ElseIf UseInstanceConfig Then
                                    'If the instance has no height set, the component is added with its default configuration,
                                    'otherwise the configuration mapped to the instance height is used.
                                    If Component.Instances(j).InstanceHeight = 0 Then
                                        strConfigs(i) = Component.CADConfig
                                    Else 'Use the component config map for components with required constant heights.
                                        ' Only clsComponent carries the height-to-configuration
                                        ' map. DirectCast throws for any other type, and the Catch
                                        ' then ends the whole add with False.
                                        Dim comp As clsComponent = DirectCast(Component, clsComponent)
                                        Dim blnFound As Boolean = False
                                        Dim i2 As Integer = 0
                                        Dim intFoundIndex As Integer = 0

                                        If Not IsNothing(comp) Then
                                            While i2 < comp.ConfigValues.Count
                                                ' The tolerance is 0.01, so a height of 1.6 matches
                                                ' a stored 1.605. The loop does not stop at a match,
                                                ' so the last matching entry wins. With no match,
                                                ' strConfigs(i) stays Nothing.
                                                If Math.Abs(CDbl(comp.ConfigValues(i2)) - Component.Instances(j).InstanceHeight) < 0.01 Then 'Use this rather than an equality, due to the potential for rounding errors when dealing with floats.
                                                    blnFound = True
                                                    intFoundIndex = i2
                                                End If
                                                i2 += 1
                                            End While

                                            If blnFound Then
                                                strConfigs(i) = comp.ConfigNames(intFoundIndex)
                                            End If

                                        End If

                                    End If
                                End If
                            End If
                            ' The key, label and RefDes arrays are read back by index when naming
                            ' and tagging the placed components.
                            strCompKeys(i) = Component.PartNumber                 'Component Key
                            strRefDes(i) = Component.Instances(j).RefDes               'Reference Designator
                            strMappingConfig(i) = cwOPTDEF.clsOptions.Instance.UCSName
                            i += 1
                            PtID += 16
                        End If
                    End If
                Next j
            Next n

            objSWApp.DocumentVisible(True, swDocumentTypes_e.swDocPART)
            objSWApp.DocumentVisible(True, swDocumentTypes_e.swDocASSEMBLY)

            ' If no instance qualified, strComps is still Nothing, so the preference is restored
            ' and the function returns without adding anything.
            If strComps Is Nothing Then
                objSWApp.SetUserPreferenceToggle(18, Quality)
                Return True
            End If
            strDefaultAssyConfig = String.Format("Adding {0:D} components to Solidworks Assembly. This will take some time......", strComps.Count)
            RaiseEvent SendFeedback(strDefaultAssyConfig, 0)

            ' Both calls take the paths and the flattened transforms in the same order. They
            ' return the new components in that order too.
            If swVersion < 19 Then
                ComponentObj = objSWAssy.AddComponents(strComps, dblPoint)
            Else
                ComponentObj = objSWAssy.AddComponents3(strComps, dblPoint, Nothing)
            End If

            ' The bar is sized by i, the number of placed instances, not by the number of
            ' components.
            StartSWProgressBar(i) 'Start the SolidWorks progress bar

            p = i - 1
            For n As Integer = 0 To p
                ' ComponentObj(n) corresponds to strComps(n), so every per-instance array is read
                ' with the same n.
                swComp = ComponentObj(n)

                'Set the component/instance name appropriately
                Select Case cwOPTDEF.clsOptions.Instance.FeatureTreeName
                    Case 1 'Part number
                        swComp.Select2(False, Nothing)
                        swComp.Name2 = strCompKeys(n)
                        If cwOPTDEF.clsOptions.Instance.FixComponents Then
                            ' FixComponent acts on the current selection, so the component is
                            ' selected again on its own first.
                            swComp.Select2(False, Nothing)
                            objSWAssy.FixComponent()
                        End If
                    Case 2 'Label
                        swComp.Select2(False, Nothing)
                        swComp.Name2 = strLabels(n)
                        If cwOPTDEF.clsOptions.Instance.FixComponents Then
                            swComp.Select2(False, Nothing)
                            objSWAssy.FixComponent()
                        End If
                    Case 3 'RefDes
                        swComp.Select2(False, Nothing)
                        swComp.Name2 = strRefDes(n)
                        If cwOPTDEF.clsOptions.Instance.FixComponents Then
                            swComp.Select2(False, Nothing)
                            objSWAssy.FixComponent()
                        End If
                    Case Else
                        If cwOPTDEF.clsOptions.Instance.FixComponents Then
                            swComp.Select2(False, Nothing)
                            objSWAssy.FixComponent()
                        End If
                End Select
                ' When not updating, the first placed component is always fixed, whatever the
                ' FixComponents option says.
                If n = 0 And i > 0 And Not Updating Then
                    swComp.Select2(False, Nothing)
                    objSWAssy.FixComponent()
                End If

                'Add attributes to the component
                AddComponentAttribute(objSWAssy, swComp, strLabels(n), strCompKeys(n), strRefDes(n), "")

                ' In VB a Nothing string compares equal to "". So entries never filled above count
                ' as empty here, as does a single space in strInstConfig.
                If ((strInstConfig(n) = "" Or strInstConfig(n) = " ") And strConfigs(n) = "") Then
                    'Do nothing
                ElseIf cwOPTDEF.clsOptions.Instance.SetConfigurationToPart Then
                    RaiseEvent SendFeedback(langStr(602, strLabels(n), strInstConfig(n)), 0)
                    swComp.ReferencedConfiguration = strInstConfig(n)
                ElseIf cwOPTDEF.clsOptions.Instance.UseInstanceConfig Then
                    RaiseEvent SendFeedback(langStr(602, strLabels(n), strConfigs(n)), 0)
                    swComp.ReferencedConfiguration = strConfigs(n)
                ElseIf ComponentIDs(n).CADConfig <> "" Then
                    RaiseEvent SendFeedback(langStr(602, strLabels(n), strInstConfig(n)), 0)
                    swComp.ReferencedConfiguration = strInstConfig(n)
                End If

                ' The RefDes is stored as the component reference as well as in the attribute.
                swComp.ComponentReference = strRefDes(n)

                If ShowProgress Then
                    RaiseEvent SendProgress(n + 1, i)
                End If
                'Update the progress bar
                UpdateSWProgressBar(n + 1)
            Next

            EndSWProgressBar()

            ' The components were selected one by one to fix them: the selection is cleared, so the
            ' next command works on the assembly, not on the last component fixed.
            CType(objSWAssy, ModelDoc2).ClearSelection2(True)

            ' The assembly alignment is set back to the configured orientation. The value read at
            ' the start is not the one restored.
            SetCurrentAssyAlignment(CByte(CStr(cwOPTDEF.clsOptions.Instance.Orientation)))

            If CWFilename <> "" Then
                Call AddCustomProperty("", "CW_SourceFile", CWFilename)
            End If

            'Restore the system options
            objSWApp.SetUserPreferenceToggle(18, Quality)

            'Make the assembly visible
            objSWAssy.Visible = True

            ' The rebuild runs after all names, configurations and fixes are applied, so it
            ' happens once for the batch.
            objSWAssy.EditRebuild3()

            'Set the new Active SW model
            objSWModel = objSWApp.ActiveDoc

            Return True

        Catch ex As Exception
            Return False
        Finally
            Component = Nothing
            ' Clearing objSWAssy also stops its WithEvents handlers from firing for this assembly.
            objSWAssy = Nothing
        End Try
    End Function

    '******************************************************************************************************
    '*  The Closed Active Doc function is used to close the current model                          **
    '******************************************************************************************************

    Public Function CloseActiveDoc(ByVal QuitDoc As Boolean) As Boolean
        Dim FileName As String

        Try
            ' False means no model is held. It does not look up the active document.
            If objSWModel Is Nothing Then
                Return False
            Else
                FileName = objSWModel.GetTitle

                If QuitDoc Then
                    ' Both calls work by document title. objSWModel still refers to the closed
                    ' document afterwards.
                    objSWApp.QuitDoc(FileName)
                Else
                    objSWApp.CloseDoc(FileName)
                End If

                Return True
            End If
        Catch
            Return False
        End Try
    End Function

    '******************************************************************************************************
    '**  The Extrude & color function is used to extrude a block of material according to the data    **
    '**  strucure passed to it and to colour it according to the specified colours                   **
    '******************************************************************************************************
    Public Sub ExtrudeAndColour(ByVal FeatureName As String, ByVal Extrude As clsExtrusion,
                ByVal RVal As Byte, ByVal GVal As Byte, ByVal BVal As Byte, ByVal TVal As Byte, ByVal zOffsetIn As Double,
                ByVal ForceNegative As Boolean)


        Dim swFeature As Feature = Nothing
        Try
            ' An empty name is replaced, so the rename branch below always runs when a feature
            ' exists.
            If FeatureName = "" Then FeatureName = "Unknown Feature"

            'Create a variable to hold the required colour of the feature
            Dim SelDataColor As Long = RVal + (GVal * 256) + (BVal * 65536)
            ' TVal is a percentage, so 50 gives a transparency of 0.5.
            Dim MatTrans As Double = TVal / 100.0
            Dim newMatPropVal() As Double
            ' The offset stays in millimetres here. It is divided by 1000 only when passed to the
            ' API, which works in metres.
            Dim zOffset As Double = Extrude.zMin + zOffsetIn


            'If we are using trace decal copy then only need to extude in one direction and not with a reverse on bottom face because only using one face
            Dim bolReverseBottomFace As Boolean
            ' Primitives pass the negation of this flag as the direction flip, while cuts pass it
            ' unchanged. Changing it reverses the two kinds in opposite ways.
            If ForceNegative Then
                bolReverseBottomFace = False
            Else
                bolReverseBottomFace = Extrude.ExtrudePositive
            End If

            'Extrude the current data structure and assign the appropriate colour    
            Select Case Extrude.ExtrudeType
                Case clsExtrusion.enmExtrudeType.Primitive

                    ' A zero height creates no feature and falls through to the no-feature
                    ' handling below.
                    If Extrude.Height = 0 Then
                        'If there is no height then make no feature
                        swFeature = Nothing
                    Else
                        If Extrude.ClosedProfile Then
                            ' A zero offset starts at the sketch plane (start condition 0).
                            ' Anything else uses start condition 3 with the offset converted to
                            ' metres.
                            If zOffset = 0 Then
                                swFeature = objSWModel.FeatureManager.FeatureExtrusion2(True, False, Not bolReverseBottomFace, 0, 0, Extrude.Height / 1000, 0, False, False, False, False, 0, 0, False, False, _
                                                                        False, False, False, False, False, 0, 0, False)
                            Else
                                swFeature = objSWModel.FeatureManager.FeatureExtrusion2(True, False, Not bolReverseBottomFace, 0, 0, Extrude.Height / 1000, 0, False, False, False, False, 0, 0, False, False, _
                                                                        False, False, False, False, False, 3, zOffset / 1000, False)
                            End If

                            ' With decals on, the first closed primitive becomes the bottom face.
                            ' Every later one overwrites the top face, so the last one wins. The
                            ' bottom face is never reset here.
                            If useTracesDecal Then
                                If IsNothing(objBottomFace) Then
                                    objBottomFace = swFeature
                                    strBottomFaceName = FeatureName
                                Else
                                    objTopFace = swFeature
                                    strTopFaceName = FeatureName
                                End If
                            End If
                        Else
                            If zOffset = 0 Then
                                ' The thin wall thickness is LineWidth in metres, so a line width
                                ' of 0.25 gives 0.00025.
                                swFeature = objSWModel.FeatureManager.FeatureExtrusionThin2(True, False, Not bolReverseBottomFace, 0, 0, Extrude.Height / 1000, 0, False, False, False, False, 0, 0, _
                                                                            False, False, False, False, False, Extrude.LineWidth / 1000, 0, 0, 2, 0, False, 0, False, False, 0, 0, False)
                            Else
                                swFeature = objSWModel.FeatureManager.FeatureExtrusionThin2(True, False, Not bolReverseBottomFace, 0, 0, Extrude.Height / 1000, 0, False, False, False, False, 0, 0, _
                                                                            False, False, False, False, False, Extrude.LineWidth / 1000, 0, 0, 2, 0, False, 0, False, False, 3, zOffset / 1000, False)
                            End If
                        End If
                    End If

                Case clsExtrusion.enmExtrudeType.CutExtrusion

                    With Extrude
                        ' End condition 1 is used in both directions, so the 0.01 depths passed
                        ' are not the depth of the cut.
                        swFeature = objSWModel.FeatureManager.FeatureCut(True, False, .ExtrudePositive, 1, 1, 0.01, 0.01, False, False, False, _
                                                               False, 0, 0, False, False, False, False, False, False, True)
                    End With
                Case Else
                    'Extrude a new block
                    If Extrude.Height = 0 Then
                        'If there is no height then make no feature
                        swFeature = Nothing
                    Else
                        ' An open profile never produces a cut here. It leaves swFeature as
                        ' Nothing.
                        If Extrude.ClosedProfile Then
                            If zOffset = 0 Then
                                swFeature = objSWModel.FeatureManager.FeatureCut3(True, False, bolReverseBottomFace, 0, 0, Extrude.Height / 1000, 0, False, False, False, False, 0, 0, False, False, False, False, _
                                                                  False, False, False, False, False, False, 0, 0, False)
                            Else
                                swFeature = objSWModel.FeatureManager.FeatureCut3(True, False, bolReverseBottomFace, 0, 0, Extrude.Height / 1000, 0, False, False, False, False, 0, 0, False, False, False, False, _
                                                                  False, False, False, False, False, False, 3, zOffset / 1000, False)
                            End If
                        End If
                    End If
            End Select

            ' swFeature is Nothing for zero height, an open-profile cut, or a failed API call.
            ' Only IDX imports and component_outline get the sketch closed and renamed.
            If swFeature Is Nothing Then
                With cwOPTDEF.clsOptions.Instance
                    If (.IsIDXFile) Then
                        'Attempt to hide new sketch points
                        objSWModel.InsertSketch2(True)
                        'Rename this feature too
                        objSWModel.SelectedFeatureProperties(Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, True, False, FeatureName)
                    ElseIf (FeatureName.ToLower().Equals("component_outline")) Then
                        'Attempt to hide new sketch points
                        objSWModel.InsertSketch2(True)
                        'Rename this feature too
                        objSWModel.SelectedFeatureProperties(Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, True, False, FeatureName)
                    End If
                End With

            ElseIf (FeatureName <> "") Then
                'Obtain the current material properties and then update the relevant ones
                newMatPropVal = objSWModel.MaterialPropertyValues
                ' Only the colour and the transparency are replaced. Indices 3 to 6 and 8 of the
                ' current material values are passed back unchanged.
                objSWModel.SelectedFeatureProperties(SelDataColor, newMatPropVal(3), newMatPropVal(4), newMatPropVal(5), newMatPropVal(6), MatTrans, newMatPropVal(8), False, False, FeatureName)
            End If

        Catch ex As Exception
        End Try

    End Sub

    '******************************************************************************************************
    '**  The Get Active Doc Name function is used to return the current model name.                  **
    '******************************************************************************************************
    Public Function GetActiveDocName() As String

        Try
            ' Any model already held is kept. ActiveDoc is only read when none is held, so a later
            ' document switch is not seen here.
            If objSWModel Is Nothing Then objSWModel = objSWApp.ActiveDoc

            Dim PartName As String = objSWModel.GetTitle
            Dim Key As String = "."
            Dim Pref As String = ""
            Dim FileName As String

            'Strip the filename suffix of the filename
            FileName = StripSuffix(PartName, Key, Pref)
            Return FileName

        Catch
            Return ""
        End Try
    End Function

    '******************************************************************************************************
    '**  The Get Board Name function is used to return the top level board name for the active        **
    '**  assembly                                                                                      **
    '******************************************************************************************************
    Public Function GetBoardName() As String

        Dim swComp As Component2
        Dim vComponents As Object
        Dim Name As String
        Dim firstFeature As Feature
        'Need to get the Active Doc information
        Try

            If objSWModel Is Nothing Then objSWModel = objSWApp.ActiveDoc
            'Need to find the formic name.
            If objSWModel.GetType = swDocumentTypes_e.swDocASSEMBLY Then
                vComponents = CType(objSWModel, AssemblyDoc).GetComponents(False)

                ' GetComponents(False) walks components at every level, not just the top level.
                For iCount As Integer = 0 To UBound(vComponents)

                    swComp = vComponents(iCount)

                    If Not swComp Is Nothing Then
                        Name = swComp.GetPathName()


                        Dim tModel As ModelDoc2 = swComp.GetModelDoc2()

                        ' Components whose model is not loaded give Nothing and are skipped.
                        If tModel IsNot Nothing Then
                            If tModel.GetType = swDocumentTypes_e.swDocPART Then
                                firstFeature = CType(swComp.GetModelDoc2, PartDoc).FirstFeature

                                Dim com As Object
                                'Get the formic name configurable by the user (with default)
                                com = cwOPTDEF.clsOptions.Instance.GetCADFeatureName(clsBaseComponent.ComponentType.Board)

                                While Not firstFeature Is Nothing
                                    ' This is a case-sensitive substring match on the configured
                                    ' board feature name. The first part with a match anywhere in
                                    ' its feature list is taken.
                                    If firstFeature.Name.Contains(com) Then
                                        ' Only the file name without its extension is returned, so
                                        ' a component path ending in PCB1.SLDPRT gives PCB1.
                                        Name = Path.GetFileNameWithoutExtension(Name)
                                        GetBoardName = Name
                                        Exit Function
                                    End If
                                    firstFeature = firstFeature.GetNextFeature
                                End While
                            End If
                        End If
                    End If
                Next

            End If
            GetBoardName = ""
        Catch
            Return ""
        End Try
    End Function

    '******************************************************************************************************
    '**  The Get Active Doc Path function is used to return the current model file path.             **
    '******************************************************************************************************
    Public Function GetActiveDocPath() As String
        Dim FilePath As String
        Try
            If objSWModel Is Nothing Then objSWModel = objSWApp.ActiveDoc
            FilePath = objSWModel.GetPathName()
            Return FilePath
        Catch
            Return ""
        End Try
    End Function

    '******************************************************************************************************
    '**  The Reset Sketch Plane name function is used to set the persistent sketch plane name to     **
    '**  an empty string                                                                               **
    '******************************************************************************************************
    Public Sub ResetSketchPlaneName()
        SketchPlaneName = ""
    End Sub

End Class
