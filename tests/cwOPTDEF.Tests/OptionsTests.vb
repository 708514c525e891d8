Imports cwOPTDEF
Imports cwUDTDEF

''' <summary>
''' Each test gets its own folder under the temp path. The constructor creates it and Dispose
''' deletes it with everything inside. xUnit builds a new instance for each test, so no two tests
''' share a folder.
''' </summary>
Public Class OptionsTests
    Implements IDisposable

    Private ReadOnly TempDir As String = Path.Combine(Path.GetTempPath(), "cwopt-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' This is read when the instance is built, before any test changes the variable, so Dispose
    ''' can put back the value the process had.
    ''' </summary>
    Private ReadOnly OldConfigHome As String = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")

    Public Sub New()
        Directory.CreateDirectory(TempDir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", OldConfigHome)
        ' The True argument deletes recursively, which removes the "share" subfolder and any
        ' options files the tests wrote.
        Directory.Delete(TempDir, True)
    End Sub

    <Fact>
    Public Sub SaveThenLoadGivesTheSameOptions()
        Dim file As String = Path.Combine(TempDir, "ecadopt.xml")
        Dim saved As New clsOptions
        saved.UseEDMD = True
        saved.EDMDSharedFolder = "/shared/edmd/"
        saved.HoleWarning = 12
        saved.PADSExportUnits = PADSUNITS.MicroInch
        saved.CollabSpacesNames.Add(New clsCollabSpaces With {.CollabSpaceName = "Space A", .isIncluded = True})
        ' The board feature's name is changed so the round trip can show that per-feature settings
        ' in the Features list are written and read back.
        saved.GetFeature(clsBaseComponent.ComponentType.BOARD).FeatureName = "PCB"
        Assert.True(saved.Save(file))

        Dim loaded As New clsOptions
        Assert.True(loaded.Load(file))
        Assert.True(loaded.UseEDMD)
        Assert.Equal("/shared/edmd/", loaded.EDMDSharedFolder)
        Assert.Equal(12, loaded.HoleWarning)
        ' The loaded property is compared as an integer, so the enum value is stored as its number
        ' and the expected value is converted to match.
        Assert.Equal(CInt(PADSUNITS.MicroInch), loaded.PADSExportUnits)
        Assert.Equal("Space A", loaded.CollabSpacesNames.Single().CollabSpaceName)
        Assert.Equal("PCB", loaded.GetCADFeatureName(clsBaseComponent.ComponentType.ctBoard))
        ' The file is plain XML whose root element takes the class name, which the older-file
        ' tests below rely on when they write such a root by hand.
        Assert.Equal("clsOptions", Xml.Linq.XDocument.Load(file).Root.Name.LocalName)
    End Sub

    <Fact>
    Public Sub AdminFileOverridesAndFillsWhatTheUserFileLacks()
        ' Both variables point at the test folder, and the check shows that UserOptionsFile is
        ' worked out from the environment each time it is read rather than fixed earlier.
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", TempDir)
        Environment.SetEnvironmentVariable("APPDATA", TempDir)
        Assert.StartsWith(TempDir, clsOptions.UserOptionsFile)

        ' The administrator's shared file, copied to the user's location, replaces the options.
        Dim sharedAdmin As String = Path.Combine(TempDir, "share", "ecadoptAdmin.xml")
        Dim admin As New clsOptions With {.HoleWarning = 5, .UCSName = "ADMIN_UCS"}
        Assert.True(admin.Save(sharedAdmin))
        Dim opts As New clsOptions With {.HoleWarning = 9}
        ' Besides copying the shared file to AdminOptionsFile, the call loads it into opts, so 9
        ' becomes 5.
        Assert.True(opts.CopyAdminFileToUserLocation(sharedAdmin, clsOptions.AdminOptionsFile))
        Assert.Equal(5, opts.HoleWarning)
        Assert.True(File.Exists(clsOptions.AdminOptionsFile))

        ' A user file from before the UCS option keeps its own values and takes the missing
        ' option from the admin copy, as the merge of an older options file does.
        Dim user As New clsOptions With {.HoleWarning = 7}
        ' The saved user file is edited to drop its UCSName element, which makes it look like a
        ' file written before that option existed.
        user.Save(clsOptions.UserOptionsFile)
        Dim doc As New Xml.XmlDocument
        doc.Load(clsOptions.UserOptionsFile)
        doc.DocumentElement.RemoveChild(doc.DocumentElement("UCSName"))
        doc.Save(clsOptions.UserOptionsFile)

        Dim loaded As New clsOptions
        ' Load with no path reads the user file. It keeps the user's 7 over the admin's 5 and
        ' takes only the missing UCSName from the admin copy saved above.
        Assert.True(loaded.Load())
        Assert.Equal(7, loaded.HoleWarning)
        Assert.Equal("ADMIN_UCS", loaded.UCSName)
    End Sub

    <Fact>
    Public Sub UnknownLanguageFallsBackToEnglish()
        Dim opts As New clsOptions
        opts.CurrentLanguage = "german"
        Assert.Equal("german", opts.CurrentLanguage)
        ' A known name such as "german" is kept as set. Any name not recognised is replaced by
        ' "english" instead of being stored.
        opts.CurrentLanguage = "klingon"
        Assert.Equal("english", opts.CurrentLanguage)
    End Sub

    <Fact>
    Public Sub HybridSettingsFileRoundTripsOptionsAndFolders()
        Dim file As String = Path.Combine(TempDir, "ecadoptSettings.xml")
        Dim hybrid As New clsOptions With {.FieldDelimiter = ";", .ComponentPath = "/lib/components/", .FiltersPath = "/lib/filters/"}
        ' The object to write is passed in with the path. The hybrid file carries folder paths
        ' such as ComponentPath and FiltersPath next to the ordinary options.
        Assert.True(hybrid.SaveHybridObject(hybrid, file))

        Dim loaded As New clsOptions
        Assert.True(loaded.LoadHybridObject(loaded, file))
        Assert.Equal(";", loaded.FieldDelimiter)
        Assert.Equal("/lib/components/", loaded.ComponentPath)
        Assert.Equal("/lib/filters/", loaded.FiltersPath)

        ' A file of an older version names feature types another way: it is refused.
        Dim older As String = Path.Combine(TempDir, "older.xml")
        ' The only content is a feature whose ComponentType is the older "gtBoard" spelling, and
        ' LoadHybridObject reports it by returning False.
        IO.File.WriteAllText(older, "<clsOptions><Features><clsFeature><ComponentType>gtBoard</ComponentType></clsFeature></Features></clsOptions>")
        Assert.False(New clsOptions().LoadHybridObject(New clsOptions, older))
    End Sub

End Class
