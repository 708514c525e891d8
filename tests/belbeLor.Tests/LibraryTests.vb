Imports System.Data.SQLite
Imports System.IO
Imports belbeLor
Imports cwOPTDEF
Imports cwUDTDEF
Imports Xunit

''' <summary>
''' Each test runs against its own library folder. The constructor switches off the SQL Server, PDM
''' and platform options, so the library is kept in the database file inside that folder, and the
''' first test checks that the file exists.
''' </summary>
Public Class LibraryTests
    Implements IDisposable

    ''' <summary>
    ''' A fresh GUID per instance keeps every test's folder apart. xUnit builds a new instance of
    ''' the class for each test.
    ''' </summary>
    Private ReadOnly mFolder As String = Path.Combine(Path.GetTempPath(), "belbeLorTests_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(mFolder)
        clsOptions.Instance.UseSQLServer = False
        clsOptions.Instance.UseEnterprisePDM = False
        clsOptions.Instance.IsSwXDotWorks = False
        clsOptions.Instance.Is3DEXPConnector = False
    End Sub

    ''' <summary>
    ''' Any failure to delete, such as a file still held open, is swallowed. The temp folder is then
    ''' left behind rather than failing the test.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            Directory.Delete(mFolder, True)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The path is passed with a trailing separator. Tests later rebuild the database path as
    ''' mFolder, name and DatabaseFileName, so they rely on the database living directly in this
    ''' subfolder.
    ''' </summary>
    Private Function NewLibrary(name As String) As clsLibrary
        Dim folder As String = Path.Combine(mFolder, name)
        Directory.CreateDirectory(folder)
        Return clsLibrary.CreateInstance(folder & Path.DirectorySeparatorChar, True)
    End Function

    ''' <summary>
    ''' Fills the fields a library lookup copies back onto a bare component. The values CAD path,
    ''' "Default", Xpos 0.5 and Rotation 90 are what later asserts expect.
    ''' </summary>
    Private Shared Function Resistor(name As String, partNumber As String, cadPath As String) As clsComponent
        Dim comp As New clsComponent
        comp.Name = name
        comp.PartNumber = partNumber
        comp.CADPath = cadPath
        comp.CADConfig = "Default"
        comp.Height = 1.6
        comp.RefDesPrefix = "R"
        comp.Shape.Xpos = 0.5
        comp.Shape.Rotation = 90
        Return comp
    End Function

    <Fact>
    Public Sub SetupCreatesTheLibraryFromTheSchema()
        Dim library As clsLibrary = NewLibrary("new")
        Dim file As String = Path.Combine(mFolder, "new", clsLibrary.DatabaseFileName)

        Assert.True(IO.File.Exists(file))
        For Each table As String In {"Components", "'3DXCOMPONENTS'", "Properties", "ComponentProperties", "CustomProperties", "CustomComponentProperties", "Messages", "Sync"}
            Assert.True(library.IsTableExists(file, table), table)
        Next
        ' found starts True, so the following assert proves that GetAllComponents sets it to False
        ' for an empty library.
        Dim found As Boolean = True
        Assert.Empty(library.GetAllComponents(found))
        Assert.False(found)
    End Sub

    <Fact>
    Public Sub ComponentIsAddedFoundUpdatedAndDeletedWithItsProperties()
        Dim library As clsLibrary = NewLibrary("library")
        Assert.True(library.AddComponent(Resistor("R0805", "RC0805-10K", "/parts/R0805.sldprt")))

        ' A component read from a board, with only its name and part number, gets the library's part and offsets.
        Dim fromBoard As New clsComponent With {.Name = "r0805", .PartNumber = "RC0805-10K"}
        ' The stored name is "R0805" and the lookup uses "r0805", so the match here does not
        ' depend on case. On success the lookup copies the stored part, configuration, offsets and
        ' ID onto fromBoard.
        Assert.True(library.IsComponentInLibrary(fromBoard))
        Assert.Equal("/parts/R0805.sldprt", fromBoard.CADPath)
        Assert.Equal("Default", fromBoard.CADConfig)
        Assert.Equal(0.5, fromBoard.Shape.Xpos)
        Assert.Equal(90.0, fromBoard.Shape.Rotation)
        Dim id As Integer = CInt(fromBoard.ID)

        Dim propertyId As Integer = library.AddNewCustomProperty("Tolerance")
        ' The same component and property get a second value. Reading back "1%" shows that the
        ' later value replaces the earlier one rather than adding a row.
        Assert.True(library.AddCustomPropertyValueAsText(False, id, propertyId, "5%"))
        Assert.True(library.AddCustomPropertyValueAsText(False, id, propertyId, "1%"))
        Assert.Equal("1%", library.GetCustomComponentPropertiesValue(id, propertyId))

        fromBoard.CADConfig = "Tall"
        fromBoard.Height = 2.5
        Assert.True(library.UpdateComponent(id, fromBoard))
        Dim success As Boolean
        Dim stored As clsComponent = library.GetComponent(id, success)
        Assert.True(success)
        Assert.Equal("Tall", stored.CADConfig)
        ' Height is compared to six decimal places.
        Assert.Equal(2.5, stored.Height, 6)

        Dim foundId As Integer, height As Double
        ' FindComponent reports the stored 2.5 as 0.0025, a thousandth of the value kept on the
        ' component.
        Assert.True(library.FindComponent("R0805", "RC0805-10K", "0", "0", foundId, height, "", ""))
        Assert.Equal(id, foundId)
        Assert.Equal(0.0025, height, 9)

        ' The component row and its custom values are removed by two separate calls. After both,
        ' GetComponent fails and the value reads Nothing.
        Assert.True(library.DeleteComponent(id))
        Assert.True(library.DeleteCustomComponentProperties(id))
        library.GetComponent(id, success)
        Assert.False(success)
        Assert.Null(library.GetCustomComponentPropertiesValue(id, propertyId))
        Assert.False(library.IsComponentInLibrary(New clsComponent With {.Name = "R0805", .PartNumber = "RC0805-10K"}))
    End Sub

    <Fact>
    Public Sub MissingComponentIsAddedOnlyWhenAskedAndWhenItHasAPart()
        Dim library As clsLibrary = NewLibrary("add")
        Dim found As Boolean

        ' Asked to add the missing component, the library still adds nothing, because this
        ' component has no CAD path.
        Assert.False(library.IsComponentInLibrary(New clsComponent With {.Name = "C0603", .PartNumber = "C1"}, True))
        ' This one has a CAD path, but passing False means the component is not added; the
        ' following assert confirms the library stays empty.
        Assert.False(library.IsComponentInLibrary(Resistor("C0603", "C1", "/parts/C0603.sldprt"), False))
        Assert.Empty(library.GetAllComponents(found))

        Dim built As clsComponent = Resistor("C0603", "C1", "/parts/C0603.sldprt")
        ' With a part and the add flag set, the component is stored and the lookup assigns it an
        ' ID.
        Assert.True(library.IsComponentInLibrary(built, True, False))
        Assert.Single(library.GetAllComponents(found))
        Assert.NotEqual("", built.ID)
    End Sub

    <Fact>
    Public Sub ImportCopiesTheComponentsTheLibraryLacksWithTheirProperties()
        ' The source holds two components and one property, "Unused", that has no values.
        Dim source As clsLibrary = NewLibrary("source")
        source.AddComponent(Resistor("R0805", "RC0805-10K", "/parts/R0805.sldprt"))
        Dim cap As clsComponent = Resistor("C0603", "C1", "/parts/C0603.sldprt")
        source.AddComponent(cap)
        source.AddNewCustomProperty("Unused")
        source.AddCustomPropertyValueAsText(False, CInt(cap.ID), source.AddNewCustomProperty("Voltage"), "50V")

        Dim target As clsLibrary = NewLibrary("target")
        ' The target already has R0805 under a different CAD path. Import counts it as existing,
        ' so it is matched by name and part number, not by path.
        target.AddComponent(Resistor("R0805", "RC0805-10K", "/other/R0805.sldprt"))

        Dim total, existing, added As Integer
        ' Import returns 2 total (both source rows), 1 existing (R0805) and 1 added (C0603).
        Assert.True(target.ImportDBItems(Path.Combine(mFolder, "source", clsLibrary.DatabaseFileName), total, existing, added))
        Assert.Equal(2, total)
        Assert.Equal(1, existing)
        Assert.Equal(1, added)

        Dim imported As New clsComponent With {.Name = "C0603", .PartNumber = "C1"}
        Assert.True(target.IsComponentInLibrary(imported))
        Assert.Equal("/parts/C0603.sldprt", imported.CADPath)
        ' The property is found in the target by its name. Its Key is the target's own ID, which
        ' need not equal the ID it had in the source.
        Dim voltage = target.GetAllCustomProperties().Single(Function(p) p.Value = "Voltage")
        Assert.Equal("50V", target.GetCustomComponentPropertiesValue(CInt(imported.ID), voltage.Key))

        ' A database file that does not exist makes the import return False.
        Assert.False(target.ImportDBItems(Path.Combine(mFolder, "none.db"), total, existing, added))
    End Sub

    <Fact>
    Public Sub PlatformDocumentsKeepTheirIdsAndFiles()
        Dim library As clsLibrary = NewLibrary("platform")
        ' The board's document name is its file name without extension, "Main_MainBoard". A part
        ' row named "MainBoard" is then added to the platform table as a separate document.
        Dim board As New clsBoard With {.Name = "MainBoard", .CADPath = "/boards/Main_MainBoard.sldprt"}
        Assert.True(library.AddBoardComponent(board, "Temp", ""))
        library.AddComponent(Resistor("MainBoard", "P1", "/parts/MainBoard.sldprt"), "", clsLibrary.PlatformTableName, False)

        Dim boardId As String = ""
        Assert.True(library.IsBoardInLibrary(board, boardId))
        ' A board is named by its file name without extension.
        Assert.True(library.UpdatePLMIDForDocument("Main_MainBoard", "PLM-42", True))
        Dim plmId As String = ""
        Assert.True(library.GetPLMIDForDocument("Main_MainBoard", plmId, True))
        Assert.Equal("PLM-42", plmId)
        ' The part of the same name is another document: it keeps "Temp" until saved on the platform.
        Assert.True(library.GetPLMIDForDocument("MainBoard.sldprt", plmId, False))
        Assert.Equal("Temp", plmId)
        ' As the library window takes it, for a part, the board's row is found by its file name.
        Assert.True(library.GetPLMIDForDocument("Main_MainBoard.sldprt", plmId, False))
        Assert.Equal("PLM-42", plmId)

        ' The cache path is set by PLM ID, not by name, so this call must come after the board
        ' received "PLM-42".
        Assert.True(library.UpdatePathForDocument("PLM-42", "/cache/Main_MainBoard.sldprt", True))
        Dim cachePath As String = ""
        Assert.True(library.GetCachePathForDocument("Main_MainBoard", cachePath, True))
        Assert.Equal("/cache/Main_MainBoard.sldprt", cachePath)

        ' Deleting the board's row leaves the part row: the part's PLM ID is still found
        ' afterwards.
        Assert.True(library.DeleteComponent2("Main_MainBoard", True))
        Assert.False(library.IsBoardInLibrary(board, boardId))
        Assert.True(library.GetPLMIDForDocument("MainBoard.sldprt", plmId, False))
    End Sub

    <Fact>
    Public Sub OpeningTheLibraryFillsEveryMissingDeviceClassFromItsRefDesSeed()
        NewLibrary("older")
        Dim folder As String = Path.Combine(mFolder, "older")
        ' Rows as an older library kept them: a device class set, then one never set (NULL), then an empty one.
        Using conn As New SQLiteConnection("Data Source=" & Path.Combine(folder, clsLibrary.DatabaseFileName) & ";Version=3")
            conn.Open()
            ' The three rows cover a set class ("CAP"), a NULL class and an empty class.
            For Each row As String() In {New String() {"C0603", "C", "CAP"}, New String() {"R0805", "R", Nothing}, New String() {"U1", "U", ""}}
                Using cmd As New SQLiteCommand("INSERT INTO Components (Name, RefDesSeed, DeviceClass) VALUES (@name, @seed, @class)", conn)
                    cmd.Parameters.AddWithValue("@name", row(0))
                    cmd.Parameters.AddWithValue("@seed", row(1))
                    cmd.Parameters.AddWithValue("@class", If(row(2), CObj(DBNull.Value)))
                    cmd.ExecuteNonQuery()
                End Using
            Next
        End Using

        ' Opening the database again is what fills the gaps. The expected classes are "CAP" kept,
        ' "R" for the NULL row and "U" for the empty row, each taken from RefDesSeed.
        Dim library As clsLibrary = clsLibrary.CreateInstance(folder & Path.DirectorySeparatorChar, True)
        Dim found As Boolean
        Dim classes = library.GetAllComponents(found).OrderBy(Function(c) c.Name).Select(Function(c) c.DeviceClass)
        Assert.Equal({"CAP", "R", "U"}, classes)
    End Sub

    <Fact>
    Public Sub MessagesAreAddedFoundAndDeleted()
        NewLibrary("messages")
        ' The inbox folder is never created; messages are keyed by file name only. The static
        ' message calls use the library database that NewLibrary just opened.
        Dim fileName As String = Path.Combine(mFolder, "inbox", "change1.idz")
        Dim msg As New clsDatabase.Message With {.Filename = fileName, .MessageType = "Proposal", .MailBox = 1}

        Assert.False(clsDatabase.Message.MessageExists(fileName))
        Assert.Equal(1, msg.ToDatabase(False))
        Assert.True(clsDatabase.Message.MessageExists(fileName))
        ' The single row is returned for mailbox 1, the mailbox the message was written with.
        Assert.Single(clsDatabase.Message.FromDatabase("", True, True, 1))

        Assert.True(clsDatabase.Message.DeleteFileEntry(fileName))
        Assert.False(clsDatabase.Message.MessageExists(fileName))
    End Sub

End Class
