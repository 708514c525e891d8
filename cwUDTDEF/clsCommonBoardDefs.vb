''' <summary>Words of the IDX/EDMD files for sides, keep-out purposes and item kinds. Words that
''' callers compare with an upper-cased file value are upper case.</summary>
Public Class clsCommonBoardDefs
    Public Const cnTop As String = "TOP"
    Public Const cnBottom As String = "BOTTOM"
    Public Const cnBoth As String = "BOTH"
    Public Const cnAll As String = "ALL"
    Public Const cnInner As String = "INNER"
    Public Const cnRoute As String = "ROUTE"
    Public Const cnComponentPlacement As String = "COMPONENTPLACEMENT"
    Public Const cnVia As String = "VIA"
    Public Const cnTrace As String = "TRACE"
    Public Const cnTestPoint As String = "TESTPOINT"
    Public Const cnMechanicalComponent As String = "MechanicalComponent"
    Public Const cnPlacementGroupArea As String = "PlacementGroupArea"
End Class
