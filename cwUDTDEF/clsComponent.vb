''' <summary>A part placed on the board: its name, part number, shape, height, properties, CAD model path and
''' configuration, and its placements (instances), found by reference designator.</summary>
<Serializable>
Public Class clsComponent
    Inherits clsBaseComponent

    Public Sub New()
        Type = ComponentType.Component
    End Sub

    ''' <summary>View the CAD model of the part is built in.</summary>
    Public Enum enmOrientation
        NotSpecified = 0
        Top = 1
        Front = 2
        Side = 3
    End Enum

    Public RefDesPrefix As String = ""
    Public DeviceClass As String = ""
    ''' <summary>Names of the configurations of the CAD model and their heights.</summary>
    Public ConfigNames As New List(Of String)
    Public ConfigValues As New List(Of Double)
    Public Pins As clsBaseComponent() = New clsBaseComponent() {}

    ''' <summary>Folder part of CADPath (paths may use \ or /).</summary>
    Public ReadOnly Property ShortPath() As String
        Get
            If String.IsNullOrEmpty(CADPath) Then Return ""
            Return CADPath.Substring(0, Math.Max(CADPath.LastIndexOfAny({"\"c, "/"c}), 0))
        End Get
    End Property

    ''' <summary>File name part of CADPath.</summary>
    Public ReadOnly Property FileName() As String
        Get
            If String.IsNullOrEmpty(CADPath) Then Return ""
            Return CADPath.Substring(CADPath.LastIndexOfAny({"\"c, "/"c}) + 1)
        End Get
    End Property

    Public ReadOnly Property nPins() As Integer
        Get
            Return Pins.Length
        End Get
    End Property

    Protected Overrides Sub CopyOwnedState()
        MyBase.CopyOwnedState()
        ConfigNames = New List(Of String)(ConfigNames)
        ConfigValues = New List(Of Double)(ConfigValues)
        Pins = CType(Pins.Clone(), clsBaseComponent())
        For i As Integer = 0 To Pins.Length - 1
            If Pins(i) IsNot Nothing Then
                Pins(i) = Pins(i).CopyOf()
                Pins(i).parentComponent = Me
            End If
        Next
    End Sub

    Public Shadows Function CopyOf() As clsComponent
        Return CType(MyBase.CopyOf(), clsComponent)
    End Function

    Public Shadows Function CopyNoSerialise() As clsComponent
        Return CopyOf()
    End Function

End Class
