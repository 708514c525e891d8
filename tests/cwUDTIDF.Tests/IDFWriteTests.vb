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

End Class
