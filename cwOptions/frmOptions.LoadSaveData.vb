Imports System.IO
Imports cwOPTDEF
Imports cwUDTDEF
Imports cwEDMDUDT
Imports cwLanguage.clsLanguage

Partial Public Class frmOptions
    Inherits DevComponents.DotNetBar.Office2007Form

#Region "Data Screen Loaders"

    ''' <summary>
    ''' Fills the combo lists before selecting anything, because setting SelectedIndex past the item
    ''' count throws ArgumentOutOfRangeException. The empty Catch would swallow that and skip every
    ''' later assignment in the method.
    ''' </summary>
    Private Sub LoadSolidWorksData()
        '--------------------------------------------------------------------------------------------------
        ' This subroutine loads the data into
        ' the SolidWORKS Options dialog based
        ' on the user's configuration for
        ' this particular application
        '--------------------------------------------------------------------------------------------------
        Dim tmpFT(3) As String
        ' VB bounds give upper indices, so tmpKO and tmpZero hold two items each, ExtArray three,
        ' and tmpFT four, which matches the FeatureTreeName codes 0 to 3 handled below.
        Dim tmpKO(1) As String
        Dim tmpZero(1) As String
        Dim ExtArray(2) As String

        Try
            'Populate choices
            tmpFT(0) = langStr(381)
            tmpFT(1) = langStr(382)
            tmpFT(2) = langStr(383)
            tmpFT(3) = langStr(384)
            tmpKO(0) = langStr(385)
            tmpKO(1) = langStr(386)
            tmpZero(0) = langStr(387)
            tmpZero(1) = langStr(388)
            ' Each extrude choice joins two localized strings as "first (second)". The third entry
            ' reuses the same first string as the first zero-height choice.
            ExtArray(0) = langStr(1603) + " (" + langStr(1529) + ")"
            ExtArray(1) = langStr(1527) + " (" + langStr(1529) + ")"
            ExtArray(2) = langStr(387) + " (" + langStr(1528) + ")"

            'Add them to the combo control
            With cboTreeDisplay
                ' Clearing first means that loading the tab again replaces the choices instead of
                ' appending a second copy.
                .Items.Clear()
                .Items.AddRange(tmpFT)
            End With

            With cboKeepouts
                .Items.Clear()
                .Items.AddRange(tmpKO)
            End With

            With cboZeroHeight
                .Items.Clear()
                .Items.AddRange(tmpZero)
            End With

            With cboExtrudes
                .Items.Clear()
                .Items.AddRange(ExtArray)
            End With

            'Display the last settings
            chkShowCreation.Checked = clsLocalOptions.Instance.ShowCreation
            ' ShowCreation above is the only setting here read from clsLocalOptions; the rest of
            ' this method reads clsOptions.
            chkConstrainGeometry.Checked = clsOptions.Instance.ConstrainGeometry
            chkFixComponents.Checked = clsOptions.Instance.FixComponents
            chkSetConfigurationToPart.Checked = clsOptions.Instance.SetConfigurationToPart
            chkSetInstanceSpecificConfiguration.Checked = clsOptions.Instance.UseInstanceConfig
            chkAddCWX.Checked = clsOptions.Instance.AddCWXtoComponent
            chkSaveProperties.Checked = clsOptions.Instance.AddComponentProperties
            txtPropPackageName.Text = clsOptions.Instance.PropPackageName
            txtPropPartNumber.Text = clsOptions.Instance.PropPartNumber
            txtPropCptHeight.Text = clsOptions.Instance.PropCompHeight
            ' Passes the saved flag to PropertiesDisplay only after the three property text boxes
            ' are filled, so the call sees the loaded values.
            PropertiesDisplay(chkSaveProperties.Checked)

            'Add/Update the templates options
            chkUseTemplates.Checked = clsOptions.Instance.UseTemplates
            txtPartTemplate.Text = clsOptions.Instance.PartTemplatePath
            txtAssemblyTemplate.Text = clsOptions.Instance.AssemblyTemplatePath
            ' TemplateDisplay gets the template flag after both template paths are filled, in the
            ' same order as the properties block above.
            TemplateDisplay(chkUseTemplates.Checked)

            ' Disabling all the options configuration for non Admin User
            If clsOptions.Instance.IsAdminUser = False Then
                ' For non-admin users these False calls come after the state-based calls above, so
                ' they are the last calls to both helpers on this path.
                PropertiesDisplay(False)
                TemplateDisplay(False)
            End If

            ' Codes 1 to 3 select the item with the same index. Any other code, such as 0, a
            ' negative value or 7, selects the first item.
            Select Case clsOptions.Instance.FeatureTreeName
                Case 1
                    cboTreeDisplay.SelectedIndex = 1
                Case 2
                    cboTreeDisplay.SelectedIndex = 2
                Case 3
                    cboTreeDisplay.SelectedIndex = 3
                Case Else
                    cboTreeDisplay.SelectedIndex = 0
            End Select

            ' The Boolean picks index 1 when keepouts are features and index 0 otherwise, matching
            ' the order of tmpKO.
            If clsOptions.Instance.KeepoutsAsFeatures Then
                cboKeepouts.SelectedIndex = 1
            Else
                cboKeepouts.SelectedIndex = 0
            End If

            ' False maps to index 0 and True to index 1, so both Boolean values are covered.
            Select Case clsOptions.Instance.ZeroHeightComponents
                Case False
                    cboZeroHeight.SelectedIndex = 0
                Case True
                    cboZeroHeight.SelectedIndex = 1
            End Select

            ' Codes 0 to 2 map straight to the three extrude choices. Any other code leaves
            ' SelectedIndex at -1 from the Items.Clear above, so nothing is shown as selected.
            Select Case clsOptions.Instance.ModelCopperFeaturesAs
                Case 0
                    cboExtrudes.SelectedIndex = 0
                Case 1
                    cboExtrudes.SelectedIndex = 1
                Case 2
                    cboExtrudes.SelectedIndex = 2
            End Select

            '----------------------------------------------------------------------
            rdoTopBottom.Checked = clsOptions.Instance.PADSOnlyTopAndBottomLayers
            ' rdoFull is set to the opposite of rdoTopBottom, so exactly one of the pair ends up
            ' checked whatever container they sit in.
            rdoFull.Checked = Not rdoTopBottom.Checked
            chkCreateTeardrops.Checked = clsOptions.Instance.PADSCreateTeardrops
            chkViaHoles.Checked = clsOptions.Instance.PADSCreateViaHoles

            'collaboration space related options
            chkSaveTo3dexperience.Checked = clsOptions.Instance.AutoSaveTo3dexperience

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Only SelectBoardFace 1 checks the prompt button; every other value checks rbDontPrompt. The
    ''' remaining export flags and the UCS name are copied as they are.
    ''' </summary>
    Private Sub LoadSolidWorksExportData()

        Try

            Select Case clsOptions.Instance.SelectBoardFace
                Case 1
                    rbPromptFace.Checked = True
                Case Else
                    rbDontPrompt.Checked = True
            End Select

            chkFeatureNameWarn.Checked = clsOptions.Instance.FeatureNamesWarning
            txtUCSName.Text = clsOptions.Instance.UCSName
            chkUseConfigNames.Checked = clsOptions.Instance.UseConfigNames
            chkIgnoreBelowBoard.Checked = clsOptions.Instance.IgnoreBelowBoardSurface
            chkIgnoreWithoutRefDes.Checked = clsOptions.Instance.IgnoreWithoutRefDes

        Catch
        End Try

    End Sub


    ''' <summary>
    ''' Clears the five combos first so that a reload does not duplicate items. It then fills and
    ''' selects each one from stored codes, and finally the folder-scheme list from clsLocalOptions.
    ''' </summary>
    Private Sub LoadModelsData()
        '--------------------------------------------------------------------------------------------------
        ' This subroutine loads the data into
        ' the SolidWORKS Options dialog based
        ' on the user's configuration for
        ' this particular application
        '--------------------------------------------------------------------------------------------------
        Dim tmpPrimaryName(1) As String
        Dim tmpTreeSortOrder(2) As String
        Dim tmpNameDelimiter(3) As String
        Dim tmpSecondaryName(3) As String

        Try
            'Clear the drop-down list boxes
            cboPrimaryName.Items.Clear()
            cboTreeSortOrder.Items.Clear()
            cboNameDelimiter.Items.Clear()
            cboSecondaryName.Items.Clear()
            cboOrientation.Items.Clear()

            'Collect the information from the database
            tmpPrimaryName(0) = langStr(383)
            tmpPrimaryName(1) = langStr(382)

            tmpTreeSortOrder(0) = langStr(1654)
            tmpTreeSortOrder(1) = langStr(954)
            tmpTreeSortOrder(2) = langStr(955)

            ' The first two delimiters are literal characters and the last two are localized
            ' strings. The stored NameDelimiter code 0 to 3 is used directly as the index into
            ' this order.
            tmpNameDelimiter(0) = "_"
            tmpNameDelimiter(1) = "-"
            tmpNameDelimiter(2) = langStr(1007)
            tmpNameDelimiter(3) = langStr(1008)

            tmpSecondaryName(0) = langStr(389)
            tmpSecondaryName(1) = langStr(390)
            tmpSecondaryName(2) = langStr(383)
            tmpSecondaryName(3) = langStr(382)

            'Add it to the dialog:Orientation
            Dim tmpOrientation() As String = {langStr(334), langStr(335), langStr(336)}
            cboOrientation.Items.AddRange(tmpOrientation)
            ' The stored orientation is offset by one: code 2 selects index 1 and code 3 selects
            ' index 2. Code 1 and any unknown code select index 0.
            Select Case clsOptions.Instance.Orientation
                Case 2
                    cboOrientation.SelectedIndex = 1
                Case 3
                    cboOrientation.SelectedIndex = 2
                Case Else
                    cboOrientation.SelectedIndex = 0
            End Select

            'Add it to the drop-down boxes
            cboPrimaryName.Items.AddRange(tmpPrimaryName)
            cboTreeSortOrder.Items.AddRange(tmpTreeSortOrder)
            cboNameDelimiter.Items.AddRange(tmpNameDelimiter)
            cboSecondaryName.Items.AddRange(tmpSecondaryName)

            If cboSecondaryName.SelectedIndex = 0 Then
                DisplaySecondaryName(False)
            Else
                DisplaySecondaryName(True)
            End If


            txtUserInvalidChars.Text = clsOptions.Instance.UserInvalidChars

            'Init the selected names
            Select Case clsOptions.Instance.PrimaryName
                ' Only PrimaryName 1 selects the second item. Every other code, including
                ' out-of-range ones, falls back to index 0.
                Case 1
                    cboPrimaryName.SelectedIndex = 1
                Case Else
                    cboPrimaryName.SelectedIndex = 0
            End Select

            Select Case clsOptions.Instance.TreeSortOrder
                ' The enum maps to the item order built above: eAscending is index 1, eDescending
                ' index 2, and eNone or anything else index 0. SaveGeneralData maps these indices
                ' back the same way.
                Case eTreeSortOrder.eAscending
                    cboTreeSortOrder.SelectedIndex = 1
                Case eTreeSortOrder.eDescending
                    cboTreeSortOrder.SelectedIndex = 2
                Case Else
                    cboTreeSortOrder.SelectedIndex = 0
            End Select

            Select Case clsOptions.Instance.NameDelimiter
                Case 1
                    cboNameDelimiter.SelectedIndex = 1
                Case 2
                    cboNameDelimiter.SelectedIndex = 2
                Case 3
                    cboNameDelimiter.SelectedIndex = 3
                Case Else
                    cboNameDelimiter.SelectedIndex = 0
            End Select

            ' Secondary-name codes 1 to 3 select the same index. For example, code 2 selects the
            ' third entry and code 9 selects index 0.
            Select Case clsOptions.Instance.SecondaryName
                Case 1
                    cboSecondaryName.SelectedIndex = 1
                Case 2
                    cboSecondaryName.SelectedIndex = 2
                Case 3
                    cboSecondaryName.SelectedIndex = 3
                Case Else
                    cboSecondaryName.SelectedIndex = 0
            End Select

            With clsLocalOptions.Instance
                '------------- Folder Scheme
                Dim SchemeName As String
                cboFolderScheme.Items.Clear()
                ' Walks the first nSchemes entries of Schemes. A scheme whose stored name is the
                ' literal "Default" is listed under a localized label instead.
                For i As Integer = 0 To .nSchemes - 1

                    SchemeName = .Schemes(i).Name
                    If SchemeName = "Default" Then SchemeName = langStr(1006)

                    cboFolderScheme.Items.Add(SchemeName)
                Next
                '------------- Current Folder Scheme
                If .CurrentSchemeName = "Default" Then
                    cboFolderScheme.Text = langStr(1006)
                Else
                    cboFolderScheme.Text = .CurrentSchemeName
                End If
            End With
            ' The local database path and its browse button are usable only when SQL Server is not
            ' in use.
            txtDatabasePath.Enabled = Not clsOptions.Instance.UseSQLServer
            btnOpenDatabase.Enabled = Not clsOptions.Instance.UseSQLServer

        Catch
        End Try

    End Sub

    Private Sub LoadFeaturesData()
        '--------------------------------------------------------------------------------------------------
        ' This subroutine loads the data into
        ' the Features Options dialog based
        ' on the user's configuration for
        ' this particular application
        '--------------------------------------------------------------------------------------------------

        Try
            'Load the color list
            InitColourList()

            ' Only codes 1 and 2 check a radio button. Any other value leaves both colour radios
            ' as they were before this call.
            Select Case clsOptions.Instance.ColourPartBy
                Case 1
                    rdColourByName.Checked = True
                Case 2
                    rdColourByNumber.Checked = True
            End Select

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Copies the warning texts and save prompts straight across, then turns the two numeric codes
    ''' into radio choices.
    ''' </summary>
    Private Sub LoadWarningsData()
        '--------------------------------------------------------------------------------------------------
        ' This subroutine loads the data into
        ' the Warnings Options dialog based
        ' on the user's configuration for
        ' this particular application
        '--------------------------------------------------------------------------------------------------

        Try
            'Processing steps
            txtComponentWarning.Text = clsOptions.Instance.NewComponentWarning
            txtHoleWarning.Text = clsOptions.Instance.HoleWarning
            txtOutlineWarning.Text = clsOptions.Instance.OutlineWarning
            txtTraceWarning.Text = clsOptions.Instance.TraceWarning
            txtPadWarning.Text = clsOptions.Instance.PadWarning
            txtAreaWarning.Text = clsOptions.Instance.AreaWarning
            txtNoteWarning.Text = clsOptions.Instance.NoteWarning

            chkBoardSave.Checked = clsOptions.Instance.PromptBoardSave
            chkComponentSave.Checked = clsOptions.Instance.PromptComponentSave

            ' SilhouetteEdges 1 means use edges and 2 means ignore. Every other value, including
            ' 0, checks the prompt option.
            Select Case clsOptions.Instance.SilhouetteEdges
                Case 1
                    rbUseEdges.Checked = True
                Case 2
                    rbIgnore.Checked = True
                Case Else
                    rbPrompt.Checked = True
            End Select

            ' Only ShowProgressMessages 1 limits the display to warnings. Any other value checks
            ' rbShowAll.
            Select Case clsOptions.Instance.ShowProgressMessages
                Case 1
                    rbShowWarnings.Checked = True
                Case Else
                    rbShowAll.Checked = True
            End Select

            chkPromptOnError.Checked = clsOptions.Instance.ShowErrorPrompt
        Catch
        End Try
    End Sub

    Private Sub LoadCompareData()
        '--------------------------------------------------------------------------------------------------
        ' This subroutine loads the data into
        ' the Compare Changes dialog based
        ' on the user's configuration for
        ' this particular application
        '--------------------------------------------------------------------------------------------------
        Try
            'Processing steps
            If clsOptions.Instance.IgnoreFilteredCpts Then
                rdExcluded.Checked = True
            Else
                rdIncluded.Checked = True
            End If

        Catch
        End Try
    End Sub


    ''' <summary>
    ''' Six match options are listed, and the stored MatchNameBy is used directly as the index. A
    ''' value of 6 or more would throw inside the Try, and then none of the later library settings
    ''' would load.
    ''' </summary>
    Private Sub LoadLibraryData()
        '--------------------------------------------------------------------------------------------------
        ' This subroutine loads the data into
        ' the Library Options dialog based
        ' on the user's configuration for
        ' this particular application
        '--------------------------------------------------------------------------------------------------
        Dim match(5) As String

        Try

            match(0) = langStr(391)
            match(1) = langStr(392)
            match(2) = langStr(393)
            match(3) = langStr(394)
            match(4) = langStr(1716)
            match(5) = langStr(1717)

            cboMatchLibrary.Items.Clear()
            cboMatchLibrary.Items.AddRange(match)

            ' CInt converts the stored value to an index, so the stored value must lie between 0
            ' and 5 to select a listed item.
            cboMatchLibrary.SelectedIndex = CInt(clsOptions.Instance.MatchNameBy)

            txtLibDelimiter.Text = clsOptions.Instance.FieldDelimiter
            chkDBIntegrity.Checked = clsOptions.Instance.ComponentLibrayIntegrity
            chkShowOffsets.Checked = clsOptions.Instance.ShowLibraryOffsets
            chkAddOnExport.Checked = clsOptions.Instance.AddOnExport
            chkVerifyComponents.Checked = clsOptions.Instance.VerifyComponentsInVault

            ' Overwrite2DCpts 2 means always overwrite and 1 means never. Every other value,
            ' including 0, checks the prompt option.
            If clsOptions.Instance.Overwrite2DCpts = 2 Then
                rdAlwaysOverwrite.Checked = True
            Else
                If clsOptions.Instance.Overwrite2DCpts = 1 Then
                    rdNeverOverwrite.Checked = True
                Else
                    rdPromptOverwrite.Checked = True
                End If
            End If

        Catch
        End Try
    End Sub

    Private Sub LoadPDMData()

        Try

            chkUseEnterprise.Checked = clsOptions.Instance.UseEnterprisePDM
            txtEnterpriseVault.Text = clsOptions.Instance.ENTVaultViewName
            ' The vault label and text box are enabled to match the checkbox state at load time
            ' only.
            lblEnterpriseVault.Enabled = chkUseEnterprise.Checked
            txtEnterpriseVault.Enabled = chkUseEnterprise.Checked

        Catch
        End Try

    End Sub

    Private Sub LoadDatabaseTabData()

        Try
            ' Both database radios are set from the single UseSQLServer flag, so exactly one of
            ' them is checked.
            rdUseSQLServer.Checked = clsOptions.Instance.UseSQLServer
            rdUseAccess.Checked = Not clsOptions.Instance.UseSQLServer
            txtSQLUserName.Text = clsOptions.Instance.SQLUser
            txtSQLPW.Text = clsOptions.Instance.SQLPassword
            txtSQLServerName.Text = clsOptions.Instance.SQLServerName
            chkSQLWinAuth.Checked = clsOptions.Instance.UseWindowsAuthentication
        Catch
        End Try
    End Sub

#End Region

#Region "Data Screen Savers"

    ''' <summary>
    ''' Has no Try, so an exception here leaves the method partway through with the earlier settings
    ''' already written. Settings go to both clsOptions and clsLocalOptions.
    ''' </summary>
    Private Sub SaveGeneralData()
        '--------------------------------------------------------------------------------------------------
        ' This subroutine saves the user's settings
        '--------------------------------------------------------------------------------------------------

        Select Case cboUnits.SelectedIndex
            ' Index 1 or 2 is stored as it is. Index 0, or -1 when nothing is selected, stores 0.
            Case 1
                clsOptions.Instance.DisplayUnits = 1
            Case 2
                clsOptions.Instance.DisplayUnits = 2
            Case Else
                clsOptions.Instance.DisplayUnits = 0
        End Select

        '----------------------filters related options-----------------------
        clsLocalOptions.Instance.ApplyFilters = chkApplyFilters.Checked
        clsLocalOptions.Instance.FiltersFile = txtFiltersFileLocation.Text

        '----------------------cwlite open file-----------------------------
        clsLocalOptions.Instance.OpenFileInCWlite = OpenFile_CW_lite.Checked

        '----------------------navigator features order--------------------------
        Select Case cboTreeSortOrder.SelectedIndex
            Case 1
                clsLocalOptions.Instance.TreeSortOrder = eTreeSortOrder.eAscending
            Case 2
                clsLocalOptions.Instance.TreeSortOrder = eTreeSortOrder.eDescending
            Case Else
                clsLocalOptions.Instance.TreeSortOrder = eTreeSortOrder.eNone
        End Select

        'navigator options
        clsLocalOptions.Instance.TreeDisplayPrimary = CByte(Me.cboPrimary.SelectedIndex)
        clsLocalOptions.Instance.TreeSortOrder = CByte(Me.cboTreeSortOrder.SelectedIndex)
        ' Each combo converted with CByte must have a selection, because CByte(-1) throws
        ' OverflowException and this method has no handler.
        clsLocalOptions.Instance.TreeDisplayDelimiter = CByte(Me.cboDelimiter.SelectedIndex)
        clsLocalOptions.Instance.TreeDisplaySecondary = CByte(Me.cboSecondary.SelectedIndex)

        clsLocalOptions.Instance.ReverseMouseWheelZoom = chkZoomRotation.Checked

        clsOptions.Instance.MoveComponents = chkMoveHoles.Checked

    End Sub


    ''' <summary>
    ''' Saves the IDF import options and then flattens the checked-list of source systems into a
    ''' single string in SourceSystems.
    ''' </summary>
    Private Sub SaveIDFImportData()

        Dim i As Integer
        Dim itm As Object
        Dim VarIDFSystem As String = ""

        '-----------------------------------------------------------------------------
        'save general

        clsOptions.Instance.SwapName = chkSwapName.Checked

        'save rbselect
        If rdNameOnly.Checked Then
            clsOptions.Instance.LinkIDFFilesByNameOnly = True
        Else
            clsOptions.Instance.LinkIDFFilesByNameOnly = False
        End If

        'save rbselect2
        If rbASCIIIDF.Checked Then
            ' Only the ASCII and JIS radios are tested. Any other state, including no radio
            ' checked, stores UTF-8.
            clsOptions.Instance.IDFEncoding = CWENCODING.cwASCII
        Else
            If rbJISIDF.Checked Then
                clsOptions.Instance.IDFEncoding = CWENCODING.cwJIS
            Else
                clsOptions.Instance.IDFEncoding = CWENCODING.cwUTF8
            End If
        End If

        Try
            ' Each item adds "|name,state", where state is the CheckState as an integer: 0 is
            ' unchecked, 1 checked and 2 indeterminate. For example, A checked and B unchecked
            ' build "|A,1|B,0".
            For i = 0 To clbSystems.Items.Count - 1

                itm = clbSystems.Items(i)
                VarIDFSystem = VarIDFSystem & "|" & itm.ToString & "," & CInt(clbSystems.GetItemCheckState(clbSystems.Items.IndexOf(itm)))
            Next


            ' Mid from position 2 drops the leading "|", so "|A,1|B,0" becomes "A,1|B,0". An empty
            ' list gives an empty string.
            clsOptions.Instance.SourceSystems = Mid(VarIDFSystem, 2)


        Catch
        End Try

    End Sub

    Private Sub SaveIDFExportData()

        '--------------------------------------------------------------------------------------------------
        ' This subroutine saves the user's settings
        '--------------------------------------------------------------------------------------------------
        Select Case cboExportUnits.SelectedIndex
            ' Uses the same mapping as DisplayUnits: index 1 or 2 is stored as it is, and anything
            ' else stores 0.
            Case 1
                clsOptions.Instance.ExportUnits = 1
            Case 2
                clsOptions.Instance.ExportUnits = 2
            Case Else
                clsOptions.Instance.ExportUnits = 0
        End Select

        ' These five values are stored as raw combo indices, so each list's item order defines the
        ' stored code. Each combo also needs a selection for CByte to succeed.
        clsOptions.Instance.LinearPrecision = CByte(cboExportPrec.SelectedIndex)
        clsOptions.Instance.ExportDelimiter = CByte(cboExportDelimiter.SelectedIndex)
        clsOptions.Instance.BlankFilename = CByte(cboExportBlankFilename.SelectedIndex)
        clsOptions.Instance.DefaultHoleOwner = CByte(cboHoleOwner.SelectedIndex)
        clsOptions.Instance.DefaultHoleType = CByte(cboHoleType.SelectedIndex)

    End Sub

    Private Sub SavePADSImportData()
        '--------------------------------------------------------------------------------------------------
        ' This subroutine saves the user's settings
        '--------------------------------------------------------------------------------------------------

        'save rbselect2
        If rbASCII.Checked Then
            ' Uses the same three-way rule as the IDF encoding: ASCII, then JIS, and UTF-8 for any
            ' other state.
            clsOptions.Instance.PADSEncoding = CWENCODING.cwASCII
        Else
            If rbJIS.Checked Then
                clsOptions.Instance.PADSEncoding = CWENCODING.cwJIS
            Else
                clsOptions.Instance.PADSEncoding = CWENCODING.cwUTF8
            End If
        End If

        clsOptions.Instance.PADSMountingHolePrefix = txtPADSHolePrefix.Text
        clsOptions.Instance.PADSSwapName = chkSwapPADS.Checked
        clsOptions.Instance.ShowMultipleLayerVias = chkViaMultipleLayer.Checked
        clsOptions.Instance.IgnoreDecal = chkIgnoreDecal.Checked

    End Sub

    Private Sub SavePADSExportData()
        '--------------------------------------------------------------------------------------------------
        ' This subroutine saves the user's settings
        '--------------------------------------------------------------------------------------------------

        Select Case cboPADSUnits.SelectedIndex
            ' The case order is not numeric, but the mapping is index 1 to Metric, 2 to Inch and 3
            ' to MicroInch. Index 0, or no selection, stores Mils.
            Case 2
                clsOptions.Instance.PADSExportUnits = PADSUNITS.Inch
            Case 3
                clsOptions.Instance.PADSExportUnits = PADSUNITS.MicroInch
            Case 1
                clsOptions.Instance.PADSExportUnits = PADSUNITS.Metric
            Case Else
                clsOptions.Instance.PADSExportUnits = PADSUNITS.Mils
        End Select

        clsOptions.Instance.PADSSwapNameExport = chkSwapPADSExport.Checked

    End Sub

    ''' <summary>
    ''' Writes the EDMD settings and makes sure the shared folder exists. If the folder changed, it
    ''' resets messaging on the new path.
    ''' </summary>
    Private Sub SaveEDMDData()
        Dim refresh As Boolean

        clsOptions.Instance.UseEDMD = chkUseEDMD.Checked

        ' Index and stored value differ: index 1 (millimetres) stores 2, index 2 (mils) stores 0,
        ' and index 0 or no selection stores 1.
        Select Case cboEDMDUnits.SelectedIndex
            Case 1
                clsOptions.Instance.EDMDExportUnits = 2
            Case 2
                clsOptions.Instance.EDMDExportUnits = 0
            Case Else
                clsOptions.Instance.EDMDExportUnits = 1
        End Select

        ' Index 0 stores 0. Any other index, including -1 for no selection, stores 1.
        Select Case cboEDMDDelimiter.SelectedIndex
            Case 0
                clsOptions.Instance.EDMDDelimiter = 0
            Case Else
                clsOptions.Instance.EDMDDelimiter = 1
        End Select

        ' Indices 0 to 2 map to the three XML versions in order. Any other index, including no
        ' selection, also stores eXMLv03.
        Select Case cboProStepVersion.SelectedIndex
            Case 0
                clsOptions.Instance.EDMDExportVersion = XMLVersions.eXMLv01
            Case 1
                clsOptions.Instance.EDMDExportVersion = XMLVersions.eXMLv02
            Case 2
                clsOptions.Instance.EDMDExportVersion = XMLVersions.eXMLv03
            Case Else
                clsOptions.Instance.EDMDExportVersion = XMLVersions.eXMLv03
        End Select

        clsOptions.Instance.EDMDOpenFiles = chkOpenProStepAutomatically.Checked
        clsOptions.Instance.EDMDAutoSync = chkSync.Checked

        'Save Comunication method
        If Not chkEmailBased.Checked Then
            clsOptions.Instance.EDMDCommunication = cwEDMDUDT.ECommunicationType.eDatabase
        Else
            clsOptions.Instance.EDMDCommunication = cwEDMDUDT.ECommunicationType.eEmailBased
        End If

        ' The old folder must be compared before the assignment below overwrites it; in the other
        ' order refresh could never become True.
        refresh = False    'Have we modified connection, this also rewrite the message flow
        ' The folder path is read from the text box's Tag, not its Text, so Tag must be set before
        ' saving, or ToString throws NullReferenceException.
        If clsOptions.Instance.EDMDSharedFolder <> txtSharedfolder.Tag.ToString Then
            refresh = True
        End If

        clsOptions.Instance.EDMDSharedFolder = txtSharedfolder.Tag.ToString
        Try

            ' A failure to create the folder is swallowed, and the new path has already been
            ' stored by then.
            If Not Directory.Exists(txtSharedfolder.Tag.ToString) Then
                Directory.CreateDirectory(txtSharedfolder.Tag.ToString)
            End If

        Catch
        End Try

        If refresh Then
            ' Runs after the new folder is stored, so Reset receives the updated path.
            cwEDMDUDT.Messaging.Reset(clsOptions.Instance.EDMDSharedFolder, True)
        End If

        'Saving File Format
        If rbIDX.Checked Then
            ' Only rbIDX gives IDX. Any other state, including no button checked, saves IDZ.
            clsOptions.Instance.EDMDFileFormat = FileFormatOption.eIDX
        Else
            clsOptions.Instance.EDMDFileFormat = FileFormatOption.eIDZ
        End If

        'Saving EDMD change handling
        If rbCreateNew.Checked Then
            ' Only rbCreateNew stores eCreateNew. Any other state stores eUpdate.
            clsOptions.Instance.EDMDChangeFiles = HandleChangeOption.eCreateNew
        Else
            clsOptions.Instance.EDMDChangeFiles = HandleChangeOption.eUpdate
        End If

        clsOptions.Instance.EDMDReceiverEmail = txtReceiverEmail.Text

        'Saving Visuals checkboxes
        clsOptions.Instance.EDMDAnimate = chkAnimate.Checked
        clsOptions.Instance.EDMDRotate = chkEDMDRotation.Checked
        clsOptions.Instance.EDMDCheckChangeInSW = chkChangeInSW.Checked
    End Sub

    ''' <summary>
    ''' Saves the search and collaboration flags, then rebuilds the stored list of collaboration
    ''' spaces from the list view.
    ''' </summary>
    Private Sub SaveCollaborationSpacesData()
        Select Case cbSearch.SelectedIndex
            Case 1
                clsOptions.Instance.searchCriterion = SearchCriterion.titleBased
            Case Else
                clsOptions.Instance.searchCriterion = SearchCriterion.nameBased
        End Select

        clsOptions.Instance.searchCriterion = CByte(cbSearch.SelectedIndex)
        clsOptions.Instance.UseGMTDateFormat = chkNewDateFormat.Checked
        clsOptions.Instance.UseParentChildAssociation = chkParentChildAssociation.Checked
        clsOptions.Instance.ShowCollaborationOptionUIPage = chkCollaborationOptionUIPage.Checked

        'saving collab spaces data
        clsOptions.Instance.CollabSpacesNames.Clear()
        For Each itm As ListViewItem In listCollabSpaces.Items
            ' The second column, SubItems(1), supplies the space name, so every row needs at least
            ' two sub-items. The row's check box becomes isIncluded.
            Dim pushItm As New clsCollabSpaces With {.CollabSpaceName = itm.SubItems(1).Text, .isIncluded = itm.Checked}
            clsOptions.Instance.CollabSpacesNames.Add(pushItm)
        Next
    End Sub

#End Region

End Class
