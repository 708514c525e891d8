' Copies the options dialog's control values into the shared singletons clsOptions.Instance and
' clsLocalOptions.Instance, switches tabs while tracking a help topic id, and runs the OK, Cancel,
' reset and load-settings buttons. On OK, UpdateObjectWithFormData validates a few inputs and then
' calls the Save* methods in a fixed order. btnOK_Click then writes the admin file (admin users
' only), calls Copy on the shared options, and saves and copies the local options. Cancel discards
' edits by reloading both singletons from storage and refilling the form. Loading a settings file
' first compares its library paths with the current ones, may ask the user whether to keep them,
' and falls back to a converted temporary copy when the hybrid load returns False.
Imports System.Reflection
Imports System.IO
Imports System.Xml
Imports cwOPTDEF
Imports swCADFunc
Imports cwLanguage.clsLanguage
Imports System.Text.RegularExpressions
Imports DevComponents.DotNetBar.TabStrip
Imports DevComponents.DotNetBar

Partial Public Class frmOptions
    Inherits DevComponents.DotNetBar.Office2007Form

#Region "Save data Methods"

    ''' <summary>
    ''' Most controls map one to one onto clsOptions properties; ShowCreation is the one value here
    ''' that goes to the per-user clsLocalOptions instead.
    ''' </summary>
    Private Sub SaveSolidWorksData()
        clsLocalOptions.Instance.ShowCreation = chkShowCreation.Checked
        clsOptions.Instance.ConstrainGeometry = chkConstrainGeometry.Checked
        clsOptions.Instance.FixComponents = chkFixComponents.Checked
        clsOptions.Instance.SetConfigurationToPart = chkSetConfigurationToPart.Checked
        clsOptions.Instance.UseInstanceConfig = chkSetInstanceSpecificConfiguration.Checked
        clsOptions.Instance.AddCWXtoComponent = chkAddCWX.Checked
        clsOptions.Instance.AddComponentProperties = chkSaveProperties.Checked
        clsOptions.Instance.PropPackageName = txtPropPackageName.Text
        clsOptions.Instance.PropPartNumber = txtPropPartNumber.Text
        clsOptions.Instance.PropCompHeight = txtPropCptHeight.Text
        clsOptions.Instance.UseTemplates = chkUseTemplates.Checked
        clsOptions.Instance.PartTemplatePath = txtPartTemplate.Text
        clsOptions.Instance.AssemblyTemplatePath = txtAssemblyTemplate.Text

        ' Indexes 1 to 3 are stored as they are; 0, no selection (-1) or any later index all store
        ' 0.
        Select Case cboTreeDisplay.SelectedIndex
            Case 1
                clsOptions.Instance.FeatureTreeName = 1
            Case 2
                clsOptions.Instance.FeatureTreeName = 2
            Case 3
                clsOptions.Instance.FeatureTreeName = 3
            Case Else
                clsOptions.Instance.FeatureTreeName = 0
        End Select

        ' Only index 1 turns the flag on, so index 0, index 2 or no selection (-1) all store
        ' False.
        If cboKeepouts.SelectedIndex = 1 Then
            clsOptions.Instance.KeepoutsAsFeatures = True
        Else
            clsOptions.Instance.KeepoutsAsFeatures = False
        End If

        ' Only index 0 stores False; any other index, including -1 when nothing is selected,
        ' stores True.
        Select Case cboZeroHeight.SelectedIndex
            Case 0
                clsOptions.Instance.ZeroHeightComponents = False
            Case Else
                clsOptions.Instance.ZeroHeightComponents = True
        End Select

        ' The index is stored as a byte, so if nothing is selected CByte(-1) throws an
        ' OverflowException, which the Catch in UpdateObjectWithFormData reports and turns into a
        ' False result.
        clsOptions.Instance.ModelCopperFeaturesAs = CByte(cboExtrudes.SelectedIndex)

        ' PADS export
        clsOptions.Instance.PADSOnlyTopAndBottomLayers = rdoTopBottom.Checked
        clsOptions.Instance.PADSCreateTeardrops = chkCreateTeardrops.Checked
        clsOptions.Instance.PADSCreateViaHoles = chkViaHoles.Checked

        clsOptions.Instance.AutoSaveTo3dexperience = chkSaveTo3dexperience.Checked

    End Sub

    Private Sub SaveSolidWorksExportData()
        ' Selecting rbDontPrompt stores 0; any other choice in the group stores 1.
        If rbDontPrompt.Checked Then
            clsOptions.Instance.SelectBoardFace = 0
        Else
            clsOptions.Instance.SelectBoardFace = 1
        End If

        clsOptions.Instance.FeatureNamesWarning = chkFeatureNameWarn.Checked
        clsOptions.Instance.UCSName = txtUCSName.Text
        clsOptions.Instance.UseConfigNames = chkUseConfigNames.Checked
        clsOptions.Instance.IgnoreBelowBoardSurface = chkIgnoreBelowBoard.Checked
        clsOptions.Instance.IgnoreWithoutRefDes = chkIgnoreWithoutRefDes.Checked

    End Sub

    Private Sub SaveModelsData()
        ' Only index 1 stores 1; index 0, no selection or any other index stores 0.
        Select Case cboPrimaryName.SelectedIndex
            Case 1
                clsOptions.Instance.PrimaryName = 1
            Case Else
                clsOptions.Instance.PrimaryName = 0
        End Select

        ' Maps combo positions to the enum: 1 gives eAscending, 2 gives eDescending, and anything
        ' else, including -1, gives eNone.
        Select Case cboTreeSortOrder.SelectedIndex
            Case 1
                clsOptions.Instance.TreeSortOrder = eTreeSortOrder.eAscending
            Case 2
                clsOptions.Instance.TreeSortOrder = eTreeSortOrder.eDescending
            Case Else
                clsOptions.Instance.TreeSortOrder = eTreeSortOrder.eNone
        End Select

        Select Case cboNameDelimiter.SelectedIndex
            Case 1
                clsOptions.Instance.NameDelimiter = 1
            Case 2
                clsOptions.Instance.NameDelimiter = 2
            Case 3
                clsOptions.Instance.NameDelimiter = 3
            Case Else
                clsOptions.Instance.NameDelimiter = 0
        End Select

        ' UpdateObjectWithFormData warns when MatchNameBy is 3, 4 or 5 and this combo is not at
        ' index 1, but the save still goes ahead.
        Select Case cboSecondaryName.SelectedIndex
            Case 1
                clsOptions.Instance.SecondaryName = 1
            Case 2
                clsOptions.Instance.SecondaryName = 2
            Case 3
                clsOptions.Instance.SecondaryName = 3
            Case Else
                clsOptions.Instance.SecondaryName = 0
        End Select

        ' Save invalid characters
        clsOptions.Instance.UserInvalidChars = txtUserInvalidChars.Text

        '  Save the part orientation
        Select Case cboOrientation.SelectedIndex
            ' The stored orientation is one more than the combo index: index 0 gives 1, index 4
            ' gives 5. No selection (-1) or any index above 5 falls to 1.
            Case 1
                clsOptions.Instance.Orientation = 2
            Case 2
                clsOptions.Instance.Orientation = 3
            Case 3
                clsOptions.Instance.Orientation = 4
            Case 4
                clsOptions.Instance.Orientation = 5
            Case 5
                clsOptions.Instance.Orientation = 6
            Case Else
                clsOptions.Instance.Orientation = 1
        End Select
    End Sub

    Private Sub SaveFeaturesData()
        ' Colouring by name stores 1; every other choice in the group stores 2.
        If rdColourByName.Checked Then
            clsOptions.Instance.ColourPartBy = 1
        Else
            clsOptions.Instance.ColourPartBy = 2
        End If
    End Sub

    Private Sub SaveWarningsData()
        ' CInt converts the text, so an empty or non-numeric field throws and stops the whole save
        ' in the caller. Decimal text is rounded to even, so "2.5" gives 2 and "3.5" gives 4.
        clsOptions.Instance.NewComponentWarning = CInt(txtComponentWarning.Text)
        clsOptions.Instance.HoleWarning = CInt(txtHoleWarning.Text)
        clsOptions.Instance.OutlineWarning = CInt(txtOutlineWarning.Text)
        clsOptions.Instance.TraceWarning = CInt(txtTraceWarning.Text)
        clsOptions.Instance.PadWarning = CInt(txtPadWarning.Text)
        clsOptions.Instance.AreaWarning = CInt(txtAreaWarning.Text)
        clsOptions.Instance.NoteWarning = CInt(txtNoteWarning.Text)
        clsOptions.Instance.PromptBoardSave = chkBoardSave.Checked
        clsOptions.Instance.PromptComponentSave = chkComponentSave.Checked


        ' rbUseEdges stores 1, rbIgnore stores 2, and the remaining choice stores 0.
        If rbUseEdges.Checked Then
            clsOptions.Instance.SilhouetteEdges = 1
        ElseIf rbIgnore.Checked Then
            clsOptions.Instance.SilhouetteEdges = 2
        Else
            clsOptions.Instance.SilhouetteEdges = 0
        End If

        ' Show msgs
        If rbShowAll.Checked Then
            ' Note the inversion: showing all messages stores 0, and any other choice stores 1.
            clsOptions.Instance.ShowProgressMessages = 0
        Else
            clsOptions.Instance.ShowProgressMessages = 1
        End If

        ' Error prompt
        clsOptions.Instance.ShowErrorPrompt = chkPromptOnError.Checked

    End Sub

    Private Sub SaveCompareData()
        ' True only when rdExcluded is chosen; any other choice in the group stores False.
        If rdExcluded.Checked Then
            clsOptions.Instance.IgnoreFilteredCpts = True
        Else
            clsOptions.Instance.IgnoreFilteredCpts = False
        End If

    End Sub

    Private Sub SaveLibraryData()
        ' The combo index is stored as a byte, so with no selection CByte(-1) throws and the
        ' caller reports the error. The MatchNameBy check at the top of UpdateObjectWithFormData
        ' runs before this line, so it reads the value stored before this save.
        clsOptions.Instance.MatchNameBy = CByte(cboMatchLibrary.SelectedIndex)
        clsOptions.Instance.ComponentLibrayIntegrity = chkDBIntegrity.Checked
        clsOptions.Instance.ShowLibraryOffsets = chkShowOffsets.Checked
        clsOptions.Instance.AddOnExport = chkAddOnExport.Checked
        clsOptions.Instance.VerifyComponentsInVault = chkVerifyComponents.Checked
        clsOptions.Instance.FieldDelimiter = txtLibDelimiter.Text

        'save 2d component option
        If rdAlwaysOverwrite.Checked Then
            ' rdAlwaysOverwrite stores 2, rdNeverOverwrite stores 1, and the remaining choice
            ' stores 0.
            clsOptions.Instance.Overwrite2DCpts = 2
        ElseIf rdNeverOverwrite.Checked Then
            clsOptions.Instance.Overwrite2DCpts = 1
        Else
            clsOptions.Instance.Overwrite2DCpts = 0
        End If
    End Sub

    Private Sub SavePDMData()
        ' The flag and the vault view name are copied as typed, with no check on the name.
        clsOptions.Instance.UseEnterprisePDM = chkUseEnterprise.Checked
        clsOptions.Instance.ENTVaultViewName = txtEnterpriseVault.Text
    End Sub

    Private Sub SaveDatabaseTabData()
        ' The SQL fields are stored first so they are already set on the shared options when the
        ' database step below runs.
        clsOptions.Instance.SQLUser = txtSQLUserName.Text
        clsOptions.Instance.SQLPassword = txtSQLPW.Text
        clsOptions.Instance.UseSQLServer = rdUseSQLServer.Checked
        clsOptions.Instance.UseWindowsAuthentication = chkSQLWinAuth.Checked
        clsOptions.Instance.SQLServerName = txtSQLServerName.Text

        ' Uses And rather than AndAlso, so both conditions are evaluated. The database step runs
        ' only for the SQL Server choice with a non-empty server name. It gets the folder of the
        ' running assembly, and any exception it throws stops the save in the caller.
        If rdUseSQLServer.Checked And txtSQLServerName.Text <> "" Then
            CreateSQLDatabase(Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location))
        End If

    End Sub

    Private Sub SaveThermalData()
        clsOptions.Instance.ThermalSetBoardProperties = chkBoardProperties.Checked
        clsOptions.Instance.ThermalSetComponentProperties = chkComponentProperties.Checked
        ' Each grid is flattened into one string, using the column and row delimiters defined on
        ' clsOptions, and stored in that form.
        clsOptions.Instance.ThermalBoardProperties = CtlCustomProperties1.GetDelimitedStringFromContents(clsOptions.ThermalPropertyColumnDelimiter, clsOptions.ThermalPropertyRowDelimiter)
        clsOptions.Instance.ThermalComponentProperties = CtlCustomProperties2.GetDelimitedStringFromContents(clsOptions.ThermalPropertyColumnDelimiter, clsOptions.ThermalPropertyRowDelimiter)
    End Sub
#End Region

#Region "Tab control Methods"
    ''' <summary>
    ''' Each tab button selects a tab by index and sets HelpID, which both help handlers pass to
    ''' ShowCWHelp. Tab indexes do not follow button order; for example, PADS export is tab 14.
    ''' </summary>
    Private Sub btnGeneral_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGeneral.Click
        TabControl.SelectedTabIndex = 0
        HelpID = 810
    End Sub

    Private Sub btnIDFImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnIDFImport.Click
        TabControl.SelectedTabIndex = 1
        HelpID = 815
    End Sub

    Private Sub btnIDFExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnIDFExport.Click
        TabControl.SelectedTabIndex = 2
        HelpID = 820
    End Sub

    Private Sub btnPADSImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPADSImport.Click
        TabControl.SelectedTabIndex = 3
        HelpID = 825
    End Sub

    Private Sub btnPADSExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPADSExport.Click
        TabControl.SelectedTabIndex = 14
        HelpID = 826
    End Sub

    Private Sub btnProStep_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnProStep.Click
        TabControl.SelectedTabIndex = 15
        ' Runs after the tab switch, so the option states are refreshed each time this tab is
        ' opened.
        DisableEnableProStepOptions()
        HelpID = 845
    End Sub
    Private Sub btnCollaborationOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCollaborationOptions.Click
        ' Sets the same help id as the ProStep tab, 845, so both tabs open one help topic.
        TabControl.SelectedTabIndex = 17
        DisableEnableCollaborationOptions()
        HelpID = 845
    End Sub
    Private Sub btnSolidWorks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSolidWorks.Click
        TabControl.SelectedTabIndex = 4
        HelpID = 830
    End Sub

    Private Sub btnSWExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSWExport.Click
        TabControl.SelectedTabIndex = 12
        HelpID = 831
    End Sub

    Private Sub btnModels_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnModels.Click
        TabControl.SelectedTabIndex = 5
        HelpID = 835
    End Sub

    Private Sub btnFeatures_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFeatures.Click
        TabControl.SelectedTabIndex = 6
        HelpID = 850
    End Sub

    Private Sub btnWarnings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWarnings.Click
        TabControl.SelectedTabIndex = 7
        HelpID = 840
    End Sub

    Private Sub btnLibrary_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLibrary.Click
        TabControl.SelectedTabIndex = 8
        HelpID = 855
    End Sub

    ''' <summary>
    ''' Leaves HelpID unchanged, so help requested on this tab shows the topic of whichever tab was
    ''' selected before it.
    ''' </summary>
    Private Sub btnThermal_Click(sender As Object, e As EventArgs) Handles btnThermal.Click
        TabControl.SelectedTabIndex = 16 'thermal
    End Sub

    Private Sub btnPDM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPDM.Click
        TabControl.SelectedTabIndex = 13
        HelpID = 856
        ' DoEvents processes pending window messages, so the newly selected tab can paint before
        ' CheckVaultPath runs; the check only runs when the enterprise option is ticked.
        If chkUseEnterprise.Checked Then
            Application.DoEvents()
            CheckVaultPath()
        End If
    End Sub

    Private Sub btnDatabase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDatabase.Click
        TabControl.SelectedTabIndex = 9
        HelpID = 345
    End Sub

    Private Sub btnResources_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnResources.Click
        TabControl.SelectedTabIndex = 10
        HelpID = 320
    End Sub

    Private Sub btnCompare_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCompare.Click
        TabControl.SelectedTabIndex = 11
        HelpID = 349
    End Sub
#End Region

#Region "Menu buttons and other clicks"
    ''' <summary>
    ''' The title-bar help button and the help request both show the topic for the tab that was
    ''' selected last.
    ''' </summary>
    Private Sub frmOptions_HelpButtonClicked(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.HelpButtonClicked
        clsSWFunc.Instance.ShowCWHelp(Me, HelpID)
    End Sub

    Private Sub frmOptions_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        clsSWFunc.Instance.ShowCWHelp(Me, HelpID)
    End Sub

    ''' <summary>
    ''' Returns False at once if the browsed file does not exist. If it already is the user's admin
    ''' file, the user is marked as admin. Otherwise the file must pass IsBrowsedFileValid and is
    ''' then copied over the user's admin file. On success, the path is shown and written to the
    ''' registry, the controls are enabled to match admin status, and the form is reloaded.
    ''' </summary>
    Private Function UpdateAdminXML(ByVal BrowsedFile As String) As Boolean
        ' Builds the user's application-data subfolder path with a trailing separator, so the file
        ' name can be appended directly.
        Dim ApplicationDataFolder As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & IO.Path.DirectorySeparatorChar & "CircuitWorks" & IO.Path.DirectorySeparatorChar
        Dim InitialAdminFile As String = ApplicationDataFolder + "ecadoptAdmin.xml"
        Dim returnVal As Boolean = False

        If Not File.Exists(BrowsedFile) Then
            Return False
        End If

        '  Is this already the local file?
        If BrowsedFile = InitialAdminFile Then
            returnVal = True
            clsOptions.Instance.SetAsAdminUser(True)
        Else
            Dim swFn As clsSWFunc = clsSWFunc.Instance()
            Dim ValidWithDateCheck As Boolean = True

            If swFn.IsBrowsedFileValid(BrowsedFile, InitialAdminFile, ValidWithDateCheck) = True Then
                ' If no clsOptions instance exists yet, the copy is skipped and returnVal stays
                ' False.
                If clsOptions.HasInstance Then
                    returnVal = clsOptions.Instance.CopyAdminFileToUserLocation(BrowsedFile, InitialAdminFile)
                End If
            Else
                returnVal = False
            End If
        End If


        ' The HasInstance check keeps the UI updates from creating the options singleton when no
        ' instance exists.
        If returnVal = True AndAlso clsOptions.HasInstance Then
            txtAdminlocation.Text = BrowsedFile
            ToolTip1.SetToolTip(txtAdminlocation, BrowsedFile)
            clsSWFunc.Instance().SetRegistryKey("AdminFileName", BrowsedFile)

            EnableControls(clsOptions.Instance.IsAdminUser)

            Call LoadFormData()
        End If
        Return returnVal
    End Function

    ''' <summary>
    ''' If UpdateObjectWithFormData returns False, the sub exits and the dialog stays open;
    ''' otherwise the options are written out and the form closes.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim ret As Boolean = False
        Dim ApplicationDataFolder As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & IO.Path.DirectorySeparatorChar & "CircuitWorks" & IO.Path.DirectorySeparatorChar
        Dim InitialAdminFile As String = ApplicationDataFolder + "ecadoptAdmin.xml"
        Try
            ret = UpdateObjectWithFormData()
            If ret = False Then
                Exit Sub
            End If
            Dim adminLoc As String

            ' The admin file location comes from the registry key that UpdateAdminXML and
            ' btnReset_Click set, and only admin users write their options to it.
            adminLoc = clsSWFunc.Instance().GetRegistryKey("AdminFileName")

            If clsOptions.Instance.IsAdminUser Then
                clsOptions.Instance.Save(adminLoc)
            End If

            ' Copy on the shared options runs before the local options are saved, and the local
            ' Copy runs last.
            clsOptions.Instance.Copy()
            clsLocalOptions.Instance.Save()
            clsLocalOptions.Instance.Copy()
            Me.Close()
        Catch ex As Exception
            ' An exception at any step shows the full exception text and still closes the dialog,
            ' even if saving stopped partway.
            MessageBox.Show(langStr(&H18B, ex.ToString), ShortAppName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Runs the checks first, then the section savers. It returns True only if every saver
    ''' completes; a failed email check or any exception returns False.
    ''' </summary>
    Private Function UpdateObjectWithFormData() As Boolean

        Try
            ' check some things first.
            Select Case clsOptions.Instance.MatchNameBy
                Case 3, 4, 5
                    If cboSecondaryName.SelectedIndex <> 1 Then
                        MessageBox.Show(langStr(1039), AppName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                Case 0, 1, 2                    ' do nothing
                Case Else                    ' do nothing
            End Select

            ' Uses And, so both boxes are always evaluated, and the check runs only when both are
            ' ticked. Each entry split on semicolons must match the whole pattern. A space after a
            ' semicolon, or a trailing semicolon that leaves an empty last entry, therefore fails,
            ' and the first failing entry ends the save.
            If chkEmailBased.Checked And chkUseEDMD.Checked Then
                Dim expression As String
                ' Anchored at both ends: the local part must start and end with a letter or digit,
                ' each domain label likewise, and the final label must be 2 to 9 letters.
                expression = "^([0-9a-zA-Z]([-\.\w]*[0-9a-zA-Z])*@([0-9a-zA-Z][-\w]*[0-9a-zA-Z]\.)+[a-zA-Z]{2,9})$"
                'Validating email from a string having multiple emails seperated by ;
                Dim multipleAddresses() As String = Split(txtReceiverEmail.Text, ";", -1)

                For j As Integer = 0 To multipleAddresses.Length() - 1
                    If Not (Regex.IsMatch(multipleAddresses(j), expression)) Then
                        MessageBox.Show(langStr(1388), AppName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return False
                    End If
                Next

            End If

            ' Sections are written straight into the shared instances in this order. If a later
            ' one throws, for example a non-numeric warning field, the earlier ones stay applied
            ' while the error is shown, the method returns False and the dialog stays open.
            SaveGeneralData()
            SaveIDFImportData()
            SaveIDFExportData()
            SavePADSImportData()
            SavePADSExportData()
            SaveEDMDData()
            SaveCollaborationSpacesData()
            SaveSolidWorksData()
            SaveSolidWorksExportData()
            SaveModelsData()
            SaveFeaturesData()
            SaveWarningsData()
            SaveCompareData()
            SaveLibraryData()
            SavePDMData()
            SaveDatabaseTabData()
            SaveThermalData()

            Return True
        Catch ex As Exception
            ' Shows only the exception message. The False result makes btnOK_Click exit, so
            ' nothing is written to disk and the dialog stays open.
            MessageBox.Show(langStr(375, ex.Message), ShortAppName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' HandleFormCloseEvent always returns True, so the dialog always closes after the reload.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Dim ret As Boolean = True
        ret = HandleFormCloseEvent()
        If ret = True Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Reloads both singletons from storage, dropping any in-memory changes, including sections
    ''' applied before a failed save. ShowColourMsg is switched off while the form is refilled and
    ''' switched back on afterwards.
    ''' </summary>
    Private Function HandleFormCloseEvent() As Boolean
        clsOptions.Instance.Load()
        clsLocalOptions.Instance.Load()
        ShowColourMsg = False
        LoadFormData()
        ShowColourMsg = True
        Return True
    End Function

    Private Sub btnReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReset.Click
        ' Only Yes resets; No and Cancel both leave everything unchanged.
        If MessageBox.Show(langStr(&H18C), ShortAppName, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            clsOptions.Instance.ResetOptions()
            clsLocalOptions.Instance.ResetOptions()

            ' set back to current admin file.
            Dim InitialAdminFile As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & IO.Path.DirectorySeparatorChar & "CircuitWorks" & IO.Path.DirectorySeparatorChar & "ecadoptAdmin.xml"
            ' Points the registry back at the default admin file in the user's application-data
            ' folder, the same path that UpdateAdminXML and btnOK_Click build.
            clsSWFunc.Instance.SetRegistryKey("AdminFileName", InitialAdminFile)
            LoadFormData()
            ' Runs after LoadFormData with True, reloading the default thermal property grids.
            LoadThermalData(True) ' reload default props
        End If

    End Sub

    Private Sub btnResetFolders_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnResetFolders.Click
        If MessageBox.Show(langStr(&H18D), ShortAppName, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            ' Deletes every scheme in the local options, then refreshes the models tab from the
            ' result.
            clsLocalOptions.Instance.DeleteAllSchemes(True)
            LoadModelsData()
        End If

    End Sub

    Private Sub btnResetFeatures_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnResetFeatures.Click
        If MessageBox.Show(langStr(&H18E), ShortAppName, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            ' Resets all feature settings on the shared options, then rebuilds the colour list
            ' from them.
            clsOptions.Instance.ResetAllFeatures()
            Call InitColourList()
        End If
    End Sub

    Private Sub btnResetAll_Click(sender As Object, e As EventArgs) Handles btnResetAll.Click
        ' Clicking the button body opens its drop-down items in the same way as the arrow.
        btnResetAll.Expanded = True
    End Sub

    Private Sub btnSettings_Click(sender As Object, e As EventArgs) Handles btnSettings.Click
        btnSettings.Expanded = True
    End Sub

    ''' <summary>
    ''' The current library and temp paths are captured before anything is loaded, so choice 2 in
    ''' the update dialog can put them back after the file's values replace them.
    ''' </summary>
    Private Sub btnLoadSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoadSettings.Click
        Dim tempOptions As New clsOptions
        Dim DatabasePath, ComponentPath, OutlinePath, BoardPath, DecalsPath, PDMLocalPath, TempFolder, AsssyModelsPath, FiltersPath As String
        Try
            DatabasePath = clsLocalOptions.Instance.DatabasePath
            ComponentPath = clsLocalOptions.Instance.ComponentPath
            BoardPath = clsLocalOptions.Instance.BoardPath
            OutlinePath = clsLocalOptions.Instance.OutlinePath
            DecalsPath = clsLocalOptions.Instance.DecalsPath
            AsssyModelsPath = clsLocalOptions.Instance.AssyModelsPath
            FiltersPath = clsLocalOptions.Instance.FiltersPath
            PDMLocalPath = clsOptions.Instance.PDMLocalFolder
            TempFolder = Path.GetTempPath()
            Dim browseFile As New OpenFileDialog
            Dim showDialog As Boolean = False
            Dim selectedOption As Byte = 1
            browseFile.Multiselect = False
            browseFile.Title = langStr(2167)
            browseFile.Filter = "xml files (*.xml) |*.xml"
            browseFile.FilterIndex = 2
            browseFile.FileName = "ecadoptAdmin"
            If browseFile.ShowDialog() = DialogResult.OK Then
                Dim prevAdmin As Boolean = False
                ' False means the file could not be read or lacks one of the path elements, and
                ' the load stops. showDialog comes back True when any path in the file differs
                ' from the current one.
                If Not CheckComponentLibraryLocations(browseFile.FileName, showDialog) Then
                    MessageBox.Show(langStr(2102), AppName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return
                End If
                If showDialog Then
                    Dim loadSetting As New frmUpdateLibraryLocation()
                    loadSetting.ShowDialog()
                    ' UpdateStatus 0 cancels the load, and 2 keeps the current paths. When the
                    ' dialog is not shown, selectedOption stays 1 and the file's paths are used.
                    selectedOption = loadSetting.UpdateStatus
                    If selectedOption = 0 Then Return
                End If

                ' The file is read into tempOptions and copied onto the form. A False result sends
                ' the file through the older-format path below.
                prevAdmin = clsOptions.Instance.LoadHybridObject(tempOptions, browseFile.FileName)
                CopyFromHybridObject(tempOptions) 'copying to form

                If Not prevAdmin Then
                    ' Appends only the file name to the temp path; for example, a file chosen as
                    ' somewhere\opts.xml becomes the temp folder plus opts.xml.
                    TempFolder = TempFolder + browseFile.FileName.Substring(browseFile.FileName.LastIndexOf(IO.Path.DirectorySeparatorChar) + 1)
                    ' Overwrites any earlier temp copy, so the conversion below edits only the
                    ' copy and never the chosen file.
                    System.IO.File.Copy(browseFile.FileName, TempFolder, True) 'copying selected admin file to temp location
                    'calling previous admin loading
                    If Not CheckAndConvertOlderVersionFile(TempFolder) Then
                        MessageBox.Show(langStr(2102), AppName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Return
                    End If
                    prevAdmin = clsOptions.Instance.Load(TempFolder)
                    If Not prevAdmin Then 'old version load failed
                        MessageBox.Show(langStr(2102), AppName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Return
                    End If
                End If
                ' Writes the captured paths back over the values just loaded, and this happens
                ' before LoadFormData so the form shows the kept paths.
                If selectedOption = 2 Then 'retain paths
                    'change the form values to retain path
                    clsLocalOptions.Instance.DatabasePath = DatabasePath
                    clsLocalOptions.Instance.ComponentPath = ComponentPath
                    clsLocalOptions.Instance.BoardPath = BoardPath
                    clsLocalOptions.Instance.OutlinePath = OutlinePath
                    clsLocalOptions.Instance.DecalsPath = DecalsPath
                    clsOptions.Instance.PDMLocalFolder = PDMLocalPath
                    clsLocalOptions.Instance.AssyModelsPath = AsssyModelsPath
                    clsLocalOptions.Instance.FiltersPath = FiltersPath
                End If
                LoadFormData()
                LoadThermalData(True) 'reading default
            End If
        Catch ex As Exception
            ' Any failure ends the load with its error, leaving whatever the steps before the
            ' failure had already applied.
            MessageBox.Show(langStr(395, ex.Message), AppName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End Try
    End Sub
    ''' <summary>
    ''' Loads the XML and, in each ComponentType element's first child, replaces every "gt" with
    ''' "ct". The file is saved and True returned only when at least one value changed. It returns
    ''' False when nothing changed or when any step throws, for example an element with no child,
    ''' where FirstChild is Nothing.
    ''' </summary>
    Private Function CheckAndConvertOlderVersionFile(ByVal FileName As String) As Boolean
        Dim xmlDoc As New XmlDocument
        Dim xmlNodeList As XmlNodeList
        Dim nodeValue As String
        Dim xmlNode As XmlNode
        Dim nodeIndex As Integer = 0
        Dim isOlderVersion As Boolean = False
        Try
            xmlDoc.Load(FileName)
            xmlNodeList = xmlDoc.GetElementsByTagName("ComponentType")
            For nodeIndex = 0 To xmlNodeList.Count - 1 Step 1
                xmlNode = xmlNodeList(nodeIndex).FirstChild
                nodeValue = xmlNode.Value
                If nodeValue.Contains("gt") Then
                    isOlderVersion = True
                    ' Replace changes every occurrence within the value, not just the first.
                    nodeValue = nodeValue.Replace("gt", "ct")
                    xmlNode.Value = nodeValue
                End If
            Next
            If isOlderVersion Then
                xmlDoc.Save(FileName)
                Return True
            End If
        Catch ex As Exception
            Return False
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Compares seven path elements in the file, in a fixed order, with the current local paths.
    ''' The first difference sets showDialog True and returns True; if all match, showDialog is
    ''' False and the result is still True. A missing element makes the list index return Nothing,
    ''' so the next step throws and the result is False, with showDialog left unchanged.
    ''' </summary>
    Private Function CheckComponentLibraryLocations(ByVal FileName As String, ByRef showDialog As Boolean) As Boolean
        Dim xmlDoc As New Xml.XmlDocument
        Try
            xmlDoc.Load(FileName)
            ' Only the first DatabasePath element is read, and the comparison is an exact string
            ' match, so any difference in text counts as a change.
            If xmlDoc.GetElementsByTagName("DatabasePath")(0).FirstChild.Value <> clsLocalOptions.Instance.DatabasePath Then
                showDialog = True
                Return True
            End If
            If xmlDoc.GetElementsByTagName("ComponentPath")(0).FirstChild.Value <> clsLocalOptions.Instance.ComponentPath Then
                showDialog = True
                Return True
            End If
            If xmlDoc.GetElementsByTagName("BoardPath")(0).FirstChild.Value <> clsLocalOptions.Instance.BoardPath Then
                showDialog = True
                Return True
            End If
            If xmlDoc.GetElementsByTagName("OutlinePath")(0).FirstChild.Value <> clsLocalOptions.Instance.OutlinePath Then
                showDialog = True
                Return True
            End If
            If xmlDoc.GetElementsByTagName("DecalsPath")(0).FirstChild.Value <> clsLocalOptions.Instance.DecalsPath Then
                showDialog = True
                Return True
            End If
            If xmlDoc.GetElementsByTagName("AssyModelsPath")(0).FirstChild.Value <> clsLocalOptions.Instance.AssyModelsPath Then
                showDialog = True
                Return True
            End If
            If xmlDoc.GetElementsByTagName("FiltersPath")(0).FirstChild.Value <> clsLocalOptions.Instance.FiltersPath Then
                showDialog = True
                Return True
            End If

            showDialog = False
            Return True
        Catch
            Return False
        End Try
    End Function
#End Region

End Class
