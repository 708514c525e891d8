' Fills the options form's controls from the shared option objects clsOptions.Instance and
' clsLocalOptions.Instance, with display text taken from langStr. LoadFormData runs one loader per
' area of the form in a fixed order. Most loaders first fill a drop-down list with localized
' entries and then turn a stored enum or number into a SelectedIndex, so the entries must be added
' before the index is set. Two loaders also write back to the options: the EDMD shared folder and
' the collaboration space list. EnableControls switches whole panels on or off, and LocalizeString
' supplies localized message box button captions.
Imports cwOPTDEF
Imports swCADFunc.clsSWFunc
Imports cwLanguage
Imports cwLanguage.clsLanguage
Imports cwEDMDUDT
Imports cwUDTDEF

Partial Public Class frmOptions
    Inherits DevComponents.DotNetBar.Office2007Form


    ''' <summary>
    ''' Handles the DotNetBar localization event for message box buttons. Only the Cancel, No, Yes
    ''' and OK keys are answered. Setting Handled makes the library use the langStr text, and any
    ''' other key keeps the library's own text.
    ''' </summary>
    Private Sub LocalizeString(ByVal sender As System.Object, ByVal e As DevComponents.DotNetBar.LocalizeEventArgs)
        If e.Key = DevComponents.DotNetBar.LocalizationKeys.MessageBoxCancelButton Then
            e.LocalizedValue = langStr(719)
            e.Handled = True
        ElseIf e.Key = DevComponents.DotNetBar.LocalizationKeys.MessageBoxNoButton Then
            e.LocalizedValue = langStr(734)
            e.Handled = True
        ElseIf e.Key = DevComponents.DotNetBar.LocalizationKeys.MessageBoxYesButton Then
            e.LocalizedValue = langStr(732)
            e.Handled = True
        ElseIf e.Key = DevComponents.DotNetBar.LocalizationKeys.MessageBoxOkButton Then
            e.LocalizedValue = langStr(724)
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Sets Enabled on each listed label, combo box, group and tab panel to the same value. Turning
    ''' off a panel or group also turns off the controls inside it, so a few assignments cover whole
    ''' tabs.
    ''' </summary>
    Private Sub EnableControls(ByVal bEnable As Boolean)

        'turn off tabs
        Me.lblDisplayUnits.Enabled = bEnable
        Me.cboUnits.Enabled = bEnable
        Me.chkMoveHoles.Enabled = bEnable

        Me.TabControlPanel12.Enabled = bEnable
        Me.TabControlPanel3.Enabled = bEnable
        Me.TabControlPanel13.Enabled = bEnable
        Me.TabControlPanel15.Enabled = bEnable
        Me.TabControlPanel16.Enabled = bEnable
        Me.chkConstrainGeometry.Enabled = bEnable
        Me.chkFixComponents.Enabled = bEnable
        Me.chkSetConfigurationToPart.Enabled = bEnable
        Me.chkSetInstanceSpecificConfiguration.Enabled = bEnable
        Me.chkAddCWX.Enabled = bEnable
        Me.chkSaveProperties.Enabled = bEnable
        Me.chkUseTemplates.Enabled = bEnable
        Me.lblTree.Enabled = bEnable
        Me.cboTreeDisplay.Enabled = bEnable
        Me.lblKeepIn.Enabled = bEnable
        Me.cboKeepouts.Enabled = bEnable
        Me.lblExtrudes.Enabled = bEnable
        Me.cboExtrudes.Enabled = bEnable
        Me.lblZeroHeight.Enabled = bEnable
        Me.cboZeroHeight.Enabled = bEnable
        Me.gpConductiveLayers.Enabled = bEnable

        Me.TabControlPanel11.Enabled = bEnable
        Me.gbNameNewParts.Enabled = bEnable
        Me.gbOrientation.Enabled = bEnable
        Me.gpPreview.Enabled = bEnable
        Me.gpModel.Enabled = bEnable
        Me.gpColour.Enabled = bEnable
        Me.TabControlPanel7.Enabled = bEnable
        Me.TabControlPanel9.Enabled = bEnable
        Me.TabControlPanel10.Enabled = bEnable
        Me.TabControlPanel17.Enabled = bEnable
        Me.TabControlPanel14.Enabled = bEnable
        Me.TabControlPanel18.Enabled = bEnable

        Me.Panel1.Enabled = bEnable
        Me.btnResetAll.Enabled = bEnable
        Me.btnSettings.Enabled = bEnable

    End Sub

    ''' <summary>
    ''' The loaders share one Try, so an exception that reaches here stops every later loader and
    ''' shows language entry 375 with the exception text. Several loaders catch their own exceptions
    ''' silently, so only failures from the loaders without a Try, or from code outside their Try,
    ''' reach this handler.
    ''' </summary>
    Private Sub LoadFormData()
        ' Load tree data
        Try
            LoadGeneralData()
            LoadIDFImportData()
            LoadIDFExportData()
            LoadPADSImportData()
            LoadPADSExportData()
            LoadEDMDData()
            LoadCollaborationOptionsData()
            LoadSolidWorksData()
            LoadSolidWorksExportData()
            LoadModelsData()
            LoadFeaturesData()
            LoadWarningsData()
            LoadCompareData()
            LoadLibraryData()
            LoadPDMData()
            LoadDatabaseTabData()
            ' False means the stored thermal values are loaded rather than the defaults.
            LoadThermalData(False)
        Catch ex As Exception
            MessageBox.Show(langStr(375, ex.ToString), ShortAppName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' A VB array declared as arr(n) holds n+1 entries, so these lists have 2, 3, 2, 3, 6 and 3
    ''' entries. The empty Catch means any exception skips the remaining assignments without a
    ''' message.
    ''' </summary>
    Private Sub LoadGeneralData()
        ' loads the general tab information, tree display, units etc
        Dim arrUnits(1) As String
        Dim arrPriority(2) As String
        Dim arrFormats(1) As String
        Dim arrTreeSortOrder(2) As String
        Dim arrTreeDelimiter(5) As String
        Dim arrTreeSecondaryOrder(2) As String

        Try
            ' ======================= DISPLAY UNIT VALUES =================================
            arrUnits(0) = langStr(1244)
            arrUnits(1) = langStr(1151)  '"Mils"

            arrPriority(0) = langStr(376) '"None"
            arrPriority(1) = langStr(377) '"Component References Only"
            arrPriority(2) = langStr(378) '"Top Level Component with Multiple Instances"

            chkApplyFilters.Checked = clsLocalOptions.Instance.ApplyFilters
            txtFiltersFileLocation.Text = clsLocalOptions.Instance.FiltersFile
            ' Called after the checkbox is loaded, so it receives the stored ApplyFilters value.
            ApplyFiltersDisplay(chkApplyFilters.Checked)


            arrFormats(0) = langStr(383)  'SOLIDWORKS
            arrFormats(1) = langStr(382) 'SOLIDEDGE

            arrTreeSortOrder(0) = langStr(1654)
            arrTreeSortOrder(1) = langStr(954)
            arrTreeSortOrder(2) = langStr(955)

            arrTreeDelimiter(0) = "_"
            arrTreeDelimiter(1) = "-"
            arrTreeDelimiter(2) = "( )"
            arrTreeDelimiter(3) = "[ ]"
            arrTreeDelimiter(4) = langStr(1007)
            arrTreeDelimiter(5) = langStr(1008)

            arrTreeSecondaryOrder(0) = langStr(421) '"None"
            arrTreeSecondaryOrder(1) = langStr(383)  'SOLIDWORKS
            arrTreeSecondaryOrder(2) = langStr(382) 'SOLIDEDGE


            ' Each list is cleared before AddRange, so loading the form again does not duplicate
            ' its entries.
            cboUnits.Items.Clear()
            cboPrimary.Items.Clear()
            cboTreeSortOrder.Items.Clear()
            cboDelimiter.Items.Clear()
            cboSecondary.Items.Clear()

            cboUnits.Items.AddRange(arrUnits)
            cboPrimary.Items.AddRange(arrFormats)
            cboTreeSortOrder.Items.AddRange(arrTreeSortOrder)
            cboDelimiter.Items.AddRange(arrTreeDelimiter)
            cboSecondary.Items.AddRange(arrTreeSecondaryOrder)

            Select Case clsOptions.Instance.DisplayUnits
                Case CwLmDisplayUnit.eMM
                    Me.cboUnits.SelectedIndex = 1
                Case CwLmDisplayUnit.eINCH
                    Me.cboUnits.SelectedIndex = 2
                Case Else
                    Me.cboUnits.SelectedIndex = 0
            End Select


            ' A stored value of 1 selects the second format entry, and any other value selects the
            ' first.
            Select Case clsLocalOptions.Instance.TreeDisplayPrimary
                Case 1
                    Me.cboPrimary.SelectedIndex = 1
                Case Else
                    Me.cboPrimary.SelectedIndex = 0
            End Select


            ' eAscending selects index 1 and eDescending index 2; any other value shows the first entry.
            Select Case clsLocalOptions.Instance.TreeSortOrder
                Case eTreeSortOrder.eAscending
                    Me.cboTreeSortOrder.SelectedIndex = 1
                Case eTreeSortOrder.eDescending
                    Me.cboTreeSortOrder.SelectedIndex = 2
                Case Else
                    Me.cboTreeSortOrder.SelectedIndex = 0
            End Select

            ' The order of cases matches the order of arrTreeDelimiter, for example eBrackets
            ' gives index 3, which is "[ ]". Unrecognized values fall back to the underscore at
            ' index 0.
            Select Case clsLocalOptions.Instance.TreeDisplayDelimiter
                Case eDelimeter.eDash
                    Me.cboDelimiter.SelectedIndex = 1
                Case eDelimeter.eParentheses
                    Me.cboDelimiter.SelectedIndex = 2
                Case eDelimeter.eBrackets
                    Me.cboDelimiter.SelectedIndex = 3
                Case eDelimeter.eParentCheck
                    Me.cboDelimiter.SelectedIndex = 4
                Case eDelimeter.eBracketCheck
                    Me.cboDelimiter.SelectedIndex = 5
                Case Else 'eUnderscore
                    Me.cboDelimiter.SelectedIndex = 0
            End Select

            ' The values 0, 1 and 2 map directly to None and the two formats. Anything else is
            ' shown as None.
            Select Case clsLocalOptions.Instance.TreeDisplaySecondary
                Case 1
                    Me.cboSecondary.SelectedIndex = 1
                Case 2
                    Me.cboSecondary.SelectedIndex = 2
                Case Else
                    Me.cboSecondary.SelectedIndex = 0
            End Select
            chkZoomRotation.Checked = clsLocalOptions.Instance.ReverseMouseWheelZoom

            Me.chkMoveHoles.Checked = clsOptions.Instance.MoveComponents
            Me.OpenFile_CW_lite.Checked = clsLocalOptions.Instance.OpenFileInCWlite

        Catch

        End Try
    End Sub

    ''' <summary>
    ''' The radio buttons are set outside the Try, so an exception there reaches LoadFormData. Only
    ''' the source system list below is guarded.
    ''' </summary>
    Private Sub LoadIDFImportData()
        ' Load IDF info

        Me.chkSwapName.Checked = clsOptions.Instance.SwapName

        ' Only the button for the stored choice is set to True.
        If clsOptions.Instance.LinkIDFFilesByNameOnly = True Then
            Me.rdNameOnly.Checked = True
        Else
            Me.rdNameNumber.Checked = True
        End If
        ' IDF Encoding
        Select Case clsOptions.Instance.IDFEncoding
            Case CwLmFileEncoding.eIDF_JIS
                Me.rbJISIDF.Checked = True
            Case CwLmFileEncoding.eIDF_EUROPE
                Me.rbEuropeIDF.Checked = True
            Case Else
                Me.rbASCIIIDF.Checked = True
        End Select


        clbSystems.Items.Clear()
        Dim tmpStr() As String
        Dim tmpItem() As String

        Try
            ' SourceSystems holds entries separated by "|", each written as "name,flag". Every
            ' "Unknown" is replaced by language entry 949 before splitting. For example,
            ' "ABC,True|Unknown,False" gives ABC checked and the entry 949 text unchecked. CBool
            ' must accept the flag text.
            tmpStr = Split(Replace(clsOptions.Instance.SourceSystems, "Unknown", langStr(949)), "|", -1, CompareMethod.Text)
            For i As Integer = 0 To UBound(tmpStr)
                tmpItem = Split(tmpStr(i), ",", -1, CompareMethod.Text)
                ' An entry without a comma fails on tmpItem(1), and the empty Catch ends the loop
                ' there. Entries added before that point stay in the list.
                clbSystems.Items.Add(tmpItem(0), CBool(tmpItem(1)))
            Next

        Catch ex As Exception
        End Try


    End Sub

    ''' <summary>
    ''' The lists hold 3 units, 9 precisions, 2 delimiters, 2 blank-filename choices, 3 hole owners
    ''' and 5 hole types. Every index chosen below must fall inside these counts.
    ''' </summary>
    Private Sub LoadIDFExportData()
        ' export IDf info

        Dim arrUnits(2) As String
        Dim arrExportPrecision(8) As String
        Dim arrExportDelimit(1) As String
        Dim arrBlank(1) As String
        Dim arrHoleOwner(2) As String
        Dim arrHoleType(4) As String

        Try
            'set up arrays for drop down lists
            arrUnits(0) = langStr(1244) '"Same as SOLIDWORKS"
            arrUnits(1) = langStr(1291) '"Millimetres"
            arrUnits(2) = langStr(1151)  '"Mils"


            '  Dropdown list for export precision
            arrExportPrecision(0) = "0"
            arrExportPrecision(1) = "0.0"
            arrExportPrecision(2) = "0.00"
            arrExportPrecision(3) = "0.000"
            arrExportPrecision(4) = "0.0000"
            arrExportPrecision(5) = "0.00000"
            arrExportPrecision(6) = "0.000000"
            arrExportPrecision(7) = "0.0000000"
            arrExportPrecision(8) = "0.00000000"

            arrHoleOwner(0) = langStr(1030) '"None"
            arrHoleOwner(1) = langStr(439)  '"ECAD"
            arrHoleOwner(2) = langStr(1031) '"MCAD"

            arrHoleType(0) = langStr(447)  '"Agnostic"
            arrHoleType(1) = langStr(444)  '"NPTH"
            arrHoleType(2) = langStr(446)  '"PTH"
            arrHoleType(3) = langStr(443)  '"BoardHole"
            arrHoleType(4) = langStr(445)  '"ComponentHole

            'set the delimiter
            arrExportDelimit(0) = ". " & langStr(1012) '"Period"
            arrExportDelimit(1) = ", " & langStr(1013) '"Comma"

            'set the blank filename
            arrBlank(0) = langStr(379) '"Same as part number"
            arrBlank(1) = langStr(380) '"Use default blank text" 

            cboExportPrec.Items.Clear()
            cboExportPrec.Items.AddRange(arrExportPrecision)

            cboExportDelimiter.Items.Clear()
            cboExportDelimiter.Items.AddRange(arrExportDelimit)

            cboExportBlankFilename.Items.Clear()
            cboExportBlankFilename.Items.AddRange(arrBlank)

            cboHoleType.Items.Clear()
            cboHoleType.Items.AddRange(arrHoleType)


            cboHoleOwner.Items.Clear()
            cboHoleOwner.Items.AddRange(arrHoleOwner)

            cboExportUnits.Items.Clear()
            cboExportUnits.Items.AddRange(arrUnits)


            ' ECAD selects index 1 and MCAD index 2, and any other owner selects None.
            Select Case clsOptions.Instance.DefaultHoleOwner
                Case CwLmHoleOwner.eHole_HOLE_OWNER_ECAD


                    Me.cboHoleOwner.SelectedIndex = 1
                Case CwLmHoleOwner.eHole_HOLE_OWNER_MCAD
                    Me.cboHoleOwner.SelectedIndex = 2

                Case Else
                    Me.cboHoleOwner.SelectedIndex = 0
            End Select


            ' The cases follow the order of arrHoleType, and an unrecognized type shows the first
            ' entry.
            Select Case clsOptions.Instance.DefaultHoleType
                Case CwLmHoleType.eHole_HOLE_NPTH
                    Me.cboHoleType.SelectedIndex = 1
                Case CwLmHoleType.eHole_HOLE_PTH
                    Me.cboHoleType.SelectedIndex = 2
                Case CwLmHoleType.eHole_HOLE_BOARD
                    Me.cboHoleType.SelectedIndex = 3
                Case CwLmHoleType.eHole_HOLE_COMPONENT
                    Me.cboHoleType.SelectedIndex = 4

                Case Else
                    Me.cboHoleType.SelectedIndex = 0
            End Select

            ' eMM selects index 1 and eINCH index 2. Other values show the first entry.
            Select Case clsOptions.Instance.ExportUnits
                Case CwLmDisplayUnit.eMM
                    Me.cboExportUnits.SelectedIndex = 1
                Case CwLmDisplayUnit.eINCH
                    Me.cboExportUnits.SelectedIndex = 2
                Case Else
                    Me.cboExportUnits.SelectedIndex = 0
            End Select

            ' The stored numbers are used as indices directly, for example LinearPrecision 3
            ' selects "0.000". A value outside the list raises an error, and the empty Catch then
            ' leaves the delimiter and blank-filename lists unselected.
            Me.cboExportPrec.SelectedIndex = CInt(clsOptions.Instance.LinearPrecision)
            Me.cboExportDelimiter.SelectedIndex = CInt(clsOptions.Instance.ExportDelimiter)

            ' Index 0 uses the part number and index 1 uses the default blank text.
            Me.cboExportBlankFilename.SelectedIndex = CInt(clsOptions.Instance.BlankFilename)
        Catch

        End Try

    End Sub

    Private Sub LoadPADSImportData()
        ' Load PADS import info
        Try
            ' PADS Encoding
            Select Case clsOptions.Instance.PADSEncoding
                Case CwLmFileEncoding.ePADS_JIS
                    Me.rbJIS.Checked = True
                Case CwLmFileEncoding.ePADS_EUROPE
                    Me.rbEurope.Checked = True
                Case Else
                    Me.rbASCII.Checked = True
            End Select


            Me.txtPADSHolePrefix.Text = clsOptions.Instance.PADSMountingHolePrefix
            Me.chkSwapPADS.Checked = clsOptions.Instance.PADSSwapName

            Me.chkViaMultipleLayer.Checked = clsOptions.Instance.ShowMultipleLayerVias
            Me.chkIgnoreDecal.Checked = clsOptions.Instance.IgnoreDecal

        Catch

        End Try

    End Sub

    ''' <summary>
    ''' No Try here, so a failure goes up to LoadFormData and stops the loaders that run after this
    ''' one.
    ''' </summary>
    Private Sub LoadPADSExportData()

        Dim arrPADSUnits(3) As String


        arrPADSUnits(0) = langStr(1244) ' "Same as SOLIDWORKS"
        arrPADSUnits(1) = langStr(1291) ' "Millimetres"
        arrPADSUnits(2) = langStr(1151) '"Mils"
        arrPADSUnits(3) = langStr(1292) '"Tenth Mils"

        cboPADSUnits.Items.Clear()
        cboPADSUnits.Items.AddRange(arrPADSUnits)


        ' eMil selects index 1, eTen_Mils index 2 and eMm index 3. Any other value shows the first
        ' entry.
        Select Case clsOptions.Instance.PADSExportUnits
            Case CwPADSDisplayUnit.eMil
                Me.cboPADSUnits.SelectedIndex = 1
            Case CwPADSDisplayUnit.eTen_Mils
                Me.cboPADSUnits.SelectedIndex = 2

            Case CwPADSDisplayUnit.eMm
                Me.cboPADSUnits.SelectedIndex = 3
            Case Else
                Me.cboPADSUnits.SelectedIndex = 0
        End Select

        Me.chkSwapPADSExport.Checked = clsOptions.Instance.PADSSwapNameExport

    End Sub
    ''' <summary>
    ''' When fromDefaults is True, the stored thermal settings are ignored: both checkboxes are
    ''' cleared and both tables take their default contents.
    ''' </summary>
    Private Sub LoadThermalData(Optional ByVal fromDefaults As Boolean = False)

        If fromDefaults = False Then
            Me.chkBoardProperties.Checked = clsOptions.Instance.ThermalSetBoardProperties
            Me.chkComponentProperties.Checked = clsOptions.Instance.ThermalSetComponentProperties
        Else
            Me.chkBoardProperties.Checked = False
            Me.chkComponentProperties.Checked = False

        End If

        ' The first control is set up as the board table and the second as the component table.
        ' IsBoard is assigned before the columns are populated, so it is already set during that
        ' call.
        Me.CtlCustomProperties1.IsBoard = True
        Me.CtlCustomProperties1.PopulateTableColumnsFromDefaults()
        Me.CtlCustomProperties2.IsBoard = False
        Me.CtlCustomProperties2.PopulateTableColumnsFromDefaults()
        ' Stored rows are used only when the saved string is non-empty and defaults were not
        ' requested. The saved string is split with the clsOptions column and row delimiters.
        ' Otherwise the default contents are loaded, with True for the board table and False for
        ' the component table.
        If clsOptions.Instance.ThermalBoardProperties <> "" And fromDefaults = False Then
            Me.CtlCustomProperties1.PopulateTableByDelimitedString(clsOptions.Instance.ThermalBoardProperties, clsOptions.ThermalPropertyColumnDelimiter, clsOptions.ThermalPropertyRowDelimiter)
        Else
            Me.CtlCustomProperties1.PopulateTableContentsFromDefaults(True)
        End If

        If clsOptions.Instance.ThermalComponentProperties <> "" And fromDefaults = False Then
            Me.CtlCustomProperties2.PopulateTableByDelimitedString(clsOptions.Instance.ThermalComponentProperties, clsOptions.ThermalPropertyColumnDelimiter, clsOptions.ThermalPropertyRowDelimiter)
        Else
            Me.CtlCustomProperties2.PopulateTableContentsFromDefaults(False)
        End If

    End Sub
    ''' <summary>
    ''' No Try here, so an exception reaches LoadFormData and stops the loaders after it.
    ''' </summary>
    Private Sub LoadEDMDData()

        Dim arrProStepVersion(2) As String
        Dim arrExportUnits(2) As String
        Dim arrEDMDDelimiter(1) As String


        chkUseEDMD.Checked = clsOptions.Instance.UseEDMD
        arrExportUnits(0) = langStr(1244)
        arrExportUnits(1) = langStr(1291)
        arrExportUnits(2) = langStr(1151)

        cboEDMDUnits.Items.Clear()
        cboEDMDUnits.Items.AddRange(arrExportUnits)

        ' eMm selects index 1 and eMil index 2. Any other value shows the first entry.
        Select Case clsOptions.Instance.EDMDExportUnits
            Case CWEDMDDisplayUnits.eMil
                Me.cboEDMDUnits.SelectedIndex = 2

            Case CWEDMDDisplayUnits.eMm
                Me.cboEDMDUnits.SelectedIndex = 1

            Case Else
                Me.cboEDMDUnits.SelectedIndex = 0
        End Select

        'set the delimiter
        arrEDMDDelimiter(0) = ". " & langStr(1012)
        arrEDMDDelimiter(1) = ", " & langStr(1013)

        cboEDMDDelimiter.Items.Clear()
        cboEDMDDelimiter.Items.AddRange(arrEDMDDelimiter)

        ' 0 selects the period entry, and every other stored value selects the comma.
        Select Case clsOptions.Instance.EDMDDelimiter
            Case 0
                Me.cboEDMDDelimiter.SelectedIndex = 0
            Case Else
                Me.cboEDMDDelimiter.SelectedIndex = 1
        End Select

        'set the ProStep Version 
        arrProStepVersion(0) = "v 1.2"
        arrProStepVersion(1) = "v 2.0"
        arrProStepVersion(2) = "v 3.0"

        cboProStepVersion.Items.Clear()
        cboProStepVersion.Items.AddRange(arrProStepVersion)

        ' Unlike most lists in this form, an unrecognized version falls back to the last entry, v
        ' 3.0, rather than the first.
        Select Case clsOptions.Instance.EDMDExportVersion
            Case ProStepVersion.eVersionOneDotTwo
                Me.cboProStepVersion.SelectedIndex = 0
            Case ProStepVersion.eVersionTwo
                Me.cboProStepVersion.SelectedIndex = 1
            Case ProStepVersion.eVersionThree
                Me.cboProStepVersion.SelectedIndex = 2
            Case Else
                Me.cboProStepVersion.SelectedIndex = 2
        End Select


        chkOpenProStepAutomatically.Checked = clsOptions.Instance.EDMDOpenFiles
        chkSync.Checked = clsOptions.Instance.EDMDAutoSync
        ' Only eFileTransfer leaves the email box clear. Every other transfer value checks it.
        If clsOptions.Instance.EDMDCommunication = eEMDMDTransfer.eFileTransfer Then
            chkEmailBased.Checked = False
        Else
            chkEmailBased.Checked = True
        End If

        ' This rewrites the stored option itself, not just the text box. Contains and Replace are
        ' case-sensitive, so only "SolidWorks" or, when that is absent, "solidworks" is changed.
        ' For example, "C:\SolidWorks\Share" becomes "C:\SOLIDWORKS\Share", while other casings
        ' are left unchanged.
        If clsOptions.Instance.EDMDSharedFolder.Contains("SolidWorks") Then
            clsOptions.Instance.EDMDSharedFolder = clsOptions.Instance.EDMDSharedFolder.Replace("SolidWorks", "SOLIDWORKS")
        ElseIf clsOptions.Instance.EDMDSharedFolder.Contains("solidworks") Then
            clsOptions.Instance.EDMDSharedFolder = clsOptions.Instance.EDMDSharedFolder.Replace("solidworks", "SOLIDWORKS")
        End If
        Me.txtSharedfolder.Text = clsOptions.Instance.EDMDSharedFolder
        ' Tag keeps the folder as loaded, separate from the Text the user may edit.
        Me.txtSharedfolder.Tag = clsOptions.Instance.EDMDSharedFolder


        txtReceiverEmail.Text = clsOptions.Instance.EDMDReceiverEmail


        chkAnimate.Checked = clsOptions.Instance.EDMDAnimate
        chkEDMDRotation.Checked = clsOptions.Instance.EDMDRotate
        chkChangeInSW.Checked = clsOptions.Instance.EDMDCheckChangeInSW
        If clsOptions.Instance.EDMDFileFormat = eProStepFileFormat.eIDXFormat Then
            Me.rbIDX.Checked = True
        Else
            Me.rbIDZ.Checked = True
        End If

        If clsOptions.Instance.EDMDChangeFiles = eProStepIDZChangeFile.eCreateNewFile Then
            Me.rbCreateNew.Checked = True
        Else
            Me.rbAddtoFile.Checked = True
        End If

        ' Called after every EDMD control above has its loaded value.
        DisableEnableProStepOptions()

    End Sub

    Private Sub LoadCollaborationOptionsData()

        Dim arrSearchCriteria(1) As String

        arrSearchCriteria(0) = langStr(3118)
        arrSearchCriteria(1) = langStr(3119)

        cbSearch.Items.Clear()
        cbSearch.Items.AddRange(arrSearchCriteria)

        ' eEcadComponent selects the second criterion, and all other values select the first.
        Select Case clsOptions.Instance.searchCriterion
            Case eSearchCriterion.eEcadComponent
                Me.cbSearch.SelectedIndex = 1
            Case Else
                Me.cbSearch.SelectedIndex = 0
        End Select

        'load the date format option for the local settings page.
        chkNewDateFormat.Checked = clsOptions.Instance.UseGMTDateFormat

        chkParentChildAssociation.Checked = clsOptions.Instance.UseParentChildAssociation

        ' The page checkbox is enabled only for these two integrations. Otherwise it is disabled
        ' and its checked state is left as it was.
        If clsOptions.Instance.IsSwXDotWorks Or clsOptions.Instance.Is3DEXPConnector Then
            chkCollaborationOptionUIPage.Enabled = True
            chkCollaborationOptionUIPage.Checked = clsOptions.Instance.ShowCollaborationOptionUIPage
            'remove UDT wizard page if cw is not opened in general option page
            If (clsOptions.Instance.ShowCollaborationOptionUIPage = False) Then
                ' When the page is not shown, the UDT tree wizard is removed through the
                ' SOLIDWORKS helper singleton.
                swCADFunc.clsSWFunc.Instance().RemoveUDTTreeWizard()
            End If
        Else
            chkCollaborationOptionUIPage.Enabled = False
        End If


        listCollabSpaces.Font = New Font(Me.listCollabSpaces.Font, FontStyle.Bold)

        ' The saved list is reconciled and shown only when arrCollabSpaceNames exists. Without it,
        ' the list view, nCollabSpaces and DisableEnableCollaborationOptions are left untouched.
        If IsNothing(arrCollabSpaceNames) = False Then
            ' setGIP uses the default case-sensitive comparer, while setCWO below ignores case.
            Dim setGIP As New HashSet(Of String)(arrCollabSpaceNames)
            'NOTE: Have used OrdinalIgnoreCase instead of simple ComparedStringMethod.Text;
            'as it composes culture-insensitive ASCII string comparing; which prevents the situation when CWGUID typed in mixed case string is compared with all lower case string from Teamcenter Integration Panel.
            Dim setCWO As HashSet(Of String) = New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

            If clsOptions.Instance.CollabSpacesNames.Count > 0 Then
                For Each item In clsOptions.Instance.CollabSpacesNames
                    setCWO.Add(item.CollabSpaceName)
                Next
                ' IntersectWith keeps the saved names that also appear among the current names,
                ' compared without regard to case.
                setCWO.IntersectWith(setGIP)
                ' The loop runs backwards so that RemoveAt does not shift the indices still to be
                ' visited. For example, saved "abc" and "old" against current "ABC" and "new":
                ' "old" is removed and "abc" keeps its isIncluded flag.
                For jj As Integer = clsOptions.Instance.CollabSpacesNames.Count - 1 To 0 Step -1
                    If Not setCWO.Contains(clsOptions.Instance.CollabSpacesNames.Item(jj).CollabSpaceName) Then
                        clsOptions.Instance.CollabSpacesNames.RemoveAt(jj)
                    End If
                Next
            End If
            ' Current names that are not saved are appended with isIncluded False, so "new" from
            ' the example is added unchecked. Adding each one to setCWO stops names that differ
            ' only in case from being added twice.
            For Each item In setGIP
                If Not setCWO.Contains(item) Then
                    clsOptions.Instance.CollabSpacesNames.Add(New clsCollabSpaces With {.CollabSpaceName = item, .isIncluded = False})
                    setCWO.Add(item)
                End If
            Next
            ' The count is refreshed after entries are removed and appended.
            clsOptions.Instance.nCollabSpaces = clsOptions.Instance.CollabSpacesNames.Count
            Me.listCollabSpaces.Items.Clear()
            For Each itm As clsCollabSpaces In clsOptions.Instance.CollabSpacesNames
                ' The name goes into a second column as a subitem, and the item's own text stays
                ' empty. The checkbox reflects isIncluded. Each row is set to regular style, so
                ' the bold font given to the list is not used for the rows.
                Dim iii As New ListViewItem
                iii.Checked = itm.isIncluded
                iii.SubItems.Add(itm.CollabSpaceName)
                iii.Font = New Font(iii.Font, FontStyle.Regular)
                Me.listCollabSpaces.Items.Add(iii)
            Next
            ' Runs only after the list view has been rebuilt from the reconciled entries.
            DisableEnableCollaborationOptions()
        End If
    End Sub

End Class
