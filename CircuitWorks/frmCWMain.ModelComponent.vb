' Pushes parsed board data into the CAD model through objCADInterface, then attaches custom
' properties to the result. ModelComponent is the main path: it picks a default orientation, reads
' colours from the options, models the body and then the pins, and adds configurations. It then
' writes the standard properties and finally the option-driven properties built by
' GetCustomPropertiesFromOptions. That builder relies on ConvertUnits to turn layer heights into
' the configured unit and on StripUnitsAndQuotes to clean existing values. The keepout functions
' name and colour a keepout before modelling it. The ModelBaseComponent overloads fill in default
' flags and forward to an overload that takes more parameters.
Imports System.Drawing.Printing
Imports System.IO
Imports cw3DXWebClient
Imports cwOPTDEF
Imports cwUDTDEF
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Rendering
Imports Microsoft.Win32
Imports swCADFunc


Partial Public Class frmCWMain

    Inherits DevComponents.DotNetBar.Office2007RibbonForm


    ''' <summary>
    ''' Converts between mm, m, inch (spelled "inch", "Inch" or a double-quote character) and mil,
    ''' accepting only the exact spellings tested. If either unit is not recognised, or both are the
    ''' same, the value comes back unchanged. For example, 2.54 mm to "mils" gives 2.54 / 0.0254 =
    ''' 100.
    ''' </summary>
    Private Function ConvertUnits(ByVal value As Double, ByVal unitStringIn As String, ByVal unitStringOut As String) As Double

        Dim dOut As Double
        dOut = value

        If (unitStringIn = "mm" Or unitStringIn = "MM") Then
            If (unitStringOut = "m" Or unitStringOut = "M") Then
                dOut = value / 1000.0
            ElseIf (unitStringOut = "inch" Or unitStringOut = "Inch" Or unitStringOut = Chr(34)) Then
                dOut = value / 25.4
            ElseIf (unitStringOut = "mil" Or unitStringOut = "mils" Or unitStringOut = "MIL" Or unitStringOut = "MILS") Then
                ' One mil is 0.0254 mm, so dividing by 0.0254 gives mils; 0.254 mm becomes 10.
                dOut = value / 0.0254
            End If

        ElseIf (unitStringIn = "m" Or unitStringIn = "M") Then
            If (unitStringOut = "mm" Or unitStringOut = "MM") Then
                dOut = value * 1000.0
            ElseIf (unitStringOut = "inch" Or unitStringOut = "Inch" Or unitStringOut = Chr(34)) Then
                ' Goes through millimetres: 0.0254 m * 1000 = 25.4 mm, which is 1 inch.
                dOut = value * 1000.0 / 25.4
            ElseIf (unitStringOut = "mil" Or unitStringOut = "mils" Or unitStringOut = "MIL" Or unitStringOut = "MILS") Then
                dOut = value * 1000.0 / 0.0254
            End If

        ElseIf (unitStringIn = "inch" Or unitStringIn = "Inch" Or unitStringIn = Chr(34)) Then
            If (unitStringOut = "mm" Or unitStringOut = "MM") Then
                dOut = value * 25.4
            ElseIf (unitStringOut = "m" Or unitStringOut = "M") Then
                dOut = value * 25.4 / 1000.0
            ElseIf (unitStringOut = "mil" Or unitStringOut = "mils" Or unitStringOut = "MIL" Or unitStringOut = "MILS") Then
                dOut = value * 1000.0
            End If

        ElseIf (unitStringIn = "mil" Or unitStringIn = "mils" Or unitStringIn = "MIL" Or unitStringIn = "MILS") Then
            If (unitStringOut = "mm" Or unitStringOut = "MM") Then
                ' Mils become inches first (divide by 1000), then millimetres: 100 mils is 0.1
                ' inch, which is 2.54 mm.
                dOut = value / 1000.0 * 25.4
            ElseIf (unitStringOut = "m" Or unitStringOut = "M") Then
                dOut = value / 1000.0 * 0.0254
            ElseIf (unitStringOut = "inch" Or unitStringOut = "Inch" Or unitStringOut = Chr(34)) Then
                dOut = value / 1000.0
            End If

        End If

        Return dOut

    End Function


    ''' <summary>
    ''' Cleans a property value for numeric use. A value wrapped in quotes loses every leading and
    ''' trailing quote character. When a unit is given, the whole value is upper-cased, every
    ''' occurrence of the unit is removed and trailing spaces are trimmed. Example: a value of 1.5 W
    ''' in quotes, with unit "w", becomes "1.5". An empty value is returned as is.
    ''' </summary>
    Private Function StripUnitsAndQuotes(ByVal val As String, ByVal units As String) As String

        If (val <> "") Then
            If (val.StartsWith(Chr(34)) And val.EndsWith(Chr(34))) Then
                val = val.Trim(Chr(34))
            End If
            If (units <> "") Then
                val = val.ToUpper
                val = val.Replace(units.ToUpper, "")
                val = val.TrimEnd(" ")
            End If
        End If

        Return val

    End Function


    ''' <summary>
    ''' Merges the option-defined thermal property list into the component's properties and returns
    ''' the merged array. The five arrays from the options are read as parallel lists indexed by i.
    ''' An existing property whose name matches entry i is renamed and its value filled or cleaned.
    ''' An entry with no match is added, either from the layer stack or with the entry's default
    ''' output value. Existing clsProperty objects are changed in place. New entries are appended by
    ''' Array.Resize, which gives a new array, so callers must store the return value.
    ''' </summary>
    Private Function GetCustomPropertiesFromOptions(ByVal ComponentIn As clsBaseComponent, ByVal layers As clsLayer()) As clsProperty()

        Dim myProperties As clsProperty() = Nothing
        Dim allPropertyNames As String() = Nothing
        Dim allPropertyValues As String() = Nothing
        Dim allPropertyNamesOut As String() = Nothing
        Dim allPropertyValuesOut As String() = Nothing
        Dim allPropertyUnits As String() = Nothing

        Dim propFound As Boolean = False
        Dim nPropsNew As Integer = 0
        Dim dWidth As Double = 0
        Dim nLayers As Integer = 0

        ' The Boolean picks the IC set of options rather than the set for other component types.
        clsOptions.Instance.GetThermalPropertyOptions(ComponentIn.Type = clsBaseComponent.ComponentType.IC, allPropertyNames, allPropertyValues, allPropertyNamesOut, allPropertyValuesOut, allPropertyUnits)

        myProperties = ComponentIn.Properties

        If (Not allPropertyNames Is Nothing) Then

            For i = 0 To allPropertyNames.Length - 1

                propFound = False

                If (Not myProperties Is Nothing) Then
                    ' Resynced on every entry so that appends from earlier entries are counted. If
                    ' the component starts with no properties, the count stays 0 and the first
                    ' append creates a one-element array.
                    nPropsNew = myProperties.Length
                    For Each p In myProperties
                        If (p.Name <> "" And allPropertyValues(i) <> "") Then
                            ' The match is made against allPropertyValues(i), ignoring case, not
                            ' against allPropertyNames(i). A matched property counts as found even
                            ' when no output name is set, in which case it is left untouched.
                            If (p.Name.ToUpper = allPropertyValues(i).ToUpper) Then
                                If (allPropertyNamesOut(i) <> "") Then
                                    p.Name = allPropertyNamesOut(i)

                                    ' An empty value takes the configured default; otherwise the
                                    ' configured unit text is stripped from the existing value.
                                    If (p.Value = "") Then
                                        p.Value = allPropertyValuesOut(i)
                                    Else
                                        p.Value = StripUnitsAndQuotes(p.Value, allPropertyUnits(i))
                                    End If

                                End If
                                propFound = True
                                Exit For
                            End If
                        End If
                    Next
                End If

                If (Not propFound) Then
                    ' The layer-based kinds below add nothing when layers is Nothing, so such
                    ' entries are dropped rather than falling to the default branch.
                    If (clsOptions.Instance.IsBoardHeightProperty(allPropertyNames(i))) Then

                        If (Not layers Is Nothing) Then

                            For Each l In layers
                                ' Layer heights are taken as millimetres and summed in the entry's
                                ' unit. For example, 0.035 + 1.5 + 0.035 mm in "inch" gives 1.57 /
                                ' 25.4 ≈ 0.0618. An unknown unit leaves the sum in mm.
                                dWidth += ConvertUnits(l.height, "mm", allPropertyUnits(i))
                            Next

                            Array.Resize(myProperties, nPropsNew + 1)
                            myProperties(nPropsNew) = New clsProperty
                            myProperties(nPropsNew).Name = allPropertyNamesOut(i)
                            ' The Double is turned into text using the current culture's number
                            ' format.
                            myProperties(nPropsNew).Value = CType(dWidth, String)

                            nPropsNew += 1
                        End If

                    ElseIf clsOptions.Instance.IsNoLayersProperty(allPropertyNames(i)) Then
                        If (Not layers Is Nothing) Then

                            Array.Resize(myProperties, nPropsNew + 1)
                            myProperties(nPropsNew) = New clsProperty
                            myProperties(nPropsNew).Name = allPropertyNamesOut(i)
                            myProperties(nPropsNew).Value = CType(layers.Length, String)

                            nPropsNew += 1
                        End If

                    ElseIf clsOptions.Instance.IsLayerThicknessProperty(allPropertyNames(i)) Then
                        If (Not layers Is Nothing) Then

                            ' Emits one property per layer, replacing "[n]" in the name template
                            ' with the 1-based layer index, so the third layer gets 3.
                            For Each l In layers
                                nLayers += 1
                                Array.Resize(myProperties, nPropsNew + 1)
                                myProperties(nPropsNew) = New clsProperty
                                myProperties(nPropsNew).Name = allPropertyNamesOut(i).Replace("[n]", nLayers.ToString)
                                myProperties(nPropsNew).Value = ConvertUnits(l.height, "mm", allPropertyUnits(i)).ToString
                                nPropsNew += 1
                            Next
                            ' Reset so that the next per-layer entry numbers its layers from 1
                            ' again.
                            nLayers = 0
                        End If

                    ElseIf clsOptions.Instance.IsLayerTypeProperty(allPropertyNames(i)) Then
                        If (Not layers Is Nothing) Then

                            For Each l In layers
                                nLayers += 1
                                Array.Resize(myProperties, nPropsNew + 1)
                                myProperties(nPropsNew) = New clsProperty
                                myProperties(nPropsNew).Name = allPropertyNamesOut(i).Replace("[n]", nLayers.ToString)
                                myProperties(nPropsNew).Value = l.type.ToString
                                nPropsNew += 1
                            Next
                            nLayers = 0
                        End If

                    ElseIf clsOptions.Instance.IsLayerConductivePercentageProperty(allPropertyNames(i)) Then
                        If (Not layers Is Nothing) Then

                            For Each l In layers
                                nLayers += 1
                                Array.Resize(myProperties, nPropsNew + 1)
                                myProperties(nPropsNew) = New clsProperty
                                myProperties(nPropsNew).Name = allPropertyNamesOut(i).Replace("[n]", nLayers.ToString)
                                myProperties(nPropsNew).Value = l.conductivePercentage.ToString
                                nPropsNew += 1
                            Next
                            nLayers = 0
                        End If

                    Else
                        ' Any other unmatched entry is appended with its configured output name
                        ' and default value.
                        Array.Resize(myProperties, nPropsNew + 1)
                        myProperties(nPropsNew) = New clsProperty
                        myProperties(nPropsNew).Name = allPropertyNamesOut(i)
                        myProperties(nPropsNew).Value = allPropertyValuesOut(i)
                        nPropsNew += 1

                    End If
                End If

            Next

        End If


        Return myProperties

    End Function


    ''' <summary>
    ''' Models one component in the active CAD document and returns True. Any exception along the
    ''' way is swallowed and gives False, with the steps done so far left in place. The component is
    ''' updated as it goes: its orientation, and its Properties and nProperties.
    ''' </summary>
    Private Function ModelComponent(ByRef ComponentIn As clsComponent) As Boolean

        Dim iOrient As Byte
        Dim R As Byte
        Dim G As Byte
        Dim B As Byte
        Dim T As Byte

        Try

            ' When the component has no orientation, the options default is used and stored back
            ' on the component.
            If IsNothing(ComponentIn.Orientation) Then
                ComponentIn.Orientation = clsOptions.Instance.Orientation
            End If
            iOrient = ComponentIn.Orientation

            clsOptions.Instance.GetComponentColour(False, ComponentIn, R, G, B, T)

            objCADInterface.ModelGeometry(ComponentIn, 1I, iOrient, clsOptions.Instance.GetCADFeatureName(ComponentIn.Type), CByte(R), CByte(G), CByte(B), CByte(T), False, "", "", False)

            If (ComponentIn.nPins > 0) Then
                ' The colour variables are overwritten with the pin colour, so the body must be
                ' modelled before this point. The pins are passed with InsertNewSketch set to 0,
                ' and the returned Byte is not used.
                clsOptions.Instance.GetGeometryColour(False, clsBaseComponent.ComponentType.Pin, R, G, B, T)
                Dim b1 As Byte = ModelBaseComponent(ComponentIn.Pins,
                                            0I, iOrient, clsOptions.Instance.GetCADFeatureName(clsBaseComponent.ComponentType.Pin), R, G, B, T, False)
            End If

            ' When the component's CAD file already exists, configurations are checked only if at
            ' least one instance has a height above zero. When the file does not exist,
            ' configurations are added without that check.
            If (IO.File.Exists(ComponentIn.CADPath)) Then

                Dim foundInstanceWithZeroHeight As Boolean = False

                For iCount = 0 To ComponentIn.Instances.Count - 1
                    If (ComponentIn.Instances(iCount).InstanceHeight > 0.0) Then
                        foundInstanceWithZeroHeight = True
                        Exit For
                    End If
                Next

                If (foundInstanceWithZeroHeight) Then
                    objCADInterface.CheckAndAddComponentConfigurations(ComponentIn)
                End If
            Else
                objCADInterface.AddComponentConfigurations(ComponentIn)
            End If

            If (clsOptions.Instance.AddComponentProperties) Then
                objCADInterface.AddCustomProperty("", "CW_Number", ComponentIn.PartNumber)
                objCADInterface.AddCustomProperty("", "CW_Name", ComponentIn.Name)
                objCADInterface.AddCustomProperty("", clsOptions.Instance.PropPackageName, ComponentIn.Name)
                objCADInterface.AddCustomProperty("", clsOptions.Instance.PropPartNumber, ComponentIn.PartNumber)
                ' DisplayUnits 0 writes the height as stored. Otherwise it is divided by 0.0254,
                ' the same factor ConvertUnits uses for mm to mil, so 1.27 becomes 50.
                If (clsOptions.Instance.DisplayUnits = 0) Then
                    objCADInterface.AddNumericCustomProperty("", clsOptions.Instance.PropCompHeight, ComponentIn.Height)
                Else
                    objCADInterface.AddNumericCustomProperty("", clsOptions.Instance.PropCompHeight, ComponentIn.Height / 0.0254)
                End If
            End If

            ' Layers are passed as Nothing, so only name matches and entries that fall to the
            ' default branch can produce properties here.
            ComponentIn.Properties = GetCustomPropertiesFromOptions(ComponentIn, Nothing)

            ' nProperties is kept in step with the array so the loop below has a valid bound even
            ' when no properties exist.
            If (Not ComponentIn.Properties Is Nothing) Then
                ComponentIn.nProperties = ComponentIn.Properties.Length
            Else
                ComponentIn.nProperties = 0
            End If

            For iCount = 0 To ComponentIn.nProperties - 1
                objCADInterface.AddCustomProperty("", ComponentIn.Properties(iCount).Name, ComponentIn.Properties(iCount).Value)
            Next

            ModelComponent = True

            ' The CAD path is recorded only after every modelling step has succeeded.
            AddCadPathToList(ComponentIn.CADPath)

        Catch ex As Exception
            ModelComponent = False
        End Try

    End Function


    ''' <summary>
    ''' Models one keepout as a named feature and returns the result of ModelGeometry. A
    ''' filtered-out keepout is skipped and returns False. Unlike ModelKeepoutPart, this function
    ''' has no Try, so exceptions reach the caller.
    ''' </summary>
    Private Function ModelKeepoutFeature(ByRef KeepoutIn As clsKeepout, ByVal Orientation As Byte, ByVal ArrayNo As Integer) As Boolean

        Dim tmpString As String
        Dim R, G, B, T As Byte

        If Not KeepoutIn.IsFilteredOut Then

            clsOptions.Instance.GetGeometryColour(False, KeepoutIn.Type, R, G, B, T)

            tmpString = KeepoutIn.Name
            ' An unnamed keepout is named after its feature type and its 1-based array position,
            ' so ArrayNo 2 gives the suffix 3. Board outlines and cavities also get their routing
            ' layers after a dash, when there are any.
            If (tmpString = "") Then
                tmpString = clsOptions.Instance.GetCADFeatureName(KeepoutIn.Type) & " " & (ArrayNo + 1)
                If (KeepoutIn.Type = clsBaseComponent.ComponentType.BoardOutline Or KeepoutIn.Type = clsBaseComponent.ComponentType.Cavity) Then
                    If (KeepoutIn.RoutingLayersAsString <> "") Then
                        tmpString = tmpString & "-" & KeepoutIn.RoutingLayersAsString
                    End If
                End If
            End If

            ' The check is case-sensitive, and it makes sure every feature name carries its type
            ' name, including names taken from the keepout itself.
            If Not tmpString.Contains(clsOptions.Instance.GetCADFeatureName(KeepoutIn.Type)) Then
                tmpString = clsOptions.Instance.GetCADFeatureName(KeepoutIn.Type) & " " & tmpString
            End If

            ModelKeepoutFeature = objCADInterface.ModelGeometry(KeepoutIn, 1I, Orientation, tmpString, CByte(R), CByte(G), CByte(B), T, False, "", "", False)

        End If

    End Function


    ''' <summary>
    ''' Models a keepout as a part of its own, using the keepout's own orientation, and returns
    ''' False on any exception. Board outlines and cavities always get a dash and the routing-layer
    ''' text, even when that text is empty.
    ''' </summary>
    Private Function ModelKeepoutPart(ByRef KeepoutIn As clsKeepout) As Boolean

        Dim iOrient As Byte
        Dim R As Byte
        Dim G As Byte
        Dim B As Byte
        Dim T As Byte

        Try

            iOrient = KeepoutIn.Orientation

            clsOptions.Instance.GetGeometryColour(False, KeepoutIn.Type, R, G, B, T)

            If (KeepoutIn.Type = clsBaseComponent.ComponentType.BoardOutline Or KeepoutIn.Type = clsBaseComponent.ComponentType.Cavity) Then
                objCADInterface.ModelGeometry(KeepoutIn, 1I, iOrient, clsOptions.Instance.GetCADFeatureName(KeepoutIn.Type) & "-" & KeepoutIn.RoutingLayersAsString,
                                          CByte(R), CByte(G), CByte(B), CByte(T), False, "", "", False)
            Else
                objCADInterface.ModelGeometry(KeepoutIn, 1I, iOrient, clsOptions.Instance.GetCADFeatureName(KeepoutIn.Type), CByte(R), CByte(G), CByte(B), CByte(T), False, "", "", False)
            End If

            ModelKeepoutPart = True

        Catch ex As Exception
            ModelKeepoutPart = False
        End Try

    End Function

    ''' <summary>
    ''' Calls the next overload with useOffsetInfo set to False.
    ''' </summary>
    Private Function ModelBaseComponent(ByRef BaseComponentsIn() As clsBaseComponent, ByVal InsertNewSketch As Byte, ByVal OrientationIn As Byte, ByVal NameIn As String, ByVal Rval As Byte, ByVal Gval As Byte,
                   ByVal Bval As Byte, ByVal Tval As Byte, ByVal ForceNegative As Boolean) As Byte
        Return ModelBaseComponent(BaseComponentsIn, InsertNewSketch, OrientationIn, NameIn, Rval, Gval, Bval, Tval, False, ForceNegative)
    End Function

    ''' <summary>
    ''' Forwards to the overload with one more parameter, passing False for it.
    ''' </summary>
    Private Function ModelBaseComponent(ByRef BaseComponentsIn() As clsBaseComponent, ByVal InsertNewSketch As Byte, ByVal OrientationIn As Byte, ByVal NameIn As String, ByVal Rval As Byte, ByVal Gval As Byte,
                   ByVal Bval As Byte, ByVal Tval As Byte, ByVal useOffsetInfo As Boolean, ByVal ForceNegative As Boolean) As Byte
        Return ModelBaseComponent(BaseComponentsIn, InsertNewSketch, OrientationIn, NameIn, Rval, Gval, Bval, Tval, useOffsetInfo, ForceNegative, False)
    End Function


End Class
