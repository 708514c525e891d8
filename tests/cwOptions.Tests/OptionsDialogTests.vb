Imports System.Reflection
Imports cwOPTDEF
Imports cwOptions
Imports cwUDTDEF

''' <summary>
''' The options dialog as the main window opens it, on the host stand-in, with the options in a
''' folder of the test's own.
''' </summary>
Public Class OptionsDialogTests
    Implements IDisposable

    ''' <summary>
    ''' This runs once, before the first test. It points XDG_CONFIG_HOME at a unique temp folder so
    ''' user options files go there and not to the real profile. English is set because the tests
    ''' find buttons, combo items and list rows by their English text. The CAD function singleton is
    ''' created once so the dialog and options code can reach the registry calls used below.
    ''' </summary>
    Shared Sub New()
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(Path.GetTempPath(), "cwoptions-" & Guid.NewGuid().ToString("N")))
        cwLanguage.clsLanguage.CurrentLanguage = "english"
        swCADFunc.clsSWFunc.CreateInstance(New SolidWorks.Interop.sldworks.SldWorks)
    End Sub

    ''' <summary>
    ''' Before each test the admin file registry key is cleared, the shared options are reset to
    ''' defaults, the user is marked as administrator and the options are saved. Every test
    ''' therefore starts from a default user file whatever the previous test left.
    ''' </summary>
    Public Sub New()
        swCADFunc.clsSWFunc.Instance.SetRegistryKey("AdminFileName", "")
        clsOptions.Instance.ResetOptions()
        clsOptions.Instance.SetAsAdminUser(True)
        clsOptions.Instance.Save()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The key is cleared again because the non-administrator test points it at an admin file.
        swCADFunc.clsSWFunc.Instance.SetRegistryKey("AdminFileName", "")
    End Sub

    ''' <summary>
    ''' The dialog is shown modeless so the test thread keeps running. DoEvents lets its load
    ''' handlers fill the controls before a test reads them.
    ''' </summary>
    Private Shared Function Open() As frmOptions
        Dim dlg As New frmOptions(False)
        dlg.Show()
        Application.DoEvents()
        Return dlg
    End Function

    Private Shared Function Ctl(ByVal dlg As Form, ByVal name As String) As Control
        ' Find searches nested containers as well, and Single throws when the name is missing or
        ' appears twice, so a renamed control fails the test at once.
        Return dlg.Controls.Find(name, True).Single()
    End Function

    ''' <summary>A private member of the dialog (its menu items and colour dialog).</summary>
    Private Shared Function Member(ByVal dlg As frmOptions, ByVal name As String) As Object
        ' The property is tried first and the field second. A name that is neither makes GetField
        ' return Nothing and the call throws.
        Dim p As PropertyInfo = GetType(frmOptions).GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Instance)
        If p IsNot Nothing Then Return p.GetValue(dlg)
        Return GetType(frmOptions).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dlg)
    End Function

    ''' <summary>
    ''' Asserting the load result keeps a file that fails to parse from passing as default values.
    ''' </summary>
    Private Shared Function Loaded(ByVal file As String) As clsOptions
        Dim o As New clsOptions
        Assert.True(o.Load(file))
        Return o
    End Function

    ''' <summary>
    ''' Answers the next window the dialog opens: types the file name into its file name box when
    ''' one is given, makes the choice, then clicks the button with the text.
    ''' </summary>
    Private Shared Sub AnswerNextWindow(ByVal owner As Form, ByVal button As String, Optional ByVal fileName As String = Nothing, Optional ByVal choice As Action = Nothing)
        ' A modal window runs its own message loop, so this timer on the UI thread still ticks
        ' while the dialog blocks the test. Each tick takes the last visible open form other than
        ' the owner. Once one is found the timer stops, so exactly one window is answered for each
        ' call.
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               Dim f As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(x) x IsNot owner AndAlso x.Visible)
                               If f Is Nothing Then Return
                               t.Stop()
                               Dim all = AllControls(f)
                               ' The file name box is recognised as the editable drop-down whose
                               ' suggested text begins with "ecadopt".
                               If fileName IsNot Nothing Then all.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown AndAlso c.Text.StartsWith("ecadopt")).Text = fileName
                               choice?.Invoke()
                               ' "&" is removed so a caption written with a mnemonic, such as
                               ' "&Open", still matches "Open".
                               all.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = button).PerformClick()
                           End Sub
        t.Start()
    End Sub

    ''' <summary>
    ''' Controls are collected depth first, each parent before its children, so controls inside
    ''' panels and tabs are included.
    ''' </summary>
    Private Shared Function AllControls(ByVal c As Control) As List(Of Control)
        Dim list As New List(Of Control)
        For Each child As Control In c.Controls
            list.Add(child)
            list.AddRange(AllControls(child))
        Next
        Return list
    End Function

    <Fact>
    Public Sub OkSavesAnOptionChangedInTheDialogAndCancelLeavesIt()
        Using dlg As frmOptions = Open()
            ' The options start on a new EDMD file for each change, which the writers take as not adding to one file.
            Assert.True(DirectCast(Ctl(dlg, "rbCreateNew"), RadioButton).Checked)
            ' With "create new" selected, the EDMD writer reports that it does not append to an
            ' existing file.
            Assert.False(EDMD.EDMDMain.AppendEDMDFiles())
            Ctl(dlg, "txtHoleWarning").Text = "42"
            DirectCast(Ctl(dlg, "rbAddtoFile"), RadioButton).Checked = True
            DirectCast(Ctl(dlg, "btnOK"), Button).PerformClick()
        End Using
        ' OK saves the changed field to the user file, and the "add to file" choice is stored as
        ' eUpdate.
        Assert.Equal(42, Loaded(clsOptions.UserOptionsFile).HoleWarning)
        Assert.Equal(CInt(HandleChangeOption.eUpdate), Loaded(clsOptions.UserOptionsFile).EDMDChangeFiles)
        ' And is used rather than AndAlso, so all three writer modules are queried. Each must now
        ' report appending after the single OK.
        Assert.True(EDMD.EDMDMain.AppendEDMDFiles() And EDMD3X.EDMDMain.AppendEDMDFiles() And LORRELIO.EDMDMain.AppendEDMDFiles())

        Using dlg As frmOptions = Open()
            Assert.Equal("42", Ctl(dlg, "txtHoleWarning").Text)
            Ctl(dlg, "txtHoleWarning").Text = "43"
            DirectCast(Ctl(dlg, "btnCancel"), Button).PerformClick()
        End Using
        ' Cancel discards the typed 43. Both the shared instance and the file keep the 42 saved by
        ' the first OK.
        Assert.Equal(42, clsOptions.Instance.HoleWarning)
        Assert.Equal(42, Loaded(clsOptions.UserOptionsFile).HoleWarning)
    End Sub

    <Fact>
    Public Sub DefaultHoleOwnerShowsAndStoresTheOwnerItNames()
        ' The value is set on the shared instance before opening, because the dialog fills its
        ' combo from that instance when it opens.
        clsOptions.Instance.DefaultHoleOwner = CwLmHoleOwner.eHole_HOLE_OWNER_ECAD
        Using dlg As frmOptions = Open()
            Dim owner As ComboBox = DirectCast(Ctl(dlg, "cboHoleOwner"), ComboBox)
            Assert.Equal("ECAD", owner.Text)
            owner.SelectedItem = "MCAD"
            DirectCast(Ctl(dlg, "btnOK"), Button).PerformClick()
        End Using
        Assert.Equal(CInt(CwLmHoleOwner.eHole_HOLE_OWNER_MCAD), Loaded(clsOptions.UserOptionsFile).DefaultHoleOwner)
    End Sub

    <Fact>
    Public Sub EDMDExportUnitsShowAndStoreTheUnitNamedAndTheWritersTakeIt()
        ' eMil shows as "Mils". After OK the stored value is narrowed to a byte before the three
        ' writer modules convert it, and each module maps eMm to Metric.
        clsOptions.Instance.EDMDExportUnits = CWEDMDDisplayUnits.eMil
        Using dlg As frmOptions = Open()
            Dim units As ComboBox = DirectCast(Ctl(dlg, "cboEDMDUnits"), ComboBox)
            Assert.Equal("Mils", units.Text)
            units.SelectedItem = "Millimetres"
            DirectCast(Ctl(dlg, "btnOK"), Button).PerformClick()
        End Using
        Dim stored As Byte = CByte(Loaded(clsOptions.UserOptionsFile).EDMDExportUnits)
        Assert.Equal(CInt(CWEDMDDisplayUnits.eMm), CInt(stored))
        Assert.Equal(EDMD.EDMDBase.UnitsEnum.Mils, EDMD.EDMDBase.UnitsEnumFromExportUnits(CWEDMDDisplayUnits.eMil))
        Assert.Equal(EDMD.EDMDBase.UnitsEnum.Metric, EDMD.EDMDBase.UnitsEnumFromExportUnits(stored))
        Assert.Equal(EDMD3X.EDMDBase.UnitsEnum.Metric, EDMD3X.EDMDBase.UnitsEnumFromExportUnits(stored))
        Assert.Equal(LORRELIO.EDMDBase.UnitsEnum.Metric, LORRELIO.EDMDBase.UnitsEnumFromExportUnits(stored))
    End Sub

    <Fact>
    Public Sub ColourPickedForAnEntityTypeIsStored()
        Using dlg As frmOptions = Open()
            ' The features button is a DotNetBar item rather than a Control, so it is fetched by
            ' reflection and its click is raised directly to switch the page.
            DirectCast(Member(dlg, "btnFeatures"), DevComponents.DotNetBar.BaseItem).RaiseClick()
            Application.DoEvents()
            Dim list As ListView = DirectCast(Ctl(dlg, "lvColours"), ListView)
            ' Clearing the selection first makes "Pad" the only selected row, so the picked colour
            ' can go to no other entity type.
            list.SelectedItems.Clear()
            list.Items.Cast(Of ListViewItem).Single(Function(i) i.Text = "Pad").Selected = True
            ' The answer is set up before the click because the colour dialog blocks until closed.
            ' The choice sets the dialog's colour just before OK is pressed.
            AnswerNextWindow(dlg, "OK", choice:=Sub() DirectCast(Member(dlg, "ColourDialog"), ColorDialog).Color = Drawing.Color.FromArgb(10, 20, 30))
            ' OnClick is protected, so it is called by reflection to act as a click on the model
            ' colour box.
            GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Ctl(dlg, "pbModelColour"), {EventArgs.Empty})
            DirectCast(Ctl(dlg, "btnOK"), Button).PerformClick()
        End Using
        Dim pad As clsFeature = Loaded(clsOptions.UserOptionsFile).GetFeature(clsBaseComponent.ComponentType.Pad)
        Assert.Equal({10, 20, 30}, {CInt(pad.ModelRed), CInt(pad.ModelGreen), CInt(pad.ModelBlue)})
        ' The pick reaches the model red, green and blue. The preview red is checked separately at
        ' 192.
        Assert.Equal(192, CInt(pad.PreviewRed))
    End Sub

    <Fact>
    Public Sub OkWithAnEmptyWarningFieldSaysSoAndKeepsTheDialogOpen()
        Using dlg As frmOptions = Open()
            Ctl(dlg, "txtHoleWarning").Text = ""
            Dim shown As Boolean = False
            ' The message shown for the empty field is answered with OK, and the flag records that
            ' a window did appear.
            AnswerNextWindow(dlg, "OK", choice:=Sub() shown = True)
            DirectCast(Ctl(dlg, "btnOK"), Button).PerformClick()
            Assert.True(shown)
            ' The dialog is still visible after OK, so the failed check stopped it from closing.
            Assert.True(dlg.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub WarningFieldsRefuseLettersAndTakeDigits()
        Using dlg As frmOptions = Open()
            For Each name As String In {"txtComponentWarning", "txtHoleWarning"}
                For Each key As Char In "a7"
                    Dim e As New KeyPressEventArgs(key)
                    ' OnKeyPress is protected and is called by reflection. Handled comes back True
                    ' for "a", refusing the letter, and False for "7", letting the digit through.
                    GetType(Control).GetMethod("OnKeyPress", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Ctl(dlg, name), {e})
                    Assert.Equal(key = "a"c, e.Handled)
                Next
            Next
        End Using
    End Sub

    <Fact>
    Public Sub SettingsExportedThenImportedComeBack()
        Dim file As String = Path.Combine(Path.GetTempPath(), "cwoptions-" & Guid.NewGuid().ToString("N") & ".xml")
        Using dlg As frmOptions = Open()
            Ctl(dlg, "txtHoleWarning").Text = "31"
            ' The save window is answered with the file name, so the export goes to a unique file
            ' that the test then loads directly.
            AnswerNextWindow(dlg, "Save", file)
            DirectCast(Member(dlg, "btnSaveSettings"), DevComponents.DotNetBar.BaseItem).RaiseClick()
            Assert.Equal(31, Loaded(file).HoleWarning)

            ' The field is changed before importing so the value read back can only have come from
            ' the file.
            Ctl(dlg, "txtHoleWarning").Text = "32"
            AnswerNextWindow(dlg, "Open", file)
            DirectCast(Member(dlg, "btnLoadSettings"), DevComponents.DotNetBar.BaseItem).RaiseClick()
            Assert.Equal("31", Ctl(dlg, "txtHoleWarning").Text)
        End Using
        IO.File.Delete(file)
    End Sub

    ''' <summary>
    ''' A settings file of the current options and folders as an older version wrote it (a
    ''' feature type spelt "gt"), in the folder given.
    ''' </summary>
    Private Shared Function OlderSettingsFile(ByVal folder As String, ByVal holeWarning As Integer) As String
        ' The current options and the local folder settings are merged into one object. A feature
        ' with the "gtPad" type spelling is then added, so the file matches an older version's
        ' settings file. The folder is created first because callers may pass a new one.
        Dim hybrid As New clsOptions
        clsOptions.Instance.CopySrcObjectToDest(clsOptions.Instance, hybrid)
        clsLocalOptions.Instance.CopyLocalToHybridOptions(hybrid)
        hybrid.HoleWarning = holeWarning
        hybrid.Features.Add(New clsFeature With {.ComponentType = "gtPad"})
        Dim file As String = Path.Combine(folder, "cwoptions-" & Guid.NewGuid().ToString("N") & ".xml")
        Directory.CreateDirectory(folder)
        Assert.True(hybrid.SaveHybridObject(hybrid, file))
        Return file
    End Function

    <Fact>
    Public Sub ASettingsFileThatCannotBeLoadedIsReported()
        Dim notSettings As String = Path.Combine(Path.GetTempPath(), "cwoptions-" & Guid.NewGuid().ToString("N") & ".xml")
        ' The root element is not clsOptions, so this file cannot be loaded as settings.
        IO.File.WriteAllText(notSettings, "<notes/>")
        ' An older file is copied to the temp folder before it is converted, which fails for one already there.
        Dim older As String = OlderSettingsFile(Path.GetTempPath(), 31)
        For Each file As String In {notSettings, older}
            Using dlg As frmOptions = Open()
                Dim shown As Boolean = False
                ' The first answer opens the file. Its choice sets up a second answer for the
                ' message that follows a failed load, and that answer records that the message
                ' appeared.
                AnswerNextWindow(dlg, "Open", file, Sub() AnswerNextWindow(dlg, "OK", choice:=Sub() shown = True))
                DirectCast(Member(dlg, "btnLoadSettings"), DevComponents.DotNetBar.BaseItem).RaiseClick()
                ' The file path is passed as the assertion message, so a failure names which of
                ' the two files was not reported.
                Assert.True(shown, file)
            End Using
        Next
        IO.File.Delete(notSettings)
        IO.File.Delete(older)
    End Sub

    <Fact>
    Public Sub ASettingsFileOfAnOlderVersionLoads()
        ' The older file is put in its own new subfolder, so the copy made into the temp folder
        ' before conversion finds no file of that name already there.
        Dim older As String = OlderSettingsFile(Path.Combine(Path.GetTempPath(), "cwoptions-" & Guid.NewGuid().ToString("N")), 33)
        Using dlg As frmOptions = Open()
            AnswerNextWindow(dlg, "Open", older)
            DirectCast(Member(dlg, "btnLoadSettings"), DevComponents.DotNetBar.BaseItem).RaiseClick()
            Assert.Equal("33", Ctl(dlg, "txtHoleWarning").Text)
        End Using
        ' Both the subfolder holding the file and the copy made in the temp folder are removed.
        Directory.Delete(Path.GetDirectoryName(older), True)
        IO.File.Delete(Path.Combine(Path.GetTempPath(), Path.GetFileName(older)))
    End Sub

    <Fact>
    Public Sub ResetRestoresTheDefaults()
        clsOptions.Instance.HoleWarning = 77
        clsOptions.Instance.GetFeature(clsBaseComponent.ComponentType.PlatedThroughHole).FeatureName = "Drilled"
        Using dlg As frmOptions = Open()
            Assert.Equal("77", Ctl(dlg, "txtHoleWarning").Text)
            ' Reset asks for confirmation, and the answer "Yes" lets it go ahead. The field then
            ' shows the hole warning of a freshly built clsOptions.
            AnswerNextWindow(dlg, "Yes")
            DirectCast(Member(dlg, "btnReset"), DevComponents.DotNetBar.BaseItem).RaiseClick()
            Assert.Equal(CStr(New clsOptions().HoleWarning), Ctl(dlg, "txtHoleWarning").Text)
            ' Holes take the feature names the CAD side finds them by; via holes a readable name in both columns.
            Dim list As ListView = DirectCast(Ctl(dlg, "lvColours"), ListView)
            ' The renamed plated-hole feature ("Drilled") is back to PTH after the reset.
            Assert.Equal({"PlatedHole PTH", "NonPlatedHole NPTH", "ViaHole ViaHole"},
                         list.Items.Cast(Of ListViewItem).Where(Function(i) i.Text.EndsWith("Hole")).Select(Function(i) i.Text & " " & i.SubItems(1).Text))
        End Using
    End Sub

    <Fact>
    Public Sub SharedAndModelFoldersTypedInTheDialogAreStoredEndingWithTheSeparator()
        Dim folder As String = Path.Combine(Path.GetTempPath(), "cwoptions-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Using dlg As frmOptions = Open()
            Ctl(dlg, "txtSharedfolder").Text = folder
            Ctl(dlg, "txtBoardPath").Text = folder
            ' OnLostFocus is raised by reflection so the board path box runs its leave handling,
            ' which stores the folder with a trailing separator.
            GetType(Control).GetMethod("OnLostFocus", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Ctl(dlg, "txtBoardPath"), {EventArgs.Empty})
            DirectCast(Ctl(dlg, "btnOK"), Button).PerformClick()
        End Using
        ' The shared folder is saved in the user options file, while the board path is held by the
        ' local options singleton.
        Assert.Equal(folder & Path.DirectorySeparatorChar, Loaded(clsOptions.UserOptionsFile).EDMDSharedFolder)
        Assert.Equal(folder & Path.DirectorySeparatorChar, clsLocalOptions.Instance.BoardPath)
    End Sub

    <Fact>
    Public Sub NonAdministratorCannotChangeTheAdministratorOptions()
        ' An admin file holding 5 is written and named in the registry, and the user is then made
        ' a non-administrator.
        Assert.True(New clsOptions With {.HoleWarning = 5}.Save(clsOptions.AdminOptionsFile))
        swCADFunc.clsSWFunc.Instance.SetRegistryKey("AdminFileName", clsOptions.AdminOptionsFile)
        clsOptions.Instance.SetAsAdminUser(False)
        Using dlg As frmOptions = Open()
            ' Units are an administrator option, so their combo is disabled for this user.
            Assert.False(Ctl(dlg, "cboUnits").Enabled)
            Ctl(dlg, "txtHoleWarning").Text = "8"
            DirectCast(Ctl(dlg, "btnOK"), Button).PerformClick()
        End Using
        ' The 8 typed in the dialog goes to the user file only, and the admin file keeps its 5.
        Assert.Equal(5, Loaded(clsOptions.AdminOptionsFile).HoleWarning)
        Assert.Equal(8, Loaded(clsOptions.UserOptionsFile).HoleWarning)
    End Sub

End Class
