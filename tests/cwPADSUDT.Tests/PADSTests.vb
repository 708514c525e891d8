Imports cwUDTDEF
Imports cwOPTDEF
Imports cwPADSUDT

Public Class PADSTests
    Implements IDisposable

    ''' <summary>
    ''' A fresh folder is used for each test. The constructor creates it and Dispose deletes it.
    ''' </summary>
    Private ReadOnly TempDir As String = Path.Combine(Path.GetTempPath(), "cwpads-" & Guid.NewGuid().ToString("N"))

    ' Lengths in mils: 62.5 mil = 1.5875 mm. The board outline has an arc of 90 degrees from its
    ' second corner; layer 4 is the bottom. MH1 sits on a drilled decal, U9 names no part type.
    Private Shared ReadOnly Design As String = String.Join(vbLf, {
        "!PADS-POWERPCB-V2007.0-MILS! DESIGN DATABASE ASCII FILE 1.0",
        "*PCB*        GENERAL PARAMETERS OF THE PCB DESIGN",
        "UNITS        0",
        "MAXIMUMLAYER 4",
        "BOARD_THICKNESS 62.5",
        "*TEXT*       FREE TEXT",
        "*REMARK* XLOC YLOC ORI LEVEL HEIGHT WIDTH MIRRORED HJUST VJUST",
        "100 200 0 1 50 5 N LEFT DOWN",
        "Regular <Romansim Stroke Font>",
        "Rev A",
        "*LINES*      LINES ITEMS",
        "BOARD BOARD 0 0 2 0",
        "CLOSED 5 10 0 0",
        "0 0", "4000 0 2700 900 2000 -1000 6000 3000", "4000 2000", "0 2000", "0 0",
        "BRDCIR 2 10 0 0",
        "900 1000", "1100 1000",
        "KO1 KEEPOUT 0 0 1 0",
        "KPTCLS 4 0 0 4 PH 100",
        "100 100", "500 100", "500 500", "100 100",
        "*PARTDECAL*  ITEMS",
        "R0603 I 0 0 1 2 1 0 0",
        "CLOSED 5 5 0 1",
        "-30 -15", "30 -15", "30 15", "-30 15", "-30 -15",
        "T-25 0 -25 0 1", "T25 0 25 0 2",
        "PAD 0 3 P 0", "-2 20 R", "-1 20 R", "0 20 R",
        "MTG125 I 0 0 0 1 1 0 0",
        "T0 0 0 0 1",
        "PAD 0 3 N 125", "-2 125 R", "-1 125 R", "0 125 R",
        "*PARTTYPE*   ITEMS",
        "RC-10K R0603 I UND 2 0 0 0 0",
        "{", "Geometry.Height 20", "VALUE 10 k", "}",
        "MTG MTG125 I UND 0 0 0 0 0",
        "*PART*       ITEMS",
        "R1 RC-10K 1000 500 90 U M 0 -1 0 -1 0",
        "MH1 MTG 200 200 0 G N 0 -1 0 -1 0",
        "U9 NOSUCH 0 0 0 U N 0 -1 0 -1 0",
        "*END*     OF ASCII OUTPUT FILE"})

    Public Sub New()
        Directory.CreateDirectory(TempDir)
        ' The shared options are set for each test. The "MH" prefix matches MH1, which the test
        ' then finds among the board's holes rather than its components.
        clsOptions.Instance.PADSEncoding = 0
        clsOptions.Instance.PADSMountingHolePrefix = "MH"
        clsOptions.Instance.LinearPrecision = 4
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(TempDir, True)
    End Sub

    ''' <summary>
    ''' The text is written to in.asc in the test folder and parsed by the PADS reader. Errors found
    ''' while reading come back through the ByRef arguments.
    ''' </summary>
    Private Function Read(ByVal Text As String, ByRef HasErrors As Boolean, ByRef Errors() As clsImportError) As clsECADRevisions
        Dim FileName As String = Path.Combine(TempDir, "in.asc")
        File.WriteAllText(FileName, Text)
        Return clsPADS.PADSFiletoUDT(FileName, HasErrors, Errors, True)
    End Function

    <Fact>
    Public Sub ReadsBoardKeepoutsPartsHolesAndTextInMillimetres()
        Dim HasErrors As Boolean
        Dim Errors() As clsImportError = Nothing
        Dim Model As clsECADRevisions = Read(Design, HasErrors, Errors)

        ' U9 names the part type NOSUCH, which is not in the file. Reading goes on, and that is
        ' the only error, carrying the reference designator.
        Dim Problem As clsImportError = Assert.Single(Errors)
        Assert.Equal(clsImportError.enumCodes.IDFPartInLibraryMissing, Problem.ErrorCode)
        Assert.Equal("U9", Problem.ErrorString)

        Assert.Equal(clsECADRevisions.eSourceFormat.PADS, Model.SourceFormat)
        Dim B As clsBoard = Model.objECAD.Boards(0)
        ' Mils become millimetres by 0.0254: 62.5 × 0.0254 = 1.5875.
        Assert.Equal(1.5875, B.Height, 6)
        Dim Outline As clsExtrusion = B.Shape.Extrusions(0)
        ' The CLOSED outline lists 5 points whose last repeats the first, which gives 4 segments.
        Assert.Equal(4, Outline.nLineSegments)
        ' The first segment runs from 0 0 to 4000 0, and 4000 × 0.0254 = 101.6.
        Assert.Equal(101.6, Outline.LineSegments(0).x2, 6)
        Assert.Equal(90.0, Outline.LineSegments(1).IncludeAngle)
        ' BRDCIR becomes a cutout. Its two points, 900 1000 and 1100 1000, are 200 mil apart, so
        ' the diameter is 5.08 mm, and x1 is the midpoint 1000 mil, or 25.4 mm.
        Assert.Equal(clsExtrusion.enmExtrudeType.Cutout, B.Shape.Extrusions(1).ExtrudeType)
        Assert.Equal(5.08, B.Shape.Extrusions(1).LineSegments(0).Diameter, 6)
        Assert.Equal(25.4, B.Shape.Extrusions(1).LineSegments(0).x1, 6)

        Dim Keepout As clsKeepout = Assert.Single(B.CompKeepOuts)
        Assert.Equal("KO1", Keepout.Name)
        ' KPTCLS is on layer 4, the bottom here, and its 100 mil gives a height of 2.54 mm.
        Assert.Equal(clsKeepout.RoutingLayers.Bottom, Keepout.RoutingLayerType)
        Assert.Equal(2.54, Keepout.Height, 6)

        Dim Part As clsComponent = Assert.Single(B.Components)
        Assert.Equal("R0603", Part.Name)
        Assert.Equal("RC-10K", Part.PartNumber)
        ' The part type's Geometry.Height of 20 mil gives 0.508 mm. Its VALUE attribute becomes a
        ' property named with a PARTTYPE. prefix.
        Assert.Equal(0.508, Part.Height, 6)
        Assert.Equal("10 k", Part.Properties.Single(Function(p) p.Name = "PARTTYPE.VALUE").Value)
        Dim R1 As clsInstance = Assert.Single(Part.Instances)
        Assert.Equal("R1", R1.RefDes)
        ' R1 is placed at x = 1000 mil, which is 25.4 mm.
        Assert.Equal(25.4, R1.Xpos, 6)
        Assert.Equal(90.0, R1.Rotation)
        Assert.False(R1.OnTop)

        Dim Hole As clsHole = Assert.Single(B.NonPlatedHoles)
        Assert.Equal("MH1", Hole.Name)
        ' MH1's decal has a 125 mil drill, so the hole is 3.175 mm across. Its x of 200 mil is
        ' 5.08 mm.
        Assert.Equal(3.175, Hole.Shape.Extrusions(0).LineSegments(0).Diameter, 6)
        Assert.Equal(5.08, Hole.Xpos, 6)

        Dim Note As clsNote = Assert.Single(B.Notes)
        Assert.Equal("Rev A", Note.Text)
        ' The text height of 50 mil gives 1.27 mm.
        Assert.Equal(1.27, Note.Height, 6)
    End Sub

    <Fact>
    Public Sub WrittenModelReadsBackTheSame()
        Dim HasErrors As Boolean
        Dim Errors() As clsImportError = Nothing
        Dim First As clsECADRevisions = Read(Design, HasErrors, Errors)

        Dim OutFile As String = Path.Combine(TempDir, "out.asc")
        Dim objPADS As clsPADS = clsPADS.FromUDT(First, 0, False)
        ' A successful write returns True and leaves no error list.
        Assert.True(objPADS.ToFile(OutFile))
        Assert.Null(objPADS.GetErrorInfo())
        Dim Again As clsECADRevisions = clsPADS.PADSFiletoUDT(OutFile, HasErrors, Errors, True)

        Assert.False(HasErrors)
        ' The models are compared through Describe, which rounds to the micrometre, so small
        ' conversion differences between mils and millimetres do not fail the round trip.
        Assert.Equal(Describe(First), Describe(Again))
    End Sub

    <Fact>
    Public Sub SaveListsPlacementsWithoutDesignatorAndAFileThatCantBeWritten()
        Dim HasErrors As Boolean
        Dim Errors() As clsImportError = Nothing
        Dim Model As clsECADRevisions = Read(Design, HasErrors, Errors)
        ' Blanking R1's designator gives the writer a placement with no name.
        Model.objECAD.Boards(0).Components(0).Instances(0).RefDes = ""

        Dim objPADS As clsPADS = clsPADS.FromUDT(Model, 1, False)
        ' The target path is a directory, so the file cannot be written and ToFile returns False.
        Assert.False(objPADS.ToFile(TempDir))

        Dim Problems() As clsImportError = objPADS.GetErrorInfo()
        ' The first error is the placement without a designator, and the second is the failed
        ' write, which is marked fatal.
        Assert.Equal(clsImportError.enumCodes.PlaceNameIDMissing, Problems(0).ErrorCode)
        Assert.Equal(clsImportError.enumSeverity.FATAL, Problems(1).ErrorSeverity)
    End Sub

    ''' <summary>
    ''' The cases are a file without the header line, an outline that declares 5 points but gives 1,
    ''' and a point count that is not a number.
    ''' </summary>
    <Theory>
    <InlineData("BOARD BOARD 0 0 1 0")>
    <InlineData("!PADS-POWERPCB-V2007.0-MILS!" & vbLf & "*LINES*" & vbLf & "BOARD BOARD 0 0 1 0" & vbLf & "CLOSED 5 10 0 0" & vbLf & "0 0")>
    <InlineData("!PADS-POWERPCB-V2007.0-MILS!" & vbLf & "*LINES*" & vbLf & "BOARD BOARD 0 0 1 0" & vbLf & "CLOSED five 10 0 0")>
    Public Sub BadFileGivesAnImportErrorAndNoBoard(ByVal Text As String)
        Dim HasErrors As Boolean
        Dim Errors() As clsImportError = Nothing
        Dim Model As clsECADRevisions = Read(Text, HasErrors, Errors)

        Assert.True(HasErrors)
        Assert.Equal(clsImportError.enumCodes.InvalidBoardFileFormat, Errors(0).ErrorCode)
        ' Each bad file is rejected with InvalidBoardFileFormat first, and the model is left with
        ' no board.
        Assert.Equal(0, Model.objECAD.nBoards)
    End Sub

    ''' <summary>The model's board content as text, lengths to the micrometre.</summary>
    Private Shared Function Describe(ByVal Model As clsECADRevisions) As String
        ' Every length is rounded to three decimals of a millimetre and written with the invariant
        ' culture, so the text does not depend on the machine's decimal separator. Plated holes
        ' come before non-plated ones.
        Dim sb As New Text.StringBuilder
        Dim B As clsBoard = Model.objECAD.Boards(0)
        Dim N As Func(Of Double, String) = Function(d) Math.Round(d, 3).ToString(Globalization.CultureInfo.InvariantCulture)
        Dim ShapeText As Func(Of clsBaseGeometry, String) =
            Function(g) String.Join(";", g.Extrusions.Select(Function(e) e.ExtrudeType.ToString() & ":" &
                String.Join(",", e.LineSegments.Select(Function(s) s.segType.ToString() & " " & N(s.x1) & " " & N(s.y1) & " " & N(s.x2) & " " & N(s.y2) & " " & N(s.IncludeAngle) & " " & N(s.Diameter)))))
        sb.AppendLine(Model.SourceFormat.ToString() & " " & Model.Units.ToString() & " " & N(B.Height) & " " & ShapeText(B.Shape))
        For Each c As clsComponent In B.Components
            sb.AppendLine(c.Name & " " & c.PartNumber & " " & N(c.Height) & " " & ShapeText(c.Shape) & " " &
                          String.Join(",", c.Properties.Select(Function(p) p.Name & "=" & p.Value)))
            For Each i As clsInstance In c.Instances
                sb.AppendLine(i.RefDes & " " & N(i.Xpos) & " " & N(i.Ypos) & " " & N(i.Rotation) & " " & i.OnTop & " " & i.Placement.ToString())
            Next
        Next
        For Each h As clsHole In B.PlatedHoles.Concat(B.NonPlatedHoles)
            sb.AppendLine(h.Name & " " & N(h.Xpos) & " " & N(h.Ypos) & " " & ShapeText(h.Shape))
        Next
        For Each k As clsKeepout In B.CompKeepOuts
            sb.AppendLine(k.Name & " " & k.RoutingLayerType.ToString() & " " & N(k.Height) & " " & ShapeText(k.Shape))
        Next
        For Each nt As clsNote In B.Notes
            sb.AppendLine(nt.Text & " " & N(nt.Xpos) & " " & N(nt.Ypos) & " " & N(nt.Height) & " " & N(nt.Rotation))
        Next
        Return sb.ToString()
    End Function

End Class
