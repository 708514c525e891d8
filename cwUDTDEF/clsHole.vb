''' <summary>A drilled hole: plated or not, with its owner, and the component instance it belongs to.</summary>
<Serializable>
Public Class clsHole
    Inherits clsBaseComponent

    Public Enum enmHoleOwner
        Unknown = 0
        enmUnkown = Unknown
        ECAD = 1
        Board = ECAD
        PCB = ECAD
        MCAD = 2
        enmMCAD = MCAD
    End Enum

    Public Enum enmHoleType
        Undefined = 0
        enmUndefined = Undefined
        HOLE = 1
        enmHole = HOLE
        Via = 2
        enmVia = Via
        ElectricalPin = 3
        enmPinHole = ElectricalPin
        Tooling = 4
        enmToolingHole = Tooling
        Mounting = 5
        NONPLATED = 6
        Non_Plated = NONPLATED
        Cutout = 7
    End Enum

    Public Enum enmTypes
        Cutout = 0
    End Enum

    Public customName As String = Nothing
    Public SWSketchId As String = ""
    ''' <summary>Name of the CAD feature the hole was made from.</summary>
    Public ParentFeature As String = ""
    Public Plated As Boolean = False
    Public HoleOwner As enmHoleOwner = enmHoleOwner.Unknown
    Public HoleType As enmHoleType = enmHoleType.Undefined
    Public AssociatedPart As String = ""
    Public AssociatedInstance As clsInstance = Nothing

    ''' <summary>Diameter of the hole's first circle, 0 when it has none (filter rules compare it).</summary>
    Public ReadOnly Property Diameter() As Double
        Get
            Dim objCircle As clsLineSegment = If(Shape Is Nothing, Nothing, Shape.FirstCircle())
            Return If(objCircle Is Nothing, 0, objCircle.Diameter)
        End Get
    End Property

    ''' <summary>The hole's centre, kept as the position of its first instance (where the IDX files place it).</summary>
    Public Shadows Property Xpos As Double
        Get
            Return If(Centre() Is Nothing, MyBase.Xpos, Centre().Xpos)
        End Get
        Set(ByVal value As Double)
            MyBase.Xpos = value
            If Centre() IsNot Nothing Then Centre().Xpos = value
        End Set
    End Property

    Public Shadows Property Ypos As Double
        Get
            Return If(Centre() Is Nothing, MyBase.Ypos, Centre().Ypos)
        End Get
        Set(ByVal value As Double)
            MyBase.Ypos = value
            If Centre() IsNot Nothing Then Centre().Ypos = value
        End Set
    End Property

    Private Function Centre() As clsInstance
        Return If(Instances Is Nothing OrElse Instances.Length = 0, Nothing, Instances(0))
    End Function

    Public Sub SetSketchId(ByVal IdIn As String)
        SWSketchId = IdIn
    End Sub

    Public Sub SetId(ByVal IdIn As String)
        ID = IdIn
    End Sub

    Public Shadows Function CopyOf() As clsHole
        Return CType(MyBase.CopyOf(), clsHole)
    End Function

End Class
