Imports cwUDTDEF
Imports cwOPTDEF

Public Class IDF4Tests
    Implements IDisposable

    ''' <summary>
    ''' A new instance of the class is made for each test, so each test gets its own folder under
    ''' the system temp path, and Dispose removes it.
    ''' </summary>
    Private ReadOnly TempDir As String = Path.Combine(Path.GetTempPath(), "cwidf4-" & Guid.NewGuid().ToString("N"))

    ' Lengths in thou: 62.5 thou = 1.5875 mm. The placement comes before its part, and U9 names a
    ' part the file doesn't hold.
    Private Const Board As String =
        "# test board" & vbLf &
        "IDF_Header ( Version 4.0  Creation_Date_Time 2026/01/02.03:04:05  Source_App_Type ""Test ECAD""  Units THOU )" & vbLf &
        "Board_Part ( Entity_ID ""B1""  Part_Name ""Main""  Thickness 62.5" & vbLf &
        "  Outline ( Vertices ((0, 0), (4000, 0), (4000, 2000, 90), (0, 2000), (0, 0)) )" & vbLf &
        "  Cutout ( Circle (1000, 1000, 200) ) )" & vbLf &
        "Component_Instance ( Part ""P1""  Ref_Des ""R1""  Location (1000, 500)  Rotation 90  Side BOTTOM  Status PLACED  Owner ECAD )" & vbLf &
        "Electrical_Part ( Entity_ID ""P1""  Part_Name ""R0603""  Part_Number ""RC-10K""  Height 20" & vbLf &
        "  Outline ( Vertices ((-30, -15), (30, -15), (30, 15), (-30, 15), (-30, -15)) )" & vbLf &
        "  Property (""VALUE"", ""10 k"") )" & vbLf &
        "Hole ( Plated FALSE  Diameter 125  Location (200, 200)  Hole_Type MOUNTING  Owner MCAD  Associated_Part ""R1"" )" & vbLf &
        "Keepout ( Purpose PLACEMENT  Layers TOP  Height 100  Owner MCAD" & vbLf &
        "  Outline ( Vertices ((100, 100), (500, 100), (500, 500), (100, 100)) ) )" & vbLf &
        "Note ( Location (50, 60)  Text_Height 40  Text_Length 300  Text ""Rev A"" )" & vbLf &
        "Component_Instance ( Part ""P9""  Ref_Des ""U9""  Location (0, 0) )" & vbLf

    ''' <summary>
    ''' Runs before each test and resets the shared options singleton, so every test reads and
    ''' writes with the same encoding, output units and precision, whatever an earlier test set.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(TempDir)
        clsOptions.Instance.IDFEncoding = 0
        clsOptions.Instance.ExportUnits = options.EnumExportUnits.idf_SameAsCAD
        clsOptions.Instance.LinearPrecision = 4
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Deletes the folder recursively, with the in.idf and out.idf written into it.
        Directory.Delete(TempDir, True)
    End Sub

    ''' <summary>
    ''' Writes the text to in.idf in the test folder, each call overwriting the last, and parses it
    ''' with a fresh reader; HasErrors and Errors are filled by the reader through ByRef.
    ''' </summary>
    Private Function Read(ByVal Text As String, ByRef HasErrors As Boolean, ByRef Errors() As clsImportError) As clsECADRevisions
        Dim FileName As String = Path.Combine(TempDir, "in.idf")
        File.WriteAllText(FileName, Text)
        Return New cwIDF4UDT.clsIDF4UDT().IDF4FiletoUDT(FileName, HasErrors, Errors)
    End Function

    <Fact>
    Public Sub ReadsBoardPartsPlacementsHolesKeepoutsAndNotesInMillimetres()
        ' Every length in the sample is in thou and is checked in millimetres: each value times
        ' 0.0254, e.g. 62.5 thou gives 1.5875 mm.
        Dim HasErrors As Boolean
        Dim Errors() As clsImportError = Nothing
        Dim Model As clsECADRevisions = Read(Board, HasErrors, Errors)

        ' The only problem is the placement of the missing part.
        Assert.True(HasErrors)
        ' Exactly one error, so the placement of R1 before part P1 is not an error; only U9, whose
        ' part P9 is absent, is reported.
        Dim Problem As clsImportError = Assert.Single(Errors)
        Assert.Equal(clsImportError.enumCodes.IDFPartInLibraryMissing, Problem.ErrorCode)
        Assert.Equal("U9", Problem.ErrorString)

        Assert.Equal(clsECADRevisions.eSourceFormat.IDF4, Model.SourceFormat)
        Assert.Equal("Test ECAD", Model.SourceAppName)
        Dim B As clsBoard = Model.objECAD.Boards(0)
        Assert.Equal(1.5875, B.Height, 6)
        ' The board's thickness also becomes the height of the first layer.
        Assert.Equal(1.5875, Model.objECAD.Layers(0).height, 6)
        Dim Outline As clsExtrusion = B.Shape.Extrusions(0)
        ' Five vertices, the last repeating the first, give four segments.
        Assert.Equal(4, Outline.nLineSegments)
        ' The first segment ends at (4000, 0) thou, i.e. 4000 × 0.0254 = 101.6 mm.
        Assert.Equal(101.6, Outline.LineSegments(0).x2, 6)
        ' The 90 sits on the third vertex, so the arc is the second segment, the one that ends at
        ' that vertex.
        Assert.Equal(clsLineSegment.enumsegType.Arc, Outline.LineSegments(1).segType)
        Assert.Equal(90.0, Outline.LineSegments(1).IncludeAngle)
        Dim Cutout As clsExtrusion = B.Shape.Extrusions(1)
        Assert.Equal(clsExtrusion.enmExtrudeType.Cutout, Cutout.ExtrudeType)
        ' The third number of the cutout circle is read as a diameter: 200 thou gives 5.08 mm.
        Assert.Equal(5.08, Cutout.LineSegments(0).Diameter, 6)

        ' Only one component: U9's placement adds no part.
        Dim Part As clsComponent = Assert.Single(B.Components)
        Assert.Equal("R0603", Part.Name)
        Assert.Equal("RC-10K", Part.PartNumber)
        ' Height 20 thou becomes the part extrusion's zMax of 0.508 mm.
        Assert.Equal(0.508, Part.Shape.Extrusions(0).zMax, 6)
        Assert.Equal("10 k", Part.Properties.Single(Function(p) p.Name = "VALUE").Value)
        Dim R1 As clsInstance = Assert.Single(Part.Instances)
        Assert.Equal("R1", R1.RefDes)
        ' Location (1000, 500) thou gives 25.4 and 12.7 mm.
        Assert.Equal(25.4, R1.Xpos, 6)
        Assert.Equal(12.7, R1.Ypos, 6)
        Assert.Equal(90.0, R1.Rotation)
        ' Side BOTTOM clears OnTop.
        Assert.False(R1.OnTop)
        Assert.Equal(clsInstance.InstancePlacement.Placed, R1.Placement)

        Dim Hole As clsHole = Assert.Single(B.NonPlatedHoles)
        Assert.Equal(3.175, Hole.Shape.Extrusions(0).LineSegments(0).Diameter, 6)
        Assert.Equal(5.08, Hole.Xpos, 6)
        Assert.Equal(clsHole.enmHoleType.Mounting, Hole.HoleType)
        ' Associated_Part "R1" resolves to the very instance object held by the part, not to an
        ' equal copy.
        Assert.Same(R1, Hole.AssociatedInstance)

        Dim Keepout As clsKeepout = Assert.Single(B.CompKeepOuts)
        Assert.Equal(clsKeepout.RoutingLayers.Top, Keepout.RoutingLayerType)
        ' Height 100 thou gives 2.54 mm; the keepout's four vertices below give three segments.
        Assert.Equal(2.54, Keepout.Height, 6)
        Assert.Equal(clsKeepout.KeepoutOwner.MCAD, Keepout.Owner)
        Assert.Equal(3, Keepout.Shape.Extrusions(0).nLineSegments)

        Assert.Equal("Rev A", Assert.Single(B.Notes).Text)
    End Sub

    <Fact>
    Public Sub WrittenModelReadsBackTheSame()
        Dim HasErrors As Boolean
        Dim Errors() As clsImportError = Nothing
        ' Read, write, read again: since U9 never entered the model, the written file holds
        ' nothing that raises the missing-part error, so the second read must report none.
        Dim First As clsECADRevisions = Read(Board, HasErrors, Errors)

        Dim OutFile As String = Path.Combine(TempDir, "out.idf")
        Assert.True(New cwUDTIDF4.clsUDTIDF4().UDTtoIDF4file(First, OutFile))
        Dim Again As clsECADRevisions = New cwIDF4UDT.clsIDF4UDT().IDF4FiletoUDT(OutFile, HasErrors, Errors)

        Assert.False(HasErrors)
        ' Compared through Describe, so float noise from converting units both ways cannot fail
        ' the test, while any lost or reordered element does.
        Assert.Equal(Describe(First), Describe(Again))
    End Sub

    <Theory>
    <InlineData("IDF_Header ( Version 4.0  Units MM" & vbLf & "Board_Part ( Thickness 1.6 )")>
    <InlineData("Board_Part ( Thickness 1.6 )")>
    <InlineData("IDF_Header ( Version 4.0 )" & vbLf & "Board_Part ( Thickness thick  Outline ( Vertices ((0, 0), (1, 0), (0, 0)) ) )")>
    Public Sub BadFileGivesAnImportErrorAndNoBoard(ByVal Text As String)
        Dim HasErrors As Boolean
        Dim Errors() As clsImportError = Nothing
        Dim Model As clsECADRevisions = Read(Text, HasErrors, Errors)

        Assert.True(HasErrors)
        ' Only the first error is checked; others may follow it.
        Assert.Equal(clsImportError.enumCodes.InvalidBoardFileFormat, Errors(0).ErrorCode)
        Assert.Equal(clsImportError.enumSeverity.Error, Errors(0).ErrorSeverity)
        Assert.Equal(0, Model.objECAD.nBoards)
    End Sub

    ''' <summary>The model's board content as text, lengths to the micrometre.</summary>
    Private Shared Function Describe(ByVal Model As clsECADRevisions) As String
        Dim sb As New Text.StringBuilder
        Dim B As clsBoard = Model.objECAD.Boards(0)
        ' Rounds to three decimals of a millimetre and prints in the invariant culture, so the
        ' text does not depend on the machine's locale: 101.6000000001 gives "101.6".
        Dim N As Func(Of Double, String) = Function(d) Math.Round(d, 3).ToString(Globalization.CultureInfo.InvariantCulture)
        ' Extrusions are joined by ";", each as its type and then its segments joined by ","; a
        ' segment gives its type, both end points, include angle and diameter.
        Dim ShapeText As Func(Of clsBaseGeometry, String) =
            Function(g) String.Join(";", g.Extrusions.Select(Function(e) e.ExtrudeType.ToString() & ":" &
                String.Join(",", e.LineSegments.Select(Function(s) s.segType.ToString() & " " & N(s.x1) & " " & N(s.y1) & " " & N(s.x2) & " " & N(s.y2) & " " & N(s.IncludeAngle) & " " & N(s.Diameter)))))
        ' The first line also holds the source format and units, so the round trip must keep IDF4
        ' and the unit as read.
        sb.AppendLine(Model.SourceFormat.ToString() & " " & Model.Units.ToString() & " " & B.Name & " " & N(B.Height) & " " & ShapeText(B.Shape))
        For Each c As clsComponent In B.Components
            sb.AppendLine(c.Type.ToString() & " " & c.Name & " " & c.PartNumber & " " & N(c.Height) & " " & ShapeText(c.Shape) & " " &
                          String.Join(",", c.Properties.Select(Function(p) p.Name & "=" & p.Value)))
            For Each i As clsInstance In c.Instances
                sb.AppendLine(i.RefDes & " " & N(i.Xpos) & " " & N(i.Ypos) & " " & N(i.Zpos) & " " & N(i.Rotation) & " " & i.OnTop & " " & i.Placement.ToString() & " " & i.Owner.ToString())
            Next
        Next
        For Each h As clsHole In B.PlatedHoles.Concat(B.NonPlatedHoles)
            sb.AppendLine(h.ID & " " & N(h.Xpos) & " " & N(h.Ypos) & " " & h.HoleType.ToString() & " " & h.HoleOwner.ToString() & " " & h.AssociatedPart & " " & ShapeText(h.Shape))
        Next
        For Each k As clsKeepout In B.CompKeepOuts
            sb.AppendLine(k.Type.ToString() & " " & k.Name & " " & k.RoutingLayerType.ToString() & " " & N(k.Height) & " " & k.Owner.ToString() & " " & ShapeText(k.Shape))
        Next
        For Each nt As clsNote In B.Notes
            sb.AppendLine(nt.Text & " " & N(nt.Xpos) & " " & N(nt.Ypos) & " " & N(nt.Height) & " " & N(nt.Length))
        Next
        Return sb.ToString()
    End Function

End Class
