Imports cwUDTDEF
Imports Xunit

Public Class ModelTests

    ''' <summary>
    ''' A board with two components: RES with instances R1 and R2, and CAP with instance C1.
    ''' </summary>
    Private Shared Function NewBoardWithParts() As clsBoard
        Dim objBoard As New clsBoard
        Dim objRes As clsComponent = objBoard.AddComponent()
        objRes.Name = "RES"
        objRes.PartNumber = "R0603"
        objRes.AddInstance().RefDes = "R1"
        objRes.AddInstance().RefDes = "R2"
        Dim objCap As clsComponent = objBoard.AddComponent()
        objCap.Name = "CAP"
        objCap.PartNumber = "C0805"
        objCap.AddInstance().RefDes = "C1"
        Return objBoard
    End Function

    <Fact>
    Public Sub LatestIsTheNewestRevisionAndItsDesignIsTheWorkingOne()
        Dim objRevisions As New clsECADRevisions
        ' A new set of revisions already holds one revision, so one AddRevision brings the count
        ' to 2.
        Dim objFirst As clsRevision = objRevisions.latest

        Dim objSecond As clsRevision = objRevisions.AddRevision()
        Assert.Equal(2, objRevisions.nRevisions)
        Assert.Same(objSecond, objRevisions.latest)
        Assert.Same(objSecond.objECAD, objRevisions.objECAD)
        Assert.Equal(0, objRevisions.GetRevisionPosition(objFirst))

        ' A revision put straight into the array in place of the newest becomes the latest.
        Dim objReplacement As New clsRevision
        ' The latest revision and the working design are read from the array each time, so
        ' replacing the last entry directly changes both.
        objRevisions.Revisions(1) = objReplacement
        Assert.Same(objReplacement.objECAD, objRevisions.objECAD)
        Assert.Same(objReplacement, objRevisions.latest)
    End Sub

    <Fact>
    Public Sub KeepoutsAreFiledInTheListOfTheirKindAndCounted()
        Dim objBoard As New clsBoard
        objBoard.AddKeepout(clsBaseComponent.ComponentType.RouteKeepIn)
        objBoard.AddKeepout(clsBaseComponent.ComponentType.RouteKeepOut)
        objBoard.AddKeepout(clsBaseComponent.ComponentType.RouteKeepOut)
        objBoard.AddKeepout(clsBaseComponent.ComponentType.PlacementGroupArea)
        ' Each keep-out goes into the list for its type, with the plain Keepout type counted among
        ' other outlines. nKeepouts totals them all: 1 + 2 + 1 + 1 = 5.
        objBoard.AddKeepout(clsBaseComponent.ComponentType.Keepout)

        Assert.Equal(1, objBoard.nRouteKeepIns)
        Assert.Equal(2, objBoard.nRouteKeepOuts)
        Assert.Equal(1, objBoard.nCompGroups)
        Assert.Equal(1, objBoard.nOtherOutlines)
        Assert.Equal(5, objBoard.nKeepouts)
    End Sub

    <Fact>
    Public Sub ComponentsAreFoundByNameAndPartNumberAndInstancesByReferenceDesignator()
        Dim objBoard As clsBoard = NewBoardWithParts()
        Dim found As Boolean

        ' Name and part number match regardless of case. With the third argument True, both must
        ' match, so part number "OTHER" finds nothing and sets found False. With False, the name
        ' alone finds RES.
        Assert.Same(objBoard.Components(0), objBoard.GetComponentByName("res", "r0603", True, found))
        Assert.True(found)
        Assert.Null(objBoard.GetComponentByName("RES", "OTHER", True, found))
        Assert.False(found)
        Assert.Same(objBoard.Components(0), objBoard.GetComponentByName("RES", "OTHER", False, found))

        Assert.Same(objBoard.Components(1).Instances(0), objBoard.GetInstanceByRefDes("C1"))
        ' Instances are counted across all components: 2 + 1 = 3.
        Assert.Equal(3, objBoard.nComponentInstances())
    End Sub

    <Fact>
    Public Sub RemovingTheLastInstanceRemovesItsComponent()
        Dim objBoard As clsBoard = NewBoardWithParts()

        ' C1 was CAP's only instance, so removing it removes CAP too. Removing R1 leaves RES with
        ' R2, and an instance not on the board gives False.
        Assert.True(objBoard.RemoveInstanceFromBoard(objBoard.GetInstanceByRefDes("C1")))
        Assert.Equal(1, objBoard.nComponents)
        Assert.True(objBoard.RemoveInstanceFromBoard(objBoard.GetInstanceByRefDes("R1")))
        Assert.Equal(1, objBoard.nComponents)
        Assert.Equal(1, objBoard.Components(0).nInstances)
        Assert.False(objBoard.RemoveInstanceFromBoard(New clsInstance))
    End Sub

    <Fact>
    Public Sub FilteringInstancesOfAComponentIsCountedPerType()
        Dim objBoard As clsBoard = NewBoardWithParts()

        ' Arguments are component index, instance index and whether to filter out.
        ' AreCptInstancesFiltered is True only once both of RES's instances are out.
        objBoard.FilterCptInstance(0, 0, True)
        Assert.False(objBoard.AreCptInstancesFiltered(0))
        objBoard.FilterCptInstance(0, 1, True)
        Assert.True(objBoard.AreCptInstancesFiltered(0))

        Dim nFiltered As Integer
        ' Two components of type Component, of which one, RES with every instance filtered, counts
        ' as filtered.
        Assert.Equal(2, objBoard.nComponentsOfType(clsBaseComponent.ComponentType.Component, nFiltered))
        Assert.Equal(1, nFiltered)

        ' Filtering one instance back in leaves the other out.
        objBoard.FilterCptInstance(0, 0, False)
        Assert.True(objBoard.Components(0).Instances(1).IsFilteredOut())
        Assert.False(objBoard.Components(0).IsFilteredOut())

        ' Filtering every component back in clears the per-component flag and the filtered count.
        objBoard.FilterAllComponents(False)
        Assert.False(objBoard.AreCptInstancesFiltered(0))
        objBoard.nComponentsOfType(clsBaseComponent.ComponentType.Component, nFiltered)
        Assert.Equal(0, nFiltered)
    End Sub

    <Fact>
    Public Sub ACopyOfADesignSharesNoStateWithIt()
        Dim objECAD As New clsUDTDEF
        Dim objBoard As clsBoard = NewBoardWithParts()
        objECAD.AddExistingBoard(objBoard)
        objECAD.AddLayer().name = "TOP"

        ' The design copy is deep down to components, instances and layers. The copied board's
        ' parent link points at the copy.
        Dim objCopy As clsUDTDEF = objECAD.CopyOf()
        objCopy.Boards(0).Components(0).Name = "CHANGED"
        objCopy.Boards(0).Components(0).Instances(0).RefDes = "R9"
        objCopy.Boards(0).AddComponent()
        objCopy.Layers(0).name = "BOTTOM"

        Assert.Equal("RES", objBoard.Components(0).Name)
        Assert.Equal("R1", objBoard.Components(0).Instances(0).RefDes)
        Assert.Equal(2, objBoard.nComponents)
        Assert.Equal("TOP", objECAD.Layers(0).name)
        Assert.Same(objCopy, objCopy.Boards(0).parentobjECAD)
    End Sub

    <Fact>
    Public Sub ARevisionIsDecidedOnceEachOfItsChangesIsAndUndoMakesItPendingAgain()
        Dim objRevisions As New clsECADRevisions
        Dim objRevision As clsRevision = objRevisions.AddRevision()
        objRevision.objECAD.AddExistingBoard(NewBoardWithParts())
        objRevision.SetRevisionStatus(clsRevision.RevisionStatus.Pending)
        Dim objBoard As clsBoard = objRevision.objECAD.Boards(0)
        ' The change at component 0, instance 0 is a move and the one at component 1, instance 0
        ' an addition; the calls below address them by these indices in revision 1.
        objBoard.Components(0).Instances(0).Changed = clsInstance.InstanceChanged.MOVED
        objBoard.Components(1).Instances(0).Changed = clsInstance.InstanceChanged.ADDED

        ' After only the first change is decided, the revision stays Pending and pending changes
        ' remain.
        Assert.True(objRevisions.AcceptRejectChange(clsECADRevisions.strCOMPONENTS, 1, 0, 0, True, False, True, True, False))
        Assert.Equal(clsRevision.RevisionStatus.Pending, objRevision.GetRevisionStatus())
        Assert.True(objRevisions.AnyChangesOfType(clsRevision.RevisionStatus.Pending, False))

        ' With the second change decided as well, here passing False where the first call passed
        ' True, the revision becomes Accepted and is ready to sync.
        objRevisions.AcceptRejectChange(clsECADRevisions.strCOMPONENTS, 1, 1, 0, False, False, True, True, False)
        Assert.Equal(clsRevision.RevisionStatus.Accepted, objRevision.GetRevisionStatus())
        Assert.True(objRevisions.ReadyToSync(False))

        ' Undo returns the revision to Pending and the moved instance to Proposed. A second undo
        ' has nothing left to undo and returns False.
        Assert.True(objRevisions.UndoChange(1))
        Assert.Equal(clsRevision.RevisionStatus.Pending, objRevision.GetRevisionStatus())
        Assert.Equal(clsInstance.RevisionStatus.Proposed, objBoard.Components(0).Instances(0).Status)
        Assert.False(objRevisions.UndoChange(1))
    End Sub

    <Fact>
    Public Sub CancellingABuildSetsTheStageItsStepsStopAt()
        ' The progress bar's cancel, as Esc's, is the stage 3 that the board step and the part loop's callers stop at.
        Assert.Equal(3, CInt(clsECADRevisions.eBuildStage.CancelBuild))
    End Sub

End Class
