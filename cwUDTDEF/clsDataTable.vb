''' <summary>Shared helpers for tables of model data; the EDMD reader imports it statically and uses none
''' of its members yet.</summary>
Public Class clsDataTable
End Class
