''' <summary>A copper filled area on a layer.</summary>
<Serializable>
Public Class clsFilledArea
    Inherits clsBaseComponent

    Public Shadows Function CopyOf() As clsFilledArea
        Return CType(MyBase.CopyOf(), clsFilledArea)
    End Function

End Class
