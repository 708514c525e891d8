''' <summary>A text note on the board.</summary>
<Serializable>
Public Class clsNote
    Inherits clsBaseComponent

    Public Text As String = ""
    Public Font As String = ""
    Public Length As Double = 0

    ''' <summary>
    ''' Hides the base CopyOf so callers get a clsNote; CType throws if the base copy is another
    ''' type.
    ''' </summary>
    Public Shadows Function CopyOf() As clsNote
        Return CType(MyBase.CopyOf(), clsNote)
    End Function

End Class
