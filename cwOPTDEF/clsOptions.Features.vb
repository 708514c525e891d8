Imports cwUDTDEF
Imports System.Reflection

' Feature names and colours per entity type, and the thermal property tables.
Partial Public Class clsOptions

#Region "Features"

    ''' <summary>
    ''' The feature settings of one entity type, added with its defaults the first time the type
    ''' is asked for.
    ''' </summary>
    Public Function GetFeature(ByVal Type As clsBaseComponent.ComponentType) As clsFeature
        For Each f As clsFeature In Features
            If f.IsValid AndAlso f.FeatureType = Type Then Return f
        Next
        Dim newFeature As clsFeature = clsFeature.CreateDefault(Type)
        Features.Add(newFeature)
        Return newFeature
    End Function

    ''' <summary>The name given to the CAD feature built for an entity type.</summary>
    Public Function GetCADFeatureName(ByRef Type As clsBaseComponent.ComponentType) As String
        Return GetFeature(Type).FeatureName
    End Function

    ''' <summary>The colour of an entity type in the preview (bPreview) or in the model.</summary>
    Public Sub GetGeometryColour(ByVal bPreview As Boolean, ByVal Type As clsBaseComponent.ComponentType, ByRef Red As Byte, ByRef Green As Byte, ByRef Blue As Byte, ByRef Transparency As Byte)
        GetFeature(Type).GetColour(bPreview, Red, Green, Blue, Transparency)
    End Sub

    ''' <summary>
    ''' The colour of a component: that of its type, or, when ColourPartBy is 1 (by name) or 2
    ''' (by part number), one colour per distinct name or number.
    ''' </summary>
    Public Sub GetComponentColour(ByVal bPreview As Boolean, ByVal ComponentIn As clsBaseComponent, ByRef Red As Byte, ByRef Green As Byte, ByRef Blue As Byte, ByRef Transparency As Byte)
        GetGeometryColour(bPreview, ComponentIn.Type, Red, Green, Blue, Transparency)
        Dim key As String = ""
        Select Case ColourPartBy
            Case 1
                key = ComponentIn.Name
            Case 2
                Try
                    key = CStr(CallByName(ComponentIn, "PartNumber", CallType.Get))
                Catch
                    key = ComponentIn.Name
                End Try
        End Select
        If String.IsNullOrEmpty(key) Then Return
        Dim hash As Integer = 17
        For Each ch As Char In key
            hash = (hash * 31 + AscW(ch)) And &HFFFFFF
        Next
        Red = CByte((hash >> 16) And &HFF)
        Green = CByte((hash >> 8) And &HFF)
        Blue = CByte(hash And &HFF)
    End Sub

    ''' <summary>Puts every feature name and colour back to its default.</summary>
    Public Sub ResetAllFeatures()
        Features.Clear()
    End Sub

#End Region

#Region "Thermal properties"

    ''' <summary>
    ''' The thermal property table of components (bComponent) or of boards as parallel arrays:
    ''' property name, ECAD property name, model property name, default value and unit. All
    ''' stay Nothing when the table is empty.
    ''' </summary>
    Public Sub GetThermalPropertyOptions(ByVal bComponent As Boolean, ByRef PropertyNames() As String, ByRef ECADNames() As String, ByRef ModelNames() As String, ByRef DefaultValues() As String, ByRef Units() As String)
        PropertyNames = Nothing : ECADNames = Nothing : ModelNames = Nothing : DefaultValues = Nothing : Units = Nothing
        Dim table As String = If(bComponent, ThermalComponentProperties, ThermalBoardProperties)
        If String.IsNullOrEmpty(table) Then Return
        Dim rows() As String = table.Split(ThermalPropertyRowDelimiter.ToCharArray, StringSplitOptions.RemoveEmptyEntries)
        ReDim PropertyNames(rows.Length - 1), ECADNames(rows.Length - 1), ModelNames(rows.Length - 1), DefaultValues(rows.Length - 1), Units(rows.Length - 1)
        For i As Integer = 0 To rows.Length - 1
            Dim cells() As String = rows(i).Split(ThermalPropertyColumnDelimiter.ToCharArray)
            PropertyNames(i) = If(cells.Length > 0, cells(0), "")
            ECADNames(i) = If(cells.Length > 1, cells(1), "")
            ModelNames(i) = If(cells.Length > 2, cells(2), "")
            DefaultValues(i) = If(cells.Length > 3, cells(3), "")
            Units(i) = If(cells.Length > 4, cells(4), "")
        Next
    End Sub

    ''' <summary>
    ''' The model property name that the thermal table of components (bComponent) or boards
    ''' gives for a property; a property the table does not name keeps its own name.
    ''' </summary>
    Public Function GetSWPropertyNameByPropertyName(ByVal PropertyName As String, ByVal bComponent As Boolean) As String
        Dim names() As String = Nothing, ecad() As String = Nothing, model() As String = Nothing, values() As String = Nothing, units() As String = Nothing
        GetThermalPropertyOptions(bComponent, names, ecad, model, values, units)
        If names IsNot Nothing Then
            For i As Integer = 0 To names.Length - 1
                If model(i) <> "" AndAlso (String.Equals(names(i), PropertyName, StringComparison.OrdinalIgnoreCase) OrElse String.Equals(ecad(i), PropertyName, StringComparison.OrdinalIgnoreCase)) Then
                    Return model(i)
                End If
            Next
        End If
        Return PropertyName
    End Function

    ' The board table's computed rows, known by their names (texts 1689 to 1693 of the default
    ' board table).
    Public Function IsBoardHeightProperty(ByVal PropertyName As String) As Boolean
        Return IsNamedProperty(PropertyName, 1689)
    End Function

    Public Function IsNoLayersProperty(ByVal PropertyName As String) As Boolean
        Return IsNamedProperty(PropertyName, 1690)
    End Function

    Public Function IsLayerThicknessProperty(ByVal PropertyName As String) As Boolean
        Return IsNamedProperty(PropertyName, 1691)
    End Function

    Public Function IsLayerTypeProperty(ByVal PropertyName As String) As Boolean
        Return IsNamedProperty(PropertyName, 1692)
    End Function

    Public Function IsLayerConductivePercentageProperty(ByVal PropertyName As String) As Boolean
        Return IsNamedProperty(PropertyName, 1693)
    End Function

    Private Shared Function IsNamedProperty(ByVal PropertyName As String, ByVal TextId As Integer) As Boolean
        If String.IsNullOrEmpty(PropertyName) Then Return False
        Return String.Equals(PropertyName.Trim, cwLanguage.clsLanguage.langStr(TextId).Trim, StringComparison.OrdinalIgnoreCase)
    End Function

#End Region

End Class

''' <summary>Name and colours of the CAD features built for one entity type.</summary>
Public Class clsFeature

    ''' <summary>The entity type by its name, as saved in the options file.</summary>
    Public Property ComponentType As String = ""
    Public Property FeatureName As String = ""
    Public Property ModelRed As Byte = 192
    Public Property ModelGreen As Byte = 192
    Public Property ModelBlue As Byte = 192
    Public Property ModelTransparency As Byte = 0
    Public Property PreviewRed As Byte = 192
    Public Property PreviewGreen As Byte = 192
    Public Property PreviewBlue As Byte = 192
    Public Property PreviewTransparency As Byte = 0

    <XmlIgnore()> Public ReadOnly Property IsValid As Boolean
        Get
            Return [Enum].IsDefined(GetType(clsBaseComponent.ComponentType), If(ComponentType, ""))
        End Get
    End Property

    <XmlIgnore()> Public Property FeatureType As clsBaseComponent.ComponentType
        Get
            Return CType([Enum].Parse(GetType(clsBaseComponent.ComponentType), ComponentType), clsBaseComponent.ComponentType)
        End Get
        Set(value As clsBaseComponent.ComponentType)
            ComponentType = MainName(value)
        End Set
    End Property

    Public Sub GetColour(ByVal bPreview As Boolean, ByRef Red As Byte, ByRef Green As Byte, ByRef Blue As Byte, ByRef Transparency As Byte)
        If bPreview Then
            Red = PreviewRed : Green = PreviewGreen : Blue = PreviewBlue : Transparency = PreviewTransparency
        Else
            Red = ModelRed : Green = ModelGreen : Blue = ModelBlue : Transparency = ModelTransparency
        End If
    End Sub

    Public Function Clone() As clsFeature
        Return DirectCast(MemberwiseClone(), clsFeature)
    End Function

    ''' <summary>The entity types the Features page lists, by the names shown in its first column.</summary>
    Public Shared ReadOnly ListedTypes() As String = {"Board", "BoardOutline", "OtherOutline", "Component", "Pin",
        "PlatedHole", "NonPlatedHole", "ViaHole", "Pad", "Trace", "FilledArea", "RouteKeepIn", "RouteKeepOut",
        "CompKeepIn", "CompKeepOut", "CompGroup", "HoleKeepOut", "TraceKeepOut", "ViaKeepOut", "SilkKeepOut",
        "TestPointKeepOut", "SoldermaskKeepOut"}

    ''' <summary>
    ''' Default settings: the type's name as the Features page lists it (else its first-declared
    ''' name) with underscores as spaces, plated and non-plated holes PTH and NPTH (the names the
    ''' export wizard and the read-back find hole features by), grey, the board green.
    ''' </summary>
    Public Shared Function CreateDefault(ByVal Type As clsBaseComponent.ComponentType) As clsFeature
        Dim f As New clsFeature
        f.FeatureType = Type
        Dim listed As String = Array.Find(ListedTypes, Function(n) CInt([Enum].Parse(GetType(clsBaseComponent.ComponentType), n, True)) = CInt(Type))
        f.FeatureName = If(listed, f.ComponentType).Replace("_", " ")
        If Type = clsBaseComponent.ComponentType.PlatedThroughHole Then f.FeatureName = "PTH"
        If Type = clsBaseComponent.ComponentType.NonPlatedHole Then f.FeatureName = "NPTH"
        If Type = clsBaseComponent.ComponentType.BOARD Then
            f.ModelRed = 0 : f.ModelGreen = 128 : f.ModelBlue = 0
            f.PreviewRed = 0 : f.PreviewGreen = 128 : f.PreviewBlue = 0
        End If
        Return f
    End Function

    ''' <summary>The first name the enum declares for a value (the others are its aliases).</summary>
    Private Shared Function MainName(ByVal Type As clsBaseComponent.ComponentType) As String
        For Each fi As FieldInfo In GetType(clsBaseComponent.ComponentType).GetFields(BindingFlags.Public Or BindingFlags.Static)
            If CInt(fi.GetValue(Nothing)) = CInt(Type) Then Return fi.Name
        Next
        Return Type.ToString
    End Function

End Class
