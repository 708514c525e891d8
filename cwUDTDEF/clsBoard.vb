''' <summary>
''' One board of a design: its outline (the shape it inherits), its thickness (Height), and the
''' components, holes, keep-ins and keep-outs, traces, pads, vias, filled areas and notes on it.
''' Each kind of entity is kept in its own array, with a count beside it.
''' </summary>
<Serializable>
Public Class clsBoard
    Inherits clsBaseComponent

    ''' <summary>True when the board is a panel of several boards.</summary>
    Public IsPanel As Boolean
    ''' <summary>
    ''' BoardZMin is paired with BoardZMax; no method in this class reads or sets either of them.
    ''' </summary>
    Public BoardZMin As Double
    Public BoardZMax As Double

    ''' <summary>
    ''' Every list starts as an empty array rather than Nothing, and ClearEntities restores that
    ''' same state. The count, filter and copy helpers below still treat a Nothing list as empty.
    ''' </summary>
    Public Components As clsComponent() = New clsComponent() {}
    Public PlatedHoles As clsHole() = New clsHole() {}
    Public NonPlatedHoles As clsHole() = New clsHole() {}
    Public RouteKeepIns As clsKeepout() = New clsKeepout() {}
    Public RouteKeepOuts As clsKeepout() = New clsKeepout() {}
    Public CompKeepIns As clsKeepout() = New clsKeepout() {}
    Public CompKeepOuts As clsKeepout() = New clsKeepout() {}
    Public ViaKeepOuts As clsKeepout() = New clsKeepout() {}
    Public TraceKeepOuts As clsKeepout() = New clsKeepout() {}
    Public TestPKeepOuts As clsKeepout() = New clsKeepout() {}
    Public SilkKeepOuts As clsKeepout() = New clsKeepout() {}
    Public HoleKeepOuts As clsKeepout() = New clsKeepout() {}
    Public SoldermaskKeepOuts As clsKeepout() = New clsKeepout() {}
    Public CompGroups As clsKeepout() = New clsKeepout() {}
    Public OtherOutlines As clsKeepout() = New clsKeepout() {}
    Public Traces As clsTrace() = New clsTrace() {}
    Public Pads As clsPad() = New clsPad() {}
    Public Vias As clsVia() = New clsVia() {}
    Public FilledAreas As clsFilledArea() = New clsFilledArea() {}
    Public Notes As clsNote() = New clsNote() {}

    ''' <summary>
    ''' Sets Type so that code which looks at Type treats this object as a board; the entity lists
    ''' are already empty from their initialisers.
    ''' </summary>
    Public Sub New()
        Type = ComponentType.BOARD
    End Sub

#Region "Counts"

    ''' <summary>
    ''' Every count property and nComponentsOfType use this. A Nothing array counts as 0, so a list
    ''' that was set to Nothing still reads as empty.
    ''' </summary>
    Private Shared Function Count(ByVal ArrayIn As Array) As Integer
        Return If(ArrayIn Is Nothing, 0, ArrayIn.Length)
    End Function

    ''' <summary>Resizes an array to a count, keeping the items that fit (a count is settable).</summary>
    Private Shared Sub Resize(Of T)(ByRef ArrayIn As T(), ByVal CountIn As Integer)
        ' A Nothing list is first made empty so ReDim Preserve has an array to keep. A negative
        ' count is then clamped to 0.
        If ArrayIn Is Nothing Then ArrayIn = New T() {}
        If CountIn < 0 Then CountIn = 0
        ' With CountIn 0 the upper bound is -1, which gives an empty array. Shrinking 5 items to 3
        ' keeps items 0 to 2. Growing 3 to 5 keeps them and adds two Nothing slots for the caller
        ' to fill; nFiltered, AllFilteredOut and AllEntities skip such slots.
        ReDim Preserve ArrayIn(CountIn - 1)
    End Sub
    ''' <summary>
    ''' Each n* property reads or writes the length of its own array. Reading never goes below 0,
    ''' and assigning truncates or pads through Resize, so setting nComponents = 0 empties the
    ''' component list.
    ''' </summary>
    Public Property nComponents() As Integer
        Get
            Return Count(Components)
        End Get
        Set(ByVal value As Integer)
            Resize(Components, value)
        End Set
    End Property
    Public Property nPlatedHoles() As Integer
        Get
            Return Count(PlatedHoles)
        End Get
        Set(ByVal value As Integer)
            Resize(PlatedHoles, value)
        End Set
    End Property
    Public Property nNonPlatedHoles() As Integer
        Get
            Return Count(NonPlatedHoles)
        End Get
        Set(ByVal value As Integer)
            Resize(NonPlatedHoles, value)
        End Set
    End Property
    Public Property nRouteKeepIns() As Integer
        Get
            Return Count(RouteKeepIns)
        End Get
        Set(ByVal value As Integer)
            Resize(RouteKeepIns, value)
        End Set
    End Property
    Public Property nRouteKeepOuts() As Integer
        Get
            Return Count(RouteKeepOuts)
        End Get
        Set(ByVal value As Integer)
            Resize(RouteKeepOuts, value)
        End Set
    End Property
    Public Property nCompKeepIns() As Integer
        Get
            Return Count(CompKeepIns)
        End Get
        Set(ByVal value As Integer)
            Resize(CompKeepIns, value)
        End Set
    End Property
    Public Property nCompKeepOuts() As Integer
        Get
            Return Count(CompKeepOuts)
        End Get
        Set(ByVal value As Integer)
            Resize(CompKeepOuts, value)
        End Set
    End Property
    Public Property nViaKeepOuts() As Integer
        Get
            Return Count(ViaKeepOuts)
        End Get
        Set(ByVal value As Integer)
            Resize(ViaKeepOuts, value)
        End Set
    End Property
    Public Property nTraceKeepOuts() As Integer
        Get
            Return Count(TraceKeepOuts)
        End Get
        Set(ByVal value As Integer)
            Resize(TraceKeepOuts, value)
        End Set
    End Property
    Public Property nTestPKeepOuts() As Integer
        Get
            Return Count(TestPKeepOuts)
        End Get
        Set(ByVal value As Integer)
            Resize(TestPKeepOuts, value)
        End Set
    End Property
    Public Property nSilkKeepOuts() As Integer
        Get
            Return Count(SilkKeepOuts)
        End Get
        Set(ByVal value As Integer)
            Resize(SilkKeepOuts, value)
        End Set
    End Property
    Public Property nHoleKeepOuts() As Integer
        Get
            Return Count(HoleKeepOuts)
        End Get
        Set(ByVal value As Integer)
            Resize(HoleKeepOuts, value)
        End Set
    End Property
    Public Property nSoldermaskKeepOuts() As Integer
        Get
            Return Count(SoldermaskKeepOuts)
        End Get
        Set(ByVal value As Integer)
            Resize(SoldermaskKeepOuts, value)
        End Set
    End Property
    Public Property nCompGroups() As Integer
        Get
            Return Count(CompGroups)
        End Get
        Set(ByVal value As Integer)
            Resize(CompGroups, value)
        End Set
    End Property
    Public Property nOtherOutlines() As Integer
        Get
            Return Count(OtherOutlines)
        End Get
        Set(ByVal value As Integer)
            Resize(OtherOutlines, value)
        End Set
    End Property
    Public Property nTraces() As Integer
        Get
            Return Count(Traces)
        End Get
        Set(ByVal value As Integer)
            Resize(Traces, value)
        End Set
    End Property
    Public Property nPads() As Integer
        Get
            Return Count(Pads)
        End Get
        Set(ByVal value As Integer)
            Resize(Pads, value)
        End Set
    End Property
    Public Property nVias() As Integer
        Get
            Return Count(Vias)
        End Get
        Set(ByVal value As Integer)
            Resize(Vias, value)
        End Set
    End Property
    Public Property nFilledAreas() As Integer
        Get
            Return Count(FilledAreas)
        End Get
        Set(ByVal value As Integer)
            Resize(FilledAreas, value)
        End Set
    End Property
    Public Property nNotes() As Integer
        Get
            Return Count(Notes)
        End Get
        Set(ByVal value As Integer)
            Resize(Notes, value)
        End Set
    End Property

    ''' <summary>All keep-ins, keep-outs, groups and other outlines together.</summary>
    Public ReadOnly Property nKeepouts() As Integer
        Get
            ' Sums the twelve keep-out lists in the order AllKeepoutLists yields them, and a
            ' Nothing list adds 0. Example: 2 route keep-outs, 1 component group and 3 other
            ' outlines give 6.
            Dim n As Integer = 0
            For Each arr As clsKeepout() In AllKeepoutLists()
                n += Count(arr)
            Next
            Return n
        End Get
    End Property

    ''' <summary>Number of instances of all components.</summary>
    Public Function nComponentInstances() As Integer
        ' Adds up each component's nInstances, so 3 components with 1, 4 and 2 instances give 7.
        ' This counts instances, whereas nComponents counts components.
        Dim n As Integer = 0
        For i As Integer = 0 To nComponents - 1
            n += Components(i).nInstances
        Next
        Return n
    End Function

    ''' <summary>
    ''' Takes any list of base components, so each typed array (components, holes, traces and so on)
    ''' can be passed through array covariance. A Nothing list gives 0, Nothing slots are skipped,
    ''' and only items whose IsFilteredOut is True are counted.
    ''' </summary>
    Private Shared Function nFiltered(ByVal ArrayIn As IEnumerable(Of clsBaseComponent)) As Integer
        Dim n As Integer = 0
        If ArrayIn Is Nothing Then Return 0
        For Each item As clsBaseComponent In ArrayIn
            If item IsNot Nothing AndAlso item.IsFilteredOut Then n += 1
        Next
        Return n
    End Function

    ''' <summary>
    ''' Each nFiltered* function counts the filtered-out items of one list; the total size of that
    ''' list comes from the matching n* property.
    ''' </summary>
    Public Function nFilteredComponents() As Integer
        Return nFiltered(Components)
    End Function
    Public Function nFilteredPlatedHoles() As Integer
        Return nFiltered(PlatedHoles)
    End Function
    Public Function nFilteredNonPlatedHoles() As Integer
        Return nFiltered(NonPlatedHoles)
    End Function
    Public Function nFilteredRouteKeepIns() As Integer
        Return nFiltered(RouteKeepIns)
    End Function
    Public Function nFilteredRouteKeepouts() As Integer
        Return nFiltered(RouteKeepOuts)
    End Function
    Public Function nFilteredCompKeepIns() As Integer
        Return nFiltered(CompKeepIns)
    End Function
    Public Function nFilteredCompKeepouts() As Integer
        Return nFiltered(CompKeepOuts)
    End Function
    Public Function nFilteredViaKeepouts() As Integer
        Return nFiltered(ViaKeepOuts)
    End Function
    Public Function nFilteredTraceKeepouts() As Integer
        Return nFiltered(TraceKeepOuts)
    End Function
    Public Function nFilteredTestPKeepouts() As Integer
        Return nFiltered(TestPKeepOuts)
    End Function
    Public Function nFilteredSilkKeepouts() As Integer
        Return nFiltered(SilkKeepOuts)
    End Function
    Public Function nFilteredHoleKeepouts() As Integer
        Return nFiltered(HoleKeepOuts)
    End Function
    Public Function nFilteredSoldermaskKeepouts() As Integer
        Return nFiltered(SoldermaskKeepOuts)
    End Function
    Public Function nFilteredCompGroups() As Integer
        Return nFiltered(CompGroups)
    End Function
    Public Function nFilteredOtherOutlines() As Integer
        Return nFiltered(OtherOutlines)
    End Function
    Public Function nFilteredTraces() As Integer
        Return nFiltered(Traces)
    End Function
    Public Function nFilteredPads() As Integer
        Return nFiltered(Pads)
    End Function
    Public Function nFilteredVias() As Integer
        Return nFiltered(Vias)
    End Function
    Public Function nFilteredFilledAreas() As Integer
        Return nFiltered(FilledAreas)
    End Function
    Public Function nFilteredNotes() As Integer
        Return nFiltered(Notes)
    End Function

    ''' <summary>The list that holds entities of a type, as base components (Nothing for a type
    ''' the board keeps no list of).</summary>
    Public Function EntitiesOfType(ByVal TypeIn As ComponentType) As clsBaseComponent()
        ' Types that have a list of their own are matched first, and several types share one list.
        ' PlatedThroughHole and PlatedCutOut both map to the plated holes, and NonPlatedHole, HOLE
        ' and CutOut all map to the non-plated ones.
        Select Case TypeIn
            Case ComponentType.PlatedThroughHole, ComponentType.PlatedCutOut
                Return PlatedHoles
            Case ComponentType.NonPlatedHole, ComponentType.HOLE, ComponentType.CutOut
                Return NonPlatedHoles
            Case ComponentType.TRACE
                Return Traces
            Case ComponentType.ComponentType_Pad
                Return Pads
            Case ComponentType.Via
                Return Vias
            Case ComponentType.ctFilledArea
                Return FilledAreas
            Case ComponentType.Note
                Return Notes
            ' The board is returned in a one-element array so callers can treat it like any other
            ' list.
            Case ComponentType.BOARD
                Return New clsBaseComponent() {Me}
        End Select
        ' Any other type is tried against the keep-out lists. A type matched by none of them falls
        ' back to Components, so this function gives Nothing only when the chosen field itself
        ' holds Nothing.
        Dim arr As clsKeepout() = KeepoutList(TypeIn)
        If arr IsNot Nothing Then Return arr
        Return Components
    End Function

    ''' <summary>The entities of a design tree node kind (see clsECADRevisions.str*); Nothing for
    ''' a kind that holds no entities.</summary>
    Public Function EntitiesOfNode(ByVal NodeType As String) As clsBaseComponent()
        Select Case NodeType
            ' Both the board node and the board-outline node yield the board itself in a
            ' one-element array, since the outline belongs to the board object.
            Case clsECADRevisions.strBOARD, clsECADRevisions.strBOARD_OUTLINES : Return New clsBaseComponent() {Me}
            Case clsECADRevisions.strCOMPONENTS : Return Components
            Case clsECADRevisions.strNONPLATEDHOLES : Return NonPlatedHoles
            Case clsECADRevisions.strPLATEDHOLES : Return PlatedHoles
            Case clsECADRevisions.strCOMPONENT_KEEPOUTS : Return CompKeepOuts
            Case clsECADRevisions.strROUTE_KEEPOUTS : Return RouteKeepOuts
            Case clsECADRevisions.strVIA_KEEPOUTS : Return ViaKeepOuts
            Case clsECADRevisions.strTRACE_KEEPOUTS : Return TraceKeepOuts
            Case clsECADRevisions.strTESTPOINT_KEEPOUTS : Return TestPKeepOuts
            Case clsECADRevisions.strSILKSCREEN_KEEPOUTS : Return SilkKeepOuts
            Case clsECADRevisions.strHOLE_KEEPOUTS : Return HoleKeepOuts
            Case clsECADRevisions.strSOLDERMASK_KEEPOUTS : Return SoldermaskKeepOuts
            Case clsECADRevisions.strCOMPONENT_KEEPINS : Return CompKeepIns
            Case clsECADRevisions.strROUTE_KEEPINS : Return RouteKeepIns
            Case clsECADRevisions.strCOMPONENT_GROUPS : Return CompGroups
            Case clsECADRevisions.strOTHEROUTLINES : Return OtherOutlines
            Case clsECADRevisions.strTRACES : Return Traces
            Case clsECADRevisions.strPADS : Return Pads
            Case clsECADRevisions.strVIAS : Return Vias
            Case clsECADRevisions.strFILLEDAREAS : Return FilledAreas
            Case clsECADRevisions.strNOTES : Return Notes
        End Select
        ' There is no fallback here, unlike EntitiesOfType: a node name not listed above gives
        ' Nothing, and callers must test for it.
        Return Nothing
    End Function

    ''' <summary>Every entity of the board (the board itself first), for walking all of them.</summary>
    Public Iterator Function AllEntities() As IEnumerable(Of clsBaseComponent)
        ' The board comes first, then the eight lists below in a fixed order, then the twelve
        ' keep-out lists in AllKeepoutLists order. Nothing lists and Nothing slots are skipped, so
        ' every yielded item is non-null.
        Yield Me
        ' Being an iterator, this body runs only as the caller enumerates. The array of lists is
        ' built when enumeration first moves past the board, and it holds the list fields as they
        ' are at that moment.
        For Each arr As clsBaseComponent() In New clsBaseComponent()() {Components, PlatedHoles, NonPlatedHoles, Traces, Pads, Vias, FilledAreas, Notes}
            If arr Is Nothing Then Continue For
            For Each item As clsBaseComponent In arr
                If item IsNot Nothing Then Yield item
            Next
        Next
        For Each arr As clsKeepout() In AllKeepoutLists()
            If arr Is Nothing Then Continue For
            For Each item As clsBaseComponent In arr
                If item IsNot Nothing Then Yield item
            Next
        Next
    End Function
    ''' <summary>Number of entities of a type; FilteredOut gets how many of them are filtered out.</summary>
    Public Function nComponentsOfType(ByVal TypeIn As ComponentType, ByRef FilteredOut As Integer) As Integer
        ' Goes through EntitiesOfType, so an unlisted type counts the components. FilteredOut is
        ' always assigned, and it is 0 for an empty or Nothing list.
        Dim arr As clsBaseComponent() = EntitiesOfType(TypeIn)
        FilteredOut = nFiltered(arr)
        Return Count(arr)
    End Function

#End Region

#Region "Adding"

    ''' <summary>
    ''' This method adds no instance to the new component. AddHole, AddTrace, AddPad, AddVia and
    ''' AddFilledArea each give their new entity one instance, but here any instances must be added
    ''' by the caller.
    ''' </summary>
    Public Function AddComponent() As clsComponent
        Dim objComponent As New clsComponent
        AddExistingComponent(objComponent)
        Return objComponent
    End Function

    ''' <summary>
    ''' The AddExisting* methods take an entity the caller has already built and leave its Type and
    ''' instances as they are. The Add* functions create a new entity, set it up and return it.
    ''' </summary>
    Public Sub AddExistingComponent(ByRef ComponentIn As clsComponent)
        Append(Components, ComponentIn)
    End Sub

    ''' <summary>Adds a hole to the plated or the non-plated list.</summary>
    Public Function AddHole(ByVal Plated As Boolean) As clsHole
        ' Plated decides both the Type given and the list used. True gives PlatedThroughHole in
        ' PlatedHoles, False gives NonPlatedHole in NonPlatedHoles, and each new hole gets one
        ' instance before it is appended.
        Dim objHole As New clsHole
        objHole.Plated = Plated
        objHole.AddInstance()
        If Plated Then
            objHole.Type = ComponentType.PlatedThroughHole
            Append(PlatedHoles, objHole)
        Else
            objHole.Type = ComponentType.NonPlatedHole
            Append(NonPlatedHoles, objHole)
        End If
        Return objHole
    End Function

    Public Sub AddExistingHole(ByRef HoleIn As clsHole)
        ' Only the Plated flag picks the list, and the hole's Type is left unchanged. Callers must
        ' keep the two consistent so that EntitiesOfType and FilterHole look in the list the type
        ' implies.
        If HoleIn.Plated Then
            Append(PlatedHoles, HoleIn)
        Else
            Append(NonPlatedHoles, HoleIn)
        End If
    End Sub

    ''' <summary>The keep-out list that entities of a type go into (Nothing when the type is no
    ''' keep-in, keep-out, group or outline).</summary>
    Private Function KeepoutList(ByVal TypeIn As ComponentType) As clsKeepout()
        ' Returns the field itself as it is at call time; EntitiesOfType uses it. OtherOutline
        ' maps to OtherOutlines, and every type not listed gives Nothing.
        Select Case TypeIn
            Case ComponentType.RouteKeepIn : Return RouteKeepIns
            Case ComponentType.RouteKeepOut : Return RouteKeepOuts
            Case ComponentType.CompKeepIn : Return CompKeepIns
            Case ComponentType.CompKeepOut : Return CompKeepOuts
            Case ComponentType.ViaKeepOut : Return ViaKeepOuts
            Case ComponentType.TraceKeepOut : Return TraceKeepOuts
            Case ComponentType.TestPointKeepOut : Return TestPKeepOuts
            Case ComponentType.SilkKeepOut : Return SilkKeepOuts
            Case ComponentType.HoleKeepOut : Return HoleKeepOuts
            Case ComponentType.iTypeSoldermaskKeepOut : Return SoldermaskKeepOuts
            Case ComponentType.PlacementGroupArea : Return CompGroups
            Case ComponentType.OtherOutline : Return OtherOutlines
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' Yields the keep-out fields in one fixed order. nKeepouts and AllEntities both walk it, so
    ''' this is also the order in which keep-outs appear in AllEntities.
    ''' </summary>
    Private Iterator Function AllKeepoutLists() As IEnumerable(Of clsKeepout())
        Yield RouteKeepIns
        Yield RouteKeepOuts
        Yield CompKeepIns
        Yield CompKeepOuts
        Yield ViaKeepOuts
        Yield TraceKeepOuts
        Yield TestPKeepOuts
        Yield SilkKeepOuts
        Yield HoleKeepOuts
        Yield SoldermaskKeepOuts
        Yield CompGroups
        Yield OtherOutlines
    End Function

    ''' <summary>Adds a keep-in, keep-out, group or other outline of a type to its list.</summary>
    Public Function AddKeepout(ByVal TypeIn As ComponentType) As clsKeepout
        ' The type is set before adding because AddExistingKeepout chooses the list from it. This
        ' method adds no instance.
        Dim objKeepout As New clsKeepout
        objKeepout.Type = TypeIn
        AddExistingKeepout(objKeepout)
        Return objKeepout
    End Function

    ''' <summary>Adds a keep-out to the list its type says; a type with no list of its own goes to
    ''' the other outlines.</summary>
    Public Sub AddExistingKeepout(ByRef KeepoutIn As clsKeepout)
        ' The cases match KeepoutList one for one. Any type not listed, OtherOutline included,
        ' goes to OtherOutlines instead of being rejected, so a keep-out with such a type is found
        ' through OtherOutlines and not through EntitiesOfType of its own type.
        Select Case KeepoutIn.Type
            Case ComponentType.RouteKeepIn : Append(RouteKeepIns, KeepoutIn)
            Case ComponentType.RouteKeepOut : Append(RouteKeepOuts, KeepoutIn)
            Case ComponentType.CompKeepIn : Append(CompKeepIns, KeepoutIn)
            Case ComponentType.CompKeepOut : Append(CompKeepOuts, KeepoutIn)
            Case ComponentType.ViaKeepOut : Append(ViaKeepOuts, KeepoutIn)
            Case ComponentType.TraceKeepOut : Append(TraceKeepOuts, KeepoutIn)
            Case ComponentType.TestPointKeepOut : Append(TestPKeepOuts, KeepoutIn)
            Case ComponentType.SilkKeepOut : Append(SilkKeepOuts, KeepoutIn)
            Case ComponentType.HoleKeepOut : Append(HoleKeepOuts, KeepoutIn)
            Case ComponentType.iTypeSoldermaskKeepOut : Append(SoldermaskKeepOuts, KeepoutIn)
            Case ComponentType.PlacementGroupArea : Append(CompGroups, KeepoutIn)
            Case Else : Append(OtherOutlines, KeepoutIn)
        End Select
    End Sub

    ''' <summary>
    ''' New traces, pads, vias and filled areas each get one instance before they are appended, as
    ''' holes do.
    ''' </summary>
    Public Function AddTrace() As clsTrace
        Dim objTrace As New clsTrace
        objTrace.AddInstance()
        Append(Traces, objTrace)
        Return objTrace
    End Function

    Public Sub AddExistingTrace(ByRef TraceIn As clsTrace)
        Append(Traces, TraceIn)
    End Sub

    Public Function AddPad() As clsPad
        Dim objPad As New clsPad
        objPad.AddInstance()
        Append(Pads, objPad)
        Return objPad
    End Function

    Public Sub AddExistingPad(ByRef PadIn As clsPad)
        Append(Pads, PadIn)
    End Sub

    Public Function AddVia() As clsVia
        Dim objVia As New clsVia
        objVia.AddInstance()
        Append(Vias, objVia)
        Return objVia
    End Function

    Public Sub AddExistingVia(ByRef ViaIn As clsVia)
        Append(Vias, ViaIn)
    End Sub

    Public Function AddFilledArea() As clsFilledArea
        Dim objArea As New clsFilledArea
        objArea.AddInstance()
        Append(FilledAreas, objArea)
        Return objArea
    End Function

    Public Sub AddExistingFilledArea(ByRef AreaIn As clsFilledArea)
        Append(FilledAreas, AreaIn)
    End Sub

    Public Function AddNote() As clsNote
        ' Notes get no instance from this method, unlike traces, pads, vias and filled areas.
        Dim objNote As New clsNote
        Append(Notes, objNote)
        Return objNote
    End Function

    Public Sub AddExistingNote(ByRef NoteIn As clsNote)
        Append(Notes, NoteIn)
    End Sub

#End Region

#Region "Lookups"

    ''' <summary>Finds a component by name and, when MatchPartNumber is set, by part number too
    ''' (both without regard to case). Found tells whether one was found, IndexFound where.</summary>
    Public Function GetComponentByName(ByVal NameIn As String, ByVal PartNumberIn As String, ByVal MatchPartNumber As Boolean, ByRef Found As Boolean, Optional ByRef IndexFound As Integer = -1) As clsComponent
        ' Found and IndexFound are reset first, so a failed search leaves False and -1 whatever
        ' the caller passed in.
        Found = False
        IndexFound = -1
        For i As Integer = 0 To nComponents - 1
            Dim objComponent As clsComponent = Components(i)
            If objComponent Is Nothing Then Continue For
            ' The first match in list order wins, and Nothing slots are skipped. With
            ' MatchPartNumber False, searching "r1" finds a component named "R1" whatever its part
            ' number. With it True, the part numbers must also be equal ignoring case, and two
            ' Nothing strings count as equal.
            If String.Equals(objComponent.Name, NameIn, StringComparison.OrdinalIgnoreCase) AndAlso
               (Not MatchPartNumber OrElse String.Equals(objComponent.PartNumber, PartNumberIn, StringComparison.OrdinalIgnoreCase)) Then
                Found = True
                IndexFound = i
                Return objComponent
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>Finds the instance of any component with a reference designator (Nothing when none has it).</summary>
    Public Shadows Function GetInstanceByRefDes(ByVal RefDesIn As String) As clsInstance
        ' Asks each component in list order and returns the first instance found. Shadows hides
        ' the base class member of the same name, so a call made through a clsBaseComponent
        ' variable does not reach this search.
        For i As Integer = 0 To nComponents - 1
            If Components(i) Is Nothing Then Continue For
            Dim objInstance As clsInstance = Components(i).GetInstanceByRefDes(RefDesIn)
            If objInstance IsNot Nothing Then Return objInstance
        Next
        Return Nothing
    End Function

    ''' <summary>The instances of all components; with ChangedOnly, only those whose change state
    ''' is not NoChange.</summary>
    Public Function GetAllInstances(ByVal ChangedOnly As Boolean) As clsInstance()
        ' Collects into a List and returns a new array built from it, skipping components and
        ' instances that are Nothing. With ChangedOnly True, an instance whose Changed is NoChange
        ' is left out and any other value is kept.
        Dim lst As New List(Of clsInstance)
        For i As Integer = 0 To nComponents - 1
            If Components(i) Is Nothing Then Continue For
            For j As Integer = 0 To Components(i).nInstances - 1
                Dim objInstance As clsInstance = Components(i).Instances(j)
                If objInstance Is Nothing Then Continue For
                If ChangedOnly AndAlso objInstance.Changed = clsInstance.InstanceChanged.NoChange Then Continue For
                lst.Add(objInstance)
            Next
        Next
        Return lst.ToArray()
    End Function

    ''' <summary>Removes an instance from the component that holds it; a component left with no
    ''' instance is removed from the board.</summary>
    Public Function RemoveInstanceFromBoard(ByVal InstanceIn As clsInstance) As Boolean
        ' The instance is matched through Array.IndexOf, which compares with the object's Equals.
        ' Only the first component that holds it is changed.
        For i As Integer = 0 To nComponents - 1
            Dim objComponent As clsComponent = Components(i)
            If objComponent Is Nothing Then Continue For
            Dim idx As Integer = Array.IndexOf(objComponent.Instances, InstanceIn)
            If idx >= 0 Then
                RemoveAt(objComponent.Instances, idx)
                ' Once its last instance is gone, the component itself is removed. The loop
                ' returns right afterwards, so the shift caused by the removal cannot upset the
                ' index. False means no component held the instance.
                If objComponent.nInstances = 0 Then RemoveAt(Components, i)
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>The vias to be modelled as holes: with ExcludeFiltered only those not filtered
    ''' out. Nothing when there is none.</summary>
    Public Function GetViaHoles(ByVal ExcludeFiltered As Boolean) As clsVia()
        ' Builds the list in via order, skipping Nothing slots and, when ExcludeFiltered is set,
        ' vias whose IsFilteredOut is True.
        Dim lst As New List(Of clsVia)
        For i As Integer = 0 To nVias - 1
            If Vias(i) Is Nothing Then Continue For
            If ExcludeFiltered AndAlso Vias(i).IsFilteredOut Then Continue For
            lst.Add(Vias(i))
        Next
        ' An empty result comes back as Nothing rather than an empty array, so callers must test
        ' for Nothing before using Length.
        If lst.Count = 0 Then Return Nothing
        Return lst.ToArray()
    End Function

#End Region

#Region "Filter"

    Private Shared Sub SetFilter(ByVal ItemIn As clsBaseComponent, ByVal FilterOut As Boolean)
        ' A Nothing item is ignored, so the list helpers can pass array slots straight through
        ' without checking them.
        If ItemIn Is Nothing Then Exit Sub
        If FilterOut Then ItemIn.FilterOut() Else ItemIn.FilterIn()
    End Sub

    ''' <summary>Filters an entity in or out while its instances keep their own filter state.</summary>
    Friend Shared Sub SetOwnFilter(ByVal ItemIn As clsBaseComponent, ByVal FilterOut As Boolean)
        If ItemIn Is Nothing Then Exit Sub
        ' Each instance's state is recorded before the entity changes and written back afterwards.
        ' Whatever SetFilter on the entity does to its instances is therefore undone, and only the
        ' entity's own state ends up changed. Example: instances that are out, in, out stay out,
        ' in, out after the component is filtered in. A Nothing instance is recorded as False and
        ' left as it is.
        Dim states As New List(Of Boolean)
        For Each objInstance As clsInstance In ItemIn.Instances
            states.Add(objInstance IsNot Nothing AndAlso objInstance.IsFilteredOut)
        Next
        SetFilter(ItemIn, FilterOut)
        For i As Integer = 0 To ItemIn.Instances.Length - 1
            If ItemIn.Instances(i) IsNot Nothing Then SetFilter(ItemIn.Instances(i), states(i))
        Next
    End Sub
    ''' <summary>
    ''' Gives one state to every item of a list; a Nothing list does nothing.
    ''' </summary>
    Private Shared Sub SetFilterAll(ByVal ArrayIn As IEnumerable(Of clsBaseComponent), ByVal FilterOut As Boolean)
        If ArrayIn Is Nothing Then Exit Sub
        For Each item As clsBaseComponent In ArrayIn
            SetFilter(item, FilterOut)
        Next
    End Sub

    ''' <summary>
    ''' Returns False as soon as any non-null item is filtered in. An empty list, a Nothing list and
    ''' a list holding only Nothing slots therefore all count as fully filtered out.
    ''' </summary>
    Private Shared Function AllFilteredOut(ByVal ArrayIn As IEnumerable(Of clsBaseComponent)) As Boolean
        If ArrayIn Is Nothing Then Return True
        For Each item As clsBaseComponent In ArrayIn
            If item IsNot Nothing AndAlso Not item.IsFilteredOut Then Return False
        Next
        Return True
    End Function

    Private Shared Sub SetFilterAt(ByVal ArrayIn As clsBaseComponent(), ByVal Index As Integer, ByVal FilterOut As Boolean)
        ' A Nothing list or an index outside the list is ignored without error.
        If ArrayIn Is Nothing OrElse Index < 0 OrElse Index >= ArrayIn.Length Then Exit Sub
        SetFilter(ArrayIn(Index), FilterOut)
    End Sub

    ''' <summary>Filters a component in or out with all its instances (InstanceIndex -1), or one instance.</summary>
    Public Sub FilterCptInstance(ByVal ComponentIndex As Integer, ByVal InstanceIndex As Integer, ByVal FilterOut As Boolean)
        ' An out-of-range ComponentIndex does nothing.
        If ComponentIndex < 0 OrElse ComponentIndex >= nComponents Then Exit Sub
        Dim objComponent As clsComponent = Components(ComponentIndex)
        ' Any negative InstanceIndex, not only -1, sets the component and then each of its
        ' instances to the same state.
        If InstanceIndex < 0 Then
            SetFilter(objComponent, FilterOut)
            SetFilterAll(objComponent.Instances, FilterOut)
        Else
            ' Example: with two instances out and in, filtering the second one out leaves all of
            ' them out, so the component goes out too. Filtering one back in brings the component
            ' in, and SetOwnFilter leaves the other instance as it was.
            SetFilterAt(objComponent.Instances, InstanceIndex, FilterOut)
            ' The component follows its instances: out when all are out, in when any is in.
            SetOwnFilter(objComponent, AllFilteredOut(objComponent.Instances))
        End If
    End Sub

    Public Function AreCptInstancesFiltered(ByVal ComponentIndex As Integer) As Boolean
        ' Checks the instances, not the component's own state. An out-of-range index gives False,
        ' and a component with no instances gives True.
        If ComponentIndex < 0 OrElse ComponentIndex >= nComponents Then Return False
        Return AllFilteredOut(Components(ComponentIndex).Instances)
    End Function

    Public Sub FilterAllComponents(ByVal FilterOut As Boolean)
        For i As Integer = 0 To nComponents - 1
            ' Uses FilterCptInstance with -1, so each component and all of its instances take the
            ' same state.
            FilterCptInstance(i, -1, FilterOut)
        Next
    End Sub

    Public Function AreAllComponentsFiltered() As Boolean
        ' Looks only at the components' own states, not at their instances.
        Return AllFilteredOut(Components)
    End Function

    Public Sub FilterKeepout(ByVal TypeIn As ComponentType, ByVal Index As Integer, ByVal FilterOut As Boolean)
        ' Any type that EntitiesOfType resolves works here. A hole, trace or note type filters
        ' that list, BOARD with index 0 filters the board itself, and an unlisted type filters one
        ' component without touching its instances.
        SetFilterAt(EntitiesOfType(TypeIn), Index, FilterOut)
    End Sub

    Public Sub FilterAllKeepouts(ByVal TypeIn As ComponentType, ByVal FilterOut As Boolean)
        SetFilterAll(EntitiesOfType(TypeIn), FilterOut)
    End Sub

    Public Function AreAllKeepoutsFiltered(ByVal TypeIn As ComponentType) As Boolean
        Return AllFilteredOut(EntitiesOfType(TypeIn))
    End Function

    Public Sub FilterHole(ByVal Plated As Boolean, ByVal Index As Integer, ByVal FilterOut As Boolean)
        ' Plated picks the list: True gives the plated holes, False the non-plated ones.
        SetFilterAt(If(Plated, PlatedHoles, NonPlatedHoles), Index, FilterOut)
    End Sub

    Public Sub FilterAllHoles(ByVal Plated As Boolean, ByVal FilterOut As Boolean)
        SetFilterAll(If(Plated, PlatedHoles, NonPlatedHoles), FilterOut)
    End Sub

    Public Function AreAllHolesFilteredOut(ByVal Plated As Boolean) As Boolean
        Return AllFilteredOut(If(Plated, PlatedHoles, NonPlatedHoles))
    End Function

    Public Sub FilterTrace(ByVal Index As Integer, ByVal FilterOut As Boolean)
        ' The trace, pad, via, area and note filters below all follow one pattern. One setter
        ' changes a single item by index and ignores an index out of range, one sets the whole
        ' list, and one asks whether every item is filtered out, which is True for an empty list.
        SetFilterAt(Traces, Index, FilterOut)
    End Sub
    Public Sub FilterAllTraces(ByVal FilterOut As Boolean)
        SetFilterAll(Traces, FilterOut)
    End Sub
    Public Function AreAllTracesFilteredOut() As Boolean
        Return AllFilteredOut(Traces)
    End Function

    Public Sub FilterPad(ByVal Index As Integer, ByVal FilterOut As Boolean)
        SetFilterAt(Pads, Index, FilterOut)
    End Sub
    Public Sub FilterAllPads(ByVal FilterOut As Boolean)
        SetFilterAll(Pads, FilterOut)
    End Sub
    Public Function AreAllPadsFilteredOut() As Boolean
        Return AllFilteredOut(Pads)
    End Function

    Public Sub FilterVia(ByVal Index As Integer, ByVal FilterOut As Boolean)
        SetFilterAt(Vias, Index, FilterOut)
    End Sub
    Public Sub FilterAllVias(ByVal FilterOut As Boolean)
        SetFilterAll(Vias, FilterOut)
    End Sub
    Public Function AreAllViasFilteredOut() As Boolean
        Return AllFilteredOut(Vias)
    End Function

    Public Sub FilterArea(ByVal Index As Integer, ByVal FilterOut As Boolean)
        SetFilterAt(FilledAreas, Index, FilterOut)
    End Sub
    Public Sub FilterAllAreas(ByVal FilterOut As Boolean)
        SetFilterAll(FilledAreas, FilterOut)
    End Sub
    Public Function AreAllFilledAreasFilteredOut() As Boolean
        Return AllFilteredOut(FilledAreas)
    End Function

    Public Sub FilterNote(ByVal Index As Integer, ByVal FilterOut As Boolean)
        SetFilterAt(Notes, Index, FilterOut)
    End Sub
    Public Sub FilterAllNotes(ByVal FilterOut As Boolean)
        SetFilterAll(Notes, FilterOut)
    End Sub
    Public Function AreAllNotesFiltered() As Boolean
        Return AllFilteredOut(Notes)
    End Function

    ''' <summary>Filters the board's entities by a rule set: each entity that a rule of its kind
    ''' matches is filtered out, the others are filtered in.</summary>
    Public Sub ApplyRules(ByVal RulesIn As clsRules)
        ' A Nothing rule set leaves every filter state as it is. Otherwise the whole board is
        ' handed to the rule set, which does the matching.
        If RulesIn Is Nothing Then Exit Sub
        RulesIn.ApplyToBoard(Me)
    End Sub

#End Region

    ''' <summary>Empties every entity list of the board.</summary>
    Friend Sub ClearEntities()
        ' Fresh empty arrays are assigned instead of emptying the old ones, so an array a caller
        ' already took from a field or from EntitiesOfType keeps its items. IsPanel, BoardZMin,
        ' BoardZMax and the inherited outline are not touched.
        Components = New clsComponent() {}
        PlatedHoles = New clsHole() {}
        NonPlatedHoles = New clsHole() {}
        RouteKeepIns = New clsKeepout() {}
        RouteKeepOuts = New clsKeepout() {}
        CompKeepIns = New clsKeepout() {}
        CompKeepOuts = New clsKeepout() {}
        ViaKeepOuts = New clsKeepout() {}
        TraceKeepOuts = New clsKeepout() {}
        TestPKeepOuts = New clsKeepout() {}
        SilkKeepOuts = New clsKeepout() {}
        HoleKeepOuts = New clsKeepout() {}
        SoldermaskKeepOuts = New clsKeepout() {}
        CompGroups = New clsKeepout() {}
        OtherOutlines = New clsKeepout() {}
        Traces = New clsTrace() {}
        Pads = New clsPad() {}
        Vias = New clsVia() {}
        FilledAreas = New clsFilledArea() {}
        Notes = New clsNote() {}
    End Sub
    ''' <summary>A copy of the board that shares no state with it.</summary>
    Public Shadows Function CopyOf() As clsBoard
        ' Calls the base copy and casts its result to clsBoard, which works only if the base copy
        ' is a clsBoard at run time, otherwise the cast throws. Because of Shadows, a call through
        ' a clsBaseComponent variable runs the base CopyOf and skips this cast.
        Return CType(MyBase.CopyOf(), clsBoard)
    End Function

    Protected Overrides Sub CopyOwnedState()
        ' Base state is copied first. Then each of the twenty entity lists is replaced by one
        ' whose items are copies made by CopyArray, so the copy and the original hold separate
        ' entity objects.
        MyBase.CopyOwnedState()
        Components = CopyArray(Components)
        PlatedHoles = CopyArray(PlatedHoles)
        NonPlatedHoles = CopyArray(NonPlatedHoles)
        RouteKeepIns = CopyArray(RouteKeepIns)
        RouteKeepOuts = CopyArray(RouteKeepOuts)
        CompKeepIns = CopyArray(CompKeepIns)
        CompKeepOuts = CopyArray(CompKeepOuts)
        ViaKeepOuts = CopyArray(ViaKeepOuts)
        TraceKeepOuts = CopyArray(TraceKeepOuts)
        TestPKeepOuts = CopyArray(TestPKeepOuts)
        SilkKeepOuts = CopyArray(SilkKeepOuts)
        HoleKeepOuts = CopyArray(HoleKeepOuts)
        SoldermaskKeepOuts = CopyArray(SoldermaskKeepOuts)
        CompGroups = CopyArray(CompGroups)
        OtherOutlines = CopyArray(OtherOutlines)
        Traces = CopyArray(Traces)
        Pads = CopyArray(Pads)
        Vias = CopyArray(Vias)
        FilledAreas = CopyArray(FilledAreas)
        Notes = CopyArray(Notes)
    End Sub

    Private Shared Function CopyArray(Of T As clsBaseComponent)(ByVal ArrayIn As T()) As T()
        ' A Nothing list becomes an empty one, so the copy never has Nothing lists. Nothing slots
        ' stay Nothing, and every other item is copied with its own CopyOf and cast back to the
        ' element type at the same index.
        If ArrayIn Is Nothing Then Return New T() {}
        Dim arr(ArrayIn.Length - 1) As T
        For i As Integer = 0 To ArrayIn.Length - 1
            If ArrayIn(i) IsNot Nothing Then arr(i) = CType(ArrayIn(i).CopyOf(), T)
        Next
        Return arr
    End Function

End Class
