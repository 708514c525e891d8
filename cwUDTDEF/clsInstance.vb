''' <summary>One placement of a component or other entity on the board: position, rotation, side,
''' reference designator, owner, and its change and review state between revisions.</summary>
<Serializable>
Public Class clsInstance
    Inherits clsBaseComponent

    ''' <summary>What changed in this instance against the previous revision. Flags: one instance may have
    ''' several changes at once (e.g. shape and height of a board).</summary>
    <Flags>
    Public Enum InstanceChanged
        NoChange = 0
        INSTANCECHANGED_NONE = NoChange
        NOT_CHANGED = NoChange
        STATUS_CHANGE_NONE = NoChange
        UNCHANGED = NoChange
        ICUnchanged = NoChange
        chgNoChanged = NoChange
        cwUnchanged = NoChange
        eNone = NoChange
        eUnchanged = NoChange
        ADDED = 1
        CREATED = ADDED
        ICAdded = ADDED
        INSTANCECHANGED_CREATED = ADDED
        INSTANCE_ADDED = ADDED
        IS_ADDED = ADDED
        Inserted = ADDED
        [NEW] = ADDED
        STAUS_CHANGE_ADDED = ADDED
        chgAdded = ADDED
        cwAdded = ADDED
        eAdded = ADDED
        ichNew = ADDED
        insAdded = ADDED
        eConfigurationChanged = ADDED
        Deleted = 2
        ICDeleted = Deleted
        INSTANCECHANGED_DELETED = Deleted
        INSTANCE_DELETED = Deleted
        IS_DELETED = Deleted
        Removed = Deleted
        STAUS_CHANGE_DELETED = Deleted
        chgDeleted = Deleted
        eDeleted = Deleted
        enDeleted = Deleted
        insDeleted = Deleted
        eComponentDeleted = Deleted
        EDMDdelete = Deleted
        MOVED = 4
        IcMoved = MOVED
        INSTANCE_MOVED = MOVED
        NewPosition = MOVED
        STATUS_CHANGE_MOVED = MOVED
        cwMoved = MOVED
        enMoved = MOVED
        insMoved = MOVED
        ePositionChanged = MOVED
        Modified = 8
        Changed = Modified
        ICModified = Modified
        INSTANCECHANGED_CHANGED = Modified
        IS_MODIFIED = Modified
        STAUS_CHANGE_MODIFIED = Modified
        chgModified = Modified
        Revised = Modified
        ROTATED = 16
        [Shape] = 32
        HeightChanged = 64
        InstanceHeightChanged = HeightChanged
        [Part] = 128
        PartsOnly = [Part]
        Replaced = [Part]
        AddedAndMoved = ADDED Or MOVED
        MovedAndDeleted = MOVED Or Deleted
        Rejected = 256
        cwRejected = Rejected
        IgnoreUpdate = 512
        eIgnoreUpdate = IgnoreUpdate
        Unknown = 1024
        eUnknown = Unknown
        [TRUE] = Unknown
    End Enum

    ''' <summary>Review state of a change.</summary>
    Public Enum RevisionStatus
        None = 0
        REVISIONSTATUS_NONE = None
        revNone = None
        revstatusNone = None
        notdefined = None
        UNKNOWN = None
        NoChange = None
        IS_UNCHANGED = None
        eAliasUnchanged = None
        enUnchanged = None
        STATUS_NOTAPPLICABLE = None
        Proposed = 1
        eProposed = Proposed
        Pending = Proposed
        IN_PROCESS = Proposed
        stRevised = Proposed
        Accepted = 2
        Accept = Accepted
        eAccepted = Accepted
        enAccepted = Accepted
        stAccepted = Accepted
        REVISIONSTATUS_APPROVED = Accepted
        STATUS_ACCEPTED = Accepted
        COMPLIANT = Accepted
        revstatusPersisted = Accepted
        Rejected = 3
        Reject = Rejected
        eRejected = Rejected
        enRejected = Rejected
        stRejected = Rejected
        REVISIONSTATUS_REJECTED = Rejected
        eAliasRejected = Rejected
        AllAccepted = Accepted
        ALL_ACCEPTED = AllAccepted
        AllRejected = Rejected
        ALL_REJECTED = AllRejected
        Added = Accepted
        revAdded = Added
        Deleted = Rejected
        revDeleted = Deleted
        AddedRejected = 8
        IS_ADDED_REJECTED = AddedRejected
        Ignore = 9
        Confirmed = 10
        STATUS_CONFIRMED = Confirmed
    End Enum

    ''' <summary>The system that owns (may move) this instance.</summary>
    Public Enum InstanceOwner
        Unknown = 0
        UNDEFINED = Unknown
        Unowned = Unknown
        ECAD = 1
        EDA = ECAD
        IO_ECAD = ECAD
        enECAD = ECAD
        MCAD = 2
        IO_MECAD = MCAD
        enMCAD = MCAD
        COMMON = 3
        EDMD = 4
        Owned_By_eDMD = EDMD
    End Enum

    Public Enum InstancePlacement
        Unknown = 0
        Placed = 1
        Unplaced = 2
        Fixed = 3
        Free = 4
        TopBottom = 5
        cwTopBottom = TopBottom
    End Enum

    Public Enum enmFilterStatus
        Placed = 0
        Unplaced = 1
    End Enum

    Public AssociatedCADFeature As String = ""
    Public RefDes As String = ""
    Public Owner As InstanceOwner = InstanceOwner.Unknown
    ''' <summary>How far the instance moved against the previous revision (previous less current), or in
    ''' compare results against the other board.</summary>
    Public dLocation As New clsLocation
    ''' <summary>Placement of the instance.</summary>
    Private m_Location As New clsLocation
    Public EDMDAssemblyID As String = ""
    Public AssembleToName As String = ""
    Public isMechComp As Boolean = False
    Public filterStatus As enmFilterStatus = enmFilterStatus.Placed
    <NonSerialized>
    Public compAssociatedChanges As New List(Of Object)
    Public compAssociatedHoles As New List(Of Tuple(Of String, ComponentType))
    Public compAssociatedKeepInKeepOuts As New List(Of Tuple(Of String, ComponentType))
    Public Placement As InstancePlacement = InstancePlacement.Placed
    Public Selected As Boolean = False
    <NonSerialized>
    Public Tag As Object = Nothing
    Public EDMDChangeNote As String = ""
    Public EDMDResponseNote As String = ""
    Public AssociatedHoles As New List(Of Integer)

    ''' <summary>Remembers that the hole with index HoleIndexIn belongs to this instance.</summary>
    Public Sub AddAssociatedHole(ByVal HoleIndexIn As Integer)
        If Not AssociatedHoles.Contains(HoleIndexIn) Then AssociatedHoles.Add(HoleIndexIn)
    End Sub

    ''' <summary>Placement of the instance: Xpos, Ypos, Zpos, Rotation, OnTop, Layer and InstanceHeight.</summary>
    Public ReadOnly Property Location() As clsLocation
        Get
            Return m_Location
        End Get
    End Property

    ''' <summary>A hole's instance is its centre: the hole's own Xpos and Ypos, which the build reads, follow it.</summary>
    Public Shadows Property Xpos() As Double
        Get
            Return m_Location.Xpos
        End Get
        Set(ByVal value As Double)
            m_Location.Xpos = value
            If TypeOf parentComponent Is clsHole Then parentComponent.Xpos = value
        End Set
    End Property

    Public Shadows Property Ypos() As Double
        Get
            Return m_Location.Ypos
        End Get
        Set(ByVal value As Double)
            m_Location.Ypos = value
            If TypeOf parentComponent Is clsHole Then parentComponent.Ypos = value
        End Set
    End Property

    Public Property Zpos() As Double
        Get
            Return m_Location.Zpos
        End Get
        Set(ByVal value As Double)
            m_Location.Zpos = value
        End Set
    End Property

    ''' <summary>Absolute Z of the instance in board coordinates (same as Zpos).</summary>
    Public ReadOnly Property ZAbs() As Double
        Get
            Return m_Location.Zpos
        End Get
    End Property

    ''' <summary>Rotation in degrees.</summary>
    Public Shadows Property Rotation() As Double
        Get
            Return m_Location.Rotation
        End Get
        Set(ByVal value As Double)
            m_Location.Rotation = value
        End Set
    End Property

    ''' <summary>True when the instance sits on the top side of the board.</summary>
    Public Shadows Property OnTop() As Boolean
        Get
            Return m_Location.OnTop
        End Get
        Set(ByVal value As Boolean)
            m_Location.OnTop = value
        End Set
    End Property

    ''' <summary>Number of the layer the instance sits on.</summary>
    Public Property Layer() As Integer
        Get
            Return m_Location.layer
        End Get
        Set(ByVal value As Integer)
            m_Location.layer = value
        End Set
    End Property

    Public Property InstanceHeight() As Double
        Get
            Return m_Location.instanceHeight
        End Get
        Set(ByVal value As Double)
            m_Location.instanceHeight = value
        End Set
    End Property

    ''' <summary>Placement of the instance as the 16 numbers of a CAD transform: rotation matrix (0-8),
    ''' translation in metres (9-11), scale (12), unused (13-15). The board lies in the XY plane of the
    ''' assembly for OrientationIn Top (or not given), in XZ for Front and in YZ for Side. An instance on the
    ''' bottom is turned over about the X axis; its rotation is read clockwise when seen from below, unless
    ''' UndersideClockwise is False or the data comes from an IDX file (IDXIn), whose angles are always seen
    ''' from the top.</summary>
    Public Function GetTransform(ByVal OrientationIn As Integer, ByVal UndersideClockwise As Boolean, ByVal IDXIn As Boolean) As Double()
        Dim Angle As Double = Rotation * Math.PI / 180
        If Not OnTop AndAlso UndersideClockwise AndAlso Not IDXIn Then Angle = -Angle
        Dim c As Double = Math.Cos(Angle)
        Dim s As Double = Math.Sin(Angle)
        ' Rows of the rotation in board coordinates: turn about Z, then (bottom side) flip about Y.
        Dim m(,) As Double = {{c, -s, 0}, {s, c, 0}, {0, 0, 1}}
        If Not OnTop Then
            m = {{-c, s, 0}, {s, c, 0}, {0, 0, -1}}
        End If
        Dim t() As Double = {Xpos / 1000, Ypos / 1000, Zpos / 1000}
        ' Board axes into assembly axes.
        Dim b(,) As Double
        Select Case OrientationIn
            Case clsComponent.enmOrientation.Front
                b = {{1, 0, 0}, {0, 0, 1}, {0, -1, 0}}
            Case clsComponent.enmOrientation.Side
                b = {{0, 0, 1}, {0, 1, 0}, {-1, 0, 0}}
            Case Else
                b = {{1, 0, 0}, {0, 1, 0}, {0, 0, 1}}
        End Select
        Dim r(2, 2) As Double
        Dim p(2) As Double
        For i As Integer = 0 To 2
            For j As Integer = 0 To 2
                For k As Integer = 0 To 2
                    r(i, j) += b(i, k) * m(k, j)
                Next
            Next
            For k As Integer = 0 To 2
                p(i) += b(i, k) * t(k)
            Next
        Next
        ' The CAD transform stores the matrix by columns of the rotated axes.
        Return New Double() {r(0, 0), r(1, 0), r(2, 0), r(0, 1), r(1, 1), r(2, 1), r(0, 2), r(1, 2), r(2, 2),
                             p(0), p(1), p(2), 1, 0, 0, 0}
    End Function

    Protected Overrides Sub CopyOwnedState()
        MyBase.CopyOwnedState()
        dLocation = dLocation.CopyOf()
        m_Location = m_Location.CopyOf()
        AssociatedHoles = New List(Of Integer)(AssociatedHoles)
        compAssociatedChanges = New List(Of Object)(compAssociatedChanges)
        compAssociatedHoles = New List(Of Tuple(Of String, ComponentType))(compAssociatedHoles)
        compAssociatedKeepInKeepOuts = New List(Of Tuple(Of String, ComponentType))(compAssociatedKeepInKeepOuts)
    End Sub

    ''' <summary>A copy that shares no state with this instance; it keeps the same parent.</summary>
    Public Shadows Function CopyOf() As clsInstance
        Return CType(MyBase.CopyOf(), clsInstance)
    End Function

    Public Shadows Function CopyNoSerialise() As clsInstance
        Return CopyOf()
    End Function

End Class
