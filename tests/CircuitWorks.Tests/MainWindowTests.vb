Imports cwOPTDEF
Imports cwUDTDEF
Imports CircuitWorks

''' <summary>
''' The main window as the start creates it (connected to the CAD host stand-in), with a small IDF
''' board written by the test: R1 (2.5 x 1.3 mm, 1 mm high) and J1 (5 x 2.5 mm, 8 mm high) on a
''' 100 x 50 mm board.
''' </summary>
Public Class MainWindowTests
    Implements IDisposable

    Private Shared ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "cw-main-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly Main As frmCWMain

    Shared Sub New()
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Folder)
        Environment.SetEnvironmentVariable("APPDATA", Folder)
        Directory.CreateDirectory(Folder)
        swCADFunc.clsSWFunc.CreateInstance(CreateObject(clsOptions.OEMProgId))
    End Sub

    Public Sub New()
        Main = New frmCWMain()
        Main.Show()
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Main.Dispose()
    End Sub

    Private Shared Function WriteBoard(ByVal Name As String) As String
        File.WriteAllText(Path.Combine(Folder, Name & ".emp"), String.Join(vbLf,
            ".HEADER", "LIBRARY_FILE 3.0 ""Tester 1"" 2026/12/15.01:00:00 1", ".END_HEADER",
            ".ELECTRICAL", "RES R-10K MM 1", "0 0 0 0", "0 2.5 0 0", "0 2.5 1.3 0", "0 0 1.3 0", "0 0 0 0", ".END_ELECTRICAL",
            ".MECHANICAL", "CONN J-2 MM 8", "0 0 0 0", "0 5 0 0", "0 5 2.5 0", "0 0 2.5 0", "0 0 0 0", ".END_MECHANICAL"))
        File.WriteAllText(Path.Combine(Folder, Name & ".emn"), String.Join(vbLf,
            ".HEADER", "BOARD_FILE 3.0 ""Tester 1"" 2026/12/15.01:00:00 1", Name & " MM", ".END_HEADER",
            ".BOARD_OUTLINE MCAD", "1.6", "0 0 0 0", "0 100 0 0", "0 100 50 0", "0 0 50 0", "0 0 0 0", ".END_BOARD_OUTLINE",
            ".PLACEMENT", "RES R-10K R1", "20 20 0 0 TOP PLACED", "CONN J-2 J1", "70 30 0 0 TOP PLACED", ".END_PLACEMENT"))
        Return Path.Combine(Folder, Name & ".emn")
    End Function

    Private Function Child() As frmCWChild
        Return Main.MdiChildren.OfType(Of frmCWChild)().Single()
    End Function

    <Fact>
    Public Sub OpensAnIdfPairIntoABoardWindowWithTreeAndPreview()
        Assert.True(Main.OpenECADFile(WriteBoard("pair")))
        Dim c As frmCWChild = Child()
        Assert.Equal(2, c.GetobjRevisions().objECAD.Boards(0).nComponents)
        Dim bmp As New Bitmap(Main.Width, Main.Height)
        Main.DrawToBitmap(bmp, New Rectangle(0, 0, Main.Width, Main.Height))
        bmp.Save("/tmp/mw_main.png")
    End Sub

End Class
