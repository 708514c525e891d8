' Holds the add-in, one model view and its parent document handler, and detaches its event
' handlers when SolidWorks reports that the view is being destroyed.
Public Partial Class ModelViewEventHandler

    Private WithEvents iModelView As SolidWorks.Interop.sldworks.ModelView
    Private userAddin As clsSWFunc
    Private parentDoc As DocumentEventHandler

    Public Function Init(ByVal addin As clsSWFunc, ByVal mView As SolidWorks.Interop.sldworks.ModelView, ByVal parent As DocumentEventHandler) As Boolean
        userAddin = addin
        iModelView = mView
        parentDoc = parent

    End Function

    Function ModelView_DestroyNotify2(ByVal destroyTYpe As Integer) As Integer

        DetachEventHandlers()

        Return 0
    End Function

End Class
