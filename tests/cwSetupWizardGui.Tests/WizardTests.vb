Imports System.IO.Compression
Imports System.Reflection
Imports belbeLor
Imports cwOPTDEF
Imports cwSetupWizardGui
Imports cwUDTDEF

''' <summary>
''' The component wizard and the add to the library, on a library database, a library folder and
''' part files made by the test (the part files hold plain text: the document manager that would
''' read them refuses its licence).
''' </summary>
Public Class WizardTests
    Implements IDisposable

    ''' <summary>
    ''' Each test object gets its own folder under the temp path, so the parts, library and database
    ''' of one test never meet those of another.
    ''' </summary>
    Private ReadOnly mFolder As String = Path.Combine(Path.GetTempPath(), "cwWizard_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly mSource As String = Path.Combine(mFolder, "parts")
    Private ReadOnly mLibraryFolder As String = Path.Combine(mFolder, "library")

    ''' <summary>
    ''' Runs once before any test. It points the options file at a fresh folder, fixes the language
    ''' and creates the shared host functions that the wizard uses.
    ''' </summary>
    Shared Sub New()
        ' The options singleton reads its file from the user's folder: give it an empty one.
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(Path.GetTempPath(), "cwWizard-options-" & Guid.NewGuid().ToString("N")))
        cwLanguage.clsLanguage.CurrentLanguage = "english"
        swCADFunc.clsSWFunc.CreateInstance(New SolidWorks.Interop.sldworks.SldWorks)
    End Sub

    ''' <summary>
    ''' Fresh paths for each test: UseSQLServer is False and DatabasePath lies inside mFolder, so
    ''' NewLibrary opens a library that only this test writes to.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(mSource)
        Directory.CreateDirectory(mLibraryFolder)
        clsOptions.Instance.UseSQLServer = False
        clsLocalOptions.Instance.DatabasePath = Path.Combine(mFolder, "db") & Path.DirectorySeparatorChar
        Directory.CreateDirectory(clsLocalOptions.Instance.DatabasePath)
        clsLocalOptions.Instance.ComponentPath = mLibraryFolder
    End Sub

    ''' <summary>
    ''' A failed delete is swallowed so that cleanup cannot fail a test that passed.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            Directory.Delete(mFolder, True)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Writes the file's own name as its content and returns the full path.
    ''' </summary>
    Private Function Part(name As String) As String
        Dim file As String = Path.Combine(mSource, name)
        IO.File.WriteAllText(file, name)
        Return file
    End Function

    ''' <summary>
    ''' Each call opens a new library object on the same DatabasePath, so the assertions read back
    ''' what was actually stored.
    ''' </summary>
    Private Shared Function NewLibrary() As clsLibrary
        Return clsLibrary.CreateInstance(clsLocalOptions.Instance.DatabasePath, True)
    End Function

    ''' <summary>
    ''' Reads a private instance field by reflection. If the name is wrong, GetField returns Nothing
    ''' and GetValue throws.
    ''' </summary>
    Private Shared Function Field(Of T)(owner As Object, name As String) As T
        Return CType(owner.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(owner), T)
    End Function

    <Fact>
    Public Sub WizardAddsThePartsOfAFolderAndAZipByThePatternAndReportsOneWithoutPackageName()
        Dim zip As String = Path.Combine(mSource, "more.zip")
        Using archive As ZipArchive = ZipFile.Open(zip, ZipArchiveMode.Create)
            Using writer As New StreamWriter(archive.CreateEntry("L1206_IND-1.sldprt").Open())
                writer.Write("inductor")
            End Using
        End Using
        ' With the pattern "[Package Name]_[Part Number]", "R0805_RES-100" splits into R0805 and
        ' RES-100, while "_CAP-22" leaves the package name empty.
        Dim files As String() = {Part("R0805_RES-100.sldprt"), Part("_CAP-22.sldprt"), zip}
        ' Copy into the library folder, no prompt for a part without package name, start at once.
        Dim settings As New compWizForm.CompWizardSettings(files, Nothing, "[Package Name]_[Part Number]", "", "", True, False, True, False)

        Using frm As New compWizForm(settings)
            frm.Show()
            ' The wizard starts when its window first becomes the active one.
            GetType(System.Windows.Forms.Form).GetMethod("OnActivated", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, {EventArgs.Empty})
            Dim processed As Hashtable = Field(Of Hashtable)(frm, "mComponentsProcessed")
            ' Three entries: the two loose parts and the one entry inside the zip, which is
            ' counted in place of the zip itself.
            Assert.Equal(3, processed.Count)

            Dim found As Boolean
            Dim added As clsComponent() = NewLibrary().GetAllComponents(found)
            ' The part without a package name is not in the library, and both other entries are
            ' named by the pattern's split.
            Assert.Equal({"L1206/IND-1", "R0805/RES-100"}, added.Select(Function(c) c.Name & "/" & c.PartNumber).OrderBy(Function(s) s).ToArray())
            Assert.True(IO.File.Exists(Path.Combine(mLibraryFolder, "R0805_RES-100.sldprt")))
            Assert.True(IO.File.Exists(Path.Combine(mLibraryFolder, "L1206_IND-1.sldprt")))

            ' The part without package name is reported in the results, which save as text.
            Using results As New frmCopyResults(processed, NewLibrary(), "", mLibraryFolder, True)
                ' The results method is private, so it is called by reflection with "," as the
                ' separator.
                Dim text As String = CStr(GetType(frmCopyResults).GetMethod("GetResultsAsString", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(results, {","}))
                Dim lines As String() = text.Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
                ' Three processed parts give four non-empty lines.
                Assert.Equal(4, lines.Length)
                ' An empty package name makes the line start with the separator.
                Assert.Contains(lines, Function(l) l.StartsWith(",CAP-22,") AndAlso l.EndsWith(",Ignored"))
                Assert.Contains(lines, Function(l) l.StartsWith("R0805,RES-100,") AndAlso l.EndsWith(",Success"))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub APatternEndingInTextThatANameLacksLeavesThatPartOutAndAddsTheRest()
        ' The pattern ends in "_3D". "R0805_RES-100_3D" matches with the suffix stripped, and
        ' "C0603_CAP-22" lacks that suffix.
        Dim files As String() = {Part("R0805_RES-100_3D.sldprt"), Part("C0603_CAP-22.sldprt")}
        Dim settings As New compWizForm.CompWizardSettings(files, Nothing, "[Package Name]_[Part Number]_3D", "", "", True, False, True, False)

        Using frm As New compWizForm(settings)
            frm.Show()
            GetType(System.Windows.Forms.Form).GetMethod("OnActivated", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, {EventArgs.Empty})
            ' The part left out of the library is still counted as processed.
            Assert.Equal(2, Field(Of Hashtable)(frm, "mComponentsProcessed").Count)
            Dim found As Boolean
            Assert.Equal({"R0805/RES-100"}, NewLibrary().GetAllComponents(found).Select(Function(c) c.Name & "/" & c.PartNumber).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub AddAllQueuesEveryPartOfTheFolderAndThoseOfItsZip()
        For Each name As String In {"A1.sldprt", "A2.sldprt", "A3.sldprt", "A4.sldprt"}
            Part(name)
        Next
        Using archive As ZipArchive = ZipFile.Open(Path.Combine(mSource, "more.zip"), ZipArchiveMode.Create)
            archive.CreateEntry("Z1.sldprt")
        End Using
        Using frm As New compWizForm
            frm.Show()
            ' Next leads from the first page to the page with the folder and the queue.
            Field(Of System.Windows.Forms.Button)(frm, "_btnNext").PerformClick()
            ' The folder as the crumb bar takes a path typed into it.
            Field(Of cwCustomControls.ctlCWCrumbBar)(frm, "_cbFolder").BuildCrumbPath(mSource)
            Field(Of System.Windows.Forms.Button)(frm, "_btnAddAll").PerformClick()
            Dim queued As System.Windows.Forms.ListView = Field(Of System.Windows.Forms.ListView)(frm, "_lvToAdd")
            ' Sorted before comparing, so the order in which the folder and the zip are read
            ' doesn't matter. The zip is not listed itself, only its entry Z1.
            Assert.Equal({"A1.sldprt", "A2.sldprt", "A3.sldprt", "A4.sldprt", "Z1.sldprt"}, queued.Items.Cast(Of System.Windows.Forms.ListViewItem).Select(Function(i) i.Text).OrderBy(Function(t) t).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub AnExistingEntryIsReplacedOnlyWhenTheOverwriteRuleSaysSo()
        Dim library As clsLibrary = NewLibrary()
        Dim first As New clsComponent With {.Name = "R0805", .PartNumber = "RES-100", .CADPath = Part("R0805.sldprt")}
        Assert.True(library.AddComponent(first))

        Dim again As New clsComponent With {.Name = "R0805", .PartNumber = "RES-100", .CADPath = Part("R0805_new.sldprt"), .Height = 0.5}
        ' These flags are passed to AddToLibrary, which can change them between the calls below.
        Dim isDuplicate, applyToAll As Boolean, overwrite As Boolean = False, allMissing As Boolean, addMissing As Boolean
        applyToAll = True
        ' With overwrite False and applyToAll True, the second entry for R0805 / RES-100 is
        ' reported as Ignored and marked as a duplicate, and the stored CADPath stays the first
        ' one.
        Assert.Equal(wizForm.ComponentCopyStatus.Ignored, wizForm.AddToLibrary(again, library, "", isDuplicate, applyToAll, overwrite, allMissing, addMissing))
        Assert.True(isDuplicate)
        Dim found As Boolean
        Assert.Equal(first.CADPath, library.GetAllComponents(found).Single().CADPath)

        overwrite = True
        ' With overwrite True, the entry is replaced. Its part file goes into mLibraryFolder and
        ' the new Height of 0.5 is kept, compared to 6 decimal places.
        Assert.Equal(wizForm.ComponentCopyStatus.Success, wizForm.AddToLibrary(again, library, mLibraryFolder, isDuplicate, applyToAll, overwrite, allMissing, addMissing))
        Dim entry As clsComponent = library.GetAllComponents(found).Single()
        Assert.Equal(Path.Combine(mLibraryFolder, "R0805_new.sldprt"), entry.CADPath)
        Assert.Equal(0.5, entry.Height, 6)

        ' A part file that doesn't exist is left out when the user said so for all of them.
        Dim missing As New clsComponent With {.Name = "C0603", .PartNumber = "CAP-22", .CADPath = Path.Combine(mSource, "gone.sldprt")}
        ' With allMissing True, a part whose file doesn't exist is Ignored, and the library keeps
        ' its single entry.
        allMissing = True
        Assert.Equal(wizForm.ComponentCopyStatus.Ignored, wizForm.AddToLibrary(missing, library, mLibraryFolder, isDuplicate, applyToAll, overwrite, allMissing, addMissing))
        Assert.Single(library.GetAllComponents(found))
    End Sub

    ''' <summary>The coordinate system marker of a part file followed by the name, two bytes a character.</summary>
    Private Function PartWithMarker(name As String, lead As String, ucsName As String) As String
        ' The layout is the lead text, the ASCII marker text, six fixed bytes, the name in
        ' UTF-16LE (Encoding.Unicode, two bytes a character) and a trailing "end".
        Dim bytes As New List(Of Byte)(Text.Encoding.ASCII.GetBytes(lead & "moCoordSys_c"))
        bytes.AddRange({&H1, &H80, &HFF, &HFE, &HFF, &H3})
        bytes.AddRange(Text.Encoding.Unicode.GetBytes(ucsName))
        bytes.AddRange(Text.Encoding.ASCII.GetBytes("end"))
        Dim file As String = Path.Combine(mSource, name)
        IO.File.WriteAllBytes(file, bytes.ToArray())
        Return file
    End Function

    <Fact>
    Public Sub TheCoordinateSystemMarkerIsFoundAfterAFalseStartAndWithANameBeyondLatin1()
        ' UCSName sits on the shared options singleton, so the Finally block puts the saved value
        ' back for other tests.
        Dim saved As String = clsOptions.Instance.UCSName
        Try
            clsOptions.Instance.UCSName = "ECAD_ORIGIN"
            ' The lead "xxm" puts a lone "m" just before the marker, the false start in the test's
            ' name.
            Assert.True(compWizForm.HasCWX(PartWithMarker("a.sldprt", "xxm", "ECAD_ORIGIN")))
            Assert.False(compWizForm.HasCWX(PartWithMarker("b.sldprt", "xxm", "ECAD_OTHER")))

            ' A name in Japanese, the characters U+539F and U+70B9.
            clsOptions.Instance.UCSName = ChrW(&H539F) & ChrW(&H70B9)
            ' The lead is empty here, so the marker starts at byte 0. Both characters lie beyond
            ' Latin-1, so each needs both of its bytes to match.
            Assert.True(compWizForm.HasCWX(PartWithMarker("c.sldprt", "", ChrW(&H539F) & ChrW(&H70B9))))
        Finally
            clsOptions.Instance.UCSName = saved
        End Try
    End Sub

End Class
