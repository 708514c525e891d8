''' <summary>
''' Settings of this machine: the folder schemes (database, components, boards, outlines,
''' decals, assembly models, filters), the filters file and how the tree shows names. Saved as
''' XML in the user's local (not roaming) application data folder.
''' </summary>
Public Class clsLocalOptions

    Private Shared m_Instance As clsLocalOptions

    Public Const LocalOptionsFileName As String = "ecadlocalopt.xml"
    Public Const DefaultSchemeName As String = "Default"

    Public Shared ReadOnly Property Instance As clsLocalOptions
        Get
            If m_Instance Is Nothing Then
                m_Instance = New clsLocalOptions()
                m_Instance.Load()
            End If
            Return m_Instance
        End Get
    End Property

    ''' <summary>%LOCALAPPDATA%\CircuitWorks\ecadlocalopt.xml.</summary>
    Public Shared ReadOnly Property LocalOptionsFile As String
        Get
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), clsOptions.AppFolderName, LocalOptionsFileName)
        End Get
    End Property

#Region "Saved options"

    Public Property Schemes As New List(Of clsScheme)
    Public Property CurrentSchemeNo As Integer = 0
    Public Property ApplyFilters As Boolean = False
    Public Property FiltersFile As String = ""
    Public Property OpenFileInCWlite As Boolean = False
    Public Property ReverseMouseWheelZoom As Boolean = False
    Public Property ShowCreation As Boolean = False
    Public Property TreeDisplayPrimary As Integer = 0
    Public Property TreeDisplaySecondary As Integer = 0
    Public Property TreeDisplayDelimiter As Integer = eDelimeter.eUnderscore
    Public Property TreeSortOrder As Integer = eTreeSortOrder.eNone

    ''' <summary>Extension of the CAD part files (the program's option).</summary>
    <XmlIgnore()> Public ReadOnly Property CADPartExt As String
        Get
            Return clsOptions.Instance.CADPartExt
        End Get
    End Property

#End Region

#Region "Folder schemes"

    <XmlIgnore()> Public ReadOnly Property nSchemes As Integer
        Get
            EnsureScheme()
            Return Schemes.Count
        End Get
    End Property

    ''' <summary>The scheme in use; a number out of range falls back to the first scheme.</summary>
    Private ReadOnly Property CurrentScheme As clsScheme
        Get
            EnsureScheme()
            If CurrentSchemeNo < 0 Or CurrentSchemeNo >= Schemes.Count Then CurrentSchemeNo = 0
            Return Schemes(CurrentSchemeNo)
        End Get
    End Property

    <XmlIgnore()> Public ReadOnly Property CurrentSchemeName As String
        Get
            Return CurrentScheme.Name
        End Get
    End Property

    <XmlIgnore()> Public ReadOnly Property SchemeAllowDelete As Boolean
        Get
            Return CurrentScheme.AllowDelete
        End Get
    End Property

    <XmlIgnore()> Public Property DatabasePath As String
        Get
            Return CurrentScheme.DatabasePath
        End Get
        Set(value As String)
            CurrentScheme.DatabasePath = value
        End Set
    End Property

    <XmlIgnore()> Public Property ComponentPath As String
        Get
            Return CurrentScheme.ComponentPath
        End Get
        Set(value As String)
            CurrentScheme.ComponentPath = value
        End Set
    End Property

    <XmlIgnore()> Public Property BoardPath As String
        Get
            Return CurrentScheme.BoardPath
        End Get
        Set(value As String)
            CurrentScheme.BoardPath = value
        End Set
    End Property

    <XmlIgnore()> Public Property OutlinePath As String
        Get
            Return CurrentScheme.OutlinePath
        End Get
        Set(value As String)
            CurrentScheme.OutlinePath = value
        End Set
    End Property

    <XmlIgnore()> Public Property DecalsPath As String
        Get
            Return CurrentScheme.DecalsPath
        End Get
        Set(value As String)
            CurrentScheme.DecalsPath = value
        End Set
    End Property

    <XmlIgnore()> Public Property AssyModelsPath As String
        Get
            Return CurrentScheme.AssyModelsPath
        End Get
        Set(value As String)
            CurrentScheme.AssyModelsPath = value
        End Set
    End Property

    <XmlIgnore()> Public Property FiltersPath As String
        Get
            Return CurrentScheme.FiltersPath
        End Get
        Set(value As String)
            CurrentScheme.FiltersPath = value
        End Set
    End Property

    ''' <summary>With no scheme saved or left, the default scheme is the one in use.</summary>
    Private Sub EnsureScheme()
        If Schemes Is Nothing Then Schemes = New List(Of clsScheme)
        If Schemes.Count = 0 Then Schemes.Add(clsScheme.CreateDefault())
    End Sub

    ''' <summary>Adds a scheme with the default folders and makes it the current one.</summary>
    Public Function AddScheme() As clsScheme
        Dim newScheme As clsScheme = clsScheme.CreateDefault()
        newScheme.Name = ""
        newScheme.AllowDelete = True
        Schemes.Add(newScheme)
        CurrentSchemeNo = Schemes.Count - 1
        Return newScheme
    End Function

    ''' <summary>Deletes a scheme the user may delete; the first scheme becomes current.</summary>
    Public Sub DeleteScheme(ByVal Index As Integer)
        If Index < 0 Or Index >= Schemes.Count Then Return
        If Not Schemes(Index).AllowDelete Then Return
        Schemes.RemoveAt(Index)
        CurrentSchemeNo = 0
    End Sub

    ''' <summary>
    ''' Deletes every scheme. With AddDefault the default scheme, with the default folders, is put
    ''' back and made current.
    ''' </summary>
    Public Sub DeleteAllSchemes(ByVal AddDefault As Boolean)
        Schemes.Clear()
        CurrentSchemeNo = 0
        If AddDefault Then Schemes.Add(clsScheme.CreateDefault())
    End Sub

#End Region

#Region "Saving, loading, copying"

    Private Shared ReadOnly Serializer As New XmlSerializer(GetType(clsLocalOptions))

    Public Function Save(Optional ByVal FileName As String = "") As Boolean
        If String.IsNullOrEmpty(FileName) Then FileName = LocalOptionsFile
        Try
            Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(FileName)))
            Using writer As New StreamWriter(FileName, False, Encoding.UTF8)
                Serializer.Serialize(writer, Me)
            End Using
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>Keeps the current values as the machine's copy, the one Load returns to.</summary>
    Public Sub Copy()
        Save()
    End Sub

    ''' <summary>Reads the machine's settings; False, changing nothing, when there are none.</summary>
    Public Function Load(Optional ByVal FileName As String = "") As Boolean
        If String.IsNullOrEmpty(FileName) Then FileName = LocalOptionsFile
        Try
            If Not File.Exists(FileName) Then Return False
            Dim loaded As clsLocalOptions
            Using reader As New StreamReader(FileName)
                loaded = DirectCast(Serializer.Deserialize(reader), clsLocalOptions)
            End Using
            CopyFrom(loaded)
            Return True
        Catch
            Return False
        End Try
    End Function

    Public Sub ResetOptions()
        CopyFrom(New clsLocalOptions)
    End Sub

    Private Sub CopyFrom(ByVal Source As clsLocalOptions)
        Schemes = If(Source.Schemes, New List(Of clsScheme)).Select(Function(s) s.Clone).ToList
        CurrentSchemeNo = Source.CurrentSchemeNo
        ApplyFilters = Source.ApplyFilters
        FiltersFile = Source.FiltersFile
        OpenFileInCWlite = Source.OpenFileInCWlite
        ReverseMouseWheelZoom = Source.ReverseMouseWheelZoom
        ShowCreation = Source.ShowCreation
        TreeDisplayPrimary = Source.TreeDisplayPrimary
        TreeDisplaySecondary = Source.TreeDisplaySecondary
        TreeDisplayDelimiter = Source.TreeDisplayDelimiter
        TreeSortOrder = Source.TreeSortOrder
    End Sub

    ''' <summary>Puts the current scheme's folders into the hybrid settings object.</summary>
    Public Sub CopyLocalToHybridOptions(ByVal HybridObj As clsOptions)
        If HybridObj Is Nothing Then Return
        HybridObj.DatabasePath = DatabasePath
        HybridObj.ComponentPath = ComponentPath
        HybridObj.BoardPath = BoardPath
        HybridObj.OutlinePath = OutlinePath
        HybridObj.DecalsPath = DecalsPath
        HybridObj.AssyModelsPath = AssyModelsPath
        HybridObj.FiltersPath = FiltersPath
    End Sub

    ''' <summary>Takes the folders a hybrid settings object holds into the current scheme.</summary>
    Public Sub CopyHybridToLocalOptions(ByVal HybridObj As clsOptions)
        If HybridObj Is Nothing Then Return
        If Not String.IsNullOrEmpty(HybridObj.DatabasePath) Then DatabasePath = HybridObj.DatabasePath
        If Not String.IsNullOrEmpty(HybridObj.ComponentPath) Then ComponentPath = HybridObj.ComponentPath
        If Not String.IsNullOrEmpty(HybridObj.BoardPath) Then BoardPath = HybridObj.BoardPath
        If Not String.IsNullOrEmpty(HybridObj.OutlinePath) Then OutlinePath = HybridObj.OutlinePath
        If Not String.IsNullOrEmpty(HybridObj.DecalsPath) Then DecalsPath = HybridObj.DecalsPath
        If Not String.IsNullOrEmpty(HybridObj.AssyModelsPath) Then AssyModelsPath = HybridObj.AssyModelsPath
        If Not String.IsNullOrEmpty(HybridObj.FiltersPath) Then FiltersPath = HybridObj.FiltersPath
    End Sub

    ''' <summary>
    ''' Loads an options file (merged with the administrator's options) into the shared options,
    ''' and the folders it names into the current scheme.
    ''' </summary>
    Public Sub CopyAdminOptionsToLocalInstanceObject(ByVal FileName As String)
        Dim fileOptions As New clsOptions
        If Not fileOptions.LoadHybridObject(fileOptions, FileName) Then Return
        clsOptions.Instance.CopySrcObjectToDest(fileOptions, clsOptions.Instance)
        CopyHybridToLocalOptions(fileOptions)
    End Sub

#End Region

End Class

''' <summary>A named set of library and model folders.</summary>
Public Class clsScheme

    Public Property Name As String = ""
    Public Property AllowDelete As Boolean = True
    Public Property DatabasePath As String
    Public Property ComponentPath As String
    Public Property BoardPath As String
    Public Property OutlinePath As String
    Public Property DecalsPath As String
    Public Property AssyModelsPath As String
    Public Property FiltersPath As String

    Public Function Clone() As clsScheme
        Return DirectCast(MemberwiseClone(), clsScheme)
    End Function

    ''' <summary>
    ''' The default scheme: folders under the machine's program data, e.g.
    ''' "C:\ProgramData\SOLIDWORKS\CircuitWorks\Database\".
    ''' </summary>
    Public Shared Function CreateDefault() As clsScheme
        Dim root As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "SOLIDWORKS", clsOptions.AppFolderName)
        Return New clsScheme With {
            .Name = clsLocalOptions.DefaultSchemeName,
            .AllowDelete = False,
            .DatabasePath = clsOptions.FolderPath(root, "Database"),
            .ComponentPath = clsOptions.FolderPath(root, "Components"),
            .BoardPath = clsOptions.FolderPath(root, "Boards"),
            .OutlinePath = clsOptions.FolderPath(root, "Outlines"),
            .DecalsPath = clsOptions.FolderPath(root, "Decals"),
            .AssyModelsPath = clsOptions.FolderPath(root, "AssemblyModels"),
            .FiltersPath = clsOptions.FolderPath(root, "Filters")}
    End Function

End Class
