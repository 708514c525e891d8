Imports System.IO.Compression
Imports System.Threading
Imports belbeLor
Imports cwEDMDUDT
Imports cwUDTDEF
Imports Xunit

''' <summary>
''' The constructor creates the library database under mFolder\db, where the message table lives.
''' Dispose stops Messaging before deleting the folder and swallows only IOException.
''' </summary>
Public Class MessagingTests
    Implements IDisposable

    Private ReadOnly mFolder As String = Path.Combine(Path.GetTempPath(), "cwEDMDUDTTests_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(mFolder)
        cwOPTDEF.clsOptions.Instance.UseSQLServer = False
        ' The message table lives in the library database.
        clsLibrary.CreateInstance(Path.Combine(mFolder, "db") & Path.DirectorySeparatorChar, True)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Messaging.Stop()
        Try
            Directory.Delete(mFolder, True)
        Catch ex As IOException
        End Try
    End Sub

    ''' <summary>A baseline of a bare 50 x 40 mm board, written by the 2.x writer.</summary>
    Private Function WriteBaseline(fileName As String) As String
        ' Builds a board with one instance and one extrusion 1.6 high, outlined by four line
        ' segments.
        Dim revs As New clsECADRevisions()
        Dim board As clsBoard = revs.objECAD.AddBoard()
        board.Name = "BRD1"
        board.Type = clsBaseComponent.ComponentType.Area
        board.AddInstance()
        Dim outline As clsExtrusion = board.Shape.AddExtrusion()
        outline.zMax = 1.6
        Dim corners As Double(,) = {{0, 0}, {50, 0}, {50, 40}, {0, 40}}
        ' (i + 1) Mod 4 closes the outline. For i = 3 the segment runs from (0, 40) back to (0,
        ' 0).
        For i As Integer = 0 To 3
            Dim seg As clsLineSegment = outline.AddLineSegment()
            seg.x1 = corners(i, 0) : seg.y1 = corners(i, 1)
            seg.x2 = corners((i + 1) Mod 4, 0) : seg.y2 = corners((i + 1) Mod 4, 1)
        Next
        Dim file As String = Path.Combine(mFolder, fileName)
        ' The test fails at once if writing the baseline fails.
        Assert.True(EDMD.EDMDMain.FromUDT("BRD1", revs, -1, EDMD.EDMDBase.UnitsEnum.Metric, EDMD.EDMDBase.AngularUnitsEnum.Degs, "ECADSYSTEM",
                                          EDMD.Namespaces.EDMDSchemaVersion.v20, ".", False).Save(file, True, False, EDMD.Namespaces.EDMDSchemaVersion.v20, ".", True))
        Return file
    End Function

    <Fact>
    Public Sub FileDroppedInTheWatchedFolderRaisesMessageCreated()
        Dim watched As String = Directory.CreateDirectory(Path.Combine(mFolder, "shared")).FullName
        Dim source As String = WriteBaseline("BRD1.idx")
        Dim dropped As String = Path.Combine(watched, "BRD1.idx")
        ' The handler records the sender and message, then sets this event. The test waits up to
        ' 30000 ms for it.
        Dim arrived As New ManualResetEventSlim(False)
        Dim sender As Object = Nothing
        Dim message As clsDatabase.Message = Nothing
        Dim handler As Messaging.MessageCreatedHandler =
            Sub(s, m)
                sender = s
                message = m
                arrived.Set()
            End Sub

        AddHandler Messaging.MessageCreated, handler
        Try
            ' Watching must start before the copy, or the dropped file would not raise the event.
            Messaging.Reset(watched, False)
            File.Copy(source, dropped)
            Assert.True(arrived.Wait(30000), "no MessageCreated")
        Finally
            ' The handler is removed and the watcher stopped even if the wait timed out.
            RemoveHandler Messaging.MessageCreated, handler
            Messaging.Stop()
        End Try

        Dim edmdFile As EDMD.EDMDMain = Assert.IsType(Of EDMD.EDMDMain)(sender)
        Assert.Equal(dropped, edmdFile.fileName)
        Assert.Equal(dropped, message.Filename)
        Assert.Equal(EDMD.EDMDMain.MessageTypes.Baseline, message.MessageType)
        ' The dropped file is also entered in the inbox of the database.
        Dim inbox As clsDatabase.Message() = Messaging.GetMessages(watched, True, True, clsEDMDMessage.Inbox)
        Assert.Equal(dropped, inbox.Single().Filename)
    End Sub

    <Fact>
    Public Sub SyncEntersTheFilesAlreadyInTheFolderOnce()
        Dim watched As String = Directory.CreateDirectory(Path.Combine(mFolder, "sync")).FullName
        ' A file of another system, and two of this program's own: its change file and a board it saved.
        File.WriteAllText(Path.Combine(watched, "A.idx"), Text.RegularExpressions.Regex.Replace(File.ReadAllText(WriteBaseline("A.idx")), "<foundation:CreatorSystem>[^<]*<", "<foundation:CreatorSystem>ECAD<"))
        File.Copy(WriteBaseline("B.idx"), Path.Combine(watched, "MCAD_change.idx"))
        File.Copy(WriteBaseline("B.idx"), Path.Combine(watched, "Board S.idx"))
        File.WriteAllText(Path.Combine(watched, "notes.txt"), "not a message")
        Dim box = Function(mailBox As Integer) Messaging.GetMessages(watched, True, True, mailBox).Select(Function(m) Path.GetFileName(m.Filename)).OrderBy(Function(n) n)

        ' The first sync enters one file, A.idx. The second enters nothing, because A is already
        ' stored and the program's own files and notes.txt are not entered.
        Assert.Equal(1, Messaging.SyncToDB(watched, False, False))
        Assert.Equal(0, Messaging.SyncToDB(watched, False, False))
        Assert.Single(Messaging.GetMessages(watched, False, True, clsEDMDMessage.Inbox))
        Assert.NotEqual(DateTime.MinValue, Messaging.GetLastSynchronisation())
        ' Started anew, the program enters its own files in the sent box again.
        clsDatabase.Message.ClearMessageTable()
        Messaging.Reset(watched, True)
        Assert.Equal({"A.idx"}, box(clsEDMDMessage.Inbox))
        Assert.Equal({"Board S.idx", "MCAD_change.idx"}, box(clsEDMDMessage.Sent))
    End Sub

    <Fact>
    Public Sub ZipEntriesAreListedAndExtracted()
        Dim zipFile As String = Path.Combine(mFolder, "parts.zip")
        Using archive As ZipArchive = IO.Compression.ZipFile.Open(zipFile, ZipArchiveMode.Create)
            Using w As New StreamWriter(archive.CreateEntry("lib/R0603.SLDPRT").Open())
                w.Write("part")
            End Using
            Using w As New StreamWriter(archive.CreateEntry("readme.txt").Open())
                w.Write("text")
            End Using
        End Using

        ' The pattern "*.sldprt" matches "R0603.SLDPRT" regardless of case. The name comes back
        ' without its "lib/" folder.
        Assert.Equal({"R0603.SLDPRT"}, clsEdmdUDT.Zip.GetFilesInZip(zipFile, "*.sldprt"))
        Dim target As String = Path.Combine(mFolder, "extract")
        ' The extracted part lands at the target's root rather than under lib, and the text entry
        ' is extracted too.
        clsEdmdUDT.Zip.ExtractZip(zipFile, target, False, True)
        Assert.Equal("part", File.ReadAllText(Path.Combine(target, "R0603.SLDPRT")))
        Assert.True(File.Exists(Path.Combine(target, "readme.txt")))
    End Sub
End Class
