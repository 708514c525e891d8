''' <summary>Orientation of a design in the CAD model.</summary>
<Serializable>
Public Class clsOrientation

    ''' <summary>The axis the board's normal is aligned with.</summary>
    Public Enum enumOrientation
        bastZAxis = 0
        bastXAxis = 1
        bastYAxis = 2
    End Enum

End Class
