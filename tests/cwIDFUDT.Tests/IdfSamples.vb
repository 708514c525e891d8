Imports System.Globalization
Imports cwOPTDEF

''' <summary>
''' A small IDF board and library written to a temporary folder, in a chosen version and unit. The
''' values are given in millimetres and written in the file's unit.
''' </summary>
Public Class IdfSamples
    Implements IDisposable

    ''' <summary>
    ''' One folder per instance; Write always puts the same two file names in it.
    ''' </summary>
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "idf-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Millimetres per file unit, set by Write and used by F.
    ''' </summary>
    Private Factor As Double = 1.0

    ''' <summary>
    ''' The shared constructor runs before the instance constructor first touches
    ''' clsOptions.Instance, so the options are first loaded from a folder that is never created.
    ''' </summary>
    Shared Sub New()
        ' The options singleton reads its file from the user's folder: give it an empty one.
        Dim home As String = Path.Combine(Path.GetTempPath(), "idf-options-" & Guid.NewGuid().ToString("N"))
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", home)
        Environment.SetEnvironmentVariable("APPDATA", home)
    End Sub

    ''' <summary>
    ''' Resets on every sample the options that the reader consults.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(Folder)
        clsOptions.Instance.IDFEncoding = 0
        clsOptions.Instance.SwapName = False
        clsOptions.Instance.LinkIDFFilesByNameOnly = False
        clsOptions.Instance.LinearPrecision = 4
        clsOptions.Instance.ExportDelimiter = options.EnumExportDelimiter.Period
        clsOptions.Instance.BlankFilename = options.EnumBlankFilename._False
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Folder, True)
    End Sub

    Private Function F(ByVal mm As Double) As String
        ' Converts millimetres to the file's unit. The "R" format in the invariant culture writes
        ' a number that parses back to the same double, with "." as separator whatever the locale:
        ' with INCH, F(25.4) writes "1".
        Return (mm / Factor).ToString("R", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>Writes board.emn and board.emp and returns the board file's path.</summary>
    Public Function Write(ByVal Version As String, ByVal Units As String, Optional ByVal PlacementLine As String = Nothing) As String
        ' Any unit other than THOU or INCH is taken as millimetres.
        Factor = If(Units = "THOU", 0.0254, If(Units = "INCH", 25.4, 1.0))
        ' Only 3.0 writes the owner on outline and keepout, the z field of placements, hole type
        ' and owner, the notes and the part property.
        Dim v3 As Boolean = Version = "3.0"
        Dim z As String = If(v3, " 0", "")
        ' A 101.6 × 50.8 mm board, 1.6 thick; a top keepout triangle 2.54 high; a 3.175 mm
        ' non-plated hole at (5.08, 5.08); and placements R1, R2 (bottom, 90°) and J1 (unplaced,
        ' 180°). For 2.0 the notes entry is empty and leaves a blank line.
        Dim board As String = String.Join(vbLf,
            ".HEADER", "BOARD_FILE " & Version & " ""Tester 1"" 2026/12/15.01:00:00 1", "demo " & Units, ".END_HEADER",
            ".BOARD_OUTLINE" & If(v3, " MCAD", ""), F(1.6),
            "0 0 0 0", "0 " & F(101.6) & " 0 0", "0 " & F(101.6) & " " & F(50.8) & " 0", "0 0 " & F(50.8) & " 0", "0 0 0 0",
            ".END_BOARD_OUTLINE",
            ".PLACE_KEEPOUT" & If(v3, " MCAD", ""), "TOP " & F(2.54),
            "0 " & F(25.4) & " " & F(25.4) & " 0", "0 " & F(50.8) & " " & F(25.4) & " 0", "0 " & F(50.8) & " " & F(38.1) & " 0", "0 " & F(25.4) & " " & F(25.4) & " 0",
            ".END_PLACE_KEEPOUT",
            ".DRILLED_HOLES", F(3.175) & " " & F(5.08) & " " & F(5.08) & " NPTH BOARD" & If(v3, " MTG MCAD", ""), ".END_DRILLED_HOLES",
            If(v3, ".NOTES" & vbLf & F(50.8) & " " & F(45.72) & " " & F(2.54) & " " & F(25.4) & " ""Top side""" & vbLf & ".END_NOTES", ""),
            ".PLACEMENT",
            "RES0603 R-10K R1", F(12.7) & " " & F(25.4) & z & " 0 TOP PLACED",
            If(PlacementLine, "RES0603 R-10K R2"), F(38.1) & " " & F(25.4) & z & " 90 BOTTOM PLACED",
            "CONN2 J-2 J1", F(76.2) & " " & F(38.1) & z & " 180 TOP UNPLACED",
            ".END_PLACEMENT")
        ' Each part's line carries the unit, so the reader converts the library part by part;
        ' CONN2's third vertex has a 180° arc.
        Dim library As String = String.Join(vbLf,
            ".HEADER", "LIBRARY_FILE " & Version & " ""Tester 1"" 2026/12/15.01:00:00 1", ".END_HEADER",
            ".ELECTRICAL", "RES0603 R-10K " & Units & " " & F(1.27),
            "0 0 0 0", "0 " & F(2.54) & " 0 0", "0 " & F(2.54) & " " & F(1.27) & " 0", "0 0 " & F(1.27) & " 0", "0 0 0 0",
            If(v3, "PROP VALUE 10k", ""), ".END_ELECTRICAL",
            ".MECHANICAL", "CONN2 J-2 " & Units & " " & F(7.62),
            "0 0 0 0", "0 " & F(5.08) & " 0 0", "0 " & F(5.08) & " " & F(2.54) & " 180", "0 0 0 0",
            ".END_MECHANICAL")
        File.WriteAllText(Path.Combine(Folder, "board.emp"), library)
        File.WriteAllText(Path.Combine(Folder, "board.emn"), board)
        ' The library sits beside the board under the same base name, where the readers'
        ' ChangeExtension finds it.
        Return Path.Combine(Folder, "board.emn")
    End Function

End Class
