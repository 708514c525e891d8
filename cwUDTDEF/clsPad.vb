''' <summary>A copper pad on a layer, with the pin it belongs to.</summary>
<Serializable>
Public Class clsPad
    Inherits clsBaseComponent

    ''' <summary>Identifier of the component pin the pad belongs to.</summary>
    Public AssPinID As String = ""

    Public Shadows Function CopyOf() As clsPad
        Return CType(MyBase.CopyOf(), clsPad)
    End Function

End Class
