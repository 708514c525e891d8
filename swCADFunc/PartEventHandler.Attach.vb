Partial Public Class PartEventHandler

    Public Overrides Function AttachEventHandlers() As Boolean
        AddHandler iPart.DestroyNotify, AddressOf PartDoc_DestroyNotify
        AddHandler iPart.NewSelectionNotify, AddressOf PartDoc_NewSelectionNotify
        AddHandler iPart.AddItemNotify, AddressOf PartDoc_AddItemNotify

        ConnectModelViews()
        Return True
    End Function

    ''' <summary>
    ''' Stops following the part and its views, and drops the handler from the add-in's list of
    ''' open parts. A second call does nothing.
    ''' </summary>
    Public Overrides Function DetachEventHandlers() As Boolean
        If iPart Is Nothing Then Return False

        RemoveHandler iPart.DestroyNotify, AddressOf PartDoc_DestroyNotify
        RemoveHandler iPart.NewSelectionNotify, AddressOf PartDoc_NewSelectionNotify
        RemoveHandler iPart.AddItemNotify, AddressOf PartDoc_AddItemNotify

        DisconnectModelViews()
        userAddin.DetachPartEventHandler(iDocument)
        ClearObjects()
        Return True
    End Function

End Class
