''' <summary>
''' Passes selections between the views of a design (the tree, the 2D preview): a view that
''' selects instances or picks a command from its context menu tells the others through the
''' shared events here.
''' </summary>
Public Class clsSelectionManager

    ''' <summary>Commands of a selection's context menu.</summary>
    Public Enum EventType
        FILTERIN = 0
        FILTEROUT = 1
        PROPERTIES = 2
        ZOOM = 3
        BUILDIN = 4
    End Enum

    ''' <summary>Raised when instances were selected in a view.</summary>
    Public Shared Event InstanceSelected(ByVal senders As clsInstance())
    ''' <summary>Raised when a context menu command was picked for the selection.</summary>
    Public Shared Event SelectionContextClicked(ByVal sender As Object, ByVal eventType As EventType)

    ''' <summary>True while a view is selecting several items one by one: listeners then hold
    ''' back their own updates until the selection is complete.</summary>
    Public Shared QueueEvents As Boolean

    Public Shared Sub SelectInstances(ByVal InstancesIn As clsInstance())
        RaiseEvent InstanceSelected(InstancesIn)
    End Sub

    Public Shared Sub ContextClicked(ByVal sender As Object, ByVal EventTypeIn As EventType)
        RaiseEvent SelectionContextClicked(sender, EventTypeIn)
    End Sub

End Class
