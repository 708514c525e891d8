Partial Public Class ModelViewEventHandler

    Public Function AttachEventHandlers() As Boolean
        AddHandler iModelView.DestroyNotify2, AddressOf ModelView_DestroyNotify2
        Return True
    End Function

    ''' <summary>
    ''' Stops following the view and tells the owning document handler.
    ''' </summary>
    Public Function DetachEventHandlers() As Boolean
        RemoveHandler iModelView.DestroyNotify2, AddressOf ModelView_DestroyNotify2
        parentDoc.DetachModelViewEventHandler(iModelView)
        Return True
    End Function

End Class
