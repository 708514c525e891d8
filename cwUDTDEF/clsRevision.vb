''' <summary>
''' One revision of an ECAD design: the design data at that point, who made it, its status and
''' where it came from.
''' </summary>
Public Class clsRevision

    ''' <summary>State of a revision (and of the changes it carries).</summary>
    Public Enum RevisionStatus
        NOT_DEFINED = 0
        Pending = 1
        Accepted = 2
        Rejected = 3
        Synchronised = 4
        Imported = 5
        Deleted = 6
        ''' <summary>A synchronised MCAD change that Build Model has put into the CAD model (design modelled,
        ''' checked in): decided, and open to Revert MCAD Changes.</summary>
        eDFMMade = 7

        notdefined = NOT_DEFINED
        RS_NONE = NOT_DEFINED
        revnone = NOT_DEFINED
        UNINITIALIZED = NOT_DEFINED
        Unknown = NOT_DEFINED
        STATUS_NOTAPPLICABLE = NOT_DEFINED
        ENT_NORMAL = NOT_DEFINED
        NoChange = NOT_DEFINED

        REVISIONSTATUS_PENDING = Pending
        AwaitingReview = Pending
        eProposed = Pending
        INPROCESS = Pending
        IN_PROCESS = Pending
        WORKFLOW = Pending
        NotSent = Pending
        PendingSync = Pending
        RS_REV_CREATED = Pending
        stRevised = Pending

        REVISIONSTATUS_APPROVED = Accepted
        ENT_ACCEPTED = Accepted
        Adopted = Accepted
        COMPLIANT = Accepted
        eSuccess = Accepted
        Resolved = Accepted

        REVISIONSTATUS_REJECTED = Rejected
        ENT_REJECTED = Rejected

        CADCurrent = Synchronised
        L_OK = Synchronised

        added = Imported

        CW_CKIN = eDFMMade

    End Enum

    ''' <summary>Which side made a revision.</summary>
    Public Enum RevisionOwner
        Not_Set = 0
        ECAD = 1
        MCAD = 2
        Owned_By_eDMD = 4
        ''' <summary>The ECAD tool itself; a revision read from an EDMD file is ECAD.</summary>
        eECADTool = 8

        cwECAD = ECAD
        Layout = ECAD
        Board = ECAD
        Client = MCAD
        roMCAD = MCAD
        CircuitWorks = MCAD
        cwX = MCAD
        ProEER = MCAD
        REVISIONOWNER_LOCAL = MCAD
        SentTo = Owned_By_eDMD
        Project = Owned_By_eDMD
    End Enum

    Public objECAD As New clsUDTDEF
    Public RevisionID As Long
    Public Timestamp As DateTime = DateTime.Now
    Public ECADFilePath As String = ""
    Public ECADLibraryFilePath As String = ""
    Public Owner As RevisionOwner = RevisionOwner.Not_Set
    ''' <summary>True once the CAD model has been brought up to this revision.</summary>
    Public synchronised As Boolean
    ''' <summary>Ids of the EDMD transactions this revision came from.</summary>
    Public TransactionIDS As String()

    ''' <summary>The EDMD change this revision holds (file, sender, system, date, note and the
    ''' change object itself), and the same for the response to it.</summary>
    Public EDMDChangeFile As String = ""
    Public EDMDChangedBy As String = ""
    Public EDMDChangeSystem As String = ""
    Public EDMDChangedDate As DateTime
    Public EDMDChangeNote As String = ""
    Public EDMDChangeObject As Object
    Public EDMDResponseFile As String = ""
    Public EDMDResponseBy As String = ""
    Public EDMDResponseSystem As String = ""
    Public EDMDResponseDate As DateTime
    Public EDMDResponseNote As String = ""

    Private m_Status As RevisionStatus = RevisionStatus.NOT_DEFINED

    ''' <summary>Status of the revision. The flag (whether the caller uses the newer IDX project
    ''' flow) does not change the status kept here.</summary>
    Public Function GetRevisionStatus(Optional ByVal UseNewIDX3Project As Boolean = False) As RevisionStatus
        Return m_Status
    End Function

    ''' <summary>Sets the status of the revision. With SetChanges each change it carries takes
    ''' the matching state (accepted, rejected, or proposed while pending). A synchronised status
    ''' marks the revision as synchronised.</summary>
    Public Sub SetRevisionStatus(ByVal StatusIn As RevisionStatus, Optional ByVal SetChanges As Boolean = False, Optional ByVal UseNewIDX3Project As Boolean = False)
        m_Status = StatusIn
        If StatusIn = RevisionStatus.Synchronised Then synchronised = True
        If SetChanges Then
            Select Case StatusIn
                Case RevisionStatus.Accepted : SetChangesStatus(clsInstance.RevisionStatus.Accepted)
                Case RevisionStatus.Rejected : SetChangesStatus(clsInstance.RevisionStatus.Rejected)
                Case RevisionStatus.Pending : SetChangesStatus(clsInstance.RevisionStatus.Proposed)
            End Select
        End If
    End Sub

    ''' <summary>Gives every changed entity and instance of the revision a status.</summary>
    Friend Sub SetChangesStatus(ByVal StatusIn As clsInstance.RevisionStatus)
        For Each objItem As clsBaseComponent In ChangedItems()
            objItem.Status = StatusIn
        Next
    End Sub

    ''' <summary>The entities and instances of the revision's boards that carry a change.</summary>
    Private Iterator Function ChangedItems() As IEnumerable(Of clsBaseComponent)
        If objECAD Is Nothing Then Return
        For Each objBoard As clsBoard In objECAD.Boards
            If objBoard Is Nothing Then Continue For
            For Each objItem As clsBaseComponent In objBoard.AllEntities()
                If objItem.Changed <> clsInstance.InstanceChanged.NoChange Then Yield objItem
                For Each objInstance As clsInstance In objItem.Instances
                    If objInstance IsNot Nothing AndAlso objInstance.Changed <> clsInstance.InstanceChanged.NoChange Then Yield objInstance
                Next
            Next
        Next
    End Function

    ''' <summary>Once no change is left undecided, the revision is accepted when any change was
    ''' accepted and rejected otherwise.</summary>
    Friend Sub UpdateStatusFromChanges()
        Dim anyAccepted As Boolean = False
        Dim anyDecided As Boolean = False
        For Each objItem As clsBaseComponent In ChangedItems()
            Select Case objItem.Status
                Case clsInstance.RevisionStatus.Accepted, clsInstance.RevisionStatus.AllAccepted
                    anyAccepted = True
                    anyDecided = True
                Case clsInstance.RevisionStatus.Rejected, clsInstance.RevisionStatus.AllRejected
                    anyDecided = True
                Case Else
                    Return
            End Select
        Next
        If anyDecided Then m_Status = If(anyAccepted, RevisionStatus.Accepted, RevisionStatus.Rejected)
    End Sub

    ''' <summary>AllAccepted when every changed item (instances of an item counted one by one) is
    ''' accepted, or none is changed, AllRejected when every one is rejected, None otherwise.</summary>
    Private Shared Function AllAccepted(ByVal ItemsIn As IEnumerable(Of clsBaseComponent)) As clsInstance.RevisionStatus
        Dim nAccepted As Integer = 0
        Dim nRejected As Integer = 0
        Dim n As Integer = 0
        If ItemsIn Is Nothing Then Return clsInstance.RevisionStatus.AllAccepted
        For Each objItem As clsBaseComponent In ItemsIn
            If objItem Is Nothing Then Continue For
            Dim statuses As New List(Of clsInstance.RevisionStatus)
            If objItem.nInstances = 0 Then
                If objItem.Changed <> clsInstance.InstanceChanged.NoChange Then statuses.Add(objItem.Status)
            Else
                For Each objInstance As clsInstance In objItem.Instances
                    If objInstance IsNot Nothing AndAlso objInstance.Changed <> clsInstance.InstanceChanged.NoChange Then statuses.Add(objInstance.Status)
                Next
            End If
            For Each st As clsInstance.RevisionStatus In statuses
                n += 1
                If st = clsInstance.RevisionStatus.Accepted OrElse st = clsInstance.RevisionStatus.AllAccepted Then nAccepted += 1
                If st = clsInstance.RevisionStatus.Rejected OrElse st = clsInstance.RevisionStatus.AllRejected Then nRejected += 1
            Next
        Next
        If nAccepted = n Then Return clsInstance.RevisionStatus.AllAccepted
        If n > 0 AndAlso nRejected = n Then Return clsInstance.RevisionStatus.AllRejected
        Return clsInstance.RevisionStatus.None
    End Function

    Private ReadOnly Property Board() As clsBoard
        Get
            If objECAD Is Nothing OrElse objECAD.nBoards = 0 Then Return Nothing
            Return objECAD.Boards(0)
        End Get
    End Property

    Public Function AreAllComponentsAccepted() As clsInstance.RevisionStatus
        If Board Is Nothing Then Return clsInstance.RevisionStatus.None
        Return AllAccepted(Board.Components)
    End Function

    Public Function AreAllHolesAccepted(ByVal Plated As Boolean) As clsInstance.RevisionStatus
        If Board Is Nothing Then Return clsInstance.RevisionStatus.None
        Return AllAccepted(If(Plated, Board.PlatedHoles, Board.NonPlatedHoles))
    End Function

    Public Function AreAllKeepoutsAccepted(ByVal TypeIn As clsBaseComponent.ComponentType) As clsInstance.RevisionStatus
        If Board Is Nothing Then Return clsInstance.RevisionStatus.None
        Return AllAccepted(Board.EntitiesOfType(TypeIn))
    End Function
    ''' <summary>A copy of the revision that shares no state with it. Without IncludeContent the
    ''' copy's boards keep their own data but hold no components, holes, keep-outs or other
    ''' entities (callers then add what the copy should carry).</summary>
    Public Function CopyOf(Optional ByVal IncludeContent As Boolean = True) As clsRevision
        Dim objCopy As clsRevision = CType(Me.MemberwiseClone(), clsRevision)
        objCopy.objECAD = If(objECAD Is Nothing, Nothing, objECAD.CopyOf())
        If TransactionIDS IsNot Nothing Then objCopy.TransactionIDS = CType(TransactionIDS.Clone(), String())
        If Not IncludeContent AndAlso objCopy.objECAD IsNot Nothing Then
            For Each objBoard As clsBoard In objCopy.objECAD.Boards
                If objBoard IsNot Nothing Then objBoard.ClearEntities()
            Next
        End If
        Return objCopy
    End Function

End Class
