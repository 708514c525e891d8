Imports System.Globalization
Imports System.Reflection
Imports System.Xml

''' <summary>
''' Writes a whole revision list to the program's own .cwx file (XML) and reads it back. Every
''' object of the model is written once with all its fields (the type on the element, each field
''' as a child element) and an id; a later link to the same object (an owner, a shared list) is
''' written as a reference to that id, so a read gives back an equal model with the same links.
''' Fields of other types (Object tags, objects of other parts) are not written.
''' </summary>
Public Class clsSerializer

    Private Const RootName As String = "CircuitWorksModel"
    Private Const FormatVersion As String = "1"

    ''' <summary>Writes the revision list to a file; False when it could not be written.</summary>
    Public Function SerializeAsXML(ByVal FileName As String, ByVal objRevisions As clsECADRevisions) As Boolean
        Try
            Dim settings As New XmlWriterSettings With {.Indent = True, .Encoding = New UTF8Encoding(False)}
            Using writer As XmlWriter = XmlWriter.Create(FileName, settings)
                writer.WriteStartDocument()
                writer.WriteStartElement(RootName)
                writer.WriteAttributeString("version", FormatVersion)
                Dim ids As New Runtime.Serialization.ObjectIDGenerator
                WriteValue(writer, "Revisions", objRevisions, GetType(clsECADRevisions), ids)
                writer.WriteEndElement()
                writer.WriteEndDocument()
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>Reads a revision list from a file. On failure ErrorsFound is set, Errors holds
    ''' the reason and Nothing is returned.</summary>
    Public Function DeserializeFromXML(ByVal FileName As String, ByRef ErrorsFound As Boolean, ByRef Errors As clsImportError()) As clsECADRevisions
        ErrorsFound = False
        Try
            If Not File.Exists(FileName) Then
                Fail(ErrorsFound, Errors, clsImportError.enumCodes.FileNotFound, FileName)
                Return Nothing
            End If
            Dim doc As New XmlDocument
            doc.Load(FileName)
            Dim root As XmlElement = doc.DocumentElement
            If root Is Nothing OrElse root.Name <> RootName OrElse root.FirstChild Is Nothing Then
                Fail(ErrorsFound, Errors, clsImportError.enumCodes.InvalidBoardFileFormat, FileName)
                Return Nothing
            End If
            Dim objects As New Dictionary(Of String, Object)
            Dim pending As New List(Of Action)
            Dim objRevisions As clsECADRevisions = TryCast(ReadValue(CType(root.SelectSingleNode("F"), XmlElement), GetType(clsECADRevisions), objects, pending), clsECADRevisions)
            For Each fixup As Action In pending
                fixup()
            Next
            If objRevisions Is Nothing Then
                Fail(ErrorsFound, Errors, clsImportError.enumCodes.InvalidBoardFileFormat, FileName)
                Return Nothing
            End If
            Return objRevisions
        Catch ex As Exception
            Fail(ErrorsFound, Errors, clsImportError.enumCodes.InvalidBoardFileFormat, FileName)
            Return Nothing
        End Try
    End Function

    Private Shared Sub Fail(ByRef ErrorsFound As Boolean, ByRef Errors As clsImportError(), ByVal CodeIn As clsImportError.enumCodes, ByVal FileName As String)
        ErrorsFound = True
        Append(Errors, New clsImportError(CodeIn, 0, FileName, FileName, clsImportError.enumSeverity.FATAL))
    End Sub

    ''' <summary>The fields written for a type: every instance field of it and its bases whose
    ''' type can be written.</summary>
    Private Shared Function FieldsOf(ByVal TypeIn As Type) As List(Of FieldInfo)
        Dim lst As New List(Of FieldInfo)
        Dim t As Type = TypeIn
        While t IsNot Nothing AndAlso t IsNot GetType(Object)
            For Each fi As FieldInfo In t.GetFields(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly)
                If Not IsWritable(fi.FieldType) Then Continue For
                lst.Add(fi)
            Next
            t = t.BaseType
        End While
        Return lst
    End Function

    ''' <summary>True for a simple value, a type of the model, or an array or list of those
    ''' (so not Object, delegates or types of other parts).</summary>
    Private Shared Function IsWritable(ByVal TypeIn As Type) As Boolean
        If IsSimple(TypeIn) Then Return True
        Dim itemType As Type = ListItemType(TypeIn)
        If itemType IsNot Nothing Then Return IsWritable(itemType)
        Return TypeIn.Assembly Is GetType(clsSerializer).Assembly AndAlso Not GetType([Delegate]).IsAssignableFrom(TypeIn)
    End Function

    Private Shared Function IsSimple(ByVal TypeIn As Type) As Boolean
        Return TypeIn.IsPrimitive OrElse TypeIn.IsEnum OrElse TypeIn Is GetType(String) OrElse TypeIn Is GetType(Decimal) OrElse TypeIn Is GetType(DateTime)
    End Function

    Private Shared Function ListItemType(ByVal TypeIn As Type) As Type
        If TypeIn.IsArray Then Return TypeIn.GetElementType()
        If TypeIn.IsGenericType AndAlso TypeIn.GetGenericTypeDefinition() Is GetType(List(Of )) Then Return TypeIn.GetGenericArguments()(0)
        Return Nothing
    End Function

    ''' <summary>Writes one value as element F: n = name, t = runtime type (when it differs from
    ''' the declared one), null = 1 for Nothing, text for a simple value; an object or list is
    ''' written the first time with id = its id and its items or fields as child elements, and
    ''' after that as ref = its id.</summary>
    Private Shared Sub WriteValue(ByVal writer As XmlWriter, ByVal Name As String, ByVal Value As Object, ByVal DeclaredType As Type, ByVal ids As Runtime.Serialization.ObjectIDGenerator)
        writer.WriteStartElement("F")
        writer.WriteAttributeString("n", Name)
        If Value Is Nothing Then
            writer.WriteAttributeString("null", "1")
            writer.WriteEndElement()
            Exit Sub
        End If
        Dim t As Type = Value.GetType()
        If IsSimple(t) Then
            If t IsNot DeclaredType Then writer.WriteAttributeString("t", t.AssemblyQualifiedName)
            writer.WriteString(SimpleToString(Value))
            writer.WriteEndElement()
            Exit Sub
        End If
        Dim firstTime As Boolean
        Dim id As Long = ids.GetId(Value, firstTime)
        If Not firstTime Then
            writer.WriteAttributeString("ref", id.ToString(CultureInfo.InvariantCulture))
            writer.WriteEndElement()
            Exit Sub
        End If
        writer.WriteAttributeString("id", id.ToString(CultureInfo.InvariantCulture))
        If t IsNot DeclaredType Then writer.WriteAttributeString("t", t.AssemblyQualifiedName)
        If ListItemType(t) IsNot Nothing Then
            Dim itemType As Type = ListItemType(t)
            For Each item As Object In CType(Value, IEnumerable)
                WriteValue(writer, "i", item, itemType, ids)
            Next
        Else
            For Each fi As FieldInfo In FieldsOf(t)
                WriteValue(writer, fi.DeclaringType.Name & "." & fi.Name, fi.GetValue(Value), fi.FieldType, ids)
            Next
        End If
        writer.WriteEndElement()
    End Sub

    Private Shared Function SimpleToString(ByVal Value As Object) As String
        If TypeOf Value Is DateTime Then Return CType(Value, DateTime).ToString("o", CultureInfo.InvariantCulture)
        If TypeOf Value Is [Enum] Then Return Convert.ToInt64(Value, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture)
        If TypeOf Value Is Double Then Return CType(Value, Double).ToString("R", CultureInfo.InvariantCulture)
        If TypeOf Value Is Single Then Return CType(Value, Single).ToString("R", CultureInfo.InvariantCulture)
        Return Convert.ToString(Value, CultureInfo.InvariantCulture)
    End Function

    Private Shared Function SimpleFromString(ByVal Text As String, ByVal TypeIn As Type) As Object
        If TypeIn Is GetType(String) Then Return Text
        If TypeIn Is GetType(DateTime) Then Return DateTime.Parse(Text, CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind)
        If TypeIn.IsEnum Then Return [Enum].ToObject(TypeIn, Convert.ToInt64(Text, CultureInfo.InvariantCulture))
        Return Convert.ChangeType(Text, TypeIn, CultureInfo.InvariantCulture)
    End Function

    ''' <summary>Reads one value written by WriteValue. Objects are kept by id; a reference to
    ''' an object not read yet is set by a fix-up run after the whole file is read.</summary>
    Private Shared Function ReadValue(ByVal Element As XmlElement, ByVal DeclaredType As Type, ByVal objects As Dictionary(Of String, Object), ByVal pending As List(Of Action)) As Object
        If Element Is Nothing OrElse Element.GetAttribute("null") = "1" Then Return Nothing
        Dim t As Type = DeclaredType
        Dim typeName As String = Element.GetAttribute("t")
        If typeName <> "" Then t = Type.GetType(typeName, True)
        If IsSimple(t) Then Return SimpleFromString(Element.InnerText, t)

        Dim itemType As Type = ListItemType(t)
        If itemType IsNot Nothing Then
            Dim children As New List(Of XmlElement)
            For Each child As XmlNode In Element.ChildNodes
                If TypeOf child Is XmlElement Then children.Add(CType(child, XmlElement))
            Next
            Dim lst As IList
            If t.IsArray Then
                lst = Array.CreateInstance(itemType, children.Count)
            Else
                lst = CType(Activator.CreateInstance(t), IList)
                For i As Integer = 0 To children.Count - 1
                    lst.Add(If(itemType.IsValueType, Activator.CreateInstance(itemType), Nothing))
                Next
            End If
            objects(Element.GetAttribute("id")) = lst
            For i As Integer = 0 To children.Count - 1
                Dim index As Integer = i
                SetFromElement(children(i), itemType, objects, pending, Sub(v) lst(index) = v)
            Next
            Return lst
        End If

        Dim obj As Object = Activator.CreateInstance(t, True)
        objects(Element.GetAttribute("id")) = obj
        Dim fields As New Dictionary(Of String, FieldInfo)
        For Each fi As FieldInfo In FieldsOf(t)
            fields(fi.DeclaringType.Name & "." & fi.Name) = fi
        Next
        For Each child As XmlNode In Element.ChildNodes
            Dim childElement As XmlElement = TryCast(child, XmlElement)
            If childElement Is Nothing Then Continue For
            Dim fi As FieldInfo = Nothing
            If fields.TryGetValue(childElement.GetAttribute("n"), fi) Then
                Dim field As FieldInfo = fi
                SetFromElement(childElement, fi.FieldType, objects, pending, Sub(v) field.SetValue(obj, v))
            End If
        Next
        Return obj
    End Function

    ''' <summary>Reads an element and passes its value to a setter: at once, or for a reference to
    ''' an object not read yet, in the fix-ups.</summary>
    Private Shared Sub SetFromElement(ByVal Element As XmlElement, ByVal DeclaredType As Type, ByVal objects As Dictionary(Of String, Object), ByVal pending As List(Of Action), ByVal setter As Action(Of Object))
        Dim refId As String = Element.GetAttribute("ref")
        If refId = "" Then
            setter(ReadValue(Element, DeclaredType, objects, pending))
        ElseIf objects.ContainsKey(refId) Then
            setter(objects(refId))
        Else
            pending.Add(Sub() setter(objects(refId)))
        End If
    End Sub

End Class
