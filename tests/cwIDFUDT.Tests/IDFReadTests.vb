Imports cwUDTDEF

Public Class IDFReadTests
    Implements IDisposable

    Private ReadOnly Samples As New IdfSamples

    Public Sub Dispose() Implements IDisposable.Dispose
        Samples.Dispose()
    End Sub

    ''' <summary>Reads a board as the main window's GetECADObject does.</summary>
    Private Function Open(ByVal BoardFile As String, ByRef Errors() As clsImportError) As clsECADRevisions
        Dim ErrorsFound As Boolean
        Dim objUDTFactory As New cwIDFUDT.clsIDFUDT
        ' The library path is the board path with its extension swapped to .emp, the name
        ' IdfSamples gives it. ErrorsFound is dropped; callers look only at Errors, which stays
        ' Nothing when the read finds no fault.
        Return objUDTFactory.IDFFiletoUDT(BoardFile, Path.ChangeExtension(BoardFile, ".emp"), ErrorsFound, Errors)
    End Function

    <Fact>
    Public Sub ReadsBoardAndLibraryIntoTheModel()
        Dim errors() As clsImportError = Nothing
        Dim model As clsECADRevisions = Open(Samples.Write("3.0", "MM"), errors)

        Assert.Null(errors)
        Assert.Equal(clsECADRevisions.eSourceFormat.IDF3, model.SourceFormat)
        Assert.Equal(clsECADRevisions.IDFUnits.MM, model.Units)
        Dim board As clsBoard = model.objECAD.Boards(0)
        Assert.Equal(1.6, board.Height, 6)
        Dim outline As clsExtrusion = board.Shape.Extrusions.Single()
        Assert.Equal(4, outline.nLineSegments)
        ' The second segment runs from the outline's second vertex (101.6, 0) to its third (101.6,
        ' 50.8).
        Assert.Equal({101.6, 0, 101.6, 50.8}, {outline.LineSegments(1).x1, outline.LineSegments(1).y1, outline.LineSegments(1).x2, outline.LineSegments(1).y2})

        ' Two library parts, placed three times; the placements find their part by name.
        Assert.Equal(2, board.nComponents)
        Dim res As clsComponent = board.Components.Single(Function(c) c.Name = "RES0603")
        Assert.Equal(clsBaseComponent.ComponentType.ElectricComponent, res.Type)
        ' The height and the VALUE property come from the part's entry in the library file, not
        ' from the board file.
        Assert.Equal(1.27, res.Height, 6)
        Assert.Equal("10k", res.Properties.Single(Function(p) p.Name = "VALUE").Value)
        ' Instances keep the order of their placement records.
        Assert.Equal({"R1", "R2"}, res.Instances.Select(Function(i) i.RefDes))
        Dim r2 As clsInstance = res.Instances(1)
        ' R2 was written at (38.1, 25.4), turned 90 degrees, on BOTTOM.
        Assert.Equal({38.1, 25.4, 90}, {r2.Xpos, r2.Ypos, r2.Rotation})
        Assert.False(r2.OnTop)
        Dim conn As clsComponent = board.Components.Single(Function(c) c.Name = "CONN2")
        ' A part from the .MECHANICAL section becomes a mechanical component.
        Assert.Equal(clsBaseComponent.ComponentType.MechanicalComponent, conn.Type)
        ' CONN2's third vertex carries 180, so its second segment is an arc.
        Assert.Equal(clsLineSegment.enumsegType.Arc, conn.Shape.Extrusions(0).LineSegments(1).segType)
        Assert.Equal("J1", conn.Instances.Single().RefDes)

        ' The drilled hole: a circle of the given diameter at the hole's position.
        Assert.Equal(0, board.nPlatedHoles)
        Dim hole As clsHole = board.NonPlatedHoles.Single()
        Dim ring As clsLineSegment = hole.Shape.Extrusions(0).LineSegments.Single()
        Assert.Equal(clsLineSegment.enumsegType.Circle, ring.segType)
        Assert.Equal({3.175, 5.08, 5.08}, {ring.Diameter, hole.Xpos, hole.Ypos})
        ' The hole type MTG and owner MCAD are fields that only the 3.0 sample writes.
        Assert.Equal(clsHole.enmHoleType.Mounting, hole.HoleType)
        Assert.Equal(clsHole.enmHoleOwner.MCAD, hole.HoleOwner)

        Dim keepout As clsKeepout = board.CompKeepOuts.Single()
        Assert.Equal(clsKeepout.KeepoutOwner.MCAD, keepout.Owner)
        Assert.Equal(clsKeepout.RoutingLayers.Top, keepout.RoutingLayerType)
        Assert.Equal(2.54, keepout.Height, 6)
        ' The keepout's four vertices, the last closing the loop, give three segments.
        Assert.Equal(3, keepout.Shape.Extrusions(0).nLineSegments)

        Dim note As clsNote = board.Notes.Single()
        Assert.Equal("Top side", note.Text)
        Assert.Equal({50.8, 45.72}, {note.Xpos, note.Ypos})
    End Sub

    ''' <summary>
    ''' Lengths in THOU or INCH come out in millimetres, in the board file and, per part, in the
    ''' library; IDF 2.0 placements have no z field.
    ''' </summary>
    <Theory>
    <InlineData("3.0", "THOU", clsECADRevisions.IDFUnits.thou)>
    <InlineData("2.0", "INCH", clsECADRevisions.IDFUnits.Inch)>
    <InlineData("2.0", "MM", clsECADRevisions.IDFUnits.MM)>
    Public Sub ReadsEachVersionAndUnitInMillimetres(ByVal Version As String, ByVal Units As String, ByVal Expected As clsECADRevisions.IDFUnits)
        Dim errors() As clsImportError = Nothing
        Dim model As clsECADRevisions = Open(Samples.Write(Version, Units), errors)

        Assert.Null(errors)
        ' "2.0" must give IDF2 and "3.0" IDF3.
        Assert.Equal(If(Version = "2.0", clsECADRevisions.eSourceFormat.IDF2, clsECADRevisions.eSourceFormat.IDF3), model.SourceFormat)
        Assert.Equal(Expected, model.Units)
        Dim board As clsBoard = model.objECAD.Boards(0)
        Assert.Equal(101.6, board.Shape.Extrusions(0).LineSegments(1).x2, 6)
        Assert.Equal(3.175, board.NonPlatedHoles(0).Shape.Extrusions(0).LineSegments(0).Diameter, 6)
        Dim res As clsComponent = board.Components(0)
        Assert.Equal(1.27, res.Height, 6)
        ' The first segment of RES0603 ends at 2.54 mm, written in the unit named on the part's
        ' own library line.
        Assert.Equal(2.54, res.Shape.Extrusions(0).LineSegments(0).x2, 6)
        Assert.Equal(38.1, res.Instances(1).Xpos, 6)
        Assert.Equal(90, res.Instances(1).Rotation, 6)
        Assert.False(res.Instances(1).OnTop)
    End Sub

    <Fact>
    Public Sub ASecondLoopOfATopKeepoutStaysOnTopAtTheKeepoutsHeight()
        Dim BoardFile As String = Samples.Write("3.0", "MM")
        ' Inserts a second loop, numbered 1, of four points before the keepout's end marker; the
        ' file is in MM, so the numbers stand as written.
        File.WriteAllText(BoardFile, File.ReadAllText(BoardFile).Replace(".END_PLACE_KEEPOUT", String.Join(vbLf, "1 60 10 0", "1 70 10 0", "1 70 20 0", "1 60 10 0", ".END_PLACE_KEEPOUT")))
        Dim errors() As clsImportError = Nothing
        Dim keepout As clsKeepout = Open(BoardFile, errors).objECAD.Boards(0).CompKeepOuts.Single()

        Assert.True(keepout.Instances.Single().OnTop)
        Dim second As clsExtrusion = keepout.Shape.Extrusions(1)
        ' Points (60, 10), (70, 10), (70, 20), back to (60, 10) give three segments.
        Assert.Equal(3, second.nLineSegments)
        Assert.Equal({clsExtrusion.enmZdefinition.cwTop, clsExtrusion.enmZdefinition.cwTop}, {second.zMinDef, second.zMaxDef})
        ' The second loop takes its z range from the top of the board, up to the keepout's height
        ' of 2.54 mm.
        Assert.Equal(2.54, second.zMaxOffset, 6)
    End Sub

    <Fact>
    Public Sub PlacementWithoutPartNumberGivesItsImportError()
        Dim errors() As clsImportError = Nothing
        ' "RES0603" replaces R2's record line, so that placement names its part but gives neither
        ' part number nor reference designator.
        Dim model As clsECADRevisions = Open(Samples.Write("3.0", "MM", "RES0603"), errors)

        Dim e As clsImportError = errors.Single()
        Assert.Equal(clsImportError.enumCodes.MissingPartNumber, e.ErrorCode)
        Assert.Equal(clsImportError.enumSeverity.Error, e.ErrorSeverity)
        ' The error text is the faulty line as written.
        Assert.Equal("RES0603", e.ErrorString)
        ' What came before the faulty line stays in the model.
        Assert.Equal("R1", model.objECAD.Boards(0).Components(0).Instances.Single().RefDes)
    End Sub

End Class
