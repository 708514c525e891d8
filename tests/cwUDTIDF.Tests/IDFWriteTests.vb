Imports cwOPTDEF
Imports cwUDTDEF

Public Class IDFWriteTests
    Implements IDisposable

    Private ReadOnly Samples As New IdfSamples

    Public Sub Dispose() Implements IDisposable.Dispose
        Samples.Dispose()
    End Sub

    Private Function Open(ByVal BoardFile As String, ByVal LibraryFile As String) As clsECADRevisions
        Dim ErrorsFound As Boolean
        Dim Errors() As clsImportError = Nothing
        Dim model As clsECADRevisions = New cwIDFUDT.clsIDFUDT().IDFFiletoUDT(BoardFile, LibraryFile, ErrorsFound, Errors)
        Assert.Null(Errors)
        Return model
    End Function

    ''' <summary>What the files carry of the model, one line per entity, lengths in millimetres.</summary>
    Private Function Describe(ByVal Model As clsECADRevisions) As String()
        Dim n = Function(d As Double) Math.Round(d, 4).ToString(Globalization.CultureInfo.InvariantCulture)
        Dim shape = Function(g As clsBaseGeometry) String.Join(" ", g.Extrusions.SelectMany(Function(e) e.LineSegments).
            Select(Function(s) $"{s.segType}({n(s.x1)},{n(s.y1)})-({n(s.x2)},{n(s.y2)}){n(s.IncludeAngle)}"))
        Dim board As clsBoard = Model.objECAD.Boards(0)
        Dim lines As New List(Of String) From {$"{Model.SourceFormat} board {n(board.Height)} {shape(board.Shape)}"}
        For Each c As clsComponent In board.Components
            lines.Add($"{c.Type} {c.Name} {c.PartNumber} {n(c.Height)} {shape(c.Shape)} " &
                      String.Join(" ", c.Properties.Select(Function(p) p.Name & "=" & p.Value)))
            lines.AddRange(c.Instances.Select(Function(i) $"  {i.RefDes} {n(i.Xpos)} {n(i.Ypos)} {n(i.Zpos)} {n(i.Rotation)} {i.OnTop} {i.Placement}"))
        Next
        lines.AddRange(board.NonPlatedHoles.Concat(board.PlatedHoles).Select(Function(h) $"hole {n(h.Xpos)} {n(h.Ypos)} {h.AssociatedPart} {h.HoleType} {h.HoleOwner} {shape(h.Shape)} {n(h.Shape.Extrusions(0).LineSegments(0).Diameter)}"))
        lines.AddRange(board.CompKeepOuts.Select(Function(k) $"keepout {k.Owner} {k.RoutingLayerType} {n(k.Height)} {shape(k.Shape)}"))
        lines.AddRange(board.Notes.Select(Function(t) $"note {n(t.Xpos)} {n(t.Ypos)} {n(t.Height)} {n(t.Length)} {t.Text}"))
        Return lines.ToArray()
    End Function

    ''' <summary>
    ''' A board read, saved as the board window saves it and read again gives the same model, in
    ''' both versions and in millimetres or thou. Its hole is saved as one arc of 360 degrees, as
    ''' a hole read back from the model is, and is read again as the circle it was.
    ''' </summary>
    <Theory>
    <InlineData(3, options.EnumExportUnits.idf_SameAsCAD, " MM")>
    <InlineData(2, options.EnumExportUnits.idf_MilsTenthMil, " THOU")>
    <InlineData(3, options.EnumExportUnits.idf_MilsTenthMil, " THOU")>
    Public Sub SavedBoardReadsBackToTheSameModel(ByVal Version As Byte, ByVal Units As options.EnumExportUnits, ByVal UnitsField As String)
        Dim model As clsECADRevisions = Open(Samples.Write(Version & ".0", "MM"), Path.Combine(Samples.Folder, "board.emp"))
        Dim expected As String() = Describe(model)
        Dim hole As clsLineSegment = model.objECAD.Boards(0).NonPlatedHoles.Single().Shape.Extrusions(0).LineSegments.Single()
        hole.segType = clsLineSegment.enumsegType.Arc
        hole.IncludeAngle = 360

        clsOptions.Instance.ExportUnits = Units
        Dim BoardFile As String = Path.Combine(Samples.Folder, "saved.emn")
        Dim Libraryfile As String = Path.Combine(Samples.Folder, "saved.emp")
        Dim objUDTIDF As New cwUDTIDF.clsUDTIDF
        Assert.True(objUDTIDF.UDTtoIDFfile(model, Version, BoardFile, Libraryfile))

        Dim boardLines As String() = File.ReadAllLines(BoardFile)
        Assert.StartsWith("BOARD_FILE " & Version & ".0 ", boardLines(1))
        Assert.EndsWith(UnitsField, boardLines(2))
        Assert.Equal(expected, Describe(Open(BoardFile, Libraryfile)))

        ' Parts the file gives to ECAD or MCAD stay on the board: saved again, they are PLACED.
        File.WriteAllText(BoardFile, String.Join(vbLf, boardLines).Replace(" TOP PLACED", " TOP ECAD").Replace(" BOTTOM PLACED", " BOTTOM MCAD"))
        Assert.True(objUDTIDF.UDTtoIDFfile(Open(BoardFile, Libraryfile), Version, BoardFile, Libraryfile))
        Assert.Equal(boardLines.Where(Function(l) l.EndsWith("PLACED")), File.ReadAllLines(BoardFile).Where(Function(l) l.EndsWith("PLACED")))
    End Sub

    ''' <summary>
    ''' A part placed below the board surface lifts all its placements by the same amount before
    ''' any is written, so read back they keep the Z offsets between them.
    ''' </summary>
    <Fact>
    Public Sub PlacementsOfAPartBelowTheBoardKeepTheirZOffsetsToEachOther()
        Dim model As clsECADRevisions = Open(Samples.Write("3.0", "MM"), Path.Combine(Samples.Folder, "board.emp"))
        Dim resistor As clsComponent = model.objECAD.Boards(0).Components.Single(Function(c) c.Name = "RES0603")
        resistor.Instances.Single(Function(i) i.RefDes = "R1").Zpos = 0.25
        resistor.Instances.Single(Function(i) i.RefDes = "R2").Zpos = -0.5

        clsOptions.Instance.ExportUnits = options.EnumExportUnits.idf_SameAsCAD
        Dim BoardFile As String = Path.Combine(Samples.Folder, "saved.emn")
        Dim Libraryfile As String = Path.Combine(Samples.Folder, "saved.emp")
        Assert.True(New cwUDTIDF.clsUDTIDF().UDTtoIDFfile(model, 3, BoardFile, Libraryfile))

        Dim saved As clsComponent = Open(BoardFile, Libraryfile).objECAD.Boards(0).Components.Single(Function(c) c.Name = "RES0603")
        Dim r1 As Double = saved.Instances.Single(Function(i) i.RefDes = "R1").Zpos
        Dim r2 As Double = saved.Instances.Single(Function(i) i.RefDes = "R2").Zpos
        Assert.Equal(0.0, r2, 4)
        Assert.Equal(0.75, r1 - r2, 4)
    End Sub

End Class
