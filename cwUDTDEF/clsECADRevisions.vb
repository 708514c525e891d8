''' <summary>
''' The revisions of one ECAD design, oldest first. The design that the program works on is the
''' newest revision's (<see cref="objECAD"/>); the list also keeps where the design came from
''' (file, format, units) and the state of a model build.
''' </summary>
Public Class clsECADRevisions

    ''' <summary>Format of the file a design was read from or is written to.</summary>
    Public Enum eSourceFormat
        Unknown = 0
        Cwx = 1
        IDF2 = 2
        IDF3 = 3
        IDF4 = 4
        HYP = 5
        PADS = 6
        CircuitWorksBaseline = 7
        IPC2581B = 10
        eSourceTWPCB_API = 12
        IDX = 20
        edmdXML = 21
        EDMD_1_2 = 22
        EDMD_2_0 = 23
        EDMD_3_0 = 24

        Version2 = IDF2
        Version3 = IDF3
        IDF = IDF4
        NexusAscii = HYP
        CPX = IDX
        inputFiles = IDX
        srIDF = IDF3
        CWUDT = Cwx
        CircuitWorks = Cwx
        IDX11 = IDX
        IDX2 = IDX
        EDMD_V1 = EDMD_1_2
        EDMD_V11 = EDMD_1_2
        SF_EDMD_500a = EDMD_1_2
        SOURCE_FORMAT_V5_12 = EDMD_1_2
        UDT_V600 = EDMD_1_2
        ffEDMEDMD3 = EDMD_1_2
        EDMD_v3xml = EDMD_1_2
        EDMD_V2 = EDMD_2_0
        EDMD_V12 = EDMD_2_0
        SF_EDMD_600a = EDMD_2_0
        SOURCE_FORMAT_V5_20 = EDMD_2_0
        UDT_V70 = EDMD_2_0
        ffEDMEDMD3N = EDMD_2_0
        EDMD_v3idx = EDMD_2_0
        EDMD_V3 = EDMD_3_0
        EDMD_V21 = EDMD_3_0
        SF_EDMD_700 = EDMD_3_0
        SOURCE_FORMAT_V5_30 = EDMD_3_0
        UDT_V80 = EDMD_3_0
        ffEDMEDMD3X = EDMD_3_0
        EDMD_v4idx = EDMD_3_0
        EDMD40 = EDMD_3_0
    End Enum

    ''' <summary>Length unit of a design file.</summary>
    Public Enum IDFUnits
        MM = 0
        thou = 1
        Inch = 2
        micron = 3
        tenThousandInch = 4

        Metric = MM
        MILLIMETER = MM
        IDFUnitsMM = MM
        IDF_MM = MM
        uMM = MM
        IDFMetric = MM
        Mils = thou
        Mil = thou
        TH = thou
        IDFUnitsMils = thou
        IDFUnitsThou = thou
        IDFMils = thou
        Inches = Inch
        [IN] = Inch
        IDFUnitsInch = Inch
        IDFUnitsInches = Inch
        IDFInches = Inch
        UNITS_TENTH_MIL = tenThousandInch
    End Enum

    ''' <summary>How an assembly is aligned (kept as a number in the model's properties).</summary>
    Public Enum enmAlignment As Byte
        notDefined = 0
    End Enum
    ''' <summary>Where a model build stands.</summary>
    Public Enum eBuildStage
        None = 0
        InitializatioinStarted = 1
        Reviewing = 2
        Changed = 3
        BuildStarted = InitializatioinStarted
        Modelling = Changed
        bsModelSketchReady = 6
        ModelEnterpriseBoard = 7
        CreateCADAssy = 8
        CleanUp = 10
        BuildError = 11
        CANCELING = 12
        Cancelled = 13
        undo_Operation = 14

        NotStarted = None
        NotInprogress = None
        Complete = NotInprogress
        noError = None
        NOTCANCELED = None
        BUILDSTAGE_INITIALISED = None
        BUILDSTAGE_COMPARING = Reviewing
        InProgress = BuildStarted
        BuildModels0 = InitializatioinStarted
        eCompleted = InitializatioinStarted
        CancelBuild = Modelling
        break_Operation = CANCELING
        BuildCanceled = Cancelled
    End Enum

    ''' <summary>Node kinds of the design tree (the second field of a node tag).</summary>
    Public Const strIDF As String = "ID"
    Public Const strREVISIONS As String = "RV"
    Public Const strLAYERS As String = "LY"
    Public Const strBOARD As String = "BO"
    Public Const strBOARD_OUTLINES As String = "BD"
    Public Const strCOMPONENTS As String = "CO"
    Public Const strNONPLATEDHOLES As String = "NH"
    Public Const strPLATEDHOLES As String = "PH"
    Public Const strCOMPONENT_KEEPOUTS As String = "CK"
    Public Const strROUTE_KEEPOUTS As String = "RK"
    Public Const strVIA_KEEPOUTS As String = "VK"
    Public Const strTRACE_KEEPOUTS As String = "TK"
    Public Const strTESTPOINT_KEEPOUTS As String = "PK"
    Public Const strSILKSCREEN_KEEPOUTS As String = "SK"
    Public Const strHOLE_KEEPOUTS As String = "HK"
    Public Const strSOLDERMASK_KEEPOUTS As String = "SM"
    Public Const strCOMPONENT_KEEPINS As String = "CI"
    Public Const strROUTE_KEEPINS As String = "RI"
    Public Const strCOMPONENT_GROUPS As String = "CG"
    Public Const strOTHEROUTLINES As String = "OO"
    Public Const strTRACES As String = "TR"
    Public Const strPADS As String = "PD"
    Public Const strVIAS As String = "VA"
    Public Const strFILLEDAREAS As String = "FA"
    Public Const strNOTES As String = "NN"

    ''' <summary>The revisions, oldest first.</summary>
    Public Revisions As clsRevision() = New clsRevision() {}
    ''' <summary>The newest revision (kept up to date as revisions are added).</summary>
    Public latest As clsRevision

    Public SourceFormat As eSourceFormat = eSourceFormat.Unknown
    Public Units As IDFUnits = IDFUnits.MM
    Public BuildStage As eBuildStage = eBuildStage.None
    Public BoardName As String = ""
    Public Title As String = ""
    Public BoardFileVersion As Integer
    ''' <summary>Kind of the board file as its header names it (e.g. BOARD_FILE, PANEL_FILE).</summary>
    Public FileType As String = ""
    Public SourceAppName As String = ""
    Public SourceAppVersion As String = ""
    Public SourceAppVendor As String = ""
    Public EngReleaseAssemID As String = ""
    ''' <summary>The native ECAD file and the CAD assembly built from the design.</summary>
    Public ECADNativeFilePath As String = ""
    Public MCADNativeFilePath As String = ""

    ''' <summary>The items selected in the design tree.</summary>
    Public selectedItems As clsSelectedItem() = New clsSelectedItem() {}

    ''' <summary>A new list holds one empty revision.</summary>
    Public Sub New()
        AddRevision()
    End Sub

    Public ReadOnly Property nRevisions() As Integer
        Get
            Return If(Revisions Is Nothing, 0, Revisions.Length)
        End Get
    End Property

    ''' <summary>The newest revision's design; a rejected change of the ECAD side is passed over (it never reaches the model).</summary>
    Public Property objECAD() As clsUDTDEF
        Get
            SyncLatest()
            For i As Integer = nRevisions - 1 To 1 Step -1
                If Revisions(i).GetRevisionStatus() <> clsRevision.RevisionStatus.Rejected OrElse Revisions(i).Owner = clsRevision.RevisionOwner.MCAD Then Return Revisions(i).objECAD
            Next
            Return If(latest Is Nothing, Nothing, Revisions(0).objECAD)
        End Get
        Set(ByVal value As clsUDTDEF)
            SyncLatest()
            If latest Is Nothing Then AddRevision()
            latest.objECAD = value
        End Set
    End Property

    ''' <summary>The design file the newest revision was read from.</summary>
    Public Property ECADFilePath() As String
        Get
            SyncLatest()
            Return If(latest Is Nothing, "", latest.ECADFilePath)
        End Get
        Set(ByVal value As String)
            SyncLatest()
            If latest Is Nothing Then AddRevision()
            latest.ECADFilePath = value
        End Set
    End Property

    ''' <summary>The library file the newest revision was read with.</summary>
    Public Property ECADLibraryFilePath() As String
        Get
            SyncLatest()
            Return If(latest Is Nothing, "", latest.ECADLibraryFilePath)
        End Get
        Set(ByVal value As String)
            SyncLatest()
            If latest Is Nothing Then AddRevision()
            latest.ECADLibraryFilePath = value
        End Set
    End Property

    ''' <summary>Points <see cref="latest"/> at the last revision of the array again (callers may
    ''' replace array elements directly).</summary>
    Private Sub SyncLatest()
        If nRevisions > 0 Then latest = Revisions(nRevisions - 1) Else latest = Nothing
    End Sub

    ''' <summary>Adds a new, empty revision at the end; it keeps the source files of the one before.</summary>
    Public Function AddRevision() As clsRevision
        Dim objRevision As New clsRevision
        SyncLatest()
        If latest IsNot Nothing Then
            objRevision.ECADFilePath = latest.ECADFilePath
            objRevision.ECADLibraryFilePath = latest.ECADLibraryFilePath
        End If
        AddExistingRevision(objRevision)
        Return objRevision
    End Function

    Public Sub AddExistingRevision(ByVal RevisionIn As clsRevision)
        Append(Revisions, RevisionIn)
        SyncLatest()
    End Sub

    ''' <summary>Index of a revision in the list, -1 when it is not in it.</summary>
    Public Function GetRevisionPosition(ByVal RevisionIn As clsRevision) As Integer
        If Revisions Is Nothing Then Return -1
        Return Array.IndexOf(Revisions, RevisionIn)
    End Function

    ''' <summary>The revision with an id; Nothing when none has it. With CreateIfMissing a new
    ''' revision with that id is added and returned.</summary>
    Public Function GetRevisionById(ByVal RevisionIDIn As Long, Optional ByVal CreateIfMissing As Boolean = False) As clsRevision
        For i As Integer = 0 To nRevisions - 1
            If Revisions(i) IsNot Nothing AndAlso Revisions(i).RevisionID = RevisionIDIn Then Return Revisions(i)
        Next
        If CreateIfMissing Then
            Dim objRevision As clsRevision = AddRevision()
            objRevision.RevisionID = RevisionIDIn
            Return objRevision
        End If
        Return Nothing
    End Function

    ''' <summary>The newest revision that carries any of the transaction ids; Nothing when none does.</summary>
    Public Function GetRevisionByTransactionId(ByVal TransactionIDsIn As String()) As clsRevision
        If TransactionIDsIn Is Nothing Then Return Nothing
        For i As Integer = nRevisions - 1 To 0 Step -1
            Dim objRevision As clsRevision = Revisions(i)
            If objRevision Is Nothing OrElse objRevision.TransactionIDS Is Nothing Then Continue For
            For Each id As String In TransactionIDsIn
                If Array.IndexOf(objRevision.TransactionIDS, id) >= 0 Then Return objRevision
            Next
        Next
        Return Nothing
    End Function

#Region "Changes"

    ''' <summary>Node kinds of a tree view's display mode: all groups, the ECAD view and the view
    ''' of the CAD model.</summary>
    Public Class DisplayMode
        Public Const ALL As Byte = 0
        Public Const ECAD As Byte = 1
        Public Const MACAD As Byte = 2
    End Class

    Private Function RevisionAt(ByVal RevIndex As Integer) As clsRevision
        If RevIndex < 0 OrElse RevIndex >= nRevisions Then Return Nothing
        Return Revisions(RevIndex)
    End Function

    ''' <summary>Accepts or rejects a whole revision. With SetChanges each change it carries takes
    ''' the same decision, and the decision is yet to be synchronised; without, the revision keeps the
    ''' status its message gave it. The changes of a revision made on the MCAD side are this side's own
    ''' proposal and take no decision (Sync would write it as a response to them). Returns False when
    ''' there is no revision at the index.</summary>
    Public Function AcceptRejectRevision(ByVal RevIndex As Integer, ByVal Accept As Boolean, ByVal SetChanges As Boolean,
                                         ByVal Undo As Boolean, ByVal Notify As Boolean,
                                         Optional ByVal UseNewIDX3Project As Boolean = False, Optional ByVal Reload As Boolean = False,
                                         Optional ByVal Partner As String = "") As Boolean
        Dim objRevision As clsRevision = RevisionAt(RevIndex)
        If objRevision Is Nothing Then Return False
        If Undo Then Return UndoChange(RevIndex)
        If Not SetChanges Then Return True
        objRevision.SetRevisionStatus(If(Accept, clsRevision.RevisionStatus.Accepted, clsRevision.RevisionStatus.Rejected), SetChanges AndAlso objRevision.Owner <> clsRevision.RevisionOwner.MCAD, UseNewIDX3Project)
        objRevision.synchronised = False
        Return True
    End Function

    ''' <summary>The entity a tree node addresses in a revision: by node kind and index, and the
    ''' instance (InstIndex 0 or more) of it; Nothing when it is not there.</summary>
    Private Function ChangedItem(ByVal NodeType As String, ByVal RevIndex As Integer, ByVal CptIndex As Integer, ByVal InstIndex As Integer) As clsBaseComponent
        Dim objRevision As clsRevision = RevisionAt(RevIndex)
        If objRevision Is Nothing OrElse objRevision.objECAD Is Nothing OrElse objRevision.objECAD.nBoards = 0 Then Return Nothing
        Dim objBoard As clsBoard = objRevision.objECAD.Boards(0)
        If objBoard Is Nothing Then Return Nothing
        Dim arr As clsBaseComponent() = objBoard.EntitiesOfNode(NodeType)
        If arr Is Nothing Then Return Nothing
        If NodeType = strBOARD OrElse NodeType = strBOARD_OUTLINES Then CptIndex = 0
        If CptIndex < 0 OrElse CptIndex >= arr.Length Then Return Nothing
        Dim objItem As clsBaseComponent = arr(CptIndex)
        If objItem IsNot Nothing AndAlso InstIndex >= 0 AndAlso NodeType = strCOMPONENTS Then
            If InstIndex >= objItem.nInstances Then Return Nothing
            Return objItem.Instances(InstIndex)
        End If
        Return objItem
    End Function

    ''' <summary>Accepts or rejects one change of a revision (an entity, or one instance of a
    ''' component). Once every change of the revision is decided, the revision takes the decision
    ''' too (accepted when any change was accepted). Returns False when the item is not there.</summary>
    Public Function AcceptRejectChange(ByVal NodeType As String, ByVal RevIndex As Integer, ByVal CptIndex As Integer, ByVal InstIndex As Integer,
                                       ByVal Accept As Boolean, ByVal Undo As Boolean, ByVal SetInstances As Boolean, ByVal Notify As Boolean,
                                       ByVal UseNewIDX3Project As Boolean, Optional ByVal ExtrudeID As Integer = -1,
                                       Optional ByVal ParentChildAssociation As Boolean = False, Optional ByVal Partner As String = "") As Boolean
        Dim objItem As clsBaseComponent = ChangedItem(NodeType, RevIndex, CptIndex, InstIndex)
        If objItem Is Nothing Then Return False
        Dim newStatus As clsInstance.RevisionStatus = If(Accept, clsInstance.RevisionStatus.Accepted, clsInstance.RevisionStatus.Rejected)
        If Undo Then newStatus = clsInstance.RevisionStatus.Proposed
        objItem.Status = newStatus
        If SetInstances AndAlso Not TypeOf objItem Is clsInstance Then
            For Each objInstance As clsInstance In objItem.Instances
                If objInstance IsNot Nothing Then objInstance.Status = newStatus
            Next
        End If
        Revisions(RevIndex).UpdateStatusFromChanges()
        Return True
    End Function

    ''' <summary>True when the item a tree node addresses is there to be accepted or rejected
    ''' together with the items it belongs to or holds.</summary>
    Public Function CheckParentChildAssociation(ByVal NodeType As String, ByVal RevIndex As Integer, ByVal CptIndex As Integer, ByVal InstIndex As Integer, ByVal Accept As Boolean) As Boolean
        Return ChangedItem(NodeType, RevIndex, CptIndex, InstIndex) IsNot Nothing
    End Function

    ''' <summary>Takes back the decision on a revision: it and its changes are pending again.
    ''' Returns False when there is no revision at the index or it was not decided.</summary>
    Public Function UndoChange(ByVal RevIndex As Integer, Optional ByVal Force As Boolean = False) As Boolean
        Dim objRevision As clsRevision = RevisionAt(RevIndex)
        If objRevision Is Nothing Then Return False
        Dim status As clsRevision.RevisionStatus = objRevision.GetRevisionStatus()
        If Not Force AndAlso status <> clsRevision.RevisionStatus.Accepted AndAlso status <> clsRevision.RevisionStatus.Rejected Then Return False
        objRevision.SetRevisionStatus(clsRevision.RevisionStatus.Pending, True, False)
        objRevision.synchronised = False
        Return True
    End Function

    ''' <summary>True when any revision has a status (and, in the second form, an owner).</summary>
    Public Function AnyChangesOfType(ByVal StatusIn As clsRevision.RevisionStatus, ByVal UseNewIDX3Project As Boolean) As Boolean
        For i As Integer = 0 To nRevisions - 1
            If Revisions(i) IsNot Nothing AndAlso Revisions(i).GetRevisionStatus(UseNewIDX3Project) = StatusIn Then Return True
        Next
        Return False
    End Function

    Public Function AnyChangesOfType(ByVal StatusIn As clsRevision.RevisionStatus, ByVal OwnerIn As clsRevision.RevisionOwner, ByVal UseNewIDX3Project As Boolean) As Boolean
        For i As Integer = 0 To nRevisions - 1
            If Revisions(i) IsNot Nothing AndAlso Revisions(i).Owner = OwnerIn AndAlso Revisions(i).GetRevisionStatus(UseNewIDX3Project) = StatusIn Then Return True
        Next
        Return False
    End Function

    ''' <summary>True when a revision made on the MCAD side is still pending.</summary>
    Public Function AnyProposedMCADChanges() As Boolean
        Return AnyChangesOfType(clsRevision.RevisionStatus.Pending, clsRevision.RevisionOwner.MCAD, False)
    End Function

    ''' <summary>Accepts every pending revision with all its changes.</summary>
    Public Sub AcceptPendingChanges()
        For i As Integer = 0 To nRevisions - 1
            If Revisions(i) IsNot Nothing AndAlso Revisions(i).GetRevisionStatus() = clsRevision.RevisionStatus.Pending Then
                AcceptRejectRevision(i, True, True, False, False)
            End If
        Next
    End Sub

    ''' <summary>True when no revision is pending and an accepted revision is not yet brought
    ''' into the CAD model.</summary>
    Public Function ReadyToSync(ByVal UseNewIDX3Project As Boolean) As Boolean
        If AnyChangesOfType(clsRevision.RevisionStatus.Pending, UseNewIDX3Project) Then Return False
        For i As Integer = 1 To nRevisions - 1
            If Revisions(i) IsNot Nothing AndAlso Not Revisions(i).synchronised AndAlso
               Revisions(i).GetRevisionStatus(UseNewIDX3Project) = clsRevision.RevisionStatus.Accepted Then Return True
        Next
        Return False
    End Function

    ''' <summary>Gives the instances of a revision that have no id the id of the instance with the
    ''' same reference designator in the newest earlier revision that has one.</summary>
    Public Sub SetIdsFromPreviousRevisions(ByVal RevisionIn As clsRevision)
        Dim pos As Integer = GetRevisionPosition(RevisionIn)
        If pos <= 0 OrElse RevisionIn.objECAD Is Nothing Then Exit Sub
        For Each objBoard As clsBoard In RevisionIn.objECAD.Boards
            If objBoard Is Nothing Then Continue For
            For Each objInstance As clsInstance In objBoard.GetAllInstances(False)
                If objInstance.ID <> "" OrElse objInstance.RefDes = "" Then Continue For
                For r As Integer = pos - 1 To 0 Step -1
                    Dim objPrev As clsInstance = Nothing
                    If Revisions(r) IsNot Nothing AndAlso Revisions(r).objECAD IsNot Nothing Then
                        For Each objPrevBoard As clsBoard In Revisions(r).objECAD.Boards
                            If objPrevBoard IsNot Nothing Then objPrev = objPrevBoard.GetInstanceByRefDes(objInstance.RefDes)
                            If objPrev IsNot Nothing Then Exit For
                        Next
                    End If
                    If objPrev IsNot Nothing AndAlso objPrev.ID <> "" Then
                        objInstance.ID = objPrev.ID
                        Exit For
                    End If
                Next
            Next
        Next
    End Sub

    ''' <summary>Links the instances of the newest revision to their parents in a revision built
    ''' from the CAD model: an instance with no id takes the id of the instance with the same
    ''' reference designator there.</summary>
    Public Sub AddParentChildRelationshipToImportedRevision(ByVal ParentRevisionIn As clsRevision)
        SyncLatest()
        If latest Is Nothing OrElse ParentRevisionIn Is Nothing OrElse ParentRevisionIn.objECAD Is Nothing Then Exit Sub
        For Each objBoard As clsBoard In latest.objECAD.Boards
            If objBoard Is Nothing Then Continue For
            For Each objInstance As clsInstance In objBoard.GetAllInstances(False)
                If objInstance.ID <> "" OrElse objInstance.RefDes = "" Then Continue For
                For Each objParentBoard As clsBoard In ParentRevisionIn.objECAD.Boards
                    If objParentBoard Is Nothing Then Continue For
                    Dim objParent As clsInstance = objParentBoard.GetInstanceByRefDes(objInstance.RefDes)
                    If objParent IsNot Nothing Then
                        objInstance.ID = objParent.ID
                        Exit For
                    End If
                Next
            Next
        Next
    End Sub

    ''' <summary>True when a changed instance of a compare result is one the CAD side also holds
    ''' (a package being modified on both sides). EngineeringReleaseChanged tells whether the CAD
    ''' side's engineering release assembly differs from this list's.</summary>
    Public Function CheckParentChildAssociationForMCAD(ByVal ResultsIn As clsRevision, ByVal MCADRevisionsIn As clsECADRevisions, ByRef EngineeringReleaseChanged As Boolean) As Boolean
        EngineeringReleaseChanged = False
        If MCADRevisionsIn Is Nothing Then Return False
        EngineeringReleaseChanged = (MCADRevisionsIn.EngReleaseAssemID <> "" AndAlso MCADRevisionsIn.EngReleaseAssemID <> EngReleaseAssemID)
        If ResultsIn Is Nothing OrElse ResultsIn.objECAD Is Nothing OrElse MCADRevisionsIn.objECAD Is Nothing Then Return False
        For Each objBoard As clsBoard In ResultsIn.objECAD.Boards
            If objBoard Is Nothing Then Continue For
            For Each objInstance As clsInstance In objBoard.GetAllInstances(True)
                For Each objMCADBoard As clsBoard In MCADRevisionsIn.objECAD.Boards
                    If objMCADBoard IsNot Nothing AndAlso objInstance.RefDes <> "" AndAlso objMCADBoard.GetInstanceByRefDes(objInstance.RefDes) IsNot Nothing Then Return True
                Next
            Next
        Next
        Return False
    End Function
    ''' <summary>Number of selected tree items that are entities (not group headers).</summary>
    Public Function nSelectedEntities() As Integer
        Dim n As Integer = 0
        For i As Integer = 0 To nSelectedItems - 1
            If SelectedEntity(selectedItems(i)) IsNot Nothing Then n += 1
        Next
        Return n
    End Function

    ''' <summary>Number of selected entities that are filtered out.</summary>
    Public Function nFilteredSelectedEntities() As Integer
        Dim n As Integer = 0
        For i As Integer = 0 To nSelectedItems - 1
            Dim objItem As clsBaseComponent = SelectedEntity(selectedItems(i))
            If objItem IsNot Nothing AndAlso objItem.IsFilteredOut Then n += 1
        Next
        Return n
    End Function

    ''' <summary>The entity a selected tree item stands for (ids counted from 1; revision ids 0 to 2
    ''' stand for the newest revision).</summary>
    Private Function SelectedEntity(ByVal ItemIn As clsSelectedItem) As clsBaseComponent
        If ItemIn Is Nothing OrElse ItemIn.cptID <= 0 Then Return Nothing
        Dim revIndex As Integer = If(ItemIn.revisionID > 2, ItemIn.revisionID - 2, nRevisions - 1)
        Return ChangedItem(ItemIn.nodeType, revIndex, ItemIn.cptID - 1, ItemIn.instID - 1)
    End Function

#End Region
#Region "Selection"

    Public ReadOnly Property nSelectedItems() As Integer
        Get
            Return If(selectedItems Is Nothing, 0, selectedItems.Length)
        End Get
    End Property

    Public Function AddSelectedItem(ByVal RevisionID As Integer, ByVal NodeType As String, ByVal CptID As Integer, ByVal InstID As Integer, ByVal ExtrudeID As Integer) As clsSelectedItem
        Dim objItem As New clsSelectedItem
        objItem.revisionID = RevisionID
        objItem.nodeType = NodeType
        objItem.cptID = CptID
        objItem.instID = InstID
        objItem.extrudeID = ExtrudeID
        Append(selectedItems, objItem)
        Return objItem
    End Function

    Public Sub ClearSelectedItems()
        selectedItems = New clsSelectedItem() {}
    End Sub

    Public Function nSelectedItemsOfType(ByVal NodeType As String) As Integer
        Dim n As Integer = 0
        For i As Integer = 0 To nSelectedItems - 1
            If selectedItems(i).nodeType = NodeType Then n += 1
        Next
        Return n
    End Function

#End Region

End Class
