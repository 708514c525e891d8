Partial Public Class AssemblyEventHandler

    ''' <summary>
    ''' Subscribes to five assembly events, adds the tree tab's activate and deactivate handlers
    ''' only when that tab exists, then follows the document's active view; it returns True in every
    ''' case.
    ''' </summary>
    Public Overrides Function AttachEventHandlers() As Boolean
        AddHandler iAssembly.DestroyNotify, AddressOf AssemblyDoc_DestroyNotify
        AddHandler iAssembly.NewSelectionNotify, AddressOf AssemblyDoc_NewSelectionNotify
        AddHandler iAssembly.AddItemNotify, AddressOf AssemblyDoc_AddItemNotify
        AddHandler iAssembly.RegenPostNotify, AddressOf AssemblyDoc_RegenPostNotify
        AddHandler iAssembly.FileSaveAsNotify, AddressOf AssemblyDoc_FileSaveAsNotify
        If Not objSWFeatMgrTab Is Nothing Then
            AddHandler objSWFeatMgrTab.ActivateNotify, AddressOf objSWFeatMgrTab_ActivateNotify
            AddHandler objSWFeatMgrTab.DeactivateNotify, AddressOf objSWFeatMgrTab_DeactivateNotify
        End If

        ' ConnectModelViews follows only the current active view, and does nothing when there is
        ' none or it is already followed.
        ConnectModelViews()
        Return True
    End Function

    ''' <summary>
    ''' Stops following the assembly, its tree tab and its views, and drops the handler from the
    ''' add-in's list of open assemblies. A second call does nothing.
    ''' </summary>
    Public Overrides Function DetachEventHandlers() As Boolean
        ' iAssembly is set to Nothing at the end of this method, so a repeated call stops here
        ' before removing any handler.
        If iAssembly Is Nothing Then Return False

        RemoveHandler iAssembly.DestroyNotify, AddressOf AssemblyDoc_DestroyNotify
        RemoveHandler iAssembly.NewSelectionNotify, AddressOf AssemblyDoc_NewSelectionNotify
        RemoveHandler iAssembly.AddItemNotify, AddressOf AssemblyDoc_AddItemNotify
        RemoveHandler iAssembly.RegenPostNotify, AddressOf AssemblyDoc_RegenPostNotify
        RemoveHandler iAssembly.FileSaveAsNotify, AddressOf AssemblyDoc_FileSaveAsNotify
        If Not objSWFeatMgrTab Is Nothing Then
            RemoveHandler objSWFeatMgrTab.ActivateNotify, AddressOf objSWFeatMgrTab_ActivateNotify
            RemoveHandler objSWFeatMgrTab.DeactivateNotify, AddressOf objSWFeatMgrTab_DeactivateNotify
        End If

        ' Each view handler's detach calls back into DetachModelViewEventHandler on this object;
        ' DisconnectModelViews walks a copy of the list and then clears it.
        DisconnectModelViews()
        userAddin.DetachAssyEventHandler(iDocument)
        iAssembly = Nothing
        Return True
    End Function

End Class
