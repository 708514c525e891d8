' Builds the ECAD model's first board from SolidWorks components. For each component it finds or
' adds a component record, appends an instance, and places that instance in x, y, layer, z and
' rotation. It also keeps the shared RefDesList and IndexerList of reference designators.
' AddComponenttoObjECAD collects names and part numbers, calls SetZHeightAndLayer, applies
' offsets, checks the library and records designators, using the "UK" placeholder when none is
' known. GenerateNewRefDesForUnknownComponentInstances later replaces each "UK" with the next free
' number for a prefix, based on what RefDesList already holds. ComponentInLibrary reads library
' offsets and issues and registers the next designator for a component.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports System.Runtime.InteropServices
Imports SolidWorksTools
Imports SolidWorksTools.File
Imports Microsoft.Win32
Imports System.IO
Imports System.Text.RegularExpressions
Imports cwUDTDEF
Imports cwEDMDUDT
Imports System.ComponentModel
Imports System.Windows.Forms

Partial Public Class clsSWFunc


    ''' <summary>
    ''' Adds one SolidWorks component to board 0 as a component plus a new instance, then reads it
    ''' back in the library and records its designator. ByRef objGeometryIn has its Shape rotation
    ''' and position changed while placing it.
    ''' </summary>
    Private Sub AddComponenttoObjECAD(ByRef objECAD As cwUDTDEF.clsUDTDEF, _
                                      ByRef objCurrentComponent As SolidWorks.Interop.sldworks.Component2, _
                                      ByRef objGeometryIn As clsBaseComponent, _
                                      ByVal IsAssy As Boolean, _
                                      ByVal ApplyOffset As Boolean, _
                                      ByVal xOffset As Double, _
                                      ByVal yOffset As Double, _
                                      ByVal RotOffset As Double, _
                                      ByVal UpsideDown As Boolean)
        ' Number of decimal places used when the extrusion height is rounded further down.
        Dim tolerance As Integer = 4
        Try
            'Add a component into the ECAD Object
            Dim objComponent As clsComponent
            Dim objInstance As clsInstance
            Dim IsNew As Boolean
            Dim HitIndex As Integer
            Dim InstanceIndex As Integer
            Dim xPos As Double
            Dim yPos As Double
            Dim Rot As Double
            Dim CompName As String = ""
            Dim CompPartNum As String = ""
            Dim RefDes As String = ""
            Dim PhysicalPath As String = ""
            Dim InstanceName As String = ""
            Dim Name As String = ""
            Dim FileFolder As String = ""
            Dim zMax As Double
            Dim zMin As Double

            If IsAssy = True Then
                'Get component attributes from Solidworks
                GetComponentAttribute(objCurrentComponent, CompName, CompPartNum, RefDes, InstanceName)
            End If

            'Get part name and config name from the Solidworks full path name
            GetComponentDetailsFromSWName(objGeometryIn.Name, Name, FileFolder)

            ' Attribute values win; the file-derived name and config folder are only fallbacks
            ' when attributes are empty or IsAssy is False.
            If CompName = "" Then
                'The component does not have a name attribute in SW - get the name from the file e.g. U1
                CompName = Name
            End If
            If CompPartNum = "" Then
                'The component does not have a part number attribute in SW - get the name from the file config name
                CompPartNum = FileFolder
            End If

            ' With this option set, the referenced configuration replaces the part number even
            ' when an attribute supplied one.
            If cwOPTDEF.clsOptions.Instance.UseConfigNames Then CompPartNum = objCurrentComponent.ReferencedConfiguration

            ' The lookup runs before the "prd" rename below, so such a component is matched under
            ' its original name but stored and exported under its first configuration name.
            objComponent = objECAD.Boards(0).GetComponentByName(CompName, CompPartNum, True, IsNew, HitIndex)
            If CompName.StartsWith("prd") Then
                CompName = CType(objCurrentComponent.GetConfigurationNames(), String())(0)
                CompPartNum = CompName
            End If

            ' A False IsNew from the lookup is what triggers adding a fresh component; HitIndex is
            ' then the index of that new last component.
            If IsNew = False Then 'This is the first instance, so we should add a new component, along with the first instance
                objComponent = objECAD.Boards(0).AddComponent()
                HitIndex = objECAD.Boards(0).nComponents - 1
                'Set the component properties
                objComponent.Name = CompName
                objComponent.PartNumber = CompPartNum
                objComponent.CADPath = objGeometryIn.ID
                objComponent.Type = objGeometryIn.Type
                objComponent.Orientation = objGeometryIn.Orientation
                ' An explicit origin is used if either coordinate is non-zero; otherwise the
                ' shape's position serves as the origin.
                If 0.0 <> objGeometryIn.OriginX Or 0.0 <> objGeometryIn.OriginY Then
                    objComponent.OriginX = objGeometryIn.OriginX
                    objComponent.OriginY = objGeometryIn.OriginY
                Else
                    objComponent.OriginX = objGeometryIn.Shape.Xpos
                    objComponent.OriginY = objGeometryIn.Shape.Ypos
                End If

                ' Thermal-option properties are set only once, when the component is first
                ' created, not for later instances.
                SetUDTPropertiesFromThermalOptions(objComponent, objCurrentComponent)
            End If

            'Add the instance
            objInstance = objComponent.AddInstance
            InstanceIndex = objComponent.nInstances - 1
            ' Zero-based position of the instance within its component; replaced by a
            ' "component::count" ID if the library matches.
            objInstance.ID = InstanceIndex

            ' For assemblies, xPos and yPos come from ModeltoGlobalCoords2. Rotation is cleared
            ' for the offset call and restored after it, so the turn is passed only as the offset
            ' argument.
            If IsAssy = True Then
                ' The outline is read in the assembly: it is taken back about the component's origin
                ' and turn, where the instance stands, before its origin coordinate system is applied.
                Dim Turn As Double = objGeometryIn.Shape.Rotation
                ModeltoGlobalCoords2(objCurrentComponent, xPos, yPos, 0.0, True)
                objGeometryIn.Shape.Rotation = 0.0
                ApplyUserDefinedOffsetXY(objGeometryIn.Shape, xPos, yPos, Turn, False)
                objGeometryIn.Shape.Rotation = Turn
            End If
            'Set the instance z,layer, xpos,ypos and rotation from the "objGeometryIn"
            SetZHeightAndLayer(objECAD, objGeometryIn, objInstance, zMax, zMin, IsAssy)
            ' User offsets are applied after layer placement, so they act on any bottom-side
            ' mirrored rotation.
            If ApplyOffset = True Then
                ApplyUserDefinedOffsetXY(objGeometryIn.Shape, xOffset, yOffset, RotOffset, UpsideDown)
            End If
            ' Instance placement is read from the shape here, before the shape is reset to the
            ' origin below.
            objInstance.Xpos = objGeometryIn.Shape.Xpos
            objInstance.Ypos = objGeometryIn.Shape.Ypos
            objInstance.Rotation = objGeometryIn.Shape.Rotation
            ' Height is stored only when the flag is set, the height is positive and a referenced
            ' configuration name exists. It is rounded to two decimals, e.g. 1.2345 becomes 1.23.
            If bringCompInstanceHeight = True And objGeometryIn.Shape.Height > 0 And _
                objCurrentComponent.ReferencedConfiguration.Length <> 0 Then
                objInstance.InstanceHeight = Math.Round(objGeometryIn.Shape.Height, 2)
            End If
            'Set the component shape
            objComponent.Shape = objGeometryIn.Shape
            objComponent.Shape.Rotation = 0.0
            objComponent.Shape.Xpos = 0.0
            objComponent.Shape.Ypos = 0.0
            If objGeometryIn.Shape.nExtrusions > 0 Then
                ' The extrusion is rebased to start at zero. For example, zMax 3.0 and zMin 1.6
                ' give zMax 1.4 and zMin 0.0.
                objComponent.Shape.Extrusions(0).zMax = Math.Round(Math.Abs(zMax - zMin), tolerance)
                objComponent.Shape.Extrusions(0).zMin = 0.0
                ' The component's height, as the readers give it: that of its extrusion.
                objComponent.Height = objComponent.Shape.Extrusions(0).zMax
            End If
            'Make sure rotation is set between 0 and 360
            If objInstance.Rotation >= 360 Then objInstance.Rotation = objInstance.Rotation - 360.0

            'Set the Part number in the Instance
            objInstance.PartNumber = CompPartNum
            ' Links the instance to the SolidWorks component name so it can be found again in the
            ' model.
            objInstance.AssociatedCADFeature = objCurrentComponent.Name

            Dim objLib As belbeLor.clsLibrary = belbeLor.clsLibrary.Instance()

            ' An attribute designator is recorded here. The later duplicate check finds this same
            ' entry, so a non-empty RefDes lands in RefDesList once.
            If RefDes <> "" Then

                Dim objRefDes As New RefDesData
                objRefDes.RefDes1 = RefDes
                objRefDes.RefDes2 = RefDes
                objRefDes.CompName = objComponent.Name
                objRefDes.InstanceNum = InstanceIndex
                RefDesList.Add(objRefDes)

                objInstance.RefDes = RefDes

                ' The prefix is only the first character, e.g. "R12" gives "R" and 12; "LED3"
                ' gives "L" with "ED3", which does not parse.
                Dim RefDesPrefix As String = RefDes.Chars(0)
                Dim RefDesIsNotInList As Boolean = False

                ' Without an IndexerList, prefix numbering is not tracked at all.
                If Not IsNothing(IndexerList) Then
                    For Each item As RefDesIndexer In IndexerList
                        If item.RefDesLetter = RefDesPrefix Then
                            ' Despite its name, this flag is set True when the prefix is already
                            ' being tracked.
                            RefDesIsNotInList = True
                            Dim stringNumberPart As String = RefDes.Substring(1)
                            ' Integer Nothing is 0, so both an unparsable suffix and a literal 0
                            ' fall into the increment branch.
                            Dim refDesNumberPart As Integer = Nothing
                            Integer.TryParse(stringNumberPart, refDesNumberPart)
                            If refDesNumberPart = Nothing Then
                                ' Example: with HighestIndex 5, "RX" raises it to 6, "R3" leaves
                                ' it at 5 and "R8" sets it to 8.
                                item.HighestIndex = item.HighestIndex + 1
                            Else
                                If item.HighestIndex + 1 > refDesNumberPart Then
                                Else
                                    item.HighestIndex = refDesNumberPart
                                End If
                            End If
                            Exit For
                        End If
                    Next
                    ' A prefix seen for the first time starts tracking at its own number, or at 1
                    ' when the suffix does not parse or is 0.
                    If RefDesIsNotInList = False Then
                        Dim refdesIndex As New RefDesIndexer
                        Dim stringNumberPart As String = RefDes.Substring(1)
                        refdesIndex.RefDesLetter = RefDesPrefix
                        Integer.TryParse(stringNumberPart, refdesIndex.HighestIndex)
                        If refdesIndex.HighestIndex = Nothing Then refdesIndex.HighestIndex = 1
                        IndexerList.Add(refdesIndex)
                    End If
                End If

            End If
            'SET the 3DEXPERIENCE Document ID
            If cwOPTDEF.clsOptions.Instance.IsSwXDotWorks And cwOPTDEF.clsOptions.Instance.AddOnExport Then
                Dim swDocID As String = ""
                If cwOPTDEF.clsOptions.Instance.SW3DExperienceState = 1 Then
                    swDocID = objSWApp.GetFilePLMID(objComponent.CADPath)
                Else
                    swDocID = "Temp"
                End If
                objComponent.swDocID = swDocID
            ElseIf cwOPTDEF.clsOptions.Instance.Is3DEXPConnector And cwOPTDEF.clsOptions.Instance.AddOnExport Then
                Dim swDocID As String = ""
                If cwOPTDEF.clsOptions.Instance.SW3DExperienceState = 1 Then
                    swDocID = GetFileConfigPLMID(objComponent.CADPath)
                Else
                    swDocID = "Temp"
                End If
                objComponent.swDocID = swDocID
            End If

            'If Part configuration is revised will cause IsInLibrary = False
            'This is only necessary if the database was matched against the exported file properties
            Dim blnMatchFileProps As Boolean = cwOPTDEF.clsOptions.Instance.AddOnExport
            Dim blnMatchSubstring As Boolean = False
            Dim blnHitFileProps As Boolean = False
            ' The shared flag is raised only around the library lookup and lowered straight after
            ' it.
            throughExportWizard = True
            Dim blnInLibrary As Boolean = objLib.IsComponentInLibrary(objComponent, blnMatchFileProps, True, blnMatchSubstring, blnHitFileProps, throughExportWizard)
            throughExportWizard = False

            ' The shape was zeroed above, so these subtractions move the instance only by offsets
            ' the library lookup placed in the shape. For example, Xpos 10 with a library Xpos of
            ' 2 gives 8.
            If blnInLibrary = True Then
                'if a part number configuration is found then adjust instance properties
                objInstance.Xpos = objInstance.Xpos - objComponent.Shape.Xpos
                objInstance.Ypos = objInstance.Ypos - objComponent.Shape.Ypos
                objInstance.Rotation = objInstance.Rotation - objComponent.Shape.Rotation
                ' The count includes the instance just added, so the suffix is one-based, e.g. ID
                ' 7 with three instances gives "7::3".
                objInstance.ID = objComponent.ID & "::" & objComponent.Instances.Count.ToString

            End If

            'Local refdes management
            If objInstance.RefDes = "" Then
                objInstance.RefDes = "UK"
                Dim objRefDes As New RefDesData
                objRefDes.RefDes1 = "UK"
                objRefDes.RefDes2 = "UK"
                objRefDes.CompName = objComponent.Name
                objRefDes.InstanceNum = InstanceIndex
                RefDesList.Add(objRefDes)

                Dim newRefDes As New RefDesData
                newRefDes.RefDes1 = "UK"
                newRefDes.RefDes2 = "UK"
                newRefDes.CompName = objComponent.Name
                newRefDes.InstanceNum = InstanceIndex
                RefDesList.Add(newRefDes)

            Else
                Dim objRefDes As New RefDesData
                objRefDes.RefDes1 = objInstance.RefDes
                objRefDes.RefDes2 = objInstance.RefDes
                objRefDes.CompName = objComponent.Name
                objRefDes.InstanceNum = InstanceIndex

                ' Skips adding an entry that matches one already listed for this component and
                ' designator.
                Dim blnRefDesAlreadyUsed As Boolean = False
                For Each item In RefDesList
                    If item.CompName = objRefDes.CompName And _
                    item.RefDes1 = objRefDes.RefDes1 And _
                    item.RefDes2 = objRefDes.RefDes2 Then
                        blnRefDesAlreadyUsed = True
                        Exit For
                    End If
                Next
                If blnRefDesAlreadyUsed = False Then RefDesList.Add(objRefDes)

            End If

            ' Writes "CO,componentIndex,instanceIndex" back to the SolidWorks component, e.g.
            ' "CO,4,2". DoEvents keeps the UI responsive across many components.
            If IsAssy = True Then
                'Store the instance index in the assy component's attributes
                'This will help to speed up the adding of instances when exporting to MCAD
                InstanceName = "CO" & "," & HitIndex & "," & InstanceIndex
                SetComponentProperties(objSWModel, objCurrentComponent, CompName, CompPartNum, RefDes, InstanceName)
                Application.DoEvents()
            End If


        Catch e As Exception

            ' Any failure is reported in a message box and swallowed, so the caller carries on
            ' with the next component.
            MsgBox("AddComponenttoObjECAD error: " & e.ToString)

        End Try
    End Sub

    ''' <summary>
    ''' Replaces every "UK" instance designator on board 0 with its component's prefix plus one more
    ''' than the highest plain number already in RefDesList under that prefix.
    ''' </summary>
    Private Sub GenerateNewRefDesForUnknownComponentInstances(ByRef objECAD As cwUDTDEF.clsUDTDEF)
        ' current functioning as if refdes in terms ends with a numeral, not with a letter

        If objECAD.Boards(0).Components IsNot Nothing Then
            For Each comp As clsComponent In objECAD.Boards(0).Components
                For Each instance As clsInstance In comp.Instances
                    If instance.RefDes = "UK" Then
                        'check component has already a refdes prefix determined
                        If comp.RefDesPrefix = "" Then
                            'if not, obtain existing refdes prefix from existing instances of the component in the board, if any
                            Dim existingPrefix As String = ""
                            ' The first instance with a real designator supplies the prefix
                            ' through its first character.
                            For Each eInstance As clsInstance In comp.Instances
                                If eInstance.RefDes <> "UK" Then
                                    existingPrefix = eInstance.RefDes
                                    Exit For
                                End If
                            Next
                            If existingPrefix = "" Then ' no instance has a refdes; try the part number prefix
                                If comp.PartNumber = "" Then
                                    comp.RefDesPrefix = "R"
                                Else
                                    ' The match runs from the first uppercase letter to the end,
                                    ' so only a lone trailing capital qualifies. For example,
                                    ' "100K" gives "K", while "CAP10" gives "CAP10", which is too
                                    ' long, so "R" is used.
                                    Dim part_number_prefix As String = Regex.Match(comp.PartNumber, "[A-Z].*").Value
                                    If part_number_prefix <> "" And part_number_prefix.Length = 1 Then
                                        comp.RefDesPrefix = part_number_prefix
                                    Else
                                        comp.RefDesPrefix = "R"
                                    End If
                                End If
                            Else 'use existing refdes prefix
                                comp.RefDesPrefix = existingPrefix.Chars(0)
                            End If
                        End If
                        'need to follow previous regex syntax, only searching for numeric part
                        Dim numberString As String = ""
                        Dim numberValue As Integer = 0
                        Dim highestInt As Integer = 0
                        ' Any entry starting with the prefix counts. The numeric part runs from
                        ' its first digit to the end, and a bare prefix counts as 0.
                        For c As Integer = 0 To RefDesList.Count - 1
                            Dim refDes1 As String = RefDesList.Item(c).RefDes1
                            If refDes1.StartsWith(comp.RefDesPrefix) Then
                                numberString = Regex.Match(refDes1, "[0-9].*").Value
                                If numberString = "" Then  'not following our refdes convention, skipped
                                    numberValue = 0
                                Else
                                    Dim isWithLetter As Boolean = False
                                    'in case of compounded alphanumeric names like 'R10A'
                                    For i As Integer = 0 To numberString.Length - 1
                                        ' Suffixes such as "10A" are left out of the maximum, so
                                        ' "R1", "R4" and "R10A" give a highest of 4 and a new
                                        ' "R5".
                                        If Char.IsLetter(numberString.Chars(i)) Then
                                            isWithLetter = True
                                            Exit For
                                        End If
                                    Next
                                    If isWithLetter Then
                                        Continue For ' can skip this refDes to evaluate
                                    Else
                                        numberValue = CType(numberString, Integer)
                                    End If
                                End If
                                If numberValue > highestInt Then highestInt = numberValue
                            End If
                        Next
                        ' The new designator's number is one above the highest found for this
                        ' prefix.
                        Dim new_refdes As String = comp.RefDesPrefix & (highestInt + 1).ToString
                        instance.RefDes = new_refdes
                        'chng the refdes for th database
                        For c As Integer = 0 To RefDesList.Count - 1
                            If RefDesList.Item(c).RefDes1 = "UK" And _
                                comp.Name = RefDesList.Item(c).CompName Then
                                RefDesList.Item(c).RefDes1 = new_refdes
                                RefDesList.Item(c).RefDes2 = new_refdes

                                RefDesList.Item(c + 1).RefDes1 = new_refdes
                                RefDesList.Item(c + 1).RefDes2 = new_refdes
                                Exit For
                            End If
                        Next
                    End If
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Works out top or bottom side, layer and z offset for an instance from its first extrusion.
    ''' It passes that extrusion's zMax and zMin back to the caller. With no extrusion, the instance
    ''' is on top at layer 0 with Zpos 0.
    ''' </summary>
    Private Sub SetZHeightAndLayer(ByRef objECAD As cwUDTDEF.clsUDTDEF, ByRef objGeometryIn As clsBaseComponent, ByRef objInstance As clsInstance, ByRef zMax As Double, ByRef zMin As Double, ByVal IsAssy As Boolean)
        'Set the instance z,layer, xpos,ypos and rotation from the "objGeometryIn"
        Dim modelzMin As Double
        Dim nLayer As Integer
        Dim InstanceLayer As Integer
        Dim modelzMax As Double
        Dim Tol As Double
        Dim LayerZMax As Double
        Dim LayerZMin As Double
        Dim Zpos As Double
        Dim modelzMid As Double
        If objGeometryIn.Shape.nExtrusions > 0 Then
            zMax = objGeometryIn.Shape.Extrusions(0).zMax
            zMin = objGeometryIn.Shape.Extrusions(0).zMin
            ' Middle of the part's height, e.g. zMin 1.6 and zMax 3.0 give 2.3.
            modelzMid = ((zMax - zMin) / 2) + zMin

            ' And binds tighter than Or. The part is on top when its middle lies on the far side
            ' of the board centre from zero, e.g. centre 0.8 and middle 2.3.
            If BoardZCtr >= 0 And modelzMid > BoardZCtr Or BoardZCtr < 0 And modelzMid < BoardZCtr Then
                objInstance.OnTop = True

                ' Top parts are placed by their lowest z, rounded to five decimals so that values
                ' equal to a layer top compare exactly.
                modelzMin = Math.Round(zMin, 5)
                For nLayer = 0 To objECAD.nLayers - 1
                    LayerZMax = Math.Round(objECAD.LayerZmax(nLayer), 5)
                    LayerZMin = Math.Round(objECAD.LayerZmin(nLayer), 5)
                    ' Sitting exactly on a layer top puts the part on that layer with no gap.
                    If modelzMin = LayerZMax Then
                        InstanceLayer = nLayer
                        Zpos = 0
                        Exit For
                    ElseIf modelzMin > LayerZMin And modelzMin < LayerZMax Then
                        If nLayer = 0 Then InstanceLayer = 0 Else InstanceLayer = nLayer - 1
                        Zpos = Math.Round(modelzMin - LayerZMax, 6)
                        Exit For
                    ElseIf nLayer = objECAD.nLayers - 1 Then
                        If modelzMin > LayerZMax Then
                            InstanceLayer = nLayer
                            Zpos = Math.Round(modelzMin - LayerZMax, 6)
                        End If
                        Exit For
                    End If
                Next

            Else
                objInstance.OnTop = False

                If objGeometryIn.Type = clsBaseComponent.ComponentType.BOTTOM_ROTATING Or _
                    objGeometryIn.Type = clsBaseComponent.ComponentType.TOP_ROTATING Then
                    ' Rotating bottom parts get a mirrored turn, e.g. 90 becomes 270, and a
                    ' reflected outline; other bottom parts lose their rotation.
                    objGeometryIn.Shape.Rotation = 360.0 - objGeometryIn.Shape.Rotation
                    objGeometryIn.Shape.Extrusions(0).Reflect(IsAssy)
                Else
                    objGeometryIn.Shape.Rotation = 0.0
                End If

                ' Bottom parts are placed by their highest z against layer bottoms, and a part
                ' below gets a positive gap.
                modelzMax = Math.Round(zMax, 5)
                For nLayer = 0 To objECAD.nLayers - 1
                    LayerZMax = Math.Round(objECAD.LayerZmax(nLayer), 5)
                    LayerZMin = Math.Round(objECAD.LayerZmin(nLayer), 5)
                    If modelzMax = LayerZMin Then
                        InstanceLayer = nLayer
                        Zpos = 0
                        Exit For
                    ElseIf modelzMax > LayerZMin And modelzMax < LayerZMax Then
                        If nLayer = objECAD.nLayers - 1 Then
                            InstanceLayer = nLayer
                            Zpos = Math.Round(LayerZMin - modelzMax, 6)
                        Else
                            InstanceLayer = nLayer + 1
                            Zpos = Math.Round(LayerZMax - modelzMax, 6)
                        End If
                        Exit For
                    ElseIf nLayer = 0 Then
                        If modelzMax < LayerZMin Then
                            InstanceLayer = 0
                            Zpos = Math.Round(LayerZMin - modelzMax, 6)
                        End If
                        Exit For
                    End If
                Next
            End If

        Else
            objInstance.OnTop = True
        End If

        'If model middle z is > then board middle z then the instance is on Top
        'If model middle z is < then board middle z then the instance is on Bottom

        If objECAD.nLayers = 1 And cwOPTDEF.clsOptions.Instance.IgnoreBelowBoardSurface Then
            'For singles layer boards the instance should never be below the board.
            If Zpos < 0.0 Then Zpos = 0.0
        End If

        objInstance.Layer = InstanceLayer
        objInstance.Zpos = Zpos

    End Sub
    ''' <summary>
    ''' Same placement as SetZHeightAndLayer, but top or bottom is decided from board 0's own
    ''' extrusion within 0.0001. A part whose top reaches the board top is on top, and one whose top
    ''' is at or below the board bottom is underneath.
    ''' </summary>
    Private Sub SetZHeightAndLayer_New(ByRef objECAD As cwUDTDEF.clsUDTDEF, ByRef objGeometryIn As clsBaseComponent, ByRef objInstance As clsInstance, ByRef zMax As Double, ByRef zMin As Double, ByVal IsAssy As Boolean)
        'Set the instance z,layer, xpos,ypos and rotation from the "objGeometryIn"
        Dim modelzMin As Double
        Dim nLayer As Integer
        Dim InstanceLayer As Integer
        Dim modelzMax As Double
        Dim Tol As Double
        Dim tolerance As Double = 0.0001
        Dim LayerZMax As Double
        Dim LayerZMin As Double
        Dim Zpos As Double
        Dim modelzMid As Double
        If objGeometryIn.Shape.nExtrusions > 0 Then
            zMax = objGeometryIn.Shape.Extrusions(0).zMax
            zMin = objGeometryIn.Shape.Extrusions(0).zMin

            ' Example with a board from 0 to 1.6: a part from 1.6 to 3.0 is on top, and one from
            ' -2 to 0 is underneath.
            If zMax >= (objECAD.Boards(0).Shape.Extrusions(0).zMax) Or Math.Abs(zMax - objECAD.Boards(0).Shape.Extrusions(0).zMax) < tolerance Then
                objInstance.OnTop = True

                modelzMin = Math.Round(zMin, 5)
                For nLayer = 0 To objECAD.nLayers - 1
                    LayerZMax = Math.Round(objECAD.LayerZmax(nLayer), 5)
                    LayerZMin = Math.Round(objECAD.LayerZmin(nLayer), 5)
                    If modelzMin = LayerZMax Then
                        InstanceLayer = nLayer
                        Zpos = 0
                        Exit For
                    ElseIf modelzMin > LayerZMin And modelzMin < LayerZMax Then
                        If nLayer = 0 Then InstanceLayer = 0 Else InstanceLayer = nLayer - 1
                        Zpos = Math.Round(modelzMin - LayerZMax, 6)
                        Exit For
                    ElseIf nLayer = objECAD.nLayers - 1 Then
                        If modelzMin > LayerZMax Then
                            InstanceLayer = nLayer
                            Zpos = Math.Round(modelzMin - LayerZMax, 6)
                        End If
                        Exit For
                    End If
                Next

            ElseIf zMax <= (objECAD.Boards(0).Shape.Extrusions(0).zMin) Or Math.Abs(objECAD.Boards(0).Shape.Extrusions(0).zMin - zMax) < tolerance Then
                objInstance.OnTop = False

                If objGeometryIn.Type = clsBaseComponent.ComponentType.BOTTOM_ROTATING Or _
                    objGeometryIn.Type = clsBaseComponent.ComponentType.TOP_ROTATING Then
                    objGeometryIn.Shape.Rotation = 360.0 - objGeometryIn.Shape.Rotation
                    objGeometryIn.Shape.Extrusions(0).Reflect(IsAssy)
                Else
                    objGeometryIn.Shape.Rotation = 0.0
                End If

                modelzMax = Math.Round(zMax, 5)
                For nLayer = 0 To objECAD.nLayers - 1
                    LayerZMax = Math.Round(objECAD.LayerZmax(nLayer), 5)
                    LayerZMin = Math.Round(objECAD.LayerZmin(nLayer), 5)
                    If modelzMax = LayerZMin Then
                        InstanceLayer = nLayer
                        Zpos = 0
                        Exit For
                    ElseIf modelzMax > LayerZMin And modelzMax < LayerZMax Then
                        If nLayer = objECAD.nLayers - 1 Then
                            InstanceLayer = nLayer
                            Zpos = Math.Round(LayerZMin - modelzMax, 6)
                        Else
                            InstanceLayer = nLayer + 1
                            Zpos = Math.Round(LayerZMax - modelzMax, 6)
                        End If
                        Exit For
                    ElseIf nLayer = 0 Then
                        If modelzMax < LayerZMin Then
                            InstanceLayer = 0
                            Zpos = Math.Round(LayerZMin - modelzMax, 6)
                        End If
                        Exit For
                    End If
                Next
            End If

        Else
            objInstance.OnTop = True
        End If

        'If model middle z is > then board middle z then the instance is on Top
        'If model middle z is < then board middle z then the instance is on Bottom

        If objECAD.nLayers = 1 And cwOPTDEF.clsOptions.Instance.IgnoreBelowBoardSurface Then
            If Zpos < 0.0 Then Zpos = 0.0
        End If

        objInstance.Layer = InstanceLayer
        objInstance.Zpos = Zpos

    End Sub

    ''' <summary>
    ''' Returns whether the library knows the component and passes back its shape offsets. It builds
    ''' the next designator for the library prefix, or "R" when unmatched, and adds it to
    ''' RefDesList.
    ''' </summary>
    Private Function ComponentInLibrary(ByRef ComponentIn As clsComponent, _
                                        ByRef xOffset As Double, _
                                        ByRef yOffset As Double, _
                                        ByRef zOffset As Double, _
                                        ByRef Rotation As Double, _
                                        ByRef RefDesignator As String) As Boolean
        Dim hitIndex As Integer = 0
        Dim instanceIndex As String
        Dim instanceNumber As Integer
        Dim refDesPrefix As String
        Dim Message As String
        Try
            Dim objLib As belbeLor.clsLibrary = belbeLor.clsLibrary.Instance()
            ComponentInLibrary = objLib.IsComponentInLibrary(ComponentIn)
            'Set the component shape xyz based on the database offsets
            If ComponentInLibrary = True Then
                xOffset = ComponentIn.Shape.Xpos
                yOffset = ComponentIn.Shape.Ypos
                zOffset = ComponentIn.Shape.Zpos
                Rotation = ComponentIn.Shape.Rotation
                refDesPrefix = ComponentIn.RefDesPrefix
            Else
                xOffset = 0.0
                yOffset = 0.0
                zOffset = 0.0
                Rotation = 0.0
                refDesPrefix = "R"
            End If

            ' Here a prefix with no digits counts as 1, and non-numeric suffixes like "10A" fail
            ' TryParse and are skipped. For example, "R1", "R3" and "R" give "R4".
            For Each singleRefDes In RefDesList

                If singleRefDes.RefDes1.StartsWith(refDesPrefix) Then

                    instanceIndex = Regex.Match(singleRefDes.RefDes1, "[0-9].*").Value
                    If instanceIndex = "" Then
                        instanceNumber = 1
                    Else
                        If Not Integer.TryParse(instanceIndex, instanceNumber) Then Continue For
                    End If
                    If instanceNumber > hitIndex Then hitIndex = instanceNumber

                End If

            Next

            RefDesignator = refDesPrefix & (hitIndex + 1).ToString

            ' Only a single entry is registered here, unlike the placeholder pair used for unknown
            ' instances.
            Dim objRefDes As New RefDesData
            objRefDes.RefDes1 = RefDesignator
            objRefDes.RefDes2 = RefDesignator
            objRefDes.InstanceNum = hitIndex + 1
            objRefDes.CompName = ComponentIn.Name
            RefDesList.Add(objRefDes)

        Catch e As Exception
            ' On failure the result is False, and any ByRef outputs already assigned keep their
            ' values.
            ComponentInLibrary = False
        Finally
        End Try
    End Function

End Class
