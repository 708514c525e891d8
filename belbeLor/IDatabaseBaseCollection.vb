''' <summary>
''' A collection of database objects that makes a new, empty item for each record read.
''' </summary>
Public Interface IDatabaseBaseCollection
    Function CreateObject() As DatabaseBase
End Interface
