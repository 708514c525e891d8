''' <summary>An item selected in the design tree: revision, node kind, component, instance and
''' extrusion, as numbered in the node's tag (counted from 1; 0 for none).</summary>
Public Class clsSelectedItem
    Public revisionID As Integer
    Public nodeType As String = ""
    Public cptID As Integer
    Public instID As Integer
    Public extrudeID As Integer
End Class
