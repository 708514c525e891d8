''' <summary>A named property (attribute) of a component or board, e.g. a part property read from the ECAD file.</summary>
<Serializable>
Public Class clsProperty

    Public Name As String = ""
    Public Value As String = ""

    ''' <summary>A copy that shares no state with this property.</summary>
    Public Function CopyOf() As clsProperty
        Return CType(MemberwiseClone(), clsProperty)
    End Function

End Class
