''' <summary>Where a shape sits on the board: position, height, rotation and side.</summary>
<Serializable>
Public Class clsLocation

    Public Xpos As Double
    Public Ypos As Double
    Public Zpos As Double
    ''' <summary>Rotation in degrees.</summary>
    Public Rotation As Double
    ''' <summary>True when the shape is on the top side of the board.</summary>
    Public OnTop As Boolean = True
    ''' <summary>Number of the layer the shape sits on.</summary>
    Public layer As Integer
    ''' <summary>Height of a placed instance above its layer.</summary>
    Public instanceHeight As Double

    Public Sub New()
    End Sub

    ''' <summary>A copy of the location.</summary>
    Public Function CopyOf() As clsLocation
        Return DirectCast(MemberwiseClone(), clsLocation)
    End Function

End Class
