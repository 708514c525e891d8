Imports belbeLor.DatabaseHelperFunctions

''' <summary>
''' A record of the Components table; Id comes from DatabaseBase and is excluded from the property
''' mapping.
''' </summary>
Public Class ComponentData
    Inherits DatabaseBase
    Public Property Name As String
    Public Property PartNumber As String
    Public Property Location As String
    Public Property Part As String
    Public Property Configuration As String
    Public Property Height As String
    Public Property Orientation As String
    Public Property RefDesSeed As String
    Public Property ComponentType As String
    Public Property CadSystem As String
    Public Property XOffset As String
    Public Property YOffset As String
    Public Property Rotation As String
    Public Property ZOffset As String

    Public Sub New()
        ' FromDatabase builds "SELECT * FROM Components WHERE ..." from this name, and ToDatabase
        ' writes to it, so it must match the table.
        TableName = "Components"
    End Sub

End Class

Public Class ComponentDataCollection
    Inherits DatabaseBaseCollection

    Public Sub New()
        TableName = "Components"
    End Sub

    Public Overrides Function CreateObject() As DatabaseBase
        ' Each call returns a new ComponentData already bound to the Components table.
        Return New ComponentData
    End Function

End Class
