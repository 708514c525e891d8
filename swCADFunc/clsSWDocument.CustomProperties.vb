Partial Public Class clsSWDocument

    Private Shared mInstance As clsSWDocument

    ''' <summary>
    ''' The one document reader of the program, made on first use.
    ''' </summary>
    Public Shared ReadOnly Property Instance As clsSWDocument
        Get
            If mInstance Is Nothing Then mInstance = New clsSWDocument
            Return mInstance
        End Get
    End Property

End Class

Partial Public Class clsSWDocument

    ''' <summary>
    ''' Reads the named custom properties of a part file, one value a name; an empty name, a
    ''' property the file lacks or a file that can't be opened gives "".
    ''' </summary>
    Public Function GetCustomPropertiesAsString(ByVal PartName As String, ByVal PropertyNames As String(), ByVal PartConfig As String) As String()
        Dim Values(PropertyNames.Length - 1) As String
        For i As Integer = 0 To Values.Length - 1
            Values(i) = ""
        Next
        If swDocMgr Is Nothing Then Return Values
        Dim ErrorCode As SolidWorks.Interop.swdocumentmgr.SwDmDocumentOpenError
        Dim PropType As SolidWorks.Interop.swdocumentmgr.SwDmCustomInfoType
        Dim swDoc As SolidWorks.Interop.swdocumentmgr.SwDMDocument = swDocMgr.GetDocument(PartName, SolidWorks.Interop.swdocumentmgr.SwDmDocumentType.swDmDocumentPart, True, ErrorCode)
        If swDoc Is Nothing Then Return Values
        For i As Integer = 0 To Values.Length - 1
            If PropertyNames(i) <> "" Then Values(i) = swDoc.GetCustomProperty(PropertyNames(i), PropType)
        Next
        swDoc.CloseDoc()
        Return Values
    End Function

    ''' <summary>
    ''' Writes the custom properties of a part file and saves it. Returns the number of properties
    ''' written, or -1 when the file can't be opened for writing or saved.
    ''' </summary>
    Public Function SetCustomProperties(ByVal PartName As String, ByVal PropertyNames As String(), ByVal PropertyValues As String()) As Integer
        If swDocMgr Is Nothing Then Return -1
        Dim ErrorCode As SolidWorks.Interop.swdocumentmgr.SwDmDocumentOpenError
        Dim swDoc As SolidWorks.Interop.swdocumentmgr.SwDMDocument = swDocMgr.GetDocument(PartName, SolidWorks.Interop.swdocumentmgr.SwDmDocumentType.swDmDocumentPart, False, ErrorCode)
        If swDoc Is Nothing Then Return -1
        Dim Count As Integer = 0
        For i As Integer = 0 To PropertyNames.Length - 1
            If PropertyNames(i) <> "" Then
                If Not swDoc.SetCustomProperty(PropertyNames(i), PropertyValues(i)) Then
                    swDoc.AddCustomProperty(PropertyNames(i), SolidWorks.Interop.swdocumentmgr.SwDmCustomInfoType.swDmCustomInfoText, PropertyValues(i))
                End If
                Count += 1
            End If
        Next
        Dim SaveError As SolidWorks.Interop.swdocumentmgr.SwDmDocumentSaveError = swDoc.Save()
        swDoc.CloseDoc()
        If SaveError <> SolidWorks.Interop.swdocumentmgr.SwDmDocumentSaveError.swDmDocumentSaveErrorNone Then Return -1
        Return Count
    End Function

End Class
