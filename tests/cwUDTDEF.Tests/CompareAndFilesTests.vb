Imports System.IO
Imports cwUDTDEF
Imports Xunit

''' <summary>
''' Tests comparing revisions, merging one change back, and reading and writing model, rules and ini
''' files. Each test that writes a file deletes it in a Finally block, so a failed assertion leaves
''' no file behind.
''' </summary>
Public Class CompareAndFilesTests

    ''' <summary>
    ''' Builds a revision holding one board named "BRD", 1.6 thick, with a single component whose
    ''' instances come from the arguments read in triples. An argument count that is not a multiple
    ''' of three makes placements(i + 1) or placements(i + 2) throw IndexOutOfRangeException.
    ''' </summary>
    Private Shared Function NewRevision(ParamArray placements As Object()) As clsRevision
        ' placements: RefDes, X, Y repeated; all instances of one component "RES"/"R0603".
        Dim objRevision As New clsRevision
        Dim objBoard As clsBoard = objRevision.objECAD.AddBoard()
        objBoard.Name = "BRD"
        objBoard.Height = 1.6
        Dim objComponent As clsComponent = objBoard.AddComponent()
        objComponent.Name = "RES"
        objComponent.PartNumber = "R0603"
        ' Step 3 walks one triple per pass: for ("R1", 0.0, 0.0, "R2", 5.0, 5.0), i takes the
        ' values 0 and 3, giving two instances.
        For i As Integer = 0 To placements.Length - 1 Step 3
            Dim objInstance As clsInstance = objComponent.AddInstance()
            objInstance.RefDes = CStr(placements(i))
            objInstance.Xpos = CDbl(placements(i + 1))
            objInstance.Ypos = CDbl(placements(i + 2))
        Next
        Return objRevision
    End Function

    ''' <summary>
    ''' The "N" format gives 32 hex digits with no hyphens, so parallel tests never share a name.
    ''' The file itself is not created here, only its path.
    ''' </summary>
    Private Shared Function TempFile(ext As String) As String
        Return Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ext)
    End Function

    <Fact>
    Public Sub CompareMarksAddedRemovedAndMovedInstancesAndMergeAppliesOne()
        ' Between the two revisions R1 is identical, R2 differs only in X (5 against 6), R3 exists
        ' only in A and R4 only in B.
        Dim objA As clsRevision = NewRevision("R1", 0.0, 0.0, "R2", 5.0, 5.0, "R3", 9.0, 9.0)
        Dim objB As clsRevision = NewRevision("R1", 0.0, 0.0, "R2", 6.0, 5.0, "R4", 1.0, 1.0)
        Dim objCompare As New clsCWCompare
        Dim errorMessage As String = ""

        ' The result design, not either input, carries the per-instance Changed marks read below.
        Assert.True(objCompare.Compare(objA, "A", objB, "B", "", "", True, False, True, errorMessage, True, True, False, "", False))
        Dim objResult As clsBoard = objCompare.objResults.objECAD.Boards(0)
        Assert.Equal(clsInstance.InstanceChanged.NoChange, objResult.GetInstanceByRefDes("R1").Changed)
        Assert.Equal(CW_CH_MOVED, objResult.GetInstanceByRefDes("R2").Changed)
        ' Read from A's side: R3 only in A, R4 only in B, R2 1 mm further in B.
        Assert.Equal(CW_CH_ADDED, objResult.GetInstanceByRefDes("R3").Changed)
        Assert.Equal(CW_CH_DELETED, objResult.GetInstanceByRefDes("R4").Changed)
        ' The offset is taken as A minus B: 5.0 - 6.0 gives -1.0.
        Assert.Equal(-1.0, objResult.GetInstanceByRefDes("R2").dLocation.Xpos)
        Assert.Equal("A", objCompare.GetobjAName())

        ' Merging the move into A moves A's R2 and clears the difference.
        Dim objMoved As clsInstance = objResult.GetInstanceByRefDes("R2")
        ' MergeChange addresses a change by component index and instance index within the result
        ' design, so the index is found by reference in the result's first component.
        Dim instIndex As Integer = Array.IndexOf(objResult.Components(0).Instances, objMoved)
        Assert.True(objCompare.MergeChange(clsECADRevisions.strCOMPONENTS, 0, instIndex, True))
        Assert.Equal(6.0, objA.objECAD.Boards(0).GetInstanceByRefDes("R2").Xpos)
        ' Once merged, the difference is gone, so a second merge of the same index reports False.
        Assert.False(objCompare.MergeChange(clsECADRevisions.strCOMPONENTS, 0, instIndex, True))

        ' Comparing against a revision with no board fails and leaves a non-empty errorMessage,
        ' which callers rely on to report why.
        Assert.False(objCompare.Compare(objA, "A", New clsRevision, "B", "", "", True, False, True, errorMessage, True, True, False, "", False))
        Assert.NotEqual("", errorMessage)

        ' As an update compares the model with the board file: holes pair by place, whatever type the readers give
        ' them, the unchanged one kept too; the board stays in the result when its holes changed; the file, where added marks what it alone has, is named first.
        Dim objModel As clsRevision = NewRevision("R1", 0.0, 0.0)
        Dim objFile As clsRevision = NewRevision("R1", 0.0, 0.0)
        For Each x As Double In {5.0, 60.0}
            objModel.objECAD.Boards(0).AddHole(False).Xpos = x
            ' The If keeps the 5.0 hole in both and moves the second: the model gets holes at 5
            ' and 60, the file at 5 and 20.
            objFile.objECAD.Boards(0).AddHole(False).Xpos = If(x = 60.0, 20.0, x)
        Next
        ' Giving the file's matching hole a different type shows that pairing goes by place alone:
        ' the 5.0 pair still reads as NoChange.
        objFile.objECAD.Boards(0).NonPlatedHoles(0).Type = clsBaseComponent.ComponentType.CutOut
        Assert.True(objCompare.Compare(objModel, "Model", objFile, "File", "", "", True, False, False, errorMessage, True, True, False, "", False))
        Dim objHoles As clsBoard = objCompare.objResults.objECAD.Boards(0)
        ' Result holes are 5 (in both, NoChange), 20 (file only, ADDED) and 60 (model only,
        ' DELETED), in ascending X.
        Assert.Equal({5.0, 20.0, 60.0}, objHoles.NonPlatedHoles.Select(Function(h) h.Xpos))
        Assert.Equal({CInt(clsInstance.InstanceChanged.NoChange), CW_CH_ADDED, CW_CH_DELETED}, objHoles.NonPlatedHoles.Select(Function(h) CInt(h.Changed)))
        Assert.Equal(1, objHoles.nInstances)
        Assert.Equal({"File", "Model"}, {objCompare.GetobjAName(), objCompare.GetobjBName()})
        ' Nothing changed but a keep-out, which the model's read-back lacks: the holes unchanged, and no board.
        objModel.objECAD.Boards(0).NonPlatedHoles(1).Xpos = 20.0
        objFile.objECAD.Boards(0).AddKeepout(clsBaseComponent.ComponentType.CompKeepOut).Name = "KO1"
        Assert.True(objCompare.Compare(objModel, "Model", objFile, "File", "", "", True, False, False, errorMessage, True, True, False, "", False))
        Assert.Equal(2, objCompare.objResults.objECAD.Boards(0).NonPlatedHoles.Count(Function(h) h.Changed = clsInstance.InstanceChanged.NoChange))
        ' With only a keep-out differing, the board no longer counts as an instance of the result.
        Assert.Equal(0, objCompare.objResults.objECAD.Boards(0).nInstances)
    End Sub

    <Fact>
    Public Sub ACwxFileReadsBackToAnEqualModel()
        Dim objRevisions As New clsECADRevisions
        ' Setting the latest revision's design before AddRevision puts the board, keep-out, shape,
        ' hole link and config value on revision 0. That is the revision the reads below inspect.
        objRevisions.latest.objECAD = NewRevision("R1", 1.5, 2.25).objECAD
        objRevisions.BoardName = "BRD"
        objRevisions.SourceFormat = clsECADRevisions.eSourceFormat.IDF3
        objRevisions.objECAD.Boards(0).AddKeepout(clsBaseComponent.ComponentType.RouteKeepOut).Name = "KO1"
        objRevisions.objECAD.Boards(0).Shape.AddExtrusion().AddLineSegment().x2 = 10.0
        objRevisions.objECAD.Boards(0).GetInstanceByRefDes("R1").AddAssociatedHole(3)
        objRevisions.objECAD.Boards(0).Components(0).ConfigValues.Add(0.5)
        ' The added revision becomes the latest, so the file must restore two revisions and point
        ' latest at index 1.
        objRevisions.AddRevision().SetRevisionStatus(clsRevision.RevisionStatus.Pending)
        Dim file1 As String = TempFile(".cwx")
        Dim file2 As String = TempFile(".cwx")
        Try
            Dim objSerializer As New clsSerializer
            Assert.True(objSerializer.SerializeAsXML(file1, objRevisions))
            Dim errorsFound As Boolean
            Dim errors As clsImportError() = Nothing
            Dim objRead As clsECADRevisions = objSerializer.DeserializeFromXML(file1, errorsFound, errors)

            Assert.False(errorsFound)
            Assert.Equal(2, objRead.nRevisions)
            Assert.Same(objRead.Revisions(1), objRead.latest)
            Assert.Equal(clsRevision.RevisionStatus.Pending, objRead.latest.GetRevisionStatus())
            Dim objBoard As clsBoard = objRead.Revisions(0).objECAD.Boards(0)
            ' Parent links are not just values: after the read they must point back at the very
            ' objects read, both for the board and for the instance.
            Assert.Same(objRead.Revisions(0).objECAD, objBoard.parentobjECAD)
            Dim objInstance As clsInstance = objBoard.GetInstanceByRefDes("R1")
            Assert.Equal(2.25, objInstance.Ypos)
            Assert.Same(objBoard.Components(0), objInstance.parentComponent)
            Assert.Equal({3}, objInstance.AssociatedHoles)
            Assert.Equal({0.5}, objBoard.Components(0).ConfigValues)
            Assert.Equal("KO1", objBoard.RouteKeepOuts(0).Name)
            Assert.Equal(10.0, objBoard.Shape.Extrusions(0).LineSegments(0).x2)
            ' Written again, the model read gives the same file.
            Assert.True(objSerializer.SerializeAsXML(file2, objRead))
            ' Writing the read model again must give identical text. This shows the round trip
            ' neither loses nor reorders anything the writer emits.
            Assert.Equal(File.ReadAllText(file1), File.ReadAllText(file2))

            ' A file whose root is not the expected element yields Nothing with errorsFound set,
            ' rather than an empty model.
            File.WriteAllText(file2, "<other/>")
            Assert.Null(objSerializer.DeserializeFromXML(file2, errorsFound, errors))
            Assert.True(errorsFound)
        Finally
            File.Delete(file1)
            File.Delete(file2)
        End Try
    End Sub

    <Fact>
    Public Sub RulesFilterOutWhatTheyMatchKeepTheRestAndSurviveAFile()
        ' Both R1 and C1 are instances of the one component "RES", so the rule below can filter
        ' one instance without touching the other.
        Dim objBoard As clsBoard = NewRevision("R1", 0.0, 0.0, "C1", 1.0, 1.0).objECAD.Boards(0)
        objBoard.AddTrace().Name = "GND"
        Dim objRules As New clsRules
        ' The rule matches component instances whose reference designator starts with "R".
        objRules.AddRule(clsBaseComponent.ComponentType.Component, "RefDes", clsRules.enmCondition.StartsWith, "R")

        Dim fileName As String = TempFile(".cwf")
        Try
            Dim objSerializer As New clsRulesSerializer
            Assert.True(objSerializer.SaveRules(fileName, objRules))
            Dim success As Boolean
            Dim objRead As clsRules = objSerializer.LoadRules(fileName, success)
            Assert.True(success)
            ' The rule read back is judged equal by its ToString text.
            Assert.Equal(objRules.Rules(0).ToString(), objRead.Rules(0).ToString())

            objBoard.ApplyRules(objRead)
            Assert.True(objBoard.GetInstanceByRefDes("R1").IsFilteredOut())
            Assert.False(objBoard.GetInstanceByRefDes("C1").IsFilteredOut())
            ' The component stays visible because one of its instances, C1, is still in; the
            ' trace, of another type, is untouched.
            Assert.False(objBoard.Components(0).IsFilteredOut())
            Assert.False(objBoard.Traces(0).IsFilteredOut())

            ' A single tab-separated line: LoadRules rejects it, returning Nothing and success
            ' False, while LoadRulesFromEarlierFile accepts it as one rule.
            File.WriteAllText(fileName, "52" & vbTab & "Name" & vbTab & "Equals" & vbTab & "RES")
            Assert.Null(objSerializer.LoadRules(fileName, success))
            Assert.False(success)
            Assert.Equal(1, objSerializer.LoadRulesFromEarlierFile(fileName, success).nRules)
            Assert.True(success)
        Finally
            File.Delete(fileName)
        End Try
    End Sub

    <Fact>
    Public Sub IniValuesAreWrittenAndReadBackPerSection()
        Dim fileName As String = TempFile(".ini")
        Try
            ' Reading a key the file does not yet have gives False.
            Dim objIni As New clsCREATEINI(fileName)
            Assert.False(objIni.IniReadBooleanValue("Columns", "Height"))
            objIni.IniWriteBooleanValue("Columns", "Height", True)
            objIni.IniWriteBooleanValue("Columns", "Name", False)
            objIni.IniWriteBooleanValue("Other", "Height", False)
            ' Writing a key that already exists replaces its value in place. The file ends with
            ' five lines: two section headers plus three keys.
            objIni.IniWriteBooleanValue("Columns", "Height", True)

            Dim objReread As New clsCREATEINI(fileName)
            Assert.True(objReread.IniReadBooleanValue("Columns", "Height"))
            Assert.False(objReread.IniReadBooleanValue("Columns", "Name"))
            Assert.False(objReread.IniReadBooleanValue("Other", "Height"))
            Assert.Equal(5, File.ReadAllLines(fileName).Length)
        Finally
            File.Delete(fileName)
        End Try
    End Sub

End Class
