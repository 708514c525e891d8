Imports System.Reflection

' Saving and loading the options.
Partial Public Class clsOptions

    ''' <summary>
    ''' Writes the options to the user's file, or to FileName when one is given (the
    ''' administrator's shared file). Returns False when the file cannot be written.
    ''' </summary>
    Public Function Save(Optional ByVal FileName As String = "") As Boolean
        If String.IsNullOrEmpty(FileName) Then FileName = UserOptionsFile
        Return WriteXml(Me, FileName)
    End Function

    ''' <summary>
    ''' Keeps the current values as the user's copy, the one Load returns to when changes are
    ''' discarded.
    ''' </summary>
    Public Sub Copy()
        WriteXml(Me, UserOptionsFile)
    End Sub

    ''' <summary>
    ''' Reads the options. With a file name only that file is read. Without one the user's
    ''' ecadopt.xml is read, and every option it lacks is taken from the administrator's copy
    ''' ecadoptAdmin.xml beside it, as the merge of an older options file does
    ''' (clsSWFunc.IsBrowsedFileValid). Options found in neither keep their defaults. Returns False
    ''' when nothing could be read.
    ''' </summary>
    Public Function Load(Optional ByVal FileName As String = "") As Boolean
        Dim doc As XmlDocument
        If Not String.IsNullOrEmpty(FileName) Then
            doc = ReadDocument(FileName)
        Else
            doc = MergeDocuments(ReadDocument(UserOptionsFile), ReadDocument(AdminOptionsFile))
        End If
        If doc Is Nothing Then Return False
        Dim loaded As clsOptions = FromDocument(doc)
        If loaded Is Nothing Then Return False
        CopySrcObjectToDest(loaded, Me)
        Return True
    End Function

    ''' <summary>Restores every saved option to its default value.</summary>
    Public Sub ResetOptions()
        CopySrcObjectToDest(New clsOptions, Me)
    End Sub

    ''' <summary>
    ''' Copies the administrator's file to the user's location (ecadoptAdmin.xml) and loads it.
    ''' The user is an administrator when the folder of the administrator's file is writable.
    ''' Returns False, copying nothing, when the source is missing or is the target itself.
    ''' </summary>
    Public Function CopyAdminFileToUserLocation(ByVal AdminFile As String, ByVal UserFile As String) As Boolean
        Try
            If String.IsNullOrEmpty(AdminFile) OrElse Not File.Exists(AdminFile) Then Return False
            If String.Equals(Path.GetFullPath(AdminFile), Path.GetFullPath(UserFile), StringComparison.OrdinalIgnoreCase) Then Return False
            Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(UserFile)))
            File.Copy(AdminFile, UserFile, True)
            SetAsAdminUser(HasWritePermissionOnDir(Path.GetDirectoryName(Path.GetFullPath(AdminFile))))
            Return Load(UserFile)
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Copies every saved option from Source to Dest. The folders are left out: clsLocalOptions
    ''' owns them (CopyLocalToHybridOptions, CopyHybridToLocalOptions).
    ''' </summary>
    Public Sub CopySrcObjectToDest(ByVal Source As clsOptions, ByVal Dest As clsOptions)
        If Source Is Nothing Or Dest Is Nothing Or Source Is Dest Then Return
        For Each prop As PropertyInfo In SavedProperties()
            Dim value As Object = prop.GetValue(Source, Nothing)
            If TypeOf value Is List(Of clsCollabSpaces) Then
                value = DirectCast(value, List(Of clsCollabSpaces)).Select(Function(c) New clsCollabSpaces With {.CollabSpaceName = c.CollabSpaceName, .isIncluded = c.isIncluded}).ToList
            ElseIf TypeOf value Is List(Of clsFeature) Then
                value = DirectCast(value, List(Of clsFeature)).Select(Function(f) f.Clone).ToList
            End If
            prop.SetValue(Dest, value, Nothing)
        Next
    End Sub

    ''' <summary>Writes the hybrid settings object (options and folders) to a settings file.</summary>
    Public Function SaveHybridObject(ByVal HybridObj As clsOptions, ByVal FileName As String) As Boolean
        Return WriteXml(HybridObj, FileName)
    End Function

    ''' <summary>
    ''' Reads a settings file into HybridObj, folders included. Returns False, leaving HybridObj
    ''' as it was, when the file is not in the current format (e.g. feature types of an older
    ''' version).
    ''' </summary>
    Public Function LoadHybridObject(ByVal HybridObj As clsOptions, ByVal FileName As String) As Boolean
        Dim doc As XmlDocument = ReadDocument(FileName)
        If doc Is Nothing Then Return False
        Dim loaded As clsOptions = FromDocument(doc)
        If loaded Is Nothing Then Return False
        If loaded.Features.Any(Function(f) Not f.IsValid) Then Return False
        CopySrcObjectToDest(loaded, HybridObj)
        For Each name As String In FolderOptionNames
            Dim prop As PropertyInfo = GetType(clsOptions).GetProperty(name)
            prop.SetValue(HybridObj, prop.GetValue(loaded, Nothing), Nothing)
        Next
        Return True
    End Function

#Region "XML"

    Private Shared Function SavedProperties() As IEnumerable(Of PropertyInfo)
        Return GetType(clsOptions).GetProperties(BindingFlags.Public Or BindingFlags.Instance).Where(
            Function(p) p.CanRead AndAlso p.CanWrite AndAlso p.GetIndexParameters().Length = 0 AndAlso
                        Not p.IsDefined(GetType(XmlIgnoreAttribute), True) AndAlso Not FolderOptionNames.Contains(p.Name))
    End Function

    Private Shared ReadOnly Serializer As New XmlSerializer(GetType(clsOptions))

    Friend Shared Function WriteXml(ByVal obj As clsOptions, ByVal FileName As String) As Boolean
        Try
            Dim folder As String = Path.GetDirectoryName(Path.GetFullPath(FileName))
            If Not Directory.Exists(folder) Then Directory.CreateDirectory(folder)
            Using writer As New StreamWriter(FileName, False, Encoding.UTF8)
                Serializer.Serialize(writer, obj)
            End Using
            Return True
        Catch
            Return False
        End Try
    End Function

    Private Shared Function ReadDocument(ByVal FileName As String) As XmlDocument
        Try
            If Not File.Exists(FileName) Then Return Nothing
            Dim doc As New XmlDocument
            doc.Load(FileName)
            If doc.DocumentElement Is Nothing OrElse doc.DocumentElement.Name <> "clsOptions" Then Return Nothing
            Return doc
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>Adds to the user's document each top-level option only the admin document has.</summary>
    Private Shared Function MergeDocuments(ByVal UserDoc As XmlDocument, ByVal AdminDoc As XmlDocument) As XmlDocument
        If UserDoc Is Nothing Then Return AdminDoc
        If AdminDoc Is Nothing Then Return UserDoc
        Dim present As New HashSet(Of String)
        For Each node As XmlNode In UserDoc.DocumentElement.SelectNodes("*")
            present.Add(node.Name)
        Next
        For Each node As XmlNode In AdminDoc.DocumentElement.SelectNodes("*")
            If Not present.Contains(node.Name) Then
                UserDoc.DocumentElement.AppendChild(UserDoc.ImportNode(node, True))
            End If
        Next
        Return UserDoc
    End Function

    Private Shared Function FromDocument(ByVal Doc As XmlDocument) As clsOptions
        Try
            Using reader As New XmlNodeReader(Doc.DocumentElement)
                Return DirectCast(Serializer.Deserialize(reader), clsOptions)
            End Using
        Catch
            Return Nothing
        End Try
    End Function

#End Region

End Class
