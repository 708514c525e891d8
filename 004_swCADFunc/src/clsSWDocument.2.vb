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
