' Measures the extent of components and features along the board normal and adds boards, layers
' and thermal properties to an ECAD data model built from a SolidWorks document. GetZRange and
' GetZRange2 read a six-value bounding box (min X, Y, Z, then max X, Y, Z), take the axis chosen
' by AssyAlignment or an orientation code, and return an ordered min/max pair. AddBoardtoObjECAD
' creates the first board layer and board when none exist, merges later board geometry into that
' board, flushes cached holes into it, and re-registers the board in the database when an add-on
' export option is set. AddLayertoObjECAD and SetUDTPropertiesFromThermalOptions fill layers and
' component properties from feature names and option tables.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Constants
Imports cwUDTDEF
Imports cwOPTDEF
Imports swconst = SolidWorks.Interop.swconst
Imports sldworks = SolidWorks.Interop.sldworks
Imports SolidWorks
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorksTools
Imports cwUDTTreeCtl
Imports cwLanguage.clsLanguage
Imports System.Drawing
Imports System.Runtime.InteropServices

Partial Public Class clsSWFunc

#Region "Private Members"

#End Region


#Region "Private Methods"

    ''' <summary>
    ''' Returns False only when no box can be read. If neither branch applies (not an assembly part
    ''' of the listed kinds, and no feature), it returns True with both outputs at 0.
    ''' </summary>
    Private Function GetZRange(ByRef objCurrentComponent As SolidWorks.Interop.sldworks.Component2, ByRef swFeature As Feature, ByVal GeometryType As cwUDTDEF.clsBaseComponent.ComponentType, ByVal IsAssy As Boolean, ByRef ZMaxVal As Double, ByRef ZMinVal As Double, Optional ByVal CptOrientation As Byte = 0, Optional ByVal BoardOrientation As Byte = 0) As Boolean
        Dim varValue As Object = Nothing
        Dim ZPos As Double
        Dim ZNeg As Double
        Dim swFeatTemp As Feature
        ' Results are rounded to 6 decimals, while GetZRange2 rounds to 4.
        Dim nPrecisionZ As Integer = 6

        If ((IsAssy = True) And (GeometryType = clsBaseComponent.ComponentType.cwtSMTResistor Or
                                 GeometryType = clsBaseComponent.ComponentType.cwtTHTResistor Or
                                 GeometryType = clsBaseComponent.ComponentType.cwtCapacitorElectrolytic Or
                                 GeometryType = clsBaseComponent.ComponentType.cwtCapacitorMultilayer)) Then
            ' In the SolidWorks API, Component2.GetBox(False, True) leaves out reference planes,
            ' includes sketches and returns the box in metres in assembly space. The factor 1000
            ' below converts each bound to millimetres.
            varValue = objCurrentComponent.GetBox(False, True)

            ' This branch reads the box from a component, so it checks for DBNull as well as
            ' Nothing. The feature branch further down checks only for Nothing.
            If varValue Is Nothing OrElse varValue Is DBNull.Value Then
                GetZRange = False
                Exit Function
            End If

            ' AssyAlignment picks which box axis counts as the board normal: 2 or 5 selects Y
            ' (indices 1 and 4), 3 or 6 selects X, and 1 or 4 selects Z. Any other value leaves
            ' ZNeg and ZPos at 0.
            Select Case AssyAlignment
                Case 2, 5
                    ZNeg = varValue(1) * 1000
                    ZPos = varValue(4) * 1000
                Case 3, 6
                    ZNeg = varValue(0) * 1000
                    ZPos = varValue(3) * 1000
                    'Default: zAxis
                Case 1, 4
                    ZNeg = varValue(2) * 1000
                    ZPos = varValue(5) * 1000
            End Select

            ' The two bounds are swapped if needed, so that ZMaxVal is never less than ZMinVal.
            If ZPos < ZNeg Then
                Dim ZTemp As Double = ZPos
                ZPos = ZNeg
                ZNeg = ZTemp
            End If
        ElseIf Not (swFeature Is Nothing) Then 'This is a solidworks connector or a solidworks component
            ' A sketch (ProfileFeature) has no solid extent of its own. The code therefore looks
            ' for the feature that owns it. If that owner is also a sketch, it falls back to the
            ' sketch's first parent.
            If swFeature.GetTypeName = "ProfileFeature" Then
                swFeatTemp = swFeature.GetOwnerFeature
                If Not swFeatTemp Is Nothing Then
                    If swFeatTemp.GetTypeName = "ProfileFeature" Then
                        swFeatTemp = swFeature.GetParents(0)
                    End If

                End If

                If swFeatTemp Is Nothing Then
                    swFeature.GetBox(varValue)
                Else
                    ' The owning feature's box is used only for these solid or sheet-metal feature
                    ' types. For any other owner, the box of the sketch itself is kept.
                    If swFeatTemp.GetTypeName = "Extrusion" Or swFeatTemp.GetTypeName = "Cut" Or swFeatTemp.GetTypeName = "Boss" Or swFeatTemp.GetTypeName = "SMBaseFlange" Then
                        swFeatTemp.GetBox(varValue)
                    Else
                        swFeature.GetBox(varValue)
                    End If
                End If

                swFeatTemp = Nothing
            Else
                swFeature.GetBox(varValue)
            End If

            If varValue Is Nothing Then
                GetZRange = False
                Exit Function
            End If

            ' In this branch the box values are not multiplied by 1000. Both corners go straight
            ' to ModeltoGlobalCoords.
            Dim XMin As Double = varValue(0)
            Dim YMin As Double = varValue(1)
            ZNeg = varValue(2)
            Dim XMax As Double = varValue(3)
            Dim YMax As Double = varValue(4)
            ZPos = varValue(5)
            ' Orientation precedence: a component orientation wins over a board orientation, and 0
            ' means the default. The same code is applied to both corners.
            If CptOrientation <> 0 Then   'Orientation specified - apply for this component
                Me.ModeltoGlobalCoords(objCurrentComponent, XMin, YMin, ZNeg, CptOrientation)
                Me.ModeltoGlobalCoords(objCurrentComponent, XMax, YMax, ZPos, CptOrientation)
            ElseIf BoardOrientation <> 0 Then
                Me.ModeltoGlobalCoords(objCurrentComponent, XMin, YMin, ZNeg, BoardOrientation)
                Me.ModeltoGlobalCoords(objCurrentComponent, XMax, YMax, ZPos, BoardOrientation)
            Else    'No Orientation specified - use default orientation
                Me.ModeltoGlobalCoords(objCurrentComponent, XMin, YMin, ZNeg, 0)
                Me.ModeltoGlobalCoords(objCurrentComponent, XMax, YMax, ZPos, 0)
            End If

            ' The transform can put the original max corner below the min corner, so the two
            ' values are ordered again.
            If ZPos < ZNeg Then
                Dim ZTemp As Double = ZPos
                ZPos = ZNeg
                ZNeg = ZTemp
            End If
        End If
        ZMaxVal = Math.Round(ZPos, nPrecisionZ)
        ZMinVal = Math.Round(ZNeg, nPrecisionZ)
        GetZRange = True
    End Function

    ''' <summary>
    ''' Coords is passed ByRef. When the caller passes Nothing, the box read here is stored back
    ''' into it, so the caller can reuse it on a later call. For types outside the listed four, the
    ''' function returns True with both values at 0.
    ''' </summary>
    Private Function GetZRange2(ByRef objCurrentComponent As SolidWorks.Interop.sldworks.Component2, ByVal GeometryType As cwUDTDEF.clsBaseComponent.ComponentType, ByVal IsAssy As Boolean, ByRef ZMaxVal As Double, ByRef ZMinVal As Double, ByRef Coords() As Double, Optional ByVal BoardOrientation As Byte = 0) As Boolean

        Dim ZPos As Double
        Dim ZNeg As Double
        Dim nPrecisionZ As Integer = 4

        If GeometryType = clsBaseComponent.ComponentType.cwtSMTResistor Or
                                      GeometryType = clsBaseComponent.ComponentType.cwtCapacitorElectrolytic Or
                                      GeometryType = clsBaseComponent.ComponentType.cwtCapacitorMultilayer Or
                                      GeometryType = clsBaseComponent.ComponentType.cwtIntegratedCircuit Then

            Dim objSelectedComponent As SolidWorks.Interop.sldworks.Component2 = objCurrentComponent

            Dim objCurrentPartDoc As SolidWorks.Interop.sldworks.PartDoc
            ' With no component, the box comes from the active document, read as a part. Any
            ' exception raised while reading makes the function return False.
            If IsNothing(Coords) Then
                Try
                    If objSelectedComponent Is Nothing Then
                        objCurrentPartDoc = objSWApp.ActiveDoc   'For Parts
                        Coords = objCurrentPartDoc.GetPartBox(True)
                    Else
                        Coords = objCurrentComponent.GetBox(False, True)
                    End If
                Catch
                    GetZRange2 = False
                    Exit Function
                End Try
            End If

            If Coords Is Nothing Then
                GetZRange2 = False
                Exit Function
            End If

            Dim LengthX0 As Double = Coords(0)
            Dim LengthY0 As Double = Coords(1)
            ZNeg = Coords(2)
            Dim LengthX1 As Double = Coords(3)
            Dim LengthY1 As Double = Coords(4)
            ZPos = Coords(5)

            ' With no board orientation, the axis comes from AssyAlignment and is scaled by 1000.
            ' For example, with alignment 1 and Z bounds 0.0016 and 0.0032, the result is 1.6 and
            ' 3.2. Any other alignment value leaves ZNeg and ZPos as the raw Z bounds, unscaled.
            If BoardOrientation = 0 Then
                Select Case AssyAlignment
                    Case 2, 5
                        ZNeg = LengthY0 * 1000
                        ZPos = LengthY1 * 1000
                    Case 3, 6
                        ZNeg = LengthX0 * 1000
                        ZPos = LengthX1 * 1000
                        'Default: zAxis
                    Case 1, 4
                        ZNeg = ZNeg * 1000
                        ZPos = ZPos * 1000
                End Select

            Else
                ' With a board orientation, the same axis choice is made from that code, but no
                ' scaling happens here. Only the integrated-circuit case is scaled afterwards.
                Select Case BoardOrientation
                    Case 2, 5
                        ZNeg = LengthY0
                        ZPos = LengthY1
                    Case 3, 6
                        ZNeg = LengthX0
                        ZPos = LengthX1
                        'Default: zAxis
                    Case 1, 4
                        ZNeg = ZNeg
                        ZPos = ZPos
                End Select
            End If

            If ZPos < ZNeg Then
                Dim ZTemp As Double = ZPos
                ZPos = ZNeg
                ZNeg = ZTemp
            End If
        End If

        ' Because of this step, integrated-circuit results are in the same scaled units whether or
        ' not a board orientation was given.
        If GeometryType = clsBaseComponent.ComponentType.cwtIntegratedCircuit And BoardOrientation <> 0 Then
            ZNeg = ZNeg * 1000
            ZPos = ZPos * 1000
        End If

        ZMaxVal = Math.Round(ZPos, nPrecisionZ)
        ZMinVal = Math.Round(ZNeg, nPrecisionZ)
        GetZRange2 = True

    End Function

    'Gets orientation to write the board around
    Private Function ModeltoAssyRotation2(ByRef objComponent As Component2) As Double

        Dim xPos As Double
        Dim yPos As Double
        Dim zPos As Double
        Dim xTemp As Double
        Dim yTemp As Double
        Dim zTemp As Double
        Dim objLine As cwUDTDEF.clsLineSegment = New clsLineSegment
        Dim sCompName As String
        ModeltoAssyRotation2 = 0

        ' This call runs before On Error is set, so a failure here reaches the caller instead of
        ' returning 0.
        Dim nCompOrientation As Byte = GetComponentOrientation(objComponent, False)
        On Error GoTo cw_ErrorHandler
        ' The origin and a unit direction point are set per orientation: +Y for Top and Side, -Z
        ' for Front. An unmatched orientation leaves all six values at 0, so both transformed
        ' points coincide.
        Select Case nCompOrientation
            Case cwUDTDEF.clsComponent.enmOrientation.Top
                xPos = 0
                yPos = 0
                zPos = 0
                xTemp = 0
                yTemp = 1
                zTemp = 0
            Case cwUDTDEF.clsComponent.enmOrientation.Front
                xPos = 0
                yPos = 0
                zPos = 0
                xTemp = 0
                yTemp = 0
                zTemp = -1
            Case cwUDTDEF.clsComponent.enmOrientation.Side
                xPos = 0
                yPos = 0
                zPos = 0
                xTemp = 0
                yTemp = 1
                zTemp = 0
        End Select

        sCompName = objComponent.Name

        ' Both points go through the same model-to-global transform. The line between them then
        ' gives the in-plane direction of the chosen axis after the component's placement.
        Me.ModeltoGlobalCoords2(objComponent, xPos, yPos, zPos, True)
        Me.ModeltoGlobalCoords2(objComponent, xTemp, yTemp, zTemp, True)

        ' The line runs from the transformed direction point to the transformed origin, using only
        ' X and Y. Rounding to 6 decimals removes tiny transform noise before the angle is taken.
        objLine.x1 = Math.Round(xTemp, 6)
        objLine.y1 = Math.Round(yTemp, 6)
        objLine.x2 = Math.Round(xPos, 6)
        objLine.y2 = Math.Round(yPos, 6)

        ' The absolute angle is reversed and turned by -90 degrees, then wrapped. For example,
        ' AbsAngle 0 gives 270, and AbsAngle 300 gives -30, which becomes 330.
        Dim objAngle As Double = 360 - objLine.AbsAngle
        objAngle -= 90
        If objAngle < 0 Then
            objAngle += 360
        End If
        If objAngle > 359 Then objAngle -= 360

        ModeltoAssyRotation2 = objAngle
        Exit Function

cw_ErrorHandler:
        ModeltoAssyRotation2 = 0

    End Function

    ''' <summary>
    ''' Setting parentobjECAD first links the geometry to the model before any layer or board is
    ''' built from it.
    ''' </summary>
    Private Sub AddBoardtoObjECAD(ByRef objECAD As clsUDTDEF, ByRef objGeometryIn As cwUDTDEF.clsBaseComponent)

        Dim objBoard As cwUDTDEF.clsBoard
        Dim objLayer As cwUDTDEF.clsLayer
        Dim nExtr As Integer
        Dim nPrecision As Integer = 4

        objGeometryIn.parentobjECAD = objECAD

        ' Only the first call creates a layer. Its height is the spread between BoardZMax and
        ' BoardZMin. When both are 0, the shape's own height is used if a shape exists.
        If objECAD.nLayers = 0 Then
            objLayer = objECAD.AddLayer
            objLayer.type = clsLayer.layerType.cwBoardLayer
            objLayer.name = cwLanguage.clsLanguage.langStr(1501) & " " & objECAD.nLayers
            objLayer.number = objECAD.nLayers
            objLayer.height = Math.Round(BoardZMax - BoardZMin, nPrecision)
            If BoardZMax = 0 And BoardZMin = 0 Then
                If Not IsNothing(objGeometryIn.Shape) Then
                    objLayer.height = objGeometryIn.Shape.Height
                End If
            End If
        End If

        'Add a board if necessary
        Dim id As String
        Dim swDocID As String
        Dim filepath As String
        ' The first board call creates the board and its single instance. Later calls do not
        ' create new boards: they append each extrusion of the new geometry to board 0's shape.
        If objECAD.nBoards = 0 Then
            objBoard = objECAD.AddBoard
            ' This drops a 7-character ending such as ".sldprt", so "Board.sldprt" becomes
            ' "Board". It runs only when the ID contains ".sld" in any case and is longer than 7
            ' characters.
            If objGeometryIn.ID.ToLower.Contains(".sld") And Len(objGeometryIn.ID) > 7 Then
                objGeometryIn.ID = Left(objGeometryIn.ID, Len(objGeometryIn.ID) - 7)
            End If
            objBoard.Name = objGeometryIn.ID
            objBoard.AddInstance()
            objBoard.Shape = objGeometryIn.Shape
            ' The board shape is placed at height 0 and marked as on top, as the reference for the
            ' other layers.
            objBoard.Shape.Zpos = 0
            objBoard.Shape.OnTop = True
            ' The board's thickness, as the readers give it: that of the board layer.
            objBoard.Height = objECAD.Layers(0).height
        Else
            objBoard = objECAD.Boards(0)
            Dim objInstance As cwUDTDEF.clsInstance = objBoard.Instances(0)
            For nExtr = 0 To objGeometryIn.Shape.nExtrusions - 1
                objBoard.Shape.AddExistingExtrusion(objGeometryIn.Shape.Extrusions(nExtr))
            Next
        End If

        'If necessary, add holes from the cache to the board
        If Not cachedUnplatedHoles Is Nothing Then
            ' Holes cached before any board existed are added now and the cache is cleared. This
            ' way each cached set is applied only once.
            AddHolestoObjECAD(objECAD, cachedUnplatedHoles, Me.objModifiedHolesList.listNonPlatedHoles, False)
            cachedUnplatedHoles = Nothing
        End If
        If Not cachedPlatedHoles Is Nothing Then
            AddHolestoObjECAD(objECAD, cachedPlatedHoles, Me.objModifiedHolesList.listPlatedHoles, True)
            cachedPlatedHoles = Nothing
        End If

        ' The ID has already had its extension stripped above, so ".sldprt" is appended again to
        ' form the document path used for the database and PLM lookups.
        id = System.IO.Path.GetFileNameWithoutExtension(objGeometryIn.ID)
        filepath = objGeometryIn.ID & ".sldprt"
        swDocID = ""
        Dim cache As String = ""

        ' Any entry already stored under this document name is deleted before the board is added
        ' again. This avoids a duplicate entry for repeated exports. The two option branches
        ' differ only in how the PLM ID is fetched.
        If clsOptions.Instance.IsSwXDotWorks And clsOptions.Instance.AddOnExport Then
            Me.objDatabase.GetPLMIDForDocument(id, swDocID, True)
            Me.objDatabase.GetCachePathForDocument(id, cache, True)
            If swDocID <> "" Or cache <> "" Then
                Me.objDatabase.DeleteComponent2(id, True)
            End If
            objECAD.Boards(0).Name = id
            objECAD.Boards(0).CADPath = objGeometryIn.ID & ".sldprt"
            If clsOptions.Instance.SW3DExperienceState = 1 Then
                swDocID = objSWApp.GetFilePLMID(filepath)
            Else
                ' "Temp" is the document ID used whenever no real PLM ID is requested.
                swDocID = "Temp"
            End If
            objECAD.Boards(0).swDocID = swDocID
            Me.objDatabase.AddBoardComponent(objECAD.Boards(0), swDocID, "")
        ElseIf clsOptions.Instance.Is3DEXPConnector And clsOptions.Instance.AddOnExport Then
            Me.objDatabase.GetPLMIDForDocument(id, swDocID, True)
            Me.objDatabase.GetCachePathForDocument(id, cache, True)
            If swDocID <> "" Or cache <> "" Then
                Me.objDatabase.DeleteComponent2(id, True)
            End If

            objECAD.Boards(0).Name = id
            objECAD.Boards(0).CADPath = objGeometryIn.ID & ".sldprt"
            If clsOptions.Instance.SW3DExperienceState = 1 Then
                swDocID = Me.GetFileConfigPLMID(filepath)
            Else
                swDocID = "Temp"
            End If
            ' The connector lookup can return an empty value, so "Temp" is used in that case too.
            If String.IsNullOrEmpty(swDocID) Then
                swDocID = "Temp"
            End If
            objECAD.Boards(0).swDocID = swDocID
            Me.objDatabase.AddBoardComponent(objECAD.Boards(0), swDocID, "")
        End If


    End Sub


    Private Sub AddLayertoObjECAD(ByRef objECAD As clsUDTDEF, ByRef objGeometryIn As clsBaseComponent)
        Dim objLayer As clsLayer = New clsLayer
        Dim swFeatureName As String
        ' The layer name is the feature name with the CAD feature-type name removed and leading
        ' spaces trimmed. If nothing remains, the type name plus the next layer number is used,
        ' such as "<type name> 3" when two layers exist.
        swFeatureName = Replace(objGeometryIn.Name, clsOptions.Instance.GetCADFeatureName(objGeometryIn.Type), "")
        swFeatureName = swFeatureName.TrimStart(" "c)
        If swFeatureName = "" Then
            swFeatureName = clsOptions.Instance.GetCADFeatureName(objGeometryIn.Type) & " " & objECAD.nLayers + 1
        End If
        ' The layer height is taken from the top (zMax) of the first extrusion. The geometry must
        ' have at least one extrusion.
        objLayer.height = Math.Round(objGeometryIn.Shape.Extrusions(0).zMax, 6)

        Select Case objGeometryIn.Type
            Case clsBaseComponent.ComponentType.ecaCopper
                objLayer.type = clsLayer.layerType.cwCopperLayer
                objLayer.name = swFeatureName
            Case clsBaseComponent.ComponentType.ecaMask
                ' Mask features are stored as board layers, not copper layers. Any other type
                ' becomes ecaOther.
                objLayer.type = clsLayer.layerType.cwBoardLayer
                objLayer.name = swFeatureName
            Case Else
                objLayer.type = clsLayer.layerType.ecaOther
                objLayer.name = swFeatureName
        End Select

        objECAD.AddLayerAtHeight(objLayer) 'Insert layer at correct height
    End Sub

    ''' <summary>
    ''' Matches the four prefixes in any letter case. For example, "pcb.Width" returns True, and an
    ''' empty name returns False.
    ''' </summary>
    Private Function IsPADSProperty(ByVal ECADPropName As String) As Boolean
        If ECADPropName = "" Then
            IsPADSProperty = False
        Else
            IsPADSProperty = (ECADPropName.ToUpper.StartsWith("PARTTYPE.") Or
                                                 ECADPropName.ToUpper.StartsWith("PART.") Or
                                                 ECADPropName.ToUpper.StartsWith("DECAL.") Or
                                                 ECADPropName.ToUpper.StartsWith("PCB."))
        End If
    End Function

    ''' <summary>
    ''' The option arrays are parallel: entry i of each array describes the same property.
    ''' </summary>
    Private Sub SetUDTPropertiesFromThermalOptions(ByVal objComponent As cwUDTDEF.clsBaseComponent, ByVal swComp As SolidWorks.Interop.sldworks.Component2)
        Dim propSwNames() As String = Nothing
        Dim propSwValues() As String = Nothing
        Dim propEcadNames() As String = Nothing
        Dim currentUDTProperty() As String = Nothing
        Dim swPropertyValue As String = ""
        Dim swModDoc As sldworks.ModelDoc2 = Nothing
        Dim propUnit() As String = Nothing

        'do for each property
        clsOptions.Instance.GetThermalPropertyOptions(objComponent.Type = clsBaseComponent.ComponentType.cwtIntegratedCircuit, propSwNames, propEcadNames, currentUDTProperty, propSwValues, propUnit)

        If propSwNames Is Nothing = False Then
            For iCount As Integer = 0 To propSwNames.Length - 1
                ' An entry is used only when it has both an ECAD name and a SolidWorks property
                ' name, and the ECAD name is not a PADS-style property.
                If propEcadNames(iCount) <> "" And currentUDTProperty(iCount) <> "" And IsPADSProperty(propEcadNames(iCount)) = False Then
                    swPropertyValue = ""
                    swModDoc = swComp.GetModelDoc2
                    If Not swModDoc Is Nothing Then
                        ' The empty configuration name reads the document-level custom property,
                        ' not one tied to a configuration.
                        swPropertyValue = swModDoc.CustomInfo2("", currentUDTProperty(iCount))
                    End If
                    ' When the model has no value, the option's default value is used. The unit is
                    ' appended only to a non-empty value, so an empty value is still added as an
                    ' empty property.
                    If swPropertyValue = "" Then swPropertyValue = propSwValues(iCount)
                    If swPropertyValue <> "" Then
                        swPropertyValue = swPropertyValue & propUnit(iCount)
                    End If
                    objComponent.AddProperty(propEcadNames(iCount), swPropertyValue)
                End If
            Next
        End If

    End Sub

#End Region

End Class
