''' <summary>
''' Compares two revisions of a design entity by entity and lists the differences: the result is
''' a copy of the second design in which each instance (and each hole and keep-out) carries its
''' change against the first (added, deleted, moved), and the board carries its shape and height
''' changes. A difference can then be merged into either design. Between two designs of the
''' program (CWtoCW) the compare window reads each instance's change from the first design's side:
''' added marks an instance only in the first, deleted one only in the second. A moved instance's
''' dLocation is its offset (the first's place less the second's, as the readers give a revision's
''' move: previous less current).
''' </summary>
Public Class clsCWCompare

    ''' <summary>The second design with the changes marked; instances only in the first design
    ''' are added to it marked deleted (added, CWtoCW).</summary>
    Public objResults As clsRevision

    Private objA As clsRevision
    Private objB As clsRevision
    Private strAName As String = ""
    Private strBName As String = ""
    Private blnCWtoCW As Boolean

    ''' <summary>Position and rotation differences below this count as equal.</summary>
    Private Const Tolerance As Double = 0.0001

    Public Function GetobjAName() As String
        Return strAName
    End Function

    Public Function GetobjBName() As String
        Return strBName
    End Function

    ''' <summary>True when two designs of the program were compared (rather than a design and the
    ''' CAD model built from it).</summary>
    Public Function GetCWtoCW() As Boolean
        Return blnCWtoCW
    End Function

    ''' <summary>Compares revision B with revision A and fills <see cref="objResults"/>. The names
    ''' shown for the two sides (B's first when not CWtoCW) are the board names when given, the source names otherwise.
    ''' With IgnoreFiltered, entities filtered out on either side are left out of the result.
    ''' Returns False, with ErrorMessage set, when either side has no board.</summary>
    Public Function Compare(ByVal RevisionA As clsRevision, ByVal NameA As String, ByVal RevisionB As clsRevision, ByVal NameB As String,
                            ByVal BoardNameA As String, ByVal BoardNameB As String, ByVal CompareComponents As Boolean,
                            ByVal IgnoreFiltered As Boolean, ByVal CWtoCW As Boolean, ByRef ErrorMessage As String,
                            ByVal CompareHoles As Boolean, ByVal CompareKeepouts As Boolean,
                            ByVal UseNewIDX3Project As Boolean, ByVal Partner As String, ByVal KeepIDs As Boolean) As Boolean
        ErrorMessage = ""
        objResults = Nothing
        objA = RevisionA
        objB = RevisionB
        ' The window reads added as only in the side it names first and deleted as only in the other: A
        ' between two designs; B against the model, where added marks what only B has.
        Dim shownA As String = If(BoardNameA <> "", BoardNameA, NameA)
        Dim shownB As String = If(BoardNameB <> "", BoardNameB, NameB)
        strAName = If(CWtoCW, shownA, shownB)
        strBName = If(CWtoCW, shownB, shownA)
        blnCWtoCW = CWtoCW
        If FirstBoard(RevisionA) Is Nothing OrElse FirstBoard(RevisionB) Is Nothing Then
            ErrorMessage = "No board to compare."
            Return False
        End If

        objResults = RevisionB.CopyOf()
        Dim boardA As clsBoard = FirstBoard(RevisionA)
        Dim boardR As clsBoard = FirstBoard(objResults)

        ' The board: outline and thickness.
        If boardR.nInstances = 0 Then boardR.AddInstance()
        ' With KeepIDs the board keeps A's name, as its parts keep A's ids (the model's export names it after its part's path).
        If KeepIDs Then boardR.Name = boardA.Name
        Dim boardChange As clsInstance.InstanceChanged = clsInstance.InstanceChanged.NoChange
        If Math.Abs(boardA.Height - boardR.Height) > Tolerance Then boardChange = boardChange Or CW_CH_HEIGHT
        If Not SameShape(boardA.Shape, boardR.Shape) Then boardChange = boardChange Or CW_CH_SHAPE
        boardR.Instances(0).Changed = boardChange

        If CompareComponents Then CompareInstances(boardA, boardR, IgnoreFiltered, KeepIDs, CWtoCW)
        If CompareHoles Then
            boardR.PlatedHoles = CompareEntities(boardA.PlatedHoles, boardR.PlatedHoles, IgnoreFiltered)
            boardR.NonPlatedHoles = CompareEntities(boardA.NonPlatedHoles, boardR.NonPlatedHoles, IgnoreFiltered)
        End If
        If CompareKeepouts Then
            boardR.RouteKeepIns = CompareEntities(boardA.RouteKeepIns, boardR.RouteKeepIns, IgnoreFiltered)
            boardR.RouteKeepOuts = CompareEntities(boardA.RouteKeepOuts, boardR.RouteKeepOuts, IgnoreFiltered)
            boardR.CompKeepIns = CompareEntities(boardA.CompKeepIns, boardR.CompKeepIns, IgnoreFiltered)
            boardR.CompKeepOuts = CompareEntities(boardA.CompKeepOuts, boardR.CompKeepOuts, IgnoreFiltered)
            boardR.ViaKeepOuts = CompareEntities(boardA.ViaKeepOuts, boardR.ViaKeepOuts, IgnoreFiltered)
            boardR.TraceKeepOuts = CompareEntities(boardA.TraceKeepOuts, boardR.TraceKeepOuts, IgnoreFiltered)
            boardR.TestPKeepOuts = CompareEntities(boardA.TestPKeepOuts, boardR.TestPKeepOuts, IgnoreFiltered)
            boardR.SilkKeepOuts = CompareEntities(boardA.SilkKeepOuts, boardR.SilkKeepOuts, IgnoreFiltered)
            boardR.HoleKeepOuts = CompareEntities(boardA.HoleKeepOuts, boardR.HoleKeepOuts, IgnoreFiltered)
            boardR.SoldermaskKeepOuts = CompareEntities(boardA.SoldermaskKeepOuts, boardR.SoldermaskKeepOuts, IgnoreFiltered)
            boardR.CompGroups = CompareEntities(boardA.CompGroups, boardR.CompGroups, IgnoreFiltered)
            boardR.OtherOutlines = CompareEntities(boardA.OtherOutlines, boardR.OtherOutlines, IgnoreFiltered)
        End If
        ' The result keeps the board's instance only where the board or its holes changed: the updates of the model
        ' apply them through it. Keep-outs do not count: the model's read-back holds none where the build made none.
        If boardChange = clsInstance.InstanceChanged.NoChange AndAlso Not (CompareHoles AndAlso boardR.PlatedHoles.Concat(boardR.NonPlatedHoles).Any(Function(h) h IsNot Nothing AndAlso h.Changed <> clsInstance.InstanceChanged.NoChange)) Then boardR.Instances = New clsInstance() {}
        Return True
    End Function

    Private Shared Function FirstBoard(ByVal RevisionIn As clsRevision) As clsBoard
        If RevisionIn Is Nothing OrElse RevisionIn.objECAD Is Nothing OrElse RevisionIn.objECAD.nBoards = 0 Then Return Nothing
        Return RevisionIn.objECAD.Boards(0)
    End Function

    Private Shared Function SameShape(ByVal ShapeA As clsBaseGeometry, ByVal ShapeB As clsBaseGeometry) As Boolean
        If ShapeA Is Nothing OrElse ShapeB Is Nothing Then Return ShapeA Is ShapeB
        If ShapeA.nExtrusions <> ShapeB.nExtrusions Then Return False
        For i As Integer = 0 To ShapeA.nExtrusions - 1
            Dim segA As clsLineSegment() = ShapeA.Extrusions(i).LineSegments
            Dim segB As clsLineSegment() = ShapeB.Extrusions(i).LineSegments
            Dim nA As Integer = If(segA Is Nothing, 0, segA.Length)
            Dim nB As Integer = If(segB Is Nothing, 0, segB.Length)
            If nA <> nB Then Return False
            For j As Integer = 0 To nA - 1
                If Math.Abs(segA(j).x1 - segB(j).x1) > Tolerance OrElse Math.Abs(segA(j).y1 - segB(j).y1) > Tolerance OrElse
                   Math.Abs(segA(j).x2 - segB(j).x2) > Tolerance OrElse Math.Abs(segA(j).y2 - segB(j).y2) > Tolerance Then Return False
            Next
        Next
        Return True
    End Function

    Private Shared Function SamePlace(ByVal InstA As clsInstance, ByVal InstB As clsInstance) As Boolean
        Return Math.Abs(InstA.Xpos - InstB.Xpos) <= Tolerance AndAlso Math.Abs(InstA.Ypos - InstB.Ypos) <= Tolerance AndAlso
               Math.Abs(InstA.Rotation - InstB.Rotation) <= Tolerance AndAlso InstA.OnTop = InstB.OnTop
    End Function

    ''' <summary>The key an instance is matched by: its reference designator, or its id when it has none.</summary>
    Private Shared Function InstanceKey(ByVal InstIn As clsInstance) As String
        Return If(InstIn.RefDes <> "", "R:" & InstIn.RefDes.ToUpperInvariant(), "I:" & InstIn.ID.ToUpperInvariant())
    End Function

    Private Shared Sub CompareInstances(ByVal BoardA As clsBoard, ByVal BoardR As clsBoard, ByVal IgnoreFiltered As Boolean, ByVal KeepIDs As Boolean, ByVal CWtoCW As Boolean)
        Dim instancesA As New Dictionary(Of String, clsInstance)
        For Each objInstance As clsInstance In BoardA.GetAllInstances(False)
            If IgnoreFiltered AndAlso (objInstance.IsFilteredOut OrElse objInstance.parentComponent IsNot Nothing AndAlso objInstance.parentComponent.IsFilteredOut) Then Continue For
            Dim key As String = InstanceKey(objInstance)
            If Not instancesA.ContainsKey(key) Then instancesA.Add(key, objInstance)
        Next

        Dim seen As New HashSet(Of String)
        For Each objInstance As clsInstance In BoardR.GetAllInstances(False)
            Dim key As String = InstanceKey(objInstance)
            seen.Add(key)
            Dim objOld As clsInstance = Nothing
            If Not instancesA.TryGetValue(key, objOld) Then
                objInstance.Changed = If(CWtoCW, CW_CH_DELETED, CW_CH_ADDED)
            ElseIf Not SamePlace(objOld, objInstance) Then
                objInstance.Changed = CW_CH_MOVED
                objInstance.dLocation = Offset(objOld, objInstance)
            Else
                objInstance.Changed = clsInstance.InstanceChanged.NoChange
            End If
            ' With KeepIDs a matched instance keeps A's id (the package's, when the model's export is compared with it).
            If KeepIDs AndAlso objOld IsNot Nothing Then objInstance.ID = objOld.ID
        Next

        ' Instances only in A are added to the result, under a component of the same name and
        ' part number (made when the result has none), marked deleted (added, CWtoCW).
        For Each kv As KeyValuePair(Of String, clsInstance) In instancesA
            If seen.Contains(kv.Key) Then Continue For
            Dim objOldComponent As clsBaseComponent = kv.Value.parentComponent
            Dim found As Boolean
            Dim objComponent As clsComponent = Nothing
            If objOldComponent IsNot Nothing Then objComponent = BoardR.GetComponentByName(objOldComponent.Name, objOldComponent.PartNumber, True, found)
            If objComponent Is Nothing Then
                If TypeOf objOldComponent Is clsComponent Then
                    objComponent = CType(objOldComponent, clsComponent).CopyOf()
                    objComponent.Instances = New clsInstance() {}
                Else
                    objComponent = New clsComponent
                End If
                BoardR.AddExistingComponent(objComponent)
            End If
            Dim objDeleted As clsInstance = kv.Value.CopyOf()
            objDeleted.parentComponent = objComponent
            objDeleted.Changed = If(CWtoCW, CW_CH_ADDED, CW_CH_DELETED)
            Append(objComponent.Instances, objDeleted)
        Next
    End Sub

    ''' <summary>How far an instance lies in A from where it lies in B (A's place less B's), and on top when it
    ''' came to the top side in B.</summary>
    Private Shared Function Offset(ByVal InstA As clsInstance, ByVal InstB As clsInstance) As clsLocation
        Return New clsLocation With {.Xpos = InstA.Xpos - InstB.Xpos, .Ypos = InstA.Ypos - InstB.Ypos, .Zpos = InstA.Zpos - InstB.Zpos,
                                     .Rotation = InstA.Rotation - InstB.Rotation, .OnTop = InstB.OnTop AndAlso Not InstA.OnTop}
    End Function

    ''' <summary>Marks the entities of a list of the result against those of A, matched as
    ''' <see cref="SameEntity"/> does: added or moved (other position or side); the entities only in A, unless A marks
    ''' them deleted already, are appended marked deleted. Returns the new list, its unchanged entities kept and marked so.</summary>
    Private Shared Function CompareEntities(Of T As clsBaseComponent)(ByVal ListA As T(), ByVal ListR As T(), ByVal IgnoreFiltered As Boolean) As T()
        Dim result As New List(Of T)(If(ListR, New T() {}))
        Dim used As New HashSet(Of T)
        For Each objItem As T In result
            If objItem Is Nothing Then Continue For
            Dim objOld As T = Nothing
            If ListA IsNot Nothing Then
                For Each candidate As T In ListA
                    If candidate IsNot Nothing AndAlso Not used.Contains(candidate) AndAlso SameEntity(candidate, objItem) AndAlso
                       Not (IgnoreFiltered AndAlso candidate.IsFilteredOut) Then
                        objOld = candidate
                        Exit For
                    End If
                Next
            End If
            If objOld Is Nothing Then
                objItem.Changed = CW_CH_ADDED
            Else
                used.Add(objOld)
                If Math.Abs(objOld.Xpos - objItem.Xpos) > Tolerance OrElse Math.Abs(objOld.Ypos - objItem.Ypos) > Tolerance OrElse
                   objOld.OnTop <> objItem.OnTop OrElse Not SameShape(objOld.Shape, objItem.Shape) Then
                    objItem.Changed = CW_CH_MOVED
                Else
                    objItem.Changed = clsInstance.InstanceChanged.NoChange
                End If
            End If
        Next
        If ListA IsNot Nothing Then
            For Each objOld As T In ListA
                If objOld Is Nothing OrElse used.Contains(objOld) OrElse (IgnoreFiltered AndAlso objOld.IsFilteredOut) OrElse
                   (objOld.nInstances > 0 AndAlso objOld.Instances(0).Changed = CW_CH_DELETED) Then Continue For
                Dim objDeleted As T = CType(objOld.CopyOf(), T)
                objDeleted.Changed = CW_CH_DELETED
                result.Add(objDeleted)
            Next
        End If
        Return result.ToArray()
    End Function

    ''' <summary>Holes match where they lie (the readers give them no names, and types of their own); the
    ''' other entities match by type and name.</summary>
    Private Shared Function SameEntity(ByVal EntityA As clsBaseComponent, ByVal EntityB As clsBaseComponent) As Boolean
        Dim holeA As clsHole = TryCast(EntityA, clsHole), holeB As clsHole = TryCast(EntityB, clsHole)
        If holeA IsNot Nothing AndAlso holeB IsNot Nothing Then Return Math.Abs(holeA.Xpos - holeB.Xpos) <= Tolerance AndAlso Math.Abs(holeA.Ypos - holeB.Ypos) <= Tolerance
        Return EntityA.Type = EntityB.Type AndAlso String.Equals(EntityA.Name, EntityB.Name, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>Merges one difference of the compare window (row "CO,component,instance") into a
    ''' design: with IntoA the first design takes the second's state of the instance (added,
    ''' removed or moved), otherwise the second design takes the first's. The difference is then
    ''' marked merged (no change). Returns False when there is nothing to merge.</summary>
    Public Function MergeChange(ByVal ID As String, ByVal ComponentIndex As Integer, ByVal InstanceIndex As Integer, ByVal IntoA As Boolean) As Boolean
        If objResults Is Nothing OrElse ID <> clsECADRevisions.strCOMPONENTS Then Return False
        Dim boardR As clsBoard = FirstBoard(objResults)
        If boardR Is Nothing OrElse ComponentIndex < 0 OrElse ComponentIndex >= boardR.nComponents Then Return False
        Dim objComponent As clsComponent = boardR.Components(ComponentIndex)
        If InstanceIndex < 0 OrElse InstanceIndex >= objComponent.nInstances Then Return False
        Dim objChange As clsInstance = objComponent.Instances(InstanceIndex)
        If objChange.Changed = clsInstance.InstanceChanged.NoChange Then Return False

        ' The target is the design that takes the change; "present" says whether the instance
        ' ends up there.
        Dim objTarget As clsBoard = FirstBoard(If(IntoA, objA, objB))
        If objTarget Is Nothing Then Return False
        Dim present As Boolean = If(IntoA, objChange.Changed <> CW_CH_ADDED, objChange.Changed <> CW_CH_DELETED)
        Dim objExisting As clsInstance = FindInstance(objTarget, objChange)

        If Not present Then
            If objExisting IsNot Nothing Then objTarget.RemoveInstanceFromBoard(objExisting)
        ElseIf objExisting Is Nothing Then
            Dim found As Boolean
            Dim objTargetComponent As clsComponent = objTarget.GetComponentByName(objComponent.Name, objComponent.PartNumber, True, found)
            If objTargetComponent Is Nothing Then
                objTargetComponent = objComponent.CopyOf()
                objTargetComponent.Instances = New clsInstance() {}
                objTarget.AddExistingComponent(objTargetComponent)
            End If
            Dim objNew As clsInstance = FindInstance(FirstBoard(If(IntoA, objB, objA)), objChange).CopyOf()
            objNew.parentComponent = objTargetComponent
            objNew.Changed = clsInstance.InstanceChanged.NoChange
            Append(objTargetComponent.Instances, objNew)
        Else
            Dim objSource As clsInstance = FindInstance(FirstBoard(If(IntoA, objB, objA)), objChange)
            If objSource Is Nothing Then Return False
            objExisting.Xpos = objSource.Xpos
            objExisting.Ypos = objSource.Ypos
            objExisting.Rotation = objSource.Rotation
            objExisting.OnTop = objSource.OnTop
        End If
        objChange.Changed = clsInstance.InstanceChanged.NoChange
        Return True
    End Function

    Private Shared Function FindInstance(ByVal BoardIn As clsBoard, ByVal InstIn As clsInstance) As clsInstance
        If BoardIn Is Nothing Then Return Nothing
        Dim key As String = InstanceKey(InstIn)
        For Each objInstance As clsInstance In BoardIn.GetAllInstances(False)
            If InstanceKey(objInstance) = key Then Return objInstance
        Next
        Return Nothing
    End Function

End Class
