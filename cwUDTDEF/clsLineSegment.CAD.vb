Partial Public Class clsLineSegment

    Private mArcCenterX As Double = Double.NaN
    Private mArcCenterY As Double = Double.NaN

    ''' <summary>The centre the CAD side gives an arc it builds before the arc's angle is known (a
    ''' fillet, a slot end); until one is given, the computed centre.</summary>
    Public Property ArcCenterX() As Double
        Get
            If Double.IsNaN(mArcCenterX) Then Return CenterX
            Return mArcCenterX
        End Get
        Set(ByVal value As Double)
            mArcCenterX = value
        End Set
    End Property

    Public Property ArcCenterY() As Double
        Get
            If Double.IsNaN(mArcCenterY) Then Return CenterY
            Return mArcCenterY
        End Get
        Set(ByVal value As Double)
            mArcCenterY = value
        End Set
    End Property

End Class
