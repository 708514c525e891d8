''' <summary>
''' Base of the part and assembly document handlers: it keeps the host application, the add-in
''' and the document, and the handlers of the document's model views.
''' </summary>
Public MustInherit Class DocumentEventHandler

    Protected iSwApp As SolidWorks.Interop.sldworks.SldWorks
    Protected iDocument As SolidWorks.Interop.sldworks.ModelDoc2
    Protected userAddin As clsSWFunc
    Protected openModelViews As New Hashtable

    Public MustOverride Function Init(ByVal sw As SolidWorks.Interop.sldworks.SldWorks, ByVal addin As clsSWFunc, ByVal model As SolidWorks.Interop.sldworks.ModelDoc2) As Boolean
    Public MustOverride Function AttachEventHandlers() As Boolean
    Public MustOverride Function DetachEventHandlers() As Boolean

    ''' <summary>
    ''' Follows the document's view, once.
    ''' </summary>
    Public Function ConnectModelViews() As Boolean
        Dim mView As SolidWorks.Interop.sldworks.ModelView = iDocument.ActiveView
        If mView Is Nothing OrElse openModelViews.Contains(mView) Then Return False

        Dim mViewHandler As New ModelViewEventHandler
        mViewHandler.Init(userAddin, mView, Me)
        mViewHandler.AttachEventHandlers()
        openModelViews.Add(mView, mViewHandler)
        Return True
    End Function

    ''' <summary>
    ''' Detaches the handlers of every followed view.
    ''' </summary>
    Public Function DisconnectModelViews() As Boolean
        For Each mViewHandler As ModelViewEventHandler In New ArrayList(openModelViews.Values)
            mViewHandler.DetachEventHandlers()
        Next
        openModelViews.Clear()
        Return True
    End Function

    Public Function DetachModelViewEventHandler(ByVal mView As SolidWorks.Interop.sldworks.ModelView) As Boolean
        If Not openModelViews.Contains(mView) Then Return False
        openModelViews.Remove(mView)
        Return True
    End Function

End Class
