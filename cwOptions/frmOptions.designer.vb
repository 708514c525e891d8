Imports DevComponents.DotNetBar
Imports cwCustomControls
Partial Class frmOptions
    Inherits DevComponents.DotNetBar.Office2007Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.Container

    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents btnAssemTempBrowse As cwDPIHelper.cwFormButton
    Friend WithEvents btnPartTempBrowse As cwDPIHelper.cwFormButton
    Friend WithEvents btnOpenOutlines As cwDPIHelper.cwFormButton
    Friend WithEvents btnOpenBoardPart As cwDPIHelper.cwFormButton
    Friend WithEvents btnOpenComponents As cwDPIHelper.cwFormButton
    Friend WithEvents btnOpenDatabase As cwDPIHelper.cwFormButton
    Friend WithEvents btnOpenDecals As cwDPIHelper.cwFormButton
    Friend WithEvents btnOpenAssyModels As cwDPIHelper.cwFormButton
    Friend WithEvents btnDelete As cwDPIHelper.cwFormButton
    Friend WithEvents btnAdd As cwDPIHelper.cwFormButton
    Friend WithEvents btnAdminLocation As cwDPIHelper.cwFormButton
    Friend WithEvents tabBasic As DevComponents.DotNetBar.TabItem
    Friend WithEvents TabControl As DevComponents.DotNetBar.TabControl
    Friend WithEvents TabControlPanel16 As DevComponents.DotNetBar.TabControlPanel
    Private WithEvents gpChangeFiles As System.Windows.Forms.GroupBox
    Private WithEvents rbAddtoFile As System.Windows.Forms.RadioButton
    Private WithEvents rbCreateNew As System.Windows.Forms.RadioButton
    Private WithEvents gpFileFormat As System.Windows.Forms.GroupBox
    Private WithEvents rbIDZ As System.Windows.Forms.RadioButton
    Private WithEvents rbIDX As System.Windows.Forms.RadioButton
    Private WithEvents btnBrowse As cwDPIHelper.cwFormButton
    Private WithEvents txtSharedfolder As System.Windows.Forms.TextBox
    Private WithEvents chkChangeInSW As System.Windows.Forms.CheckBox
    Private WithEvents chkEDMDRotation As System.Windows.Forms.CheckBox
    Private WithEvents lblEDMDDelimiter As System.Windows.Forms.Label
    Private WithEvents cboEDMDDelimiter As System.Windows.Forms.ComboBox
    Private WithEvents chkAnimate As System.Windows.Forms.CheckBox
    Private WithEvents chkSync As System.Windows.Forms.CheckBox
    Private WithEvents chkEmailBased As System.Windows.Forms.CheckBox
    Private WithEvents txtReceiverEmail As System.Windows.Forms.TextBox
    Private WithEvents lblSharedfolder As System.Windows.Forms.Label
    Private WithEvents lblReceiverEmail As System.Windows.Forms.Label
    Private WithEvents chkOpenProStepAutomatically As System.Windows.Forms.CheckBox
    Private WithEvents cboProStepVersion As System.Windows.Forms.ComboBox
    Private WithEvents lblProStepVersion As System.Windows.Forms.Label
    Private WithEvents cboEDMDUnits As System.Windows.Forms.ComboBox
    Private WithEvents lblEDMDUnits As System.Windows.Forms.Label
    Private WithEvents chkNewDateFormat As System.Windows.Forms.CheckBox
    Private WithEvents chkParentChildAssociation As System.Windows.Forms.CheckBox
    Private WithEvents chkCollaborationOptionUIPage As System.Windows.Forms.CheckBox
    Private WithEvents chkUseEDMD As System.Windows.Forms.CheckBox
    Private WithEvents tabProStep As DevComponents.DotNetBar.TabItem
    Private WithEvents TabControlPanel15 As DevComponents.DotNetBar.TabControlPanel
    Private WithEvents chkSwapPADSExport As System.Windows.Forms.CheckBox
    Private WithEvents cboPADSUnits As System.Windows.Forms.ComboBox
    Private WithEvents lblPADSUnits As System.Windows.Forms.Label
    Private WithEvents tabPADSExport As DevComponents.DotNetBar.TabItem
    Private WithEvents TabControlPanel4 As DevComponents.DotNetBar.TabControlPanel
    Private WithEvents Panel1 As System.Windows.Forms.Panel
    Private WithEvents btnSQLTest As System.Windows.Forms.Button
    Private WithEvents rdUseSQLServer As System.Windows.Forms.RadioButton
    Private WithEvents chkSQLWinAuth As System.Windows.Forms.CheckBox
    Private WithEvents rdUseAccess As System.Windows.Forms.RadioButton
    Private WithEvents lblSQLUsername As System.Windows.Forms.Label
    Private WithEvents txtSQLUserName As System.Windows.Forms.TextBox
    Private WithEvents lblSQLPassword As System.Windows.Forms.Label
    Private WithEvents txtSQLServerName As System.Windows.Forms.TextBox
    Private WithEvents txtSQLPW As System.Windows.Forms.TextBox
    Private WithEvents lblServerName As System.Windows.Forms.Label
    Private WithEvents pnlSQLInstructions As System.Windows.Forms.Panel
    Private WithEvents lblSeeHelp As System.Windows.Forms.Label
    Private WithEvents picInfo As System.Windows.Forms.PictureBox
    Private WithEvents Label1 As System.Windows.Forms.Label
    Private WithEvents lblSQLInstructions As System.Windows.Forms.Label
    Private WithEvents TextBox1 As System.Windows.Forms.TextBox
    Private WithEvents Label2 As System.Windows.Forms.Label
    Private WithEvents Label3 As System.Windows.Forms.Label
    Private WithEvents TextBox2 As System.Windows.Forms.TextBox
    Private WithEvents TabDatabase As DevComponents.DotNetBar.TabItem
    Private WithEvents TabControlPanel1 As DevComponents.DotNetBar.TabControlPanel
    Private WithEvents gpSetup As System.Windows.Forms.GroupBox
    Private WithEvents lblWizard2 As System.Windows.Forms.Label
    Private WithEvents lblWizard As System.Windows.Forms.Label
    Private WithEvents btnShowWizard As System.Windows.Forms.Button
    Private WithEvents gbGeneral As System.Windows.Forms.GroupBox
    Private WithEvents gbFilters As System.Windows.Forms.GroupBox
    Private WithEvents lblDisplayUnits As System.Windows.Forms.Label
    Friend WithEvents cboUnits As System.Windows.Forms.ComboBox
    Private WithEvents gbPreview As System.Windows.Forms.GroupBox
    Private WithEvents chkZoomRotation As System.Windows.Forms.CheckBox
    Private WithEvents chkMoveHoles As System.Windows.Forms.CheckBox
    Private WithEvents gpTree As System.Windows.Forms.GroupBox
    Private WithEvents cboPrimary As System.Windows.Forms.ComboBox
    Private WithEvents cboTreeSortOrder As System.Windows.Forms.ComboBox
    Private WithEvents lblShowComponents As System.Windows.Forms.Label
    Private WithEvents cboDelimiter As System.Windows.Forms.ComboBox
    Private WithEvents lblTreeSortOrder As System.Windows.Forms.Label
    Private WithEvents cboSecondary As System.Windows.Forms.ComboBox
    Private WithEvents lblNameDelimiter As System.Windows.Forms.Label
    Private WithEvents lblNameSecondPart As System.Windows.Forms.Label
    Private WithEvents lblNameFirstPart As System.Windows.Forms.Label
    Private WithEvents TabGeneral As DevComponents.DotNetBar.TabItem
    Private WithEvents TabControlPanel10 As DevComponents.DotNetBar.TabControlPanel
    Private WithEvents chkAddOnExport As System.Windows.Forms.CheckBox
    Private WithEvents chkVerifyComponents As System.Windows.Forms.CheckBox
    Private WithEvents rdPromptOverwrite As System.Windows.Forms.RadioButton
    Private WithEvents lblLibOverwrite As System.Windows.Forms.Label
    Private WithEvents rdNeverOverwrite As System.Windows.Forms.RadioButton
    Private WithEvents rdAlwaysOverwrite As System.Windows.Forms.RadioButton
    Private WithEvents chkShowOffsets As System.Windows.Forms.CheckBox
    Private WithEvents txtLibDelimiter As System.Windows.Forms.TextBox
    Private WithEvents lblLibDelimiter As System.Windows.Forms.Label
    Private WithEvents cboMatchLibrary As System.Windows.Forms.ComboBox
    Private WithEvents lblLibraryMatch As System.Windows.Forms.Label
    Private WithEvents chkDBIntegrity As System.Windows.Forms.CheckBox
    Private WithEvents tabLibrary As DevComponents.DotNetBar.TabItem
    Private WithEvents TabControlPanel8 As DevComponents.DotNetBar.TabControlPanel
    Private WithEvents gpAbout As System.Windows.Forms.GroupBox
    Private WithEvents lblEULA As System.Windows.Forms.LinkLabel
    Private WithEvents lblCopyrightWarn As System.Windows.Forms.Label
    Private WithEvents lblVersion As System.Windows.Forms.Label
    Private WithEvents lblDescription As System.Windows.Forms.Label
    Private WithEvents lblCopyRight As System.Windows.Forms.Label
    Private WithEvents tabResources As DevComponents.DotNetBar.TabItem
    Private WithEvents TabControlPanel11 As DevComponents.DotNetBar.TabControlPanel
    Private WithEvents chkIgnoreBelowBoard As System.Windows.Forms.CheckBox
    Private WithEvents chkIgnoreWithoutRefDes As System.Windows.Forms.CheckBox
    Private WithEvents gbExportWizard As System.Windows.Forms.GroupBox
    Private WithEvents chkFeatureNameWarn As System.Windows.Forms.CheckBox
    Private WithEvents txtUCSName As System.Windows.Forms.TextBox
    Private WithEvents lblUCSName As System.Windows.Forms.Label
    Private WithEvents gbExport As System.Windows.Forms.GroupBox
    Private WithEvents rbPrompt As System.Windows.Forms.RadioButton
    Private WithEvents rbUseEdges As System.Windows.Forms.RadioButton
    Private WithEvents rbIgnore As System.Windows.Forms.RadioButton
    Private WithEvents chkUseConfigNames As System.Windows.Forms.CheckBox
    Private WithEvents gbFacePrompt As System.Windows.Forms.GroupBox
    Private WithEvents rbPromptFace As System.Windows.Forms.RadioButton
    Private WithEvents rbDontPrompt As System.Windows.Forms.RadioButton
    Private WithEvents tabSWExport As DevComponents.DotNetBar.TabItem
    Private WithEvents TabControlPanel2 As DevComponents.DotNetBar.TabControlPanel
    Private WithEvents gpConductiveLayers As System.Windows.Forms.GroupBox
    Private WithEvents chkViaHoles As System.Windows.Forms.CheckBox
    Private WithEvents chkCreateTeardrops As System.Windows.Forms.CheckBox
    Private WithEvents chkSaveTo3dexperience As System.Windows.Forms.CheckBox
    Private WithEvents rdoTopBottom As System.Windows.Forms.RadioButton
    Private WithEvents rdoFull As System.Windows.Forms.RadioButton
    Private WithEvents cboExtrudes As System.Windows.Forms.ComboBox
    Private WithEvents lblExtrudes As System.Windows.Forms.Label
    Private WithEvents chkAddCWX As System.Windows.Forms.CheckBox
    Private WithEvents chkSaveProperties As System.Windows.Forms.CheckBox
    Private WithEvents lblPropCptHeight As System.Windows.Forms.Label
    Private WithEvents lblPropPartNumber As System.Windows.Forms.Label
    Private WithEvents lblPropPackageName As System.Windows.Forms.Label
    Private WithEvents txtPropCptHeight As System.Windows.Forms.TextBox
    Private WithEvents txtPropPartNumber As System.Windows.Forms.TextBox
    Private WithEvents txtPropPackageName As System.Windows.Forms.TextBox
    Private WithEvents lblAssemblyTemplate As System.Windows.Forms.Label
    Private WithEvents lblPartTemplate As System.Windows.Forms.Label
    Private WithEvents chkUseTemplates As System.Windows.Forms.CheckBox
    Private WithEvents txtAssemblyTemplate As System.Windows.Forms.TextBox
    Private WithEvents cboZeroHeight As System.Windows.Forms.ComboBox
    Private WithEvents txtPartTemplate As System.Windows.Forms.TextBox
    Private WithEvents cboKeepouts As System.Windows.Forms.ComboBox
    Private WithEvents cboTreeDisplay As System.Windows.Forms.ComboBox
    Private WithEvents lblZeroHeight As System.Windows.Forms.Label
    Private WithEvents lblKeepIn As System.Windows.Forms.Label
    Private WithEvents lblTree As System.Windows.Forms.Label
    Private WithEvents chkSetConfigurationToPart As System.Windows.Forms.CheckBox
    Private WithEvents chkSetInstanceSpecificConfiguration As System.Windows.Forms.CheckBox
    Private WithEvents chkShowCreation As System.Windows.Forms.CheckBox
    Private WithEvents chkConstrainGeometry As System.Windows.Forms.CheckBox
    Private WithEvents chkFixComponents As System.Windows.Forms.CheckBox
    Private WithEvents tabSolidWorks As DevComponents.DotNetBar.TabItem
    Private WithEvents TabControlPanel6 As DevComponents.DotNetBar.TabControlPanel
    Private WithEvents gbOrientation As System.Windows.Forms.GroupBox
    Private WithEvents cboOrientation As System.Windows.Forms.ComboBox
    Private WithEvents pbOrientation As System.Windows.Forms.PictureBox
    Private WithEvents lblOrientation As System.Windows.Forms.Label
    Private WithEvents gbFolders As System.Windows.Forms.GroupBox
    Private WithEvents gbAdminFileName As System.Windows.Forms.GroupBox
    Private WithEvents lblScheme As System.Windows.Forms.Label
    Private WithEvents cboFolderScheme As System.Windows.Forms.ComboBox
    Private WithEvents lblDatabase As System.Windows.Forms.Label
    Private WithEvents txtDatabasePath As System.Windows.Forms.TextBox
    Private WithEvents lblOutlines As System.Windows.Forms.Label
    Private WithEvents txtOutlinesPath As System.Windows.Forms.TextBox
    Private WithEvents lblBoards As System.Windows.Forms.Label
    Private WithEvents lblComponents As System.Windows.Forms.Label
    Private WithEvents txtBoardPath As System.Windows.Forms.TextBox
    Private WithEvents lblDecals As System.Windows.Forms.Label
    Private WithEvents txtDecalsPath As System.Windows.Forms.TextBox
    Private WithEvents lblAssymodels As System.Windows.Forms.Label
    Private WithEvents txtAssymodels As System.Windows.Forms.TextBox
    Private WithEvents lblFilters As System.Windows.Forms.Label
    Private WithEvents lblAdminlocation As System.Windows.Forms.Label
    Private WithEvents txtAdminlocation As System.Windows.Forms.TextBox
    Private WithEvents txtFiltersFolderPath As System.Windows.Forms.TextBox
    Private WithEvents btnBrowseFiltersFolder As cwDPIHelper.cwFormButton
    Private WithEvents txtComponentPath As System.Windows.Forms.TextBox
    Private WithEvents gbNameNewParts As System.Windows.Forms.GroupBox
    Private WithEvents cboPrimaryName As System.Windows.Forms.ComboBox
    Private WithEvents cboNameDelimiter As System.Windows.Forms.ComboBox
    Private WithEvents cboSecondaryName As System.Windows.Forms.ComboBox
    Private WithEvents Label6 As System.Windows.Forms.Label
    Private WithEvents txtUserInvalidChars As System.Windows.Forms.TextBox
    Private WithEvents lblRemove As System.Windows.Forms.Label
    Private WithEvents lblDelimiter As System.Windows.Forms.Label
    Private WithEvents lblSecondPart As System.Windows.Forms.Label
    Private WithEvents lblFirstPart As System.Windows.Forms.Label
    Private WithEvents tabModels As DevComponents.DotNetBar.TabItem
    Private WithEvents TabControlPanel5 As DevComponents.DotNetBar.TabControlPanel
    Friend WithEvents PanelColour As System.Windows.Forms.Panel
    Private WithEvents gpPreview As System.Windows.Forms.GroupBox
    Private WithEvents pbPreviewColour As System.Windows.Forms.PictureBox
    Private WithEvents tbPTransparency As DevComponents.DotNetBar.Controls.Slider
    Private WithEvents lblPreviewTrans As System.Windows.Forms.Label
    Private WithEvents lblPreviewColour As System.Windows.Forms.Label
    Private WithEvents gpColour As System.Windows.Forms.GroupBox
    Private WithEvents rdColourByNumber As System.Windows.Forms.RadioButton
    Private WithEvents rdColourByName As System.Windows.Forms.RadioButton
    Private WithEvents gpModel As System.Windows.Forms.GroupBox
    Private WithEvents txtFeatureName As System.Windows.Forms.TextBox
    Private WithEvents lblModelColour As System.Windows.Forms.Label
    Private WithEvents lblModelTrans As System.Windows.Forms.Label
    Private WithEvents pbModelColour As System.Windows.Forms.PictureBox
    Private WithEvents lblCADFeature As System.Windows.Forms.Label
    Private WithEvents tbMTransparency As DevComponents.DotNetBar.Controls.Slider
    Private WithEvents lvColours As System.Windows.Forms.ListView
    Private WithEvents colFeature As System.Windows.Forms.ColumnHeader
    Private WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Private WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Private WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Private WithEvents TabFeatures As DevComponents.DotNetBar.TabItem
    Private WithEvents TabControlPanel9 As DevComponents.DotNetBar.TabControlPanel
    Private WithEvents rdExcluded As System.Windows.Forms.RadioButton
    Private WithEvents rdIncluded As System.Windows.Forms.RadioButton
    Private WithEvents lblCompare As System.Windows.Forms.Label
    Private WithEvents tabCompare As DevComponents.DotNetBar.TabItem
    Private WithEvents TabControlPanel3 As DevComponents.DotNetBar.TabControlPanel
    Private WithEvents gpHoleExport As System.Windows.Forms.GroupBox
    Private WithEvents cboHoleType As System.Windows.Forms.ComboBox
    Private WithEvents lblHoleType As System.Windows.Forms.Label
    Private WithEvents cboHoleOwner As System.Windows.Forms.ComboBox
    Private WithEvents lblHoleOwner As System.Windows.Forms.Label
    Private WithEvents gpGeneral As System.Windows.Forms.GroupBox
    Private WithEvents lblBlankFilename As System.Windows.Forms.Label
    Private WithEvents cboExportBlankFilename As System.Windows.Forms.ComboBox
    Private WithEvents lblExportDelimiter As System.Windows.Forms.Label
    Private WithEvents cboExportPrec As System.Windows.Forms.ComboBox
    Private WithEvents cboExportUnits As System.Windows.Forms.ComboBox
    Private WithEvents cboExportDelimiter As System.Windows.Forms.ComboBox
    Private WithEvents lblDecimalPlaces As System.Windows.Forms.Label
    Private WithEvents lblExportUnits As System.Windows.Forms.Label
    Private WithEvents tabIDFExport As DevComponents.DotNetBar.TabItem
    Private WithEvents TabControlPanel12 As DevComponents.DotNetBar.TabControlPanel
    Private WithEvents gpIDFEncode As System.Windows.Forms.GroupBox
    Private WithEvents rbEuropeIDF As System.Windows.Forms.RadioButton
    Private WithEvents rbJISIDF As System.Windows.Forms.RadioButton
    Private WithEvents rbASCIIIDF As System.Windows.Forms.RadioButton
    Private WithEvents lblIDFRead As System.Windows.Forms.Label
    Private WithEvents rdNameNumber As System.Windows.Forms.RadioButton
    Private WithEvents rdNameOnly As System.Windows.Forms.RadioButton
    Private WithEvents chkSwapName As System.Windows.Forms.CheckBox
    Private WithEvents gbRotations As System.Windows.Forms.GroupBox
    Private WithEvents clbSystems As System.Windows.Forms.CheckedListBox
    Private WithEvents lblReverse As System.Windows.Forms.Label
    Private WithEvents TabIDFImport As DevComponents.DotNetBar.TabItem
    Private WithEvents TabControlPanel13 As DevComponents.DotNetBar.TabControlPanel
    Private WithEvents gpPADSEncode As System.Windows.Forms.GroupBox
    Private WithEvents rbEurope As System.Windows.Forms.RadioButton
    Private WithEvents rbJIS As System.Windows.Forms.RadioButton
    Private WithEvents rbASCII As System.Windows.Forms.RadioButton
    Private WithEvents chkSwapPADS As System.Windows.Forms.CheckBox
    Private WithEvents chkViaMultipleLayer As System.Windows.Forms.CheckBox
    Private WithEvents chkIgnoreDecal As System.Windows.Forms.CheckBox
    Private WithEvents txtPADSHolePrefix As System.Windows.Forms.TextBox
    Private WithEvents lblPADSPrefix As System.Windows.Forms.Label
    Private WithEvents tabPADSImport As DevComponents.DotNetBar.TabItem
    Private WithEvents TabControlPanel14 As DevComponents.DotNetBar.TabControlPanel
    Private WithEvents lblEnterpriseVault As System.Windows.Forms.Label
    Private WithEvents txtEnterpriseVault As System.Windows.Forms.TextBox
    Private WithEvents chkUseEnterprise As System.Windows.Forms.CheckBox
    Private WithEvents tabPDM As DevComponents.DotNetBar.TabItem
    Private WithEvents TabControlPanel7 As DevComponents.DotNetBar.TabControlPanel
    Private WithEvents gpProgressOptions As System.Windows.Forms.GroupBox
    Private WithEvents rbShowWarnings As System.Windows.Forms.RadioButton
    Private WithEvents rbShowAll As System.Windows.Forms.RadioButton
    Private WithEvents chkPromptOnError As System.Windows.Forms.CheckBox
    Private WithEvents gbPrompt As System.Windows.Forms.GroupBox
    Private WithEvents chkComponentSave As System.Windows.Forms.CheckBox
    Private WithEvents chkBoardSave As System.Windows.Forms.CheckBox
    Private WithEvents gbWarnings As System.Windows.Forms.GroupBox
    Private WithEvents txtNoteWarning As System.Windows.Forms.TextBox
    Private WithEvents lblNotes As System.Windows.Forms.Label
    Private WithEvents txtAreaWarning As System.Windows.Forms.TextBox
    Private WithEvents lblFilledAreas As System.Windows.Forms.Label
    Private WithEvents txtPadWarning As System.Windows.Forms.TextBox
    Private WithEvents lblPads As System.Windows.Forms.Label
    Private WithEvents txtTraceWarning As System.Windows.Forms.TextBox
    Private WithEvents lblTraces As System.Windows.Forms.Label
    Private WithEvents txtOutlineWarning As System.Windows.Forms.TextBox
    Private WithEvents lblKeepout As System.Windows.Forms.Label
    Private WithEvents txtHoleWarning As System.Windows.Forms.TextBox
    Private WithEvents lblDrilledHoles As System.Windows.Forms.Label
    Private WithEvents txtComponentWarning As System.Windows.Forms.TextBox
    Private WithEvents lblNewComponents As System.Windows.Forms.Label
    Private WithEvents lblWarnings As System.Windows.Forms.Label
    Private WithEvents tabWarnings As DevComponents.DotNetBar.TabItem
    Private WithEvents TabControlPanel17 As DevComponents.DotNetBar.TabControlPanel
    Private WithEvents CtlCustomProperties2 As ctlCustomProperties
    Private WithEvents CtlCustomProperties1 As ctlCustomProperties
    Private WithEvents chkComponentProperties As System.Windows.Forms.CheckBox
    Private WithEvents chkBoardProperties As System.Windows.Forms.CheckBox
    Private WithEvents tabThermal As DevComponents.DotNetBar.TabItem
    Private WithEvents TabControlPanel18 As DevComponents.DotNetBar.TabControlPanel
    Private WithEvents gbCollaborativeSpaces As System.Windows.Forms.GroupBox
    Private WithEvents cbSearch As System.Windows.Forms.ComboBox
    Private WithEvents lblSearch As System.Windows.Forms.Label
    Private WithEvents listCollabSpaces As System.Windows.Forms.ListView
    Private WithEvents UpButton As System.Windows.Forms.Button
    Private WithEvents DownButton As System.Windows.Forms.Button
    Private WithEvents IncludeExcludeCollabSpaces As System.Windows.Forms.ColumnHeader
    Private WithEvents CollabSpacesNames As System.Windows.Forms.ColumnHeader
    Private WithEvents tabCollaborationOptions As DevComponents.DotNetBar.TabItem
    Private WithEvents ItemPanel1 As DevComponents.DotNetBar.ItemPanel
    Private WithEvents btnGeneral As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnIDFImport As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnIDFExport As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnPADSImport As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnPADSExport As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnProStep As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnCollaborationOptions As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnSolidWorks As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnSWExport As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnModels As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnFeatures As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnWarnings As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnCompare As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnLibrary As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnThermal As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnPDM As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnDatabase As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnResources As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnResetAll As DropDownBtn
    Private WithEvents btnReset As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnResetFolders As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnResetFeatures As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnResetThermalProperties As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnSettings As DropDownBtn
    Private WithEvents btnLoadSettings As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnSaveSettings As DevComponents.DotNetBar.ButtonItem
    Private WithEvents SuperTooltip1 As DevComponents.DotNetBar.SuperTooltip
    Private WithEvents PanelOverall As System.Windows.Forms.Panel
    Private WithEvents PanelRight As System.Windows.Forms.Panel
    Private WithEvents PanelLeft As System.Windows.Forms.Panel
    Private WithEvents chkApplyFilters As System.Windows.Forms.CheckBox
    Private WithEvents lblFiltersFile As System.Windows.Forms.Label
    Private WithEvents txtFiltersFileLocation As System.Windows.Forms.TextBox
    Private WithEvents btnBrowseFiltersFile As cwDPIHelper.cwFormButton
    Private WithEvents OpenFile_CW_lite As System.Windows.Forms.CheckBox

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.components = New System.ComponentModel.Container()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnAssemTempBrowse = New cwDPIHelper.cwFormButton("btnAssemTempBrowse")
        Me.btnPartTempBrowse = New cwDPIHelper.cwFormButton("btnPartTempBrowse")
        Me.btnOpenOutlines = New cwDPIHelper.cwFormButton("btnOpenOutlines")
        Me.btnOpenBoardPart = New cwDPIHelper.cwFormButton("btnOpenBoardPart")
        Me.btnOpenComponents = New cwDPIHelper.cwFormButton("btnOpenComponents")
        Me.btnOpenDatabase = New cwDPIHelper.cwFormButton("btnOpenDatabase")
        Me.btnOpenDecals = New cwDPIHelper.cwFormButton("btnOpenDecals")
        Me.btnOpenAssyModels = New cwDPIHelper.cwFormButton("btnOpenAssyModels")
        Me.btnDelete = New cwDPIHelper.cwFormButton("btnDelete")
        Me.btnAdd = New cwDPIHelper.cwFormButton("btnAdd")
        Me.btnAdminLocation = New cwDPIHelper.cwFormButton("btnAdminLocation")
        Me.tabBasic = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.TabControl = New DevComponents.DotNetBar.TabControl()
        Me.TabControlPanel16 = New DevComponents.DotNetBar.TabControlPanel()
        Me.gpChangeFiles = New System.Windows.Forms.GroupBox()
        Me.rbAddtoFile = New System.Windows.Forms.RadioButton()
        Me.rbCreateNew = New System.Windows.Forms.RadioButton()
        Me.gpFileFormat = New System.Windows.Forms.GroupBox()
        Me.rbIDZ = New System.Windows.Forms.RadioButton()
        Me.rbIDX = New System.Windows.Forms.RadioButton()
        Me.btnBrowse = New cwDPIHelper.cwFormButton("btnBrowse")
        Me.txtSharedfolder = New System.Windows.Forms.TextBox()
        Me.chkChangeInSW = New System.Windows.Forms.CheckBox()
        Me.chkEDMDRotation = New System.Windows.Forms.CheckBox()
        Me.lblEDMDDelimiter = New System.Windows.Forms.Label()
        Me.cboEDMDDelimiter = New System.Windows.Forms.ComboBox()
        Me.chkAnimate = New System.Windows.Forms.CheckBox()
        Me.chkSync = New System.Windows.Forms.CheckBox()
        Me.chkEmailBased = New System.Windows.Forms.CheckBox()
        Me.txtReceiverEmail = New System.Windows.Forms.TextBox()
        Me.lblSharedfolder = New System.Windows.Forms.Label()
        Me.lblReceiverEmail = New System.Windows.Forms.Label()
        Me.chkOpenProStepAutomatically = New System.Windows.Forms.CheckBox()
        Me.cboProStepVersion = New System.Windows.Forms.ComboBox()
        Me.lblProStepVersion = New System.Windows.Forms.Label()
        Me.cboEDMDUnits = New System.Windows.Forms.ComboBox()
        Me.lblEDMDUnits = New System.Windows.Forms.Label()
        Me.chkNewDateFormat = New System.Windows.Forms.CheckBox()
        Me.chkParentChildAssociation = New System.Windows.Forms.CheckBox()
        Me.chkCollaborationOptionUIPage = New System.Windows.Forms.CheckBox()
        Me.chkUseEDMD = New System.Windows.Forms.CheckBox()
        Me.tabProStep = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.TabControlPanel15 = New DevComponents.DotNetBar.TabControlPanel()
        Me.chkSwapPADSExport = New System.Windows.Forms.CheckBox()
        Me.cboPADSUnits = New System.Windows.Forms.ComboBox()
        Me.lblPADSUnits = New System.Windows.Forms.Label()
        Me.tabPADSExport = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.TabControlPanel4 = New DevComponents.DotNetBar.TabControlPanel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnSQLTest = New System.Windows.Forms.Button()
        Me.rdUseSQLServer = New System.Windows.Forms.RadioButton()
        Me.chkSQLWinAuth = New System.Windows.Forms.CheckBox()
        Me.rdUseAccess = New System.Windows.Forms.RadioButton()
        Me.lblSQLUsername = New System.Windows.Forms.Label()
        Me.txtSQLUserName = New System.Windows.Forms.TextBox()
        Me.lblSQLPassword = New System.Windows.Forms.Label()
        Me.txtSQLServerName = New System.Windows.Forms.TextBox()
        Me.txtSQLPW = New System.Windows.Forms.TextBox()
        Me.lblServerName = New System.Windows.Forms.Label()
        Me.pnlSQLInstructions = New System.Windows.Forms.Panel()
        Me.lblSeeHelp = New System.Windows.Forms.Label()
        Me.picInfo = New System.Windows.Forms.PictureBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblSQLInstructions = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.TabDatabase = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.TabControlPanel1 = New DevComponents.DotNetBar.TabControlPanel()
        Me.gpSetup = New System.Windows.Forms.GroupBox()
        Me.lblWizard2 = New System.Windows.Forms.Label()
        Me.lblWizard = New System.Windows.Forms.Label()
        Me.btnShowWizard = New System.Windows.Forms.Button()
        Me.gbGeneral = New System.Windows.Forms.GroupBox()
        Me.gbFilters = New System.Windows.Forms.GroupBox()
        Me.lblDisplayUnits = New System.Windows.Forms.Label()
        Me.cboUnits = New System.Windows.Forms.ComboBox()
        Me.gbPreview = New System.Windows.Forms.GroupBox()
        Me.chkZoomRotation = New System.Windows.Forms.CheckBox()
        Me.chkMoveHoles = New System.Windows.Forms.CheckBox()
        Me.gpTree = New System.Windows.Forms.GroupBox()
        Me.cboPrimary = New System.Windows.Forms.ComboBox()
        Me.cboTreeSortOrder = New System.Windows.Forms.ComboBox()
        Me.lblShowComponents = New System.Windows.Forms.Label()
        Me.cboDelimiter = New System.Windows.Forms.ComboBox()
        Me.lblTreeSortOrder = New System.Windows.Forms.Label()
        Me.cboSecondary = New System.Windows.Forms.ComboBox()
        Me.lblNameDelimiter = New System.Windows.Forms.Label()
        Me.lblNameSecondPart = New System.Windows.Forms.Label()
        Me.lblNameFirstPart = New System.Windows.Forms.Label()
        Me.TabGeneral = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.TabControlPanel10 = New DevComponents.DotNetBar.TabControlPanel()
        Me.chkAddOnExport = New System.Windows.Forms.CheckBox()
        Me.chkVerifyComponents = New System.Windows.Forms.CheckBox()
        Me.rdPromptOverwrite = New System.Windows.Forms.RadioButton()
        Me.lblLibOverwrite = New System.Windows.Forms.Label()
        Me.rdNeverOverwrite = New System.Windows.Forms.RadioButton()
        Me.rdAlwaysOverwrite = New System.Windows.Forms.RadioButton()
        Me.chkShowOffsets = New System.Windows.Forms.CheckBox()
        Me.txtLibDelimiter = New System.Windows.Forms.TextBox()
        Me.lblLibDelimiter = New System.Windows.Forms.Label()
        Me.cboMatchLibrary = New System.Windows.Forms.ComboBox()
        Me.lblLibraryMatch = New System.Windows.Forms.Label()
        Me.chkDBIntegrity = New System.Windows.Forms.CheckBox()
        Me.tabLibrary = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.TabControlPanel8 = New DevComponents.DotNetBar.TabControlPanel()
        Me.gpAbout = New System.Windows.Forms.GroupBox()
        Me.lblEULA = New System.Windows.Forms.LinkLabel()
        Me.lblCopyrightWarn = New System.Windows.Forms.Label()
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.lblCopyRight = New System.Windows.Forms.Label()
        Me.tabResources = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.TabControlPanel11 = New DevComponents.DotNetBar.TabControlPanel()
        Me.chkIgnoreBelowBoard = New System.Windows.Forms.CheckBox()
        Me.chkIgnoreWithoutRefDes = New System.Windows.Forms.CheckBox()
        Me.gbExportWizard = New System.Windows.Forms.GroupBox()
        Me.chkFeatureNameWarn = New System.Windows.Forms.CheckBox()
        Me.txtUCSName = New System.Windows.Forms.TextBox()
        Me.lblUCSName = New System.Windows.Forms.Label()
        Me.gbExport = New System.Windows.Forms.GroupBox()
        Me.rbPrompt = New System.Windows.Forms.RadioButton()
        Me.rbUseEdges = New System.Windows.Forms.RadioButton()
        Me.rbIgnore = New System.Windows.Forms.RadioButton()
        Me.chkUseConfigNames = New System.Windows.Forms.CheckBox()
        Me.gbFacePrompt = New System.Windows.Forms.GroupBox()
        Me.rbPromptFace = New System.Windows.Forms.RadioButton()
        Me.rbDontPrompt = New System.Windows.Forms.RadioButton()
        Me.tabSWExport = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.TabControlPanel2 = New DevComponents.DotNetBar.TabControlPanel()
        Me.gpConductiveLayers = New System.Windows.Forms.GroupBox()
        Me.chkViaHoles = New System.Windows.Forms.CheckBox()
        Me.chkCreateTeardrops = New System.Windows.Forms.CheckBox()
        Me.chkSaveTo3dexperience = New System.Windows.Forms.CheckBox()
        Me.rdoTopBottom = New System.Windows.Forms.RadioButton()
        Me.rdoFull = New System.Windows.Forms.RadioButton()
        Me.cboExtrudes = New System.Windows.Forms.ComboBox()
        Me.lblExtrudes = New System.Windows.Forms.Label()
        Me.chkAddCWX = New System.Windows.Forms.CheckBox()
        Me.chkSaveProperties = New System.Windows.Forms.CheckBox()
        Me.lblPropCptHeight = New System.Windows.Forms.Label()
        Me.lblPropPartNumber = New System.Windows.Forms.Label()
        Me.lblPropPackageName = New System.Windows.Forms.Label()
        Me.txtPropCptHeight = New System.Windows.Forms.TextBox()
        Me.txtPropPartNumber = New System.Windows.Forms.TextBox()
        Me.txtPropPackageName = New System.Windows.Forms.TextBox()
        Me.lblAssemblyTemplate = New System.Windows.Forms.Label()
        Me.lblPartTemplate = New System.Windows.Forms.Label()
        Me.chkUseTemplates = New System.Windows.Forms.CheckBox()
        Me.txtAssemblyTemplate = New System.Windows.Forms.TextBox()
        Me.cboZeroHeight = New System.Windows.Forms.ComboBox()
        Me.txtPartTemplate = New System.Windows.Forms.TextBox()
        Me.cboKeepouts = New System.Windows.Forms.ComboBox()
        Me.cboTreeDisplay = New System.Windows.Forms.ComboBox()
        Me.lblZeroHeight = New System.Windows.Forms.Label()
        Me.lblKeepIn = New System.Windows.Forms.Label()
        Me.lblTree = New System.Windows.Forms.Label()
        Me.chkSetConfigurationToPart = New System.Windows.Forms.CheckBox()
        Me.chkSetInstanceSpecificConfiguration = New System.Windows.Forms.CheckBox()
        Me.chkShowCreation = New System.Windows.Forms.CheckBox()
        Me.chkConstrainGeometry = New System.Windows.Forms.CheckBox()
        Me.chkFixComponents = New System.Windows.Forms.CheckBox()
        Me.tabSolidWorks = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.TabControlPanel6 = New DevComponents.DotNetBar.TabControlPanel()
        Me.gbOrientation = New System.Windows.Forms.GroupBox()
        Me.cboOrientation = New System.Windows.Forms.ComboBox()
        Me.pbOrientation = New System.Windows.Forms.PictureBox()
        Me.lblOrientation = New System.Windows.Forms.Label()
        Me.gbFolders = New System.Windows.Forms.GroupBox()
        Me.gbAdminFileName = New System.Windows.Forms.GroupBox()
        Me.lblScheme = New System.Windows.Forms.Label()
        Me.cboFolderScheme = New System.Windows.Forms.ComboBox()
        Me.lblDatabase = New System.Windows.Forms.Label()
        Me.txtDatabasePath = New System.Windows.Forms.TextBox()
        Me.lblOutlines = New System.Windows.Forms.Label()
        Me.txtOutlinesPath = New System.Windows.Forms.TextBox()
        Me.lblBoards = New System.Windows.Forms.Label()
        Me.lblComponents = New System.Windows.Forms.Label()
        Me.txtBoardPath = New System.Windows.Forms.TextBox()
        Me.lblDecals = New System.Windows.Forms.Label()
        Me.txtDecalsPath = New System.Windows.Forms.TextBox()
        Me.lblAssymodels = New System.Windows.Forms.Label()
        Me.txtAssymodels = New System.Windows.Forms.TextBox()
        Me.lblFilters = New System.Windows.Forms.Label()
        Me.lblAdminlocation = New System.Windows.Forms.Label()
        Me.txtAdminlocation = New System.Windows.Forms.TextBox()
        Me.txtFiltersFolderPath = New System.Windows.Forms.TextBox()
        Me.btnBrowseFiltersFolder = New cwDPIHelper.cwFormButton("btnBrowseFiltersFolder")
        Me.txtComponentPath = New System.Windows.Forms.TextBox()
        Me.gbNameNewParts = New System.Windows.Forms.GroupBox()
        Me.cboPrimaryName = New System.Windows.Forms.ComboBox()
        Me.cboNameDelimiter = New System.Windows.Forms.ComboBox()
        Me.cboSecondaryName = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtUserInvalidChars = New System.Windows.Forms.TextBox()
        Me.lblRemove = New System.Windows.Forms.Label()
        Me.lblDelimiter = New System.Windows.Forms.Label()
        Me.lblSecondPart = New System.Windows.Forms.Label()
        Me.lblFirstPart = New System.Windows.Forms.Label()
        Me.tabModels = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.TabControlPanel5 = New DevComponents.DotNetBar.TabControlPanel()
        Me.PanelColour = New System.Windows.Forms.Panel()
        Me.gpPreview = New System.Windows.Forms.GroupBox()
        Me.pbPreviewColour = New System.Windows.Forms.PictureBox()
        Me.tbPTransparency = New DevComponents.DotNetBar.Controls.Slider()
        Me.lblPreviewTrans = New System.Windows.Forms.Label()
        Me.lblPreviewColour = New System.Windows.Forms.Label()
        Me.gpColour = New System.Windows.Forms.GroupBox()
        Me.rdColourByNumber = New System.Windows.Forms.RadioButton()
        Me.rdColourByName = New System.Windows.Forms.RadioButton()
        Me.gpModel = New System.Windows.Forms.GroupBox()
        Me.txtFeatureName = New System.Windows.Forms.TextBox()
        Me.lblModelColour = New System.Windows.Forms.Label()
        Me.lblModelTrans = New System.Windows.Forms.Label()
        Me.pbModelColour = New System.Windows.Forms.PictureBox()
        Me.lblCADFeature = New System.Windows.Forms.Label()
        Me.tbMTransparency = New DevComponents.DotNetBar.Controls.Slider()
        Me.lvColours = New System.Windows.Forms.ListView()
        Me.colFeature = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader()
        Me.TabFeatures = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.TabControlPanel9 = New DevComponents.DotNetBar.TabControlPanel()
        Me.rdExcluded = New System.Windows.Forms.RadioButton()
        Me.rdIncluded = New System.Windows.Forms.RadioButton()
        Me.lblCompare = New System.Windows.Forms.Label()
        Me.tabCompare = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.TabControlPanel3 = New DevComponents.DotNetBar.TabControlPanel()
        Me.gpHoleExport = New System.Windows.Forms.GroupBox()
        Me.cboHoleType = New System.Windows.Forms.ComboBox()
        Me.lblHoleType = New System.Windows.Forms.Label()
        Me.cboHoleOwner = New System.Windows.Forms.ComboBox()
        Me.lblHoleOwner = New System.Windows.Forms.Label()
        Me.gpGeneral = New System.Windows.Forms.GroupBox()
        Me.lblBlankFilename = New System.Windows.Forms.Label()
        Me.cboExportBlankFilename = New System.Windows.Forms.ComboBox()
        Me.lblExportDelimiter = New System.Windows.Forms.Label()
        Me.cboExportPrec = New System.Windows.Forms.ComboBox()
        Me.cboExportUnits = New System.Windows.Forms.ComboBox()
        Me.cboExportDelimiter = New System.Windows.Forms.ComboBox()
        Me.lblDecimalPlaces = New System.Windows.Forms.Label()
        Me.lblExportUnits = New System.Windows.Forms.Label()
        Me.tabIDFExport = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.TabControlPanel12 = New DevComponents.DotNetBar.TabControlPanel()
        Me.gpIDFEncode = New System.Windows.Forms.GroupBox()
        Me.rbEuropeIDF = New System.Windows.Forms.RadioButton()
        Me.rbJISIDF = New System.Windows.Forms.RadioButton()
        Me.rbASCIIIDF = New System.Windows.Forms.RadioButton()
        Me.lblIDFRead = New System.Windows.Forms.Label()
        Me.rdNameNumber = New System.Windows.Forms.RadioButton()
        Me.rdNameOnly = New System.Windows.Forms.RadioButton()
        Me.chkSwapName = New System.Windows.Forms.CheckBox()
        Me.gbRotations = New System.Windows.Forms.GroupBox()
        Me.clbSystems = New System.Windows.Forms.CheckedListBox()
        Me.lblReverse = New System.Windows.Forms.Label()
        Me.TabIDFImport = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.TabControlPanel13 = New DevComponents.DotNetBar.TabControlPanel()
        Me.gpPADSEncode = New System.Windows.Forms.GroupBox()
        Me.rbEurope = New System.Windows.Forms.RadioButton()
        Me.rbJIS = New System.Windows.Forms.RadioButton()
        Me.rbASCII = New System.Windows.Forms.RadioButton()
        Me.chkSwapPADS = New System.Windows.Forms.CheckBox()
        Me.chkViaMultipleLayer = New System.Windows.Forms.CheckBox()
        Me.chkIgnoreDecal = New System.Windows.Forms.CheckBox()
        Me.txtPADSHolePrefix = New System.Windows.Forms.TextBox()
        Me.lblPADSPrefix = New System.Windows.Forms.Label()
        Me.tabPADSImport = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.TabControlPanel14 = New DevComponents.DotNetBar.TabControlPanel()
        Me.lblEnterpriseVault = New System.Windows.Forms.Label()
        Me.txtEnterpriseVault = New System.Windows.Forms.TextBox()
        Me.chkUseEnterprise = New System.Windows.Forms.CheckBox()
        Me.tabPDM = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.TabControlPanel7 = New DevComponents.DotNetBar.TabControlPanel()
        Me.gpProgressOptions = New System.Windows.Forms.GroupBox()
        Me.rbShowWarnings = New System.Windows.Forms.RadioButton()
        Me.rbShowAll = New System.Windows.Forms.RadioButton()
        Me.chkPromptOnError = New System.Windows.Forms.CheckBox()
        Me.gbPrompt = New System.Windows.Forms.GroupBox()
        Me.chkComponentSave = New System.Windows.Forms.CheckBox()
        Me.chkBoardSave = New System.Windows.Forms.CheckBox()
        Me.gbWarnings = New System.Windows.Forms.GroupBox()
        Me.txtNoteWarning = New System.Windows.Forms.TextBox()
        Me.lblNotes = New System.Windows.Forms.Label()
        Me.txtAreaWarning = New System.Windows.Forms.TextBox()
        Me.lblFilledAreas = New System.Windows.Forms.Label()
        Me.txtPadWarning = New System.Windows.Forms.TextBox()
        Me.lblPads = New System.Windows.Forms.Label()
        Me.txtTraceWarning = New System.Windows.Forms.TextBox()
        Me.lblTraces = New System.Windows.Forms.Label()
        Me.txtOutlineWarning = New System.Windows.Forms.TextBox()
        Me.lblKeepout = New System.Windows.Forms.Label()
        Me.txtHoleWarning = New System.Windows.Forms.TextBox()
        Me.lblDrilledHoles = New System.Windows.Forms.Label()
        Me.txtComponentWarning = New System.Windows.Forms.TextBox()
        Me.lblNewComponents = New System.Windows.Forms.Label()
        Me.lblWarnings = New System.Windows.Forms.Label()
        Me.tabWarnings = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.TabControlPanel17 = New DevComponents.DotNetBar.TabControlPanel()
        Me.CtlCustomProperties2 = New cwCustomControls.ctlCustomProperties()
        Me.CtlCustomProperties1 = New cwCustomControls.ctlCustomProperties()
        Me.chkComponentProperties = New System.Windows.Forms.CheckBox()
        Me.chkBoardProperties = New System.Windows.Forms.CheckBox()
        Me.tabThermal = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.TabControlPanel18 = New DevComponents.DotNetBar.TabControlPanel()
        Me.gbCollaborativeSpaces = New System.Windows.Forms.GroupBox()
        Me.cbSearch = New System.Windows.Forms.ComboBox()
        Me.lblSearch = New System.Windows.Forms.Label()
        Me.listCollabSpaces = New System.Windows.Forms.ListView()
        Me.UpButton = New System.Windows.Forms.Button()
        Me.DownButton = New System.Windows.Forms.Button()
        Me.IncludeExcludeCollabSpaces = New System.Windows.Forms.ColumnHeader()
        Me.CollabSpacesNames = New System.Windows.Forms.ColumnHeader()
        Me.tabCollaborationOptions = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.ItemPanel1 = New DevComponents.DotNetBar.ItemPanel()
        Me.btnGeneral = New DevComponents.DotNetBar.ButtonItem()
        Me.btnIDFImport = New DevComponents.DotNetBar.ButtonItem()
        Me.btnIDFExport = New DevComponents.DotNetBar.ButtonItem()
        Me.btnPADSImport = New DevComponents.DotNetBar.ButtonItem()
        Me.btnPADSExport = New DevComponents.DotNetBar.ButtonItem()
        Me.btnProStep = New DevComponents.DotNetBar.ButtonItem()
        Me.btnCollaborationOptions = New DevComponents.DotNetBar.ButtonItem()
        Me.btnSolidWorks = New DevComponents.DotNetBar.ButtonItem()
        Me.btnSWExport = New DevComponents.DotNetBar.ButtonItem()
        Me.btnModels = New DevComponents.DotNetBar.ButtonItem()
        Me.btnFeatures = New DevComponents.DotNetBar.ButtonItem()
        Me.btnWarnings = New DevComponents.DotNetBar.ButtonItem()
        Me.btnCompare = New DevComponents.DotNetBar.ButtonItem()
        Me.btnLibrary = New DevComponents.DotNetBar.ButtonItem()
        Me.btnThermal = New DevComponents.DotNetBar.ButtonItem()
        Me.btnPDM = New DevComponents.DotNetBar.ButtonItem()
        Me.btnDatabase = New DevComponents.DotNetBar.ButtonItem()
        Me.btnResources = New DevComponents.DotNetBar.ButtonItem()
        Me.btnResetAll = New DropDownBtn()
        Me.btnReset = New DevComponents.DotNetBar.ButtonItem()
        Me.btnResetFolders = New DevComponents.DotNetBar.ButtonItem()
        Me.btnResetFeatures = New DevComponents.DotNetBar.ButtonItem()
        Me.btnResetThermalProperties = New DevComponents.DotNetBar.ButtonItem()
        Me.btnSettings = New DropDownBtn()
        Me.btnLoadSettings = New DevComponents.DotNetBar.ButtonItem()
        Me.btnSaveSettings = New DevComponents.DotNetBar.ButtonItem()
        Me.SuperTooltip1 = New DevComponents.DotNetBar.SuperTooltip()
        Me.PanelOverall = New System.Windows.Forms.Panel()
        Me.PanelRight = New System.Windows.Forms.Panel()
        Me.PanelLeft = New System.Windows.Forms.Panel()
        Me.chkApplyFilters = New System.Windows.Forms.CheckBox()
        Me.lblFiltersFile = New System.Windows.Forms.Label()
        Me.txtFiltersFileLocation = New System.Windows.Forms.TextBox()
        Me.btnBrowseFiltersFile = New cwDPIHelper.cwFormButton("btnBrowseFiltersFile")
        Me.OpenFile_CW_lite = New System.Windows.Forms.CheckBox()
        CType(Me.TabControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl.SuspendLayout()
        Me.TabControlPanel16.SuspendLayout()
        Me.gpChangeFiles.SuspendLayout()
        Me.gpFileFormat.SuspendLayout()
        Me.TabControlPanel15.SuspendLayout()
        Me.TabControlPanel4.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.pnlSQLInstructions.SuspendLayout()
        CType(Me.picInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControlPanel1.SuspendLayout()
        Me.gpSetup.SuspendLayout()
        Me.gbGeneral.SuspendLayout()
        Me.gbFilters.SuspendLayout()
        Me.gbPreview.SuspendLayout()
        Me.gpTree.SuspendLayout()
        Me.TabControlPanel10.SuspendLayout()
        Me.TabControlPanel8.SuspendLayout()
        Me.gpAbout.SuspendLayout()
        Me.TabControlPanel11.SuspendLayout()
        Me.gbExportWizard.SuspendLayout()
        Me.gbExport.SuspendLayout()
        Me.gbFacePrompt.SuspendLayout()
        Me.TabControlPanel2.SuspendLayout()
        Me.gpConductiveLayers.SuspendLayout()
        Me.TabControlPanel6.SuspendLayout()
        Me.gbOrientation.SuspendLayout()
        CType(Me.pbOrientation, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbFolders.SuspendLayout()
        Me.gbAdminFileName.SuspendLayout()
        Me.gbNameNewParts.SuspendLayout()
        Me.TabControlPanel5.SuspendLayout()
        Me.PanelColour.SuspendLayout()
        Me.gpPreview.SuspendLayout()
        CType(Me.pbPreviewColour, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gpColour.SuspendLayout()
        Me.gpModel.SuspendLayout()
        CType(Me.pbModelColour, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControlPanel9.SuspendLayout()
        Me.TabControlPanel3.SuspendLayout()
        Me.gpHoleExport.SuspendLayout()
        Me.gpGeneral.SuspendLayout()
        Me.TabControlPanel12.SuspendLayout()
        Me.gpIDFEncode.SuspendLayout()
        Me.gbRotations.SuspendLayout()
        Me.TabControlPanel13.SuspendLayout()
        Me.gpPADSEncode.SuspendLayout()
        Me.TabControlPanel14.SuspendLayout()
        Me.TabControlPanel7.SuspendLayout()
        Me.gpProgressOptions.SuspendLayout()
        Me.gbPrompt.SuspendLayout()
        Me.gbWarnings.SuspendLayout()
        Me.TabControlPanel17.SuspendLayout()
        Me.TabControlPanel18.SuspendLayout()
        Me.gbCollaborativeSpaces.SuspendLayout()
        Me.PanelOverall.SuspendLayout()
        Me.PanelRight.SuspendLayout()
        Me.PanelLeft.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.btnCancel.Location = New System.Drawing.Point(609, 642)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 25)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.btnOK.Location = New System.Drawing.Point(528, 642)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 25)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnAssemTempBrowse
        '
        Me.btnAssemTempBrowse.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.btnAssemTempBrowse.Location = New System.Drawing.Point(511, 329)
        Me.btnAssemTempBrowse.TabIndex = 31
        '
        'btnPartTempBrowse
        '
        Me.btnPartTempBrowse.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.btnPartTempBrowse.Location = New System.Drawing.Point(511, 297)
        Me.btnPartTempBrowse.TabIndex = 28
        '
        'btnOpenDecals
        '
        Me.btnOpenDecals.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.btnOpenDecals.Location = New System.Drawing.Point(504, 195)
        Me.btnOpenDecals.TabIndex = 38
        '
        'btnOpenAssyModels
        '
        Me.btnOpenAssyModels.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.btnOpenAssyModels.Location = New System.Drawing.Point(504, 261)
        Me.btnOpenAssyModels.TabIndex = 45
        '
        'btnAdminLocation
        '
        Me.btnAdminLocation.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.btnAdminLocation.Location = New System.Drawing.Point(504, 20)
        Me.btnAdminLocation.TabIndex = 46
        '
        'btnOpenOutlines
        '
        Me.btnOpenOutlines.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.btnOpenOutlines.Location = New System.Drawing.Point(504, 159)
        Me.btnOpenOutlines.TabIndex = 43
        '
        'btnOpenBoardPart
        '
        Me.btnOpenBoardPart.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.btnOpenBoardPart.Location = New System.Drawing.Point(504, 125)
        Me.btnOpenBoardPart.TabIndex = 41
        '
        'btnOpenComponents
        '
        Me.btnOpenComponents.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.btnOpenComponents.Location = New System.Drawing.Point(504, 91)
        Me.btnOpenComponents.TabIndex = 39
        '
        'btnOpenDatabase
        '
        Me.btnOpenDatabase.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.btnOpenDatabase.Location = New System.Drawing.Point(504, 57)
        Me.btnOpenDatabase.TabIndex = 37
        '
        'btnDelete
        '
        Me.btnDelete.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.btnDelete.Location = New System.Drawing.Point(504, 17)
        Me.btnDelete.TabIndex = 35
        '
        'btnAdd
        '
        Me.btnAdd.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.btnAdd.Location = New System.Drawing.Point(474, 17)
        Me.btnAdd.TabIndex = 34
        '
        'tabBasic
        '
        Me.tabBasic.Name = "tabBasic"
        Me.tabBasic.Text = "Basic"
        '
        'TabControl
        '
        Me.TabControl.AllowDrop = True
        Me.TabControl.BackColor = System.Drawing.Color.FromArgb(194, 217, 247)
        Me.TabControl.CanReorderTabs = True
        Me.TabControl.Controls.Add(Me.TabControlPanel2)
        Me.TabControl.Controls.Add(Me.TabControlPanel7)
        Me.TabControl.Controls.Add(Me.TabControlPanel5)
        Me.TabControl.Controls.Add(Me.TabControlPanel6)
        Me.TabControl.Controls.Add(Me.TabControlPanel1)
        Me.TabControl.Controls.Add(Me.TabControlPanel16)
        Me.TabControl.Controls.Add(Me.TabControlPanel15)
        Me.TabControl.Controls.Add(Me.TabControlPanel4)
        Me.TabControl.Controls.Add(Me.TabControlPanel10)
        Me.TabControl.Controls.Add(Me.TabControlPanel8)
        Me.TabControl.Controls.Add(Me.TabControlPanel11)
        Me.TabControl.Controls.Add(Me.TabControlPanel9)
        Me.TabControl.Controls.Add(Me.TabControlPanel3)
        Me.TabControl.Controls.Add(Me.TabControlPanel12)
        Me.TabControl.Controls.Add(Me.TabControlPanel13)
        Me.TabControl.Controls.Add(Me.TabControlPanel14)
        Me.TabControl.Controls.Add(Me.TabControlPanel17)
        Me.TabControl.Controls.Add(Me.TabControlPanel18)
        Me.TabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl.Location = New System.Drawing.Point(0, 0)
        Me.TabControl.Name = "TabControl"
        Me.TabControl.SelectedTabFont = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.TabControl.SelectedTabIndex = 0
        Me.TabControl.Size = New System.Drawing.Size(542, 626)
        Me.TabControl.Style = CType(10, DevComponents.DotNetBar.eTabStripStyle)
        Me.TabControl.TabAlignment = CType(3, DevComponents.DotNetBar.eTabStripAlignment)
        Me.TabControl.TabIndex = 44
        Me.TabControl.TabLayoutType = DevComponents.DotNetBar.eTabLayoutType.FixedWithNavigationBox
        Me.TabControl.Tabs.Add(Me.TabGeneral)
        Me.TabControl.Tabs.Add(Me.TabIDFImport)
        Me.TabControl.Tabs.Add(Me.tabIDFExport)
        Me.TabControl.Tabs.Add(Me.tabPADSImport)
        Me.TabControl.Tabs.Add(Me.tabSolidWorks)
        Me.TabControl.Tabs.Add(Me.tabModels)
        Me.TabControl.Tabs.Add(Me.TabFeatures)
        Me.TabControl.Tabs.Add(Me.tabWarnings)
        Me.TabControl.Tabs.Add(Me.tabLibrary)
        Me.TabControl.Tabs.Add(Me.TabDatabase)
        Me.TabControl.Tabs.Add(Me.tabResources)
        Me.TabControl.Tabs.Add(Me.tabCompare)
        Me.TabControl.Tabs.Add(Me.tabSWExport)
        Me.TabControl.Tabs.Add(Me.tabPDM)
        Me.TabControl.Tabs.Add(Me.tabPADSExport)
        Me.TabControl.Tabs.Add(Me.tabProStep)
        Me.TabControl.Tabs.Add(Me.tabThermal)
        Me.TabControl.Tabs.Add(Me.tabCollaborationOptions)
        Me.TabControl.TabsVisible = False
        Me.TabControl.Text = "Options"
        '
        'TabControlPanel16
        '
        Me.TabControlPanel16.Controls.Add(Me.gpChangeFiles)
        Me.TabControlPanel16.Controls.Add(Me.gpFileFormat)
        Me.TabControlPanel16.Controls.Add(Me.btnBrowse)
        Me.TabControlPanel16.Controls.Add(Me.txtSharedfolder)
        Me.TabControlPanel16.Controls.Add(Me.chkChangeInSW)
        Me.TabControlPanel16.Controls.Add(Me.chkEDMDRotation)
        Me.TabControlPanel16.Controls.Add(Me.lblEDMDDelimiter)
        Me.TabControlPanel16.Controls.Add(Me.cboEDMDDelimiter)
        Me.TabControlPanel16.Controls.Add(Me.chkAnimate)
        Me.TabControlPanel16.Controls.Add(Me.chkNewDateFormat)
        Me.TabControlPanel16.Controls.Add(Me.chkParentChildAssociation)
        Me.TabControlPanel16.Controls.Add(Me.chkCollaborationOptionUIPage)
        Me.TabControlPanel16.Controls.Add(Me.chkSync)
        Me.TabControlPanel16.Controls.Add(Me.chkEmailBased)
        Me.TabControlPanel16.Controls.Add(Me.txtReceiverEmail)
        Me.TabControlPanel16.Controls.Add(Me.lblSharedfolder)
        Me.TabControlPanel16.Controls.Add(Me.lblReceiverEmail)
        Me.TabControlPanel16.Controls.Add(Me.chkOpenProStepAutomatically)
        Me.TabControlPanel16.Controls.Add(Me.cboProStepVersion)
        Me.TabControlPanel16.Controls.Add(Me.lblProStepVersion)
        Me.TabControlPanel16.Controls.Add(Me.cboEDMDUnits)
        Me.TabControlPanel16.Controls.Add(Me.lblEDMDUnits)
        Me.TabControlPanel16.Controls.Add(Me.chkUseEDMD)
        Me.TabControlPanel16.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlPanel16.Location = New System.Drawing.Point(0, 0)
        Me.TabControlPanel16.Name = "TabControlPanel16"
        Me.TabControlPanel16.Padding = New System.Windows.Forms.Padding(1)
        Me.TabControlPanel16.Size = New System.Drawing.Size(542, 570)
        Me.TabControlPanel16.Style.BackColor1.Color = System.Drawing.Color.FromArgb(253, 253, 254)
        Me.TabControlPanel16.Style.BackColor2.Color = System.Drawing.Color.FromArgb(157, 188, 227)
        Me.TabControlPanel16.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.TabControlPanel16.Style.BorderColor.Color = System.Drawing.Color.FromArgb(146, 165, 199)
        Me.TabControlPanel16.Style.BorderSide = CType(7, DevComponents.DotNetBar.eBorderSide)
        Me.TabControlPanel16.Style.GradientAngle = -90
        Me.TabControlPanel16.TabIndex = 20
        Me.TabControlPanel16.TabItem = Me.tabProStep
        '
        'gpChangeFiles
        '
        Me.gpChangeFiles.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.gpChangeFiles.BackColor = System.Drawing.Color.Transparent
        Me.gpChangeFiles.Controls.Add(Me.rbAddtoFile)
        Me.gpChangeFiles.Controls.Add(Me.rbCreateNew)
        Me.gpChangeFiles.Location = New System.Drawing.Point(15, 241)
        Me.gpChangeFiles.Name = "gpChangeFiles"
        Me.gpChangeFiles.Size = New System.Drawing.Size(516, 75)
        Me.gpChangeFiles.TabIndex = 67
        Me.gpChangeFiles.TabStop = False
        Me.gpChangeFiles.Text = "Change files: "
        '
        'rbAddtoFile
        '
        Me.rbAddtoFile.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.rbAddtoFile.AutoEllipsis = True
        Me.rbAddtoFile.Location = New System.Drawing.Point(20, 46)
        Me.rbAddtoFile.Name = "rbAddtoFile"
        Me.rbAddtoFile.Size = New System.Drawing.Size(490, 24)
        Me.rbAddtoFile.TabIndex = 1
        Me.rbAddtoFile.Text = "Add new changes to the existing file"
        Me.rbAddtoFile.UseVisualStyleBackColor = True
        '
        'rbCreateNew
        '
        Me.rbCreateNew.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.rbCreateNew.AutoEllipsis = True
        Me.rbCreateNew.Checked = True
        Me.rbCreateNew.Location = New System.Drawing.Point(20, 22)
        Me.rbCreateNew.Name = "rbCreateNew"
        Me.rbCreateNew.Size = New System.Drawing.Size(490, 24)
        Me.rbCreateNew.TabIndex = 0
        Me.rbCreateNew.TabStop = True
        Me.rbCreateNew.Text = "Create new file for each change"
        Me.rbCreateNew.UseVisualStyleBackColor = True
        '
        'gpFileFormat
        '
        Me.gpFileFormat.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.gpFileFormat.BackColor = System.Drawing.Color.Transparent
        Me.gpFileFormat.Controls.Add(Me.rbIDZ)
        Me.gpFileFormat.Controls.Add(Me.rbIDX)
        Me.gpFileFormat.Location = New System.Drawing.Point(15, 157)
        Me.gpFileFormat.Name = "gpFileFormat"
        Me.gpFileFormat.Size = New System.Drawing.Size(516, 75)
        Me.gpFileFormat.TabIndex = 66
        Me.gpFileFormat.TabStop = False
        Me.gpFileFormat.Text = "Default file format: "
        '
        'rbIDZ
        '
        Me.rbIDZ.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.rbIDZ.AutoEllipsis = True
        Me.rbIDZ.Location = New System.Drawing.Point(20, 46)
        Me.rbIDZ.Name = "rbIDZ"
        Me.rbIDZ.Size = New System.Drawing.Size(490, 24)
        Me.rbIDZ.TabIndex = 1
        Me.rbIDZ.Text = "*.idz (compressed)"
        Me.rbIDZ.UseVisualStyleBackColor = True
        '
        'rbIDX
        '
        Me.rbIDX.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.rbIDX.AutoEllipsis = True
        Me.rbIDX.Checked = True
        Me.rbIDX.Location = New System.Drawing.Point(20, 22)
        Me.rbIDX.Name = "rbIDX"
        Me.rbIDX.Size = New System.Drawing.Size(490, 24)
        Me.rbIDX.TabIndex = 0
        Me.rbIDX.TabStop = True
        Me.rbIDX.Text = "*.idx (uncompressed)"
        Me.rbIDX.UseVisualStyleBackColor = True
        '
        'btnBrowse
        '
        Me.btnBrowse.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.btnBrowse.Enabled = False
        Me.btnBrowse.Location = New System.Drawing.Point(511, 122)
        Me.btnBrowse.TabIndex = 57
        '
        'txtSharedfolder
        '
        Me.txtSharedfolder.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.txtSharedfolder.Enabled = False
        Me.txtSharedfolder.Location = New System.Drawing.Point(204, 123)
        Me.txtSharedfolder.Name = "txtSharedfolder"
        Me.txtSharedfolder.Size = New System.Drawing.Size(300, 20)
        Me.txtSharedfolder.TabIndex = 49
        '
        'chkNewDateFormat
        '
        Me.chkNewDateFormat.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.chkNewDateFormat.AutoEllipsis = True
        Me.chkNewDateFormat.BackColor = System.Drawing.Color.Transparent
        Me.chkNewDateFormat.Location = New System.Drawing.Point(15, 15)
        Me.chkNewDateFormat.Name = "chkAnimate"
        Me.chkNewDateFormat.Size = New System.Drawing.Size(495, 29)
        Me.chkNewDateFormat.TabIndex = 0
        Me.chkNewDateFormat.Text = "Use GMT style date in IDX communication"
        Me.chkNewDateFormat.UseVisualStyleBackColor = False
        '
        'chkParentChildAssociation
        '
        Me.chkParentChildAssociation.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.chkParentChildAssociation.AutoEllipsis = True
        Me.chkParentChildAssociation.BackColor = System.Drawing.Color.Transparent
        Me.chkParentChildAssociation.Location = New System.Drawing.Point(15, 41)
        Me.chkParentChildAssociation.Name = "chkParentChildAssociation"
        Me.chkParentChildAssociation.Size = New System.Drawing.Size(495, 29)
        Me.chkParentChildAssociation.TabIndex = 2
        Me.chkParentChildAssociation.Text = "Use parent-child association in IDX communication"
        Me.chkParentChildAssociation.UseVisualStyleBackColor = False
        '
        'chkCollaborationOptionUIPage
        '
        Me.chkCollaborationOptionUIPage.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.chkCollaborationOptionUIPage.AutoEllipsis = True
        Me.chkCollaborationOptionUIPage.BackColor = System.Drawing.Color.Transparent
        Me.chkCollaborationOptionUIPage.Location = New System.Drawing.Point(15, 67)
        Me.chkCollaborationOptionUIPage.Name = "chkCollaborationOptionUIPage"
        Me.chkCollaborationOptionUIPage.Size = New System.Drawing.Size(495, 29)
        Me.chkCollaborationOptionUIPage.TabIndex = 3
        Me.chkCollaborationOptionUIPage.Text = "Show Collaboration Options UI page in SOLIDWORKS task pane"
        Me.chkCollaborationOptionUIPage.UseVisualStyleBackColor = False
        '
        'chkChangeInSW
        '
        Me.chkChangeInSW.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.chkChangeInSW.AutoEllipsis = True
        Me.chkChangeInSW.BackColor = System.Drawing.Color.Transparent
        Me.chkChangeInSW.Location = New System.Drawing.Point(35, 486)
        Me.chkChangeInSW.Name = "chkChangeInSW"
        Me.chkChangeInSW.Size = New System.Drawing.Size(496, 29)
        Me.chkChangeInSW.TabIndex = 65
        Me.chkChangeInSW.Text = "Check for changes made in SolidWorks before applying changes from ECAD"
        Me.chkChangeInSW.UseVisualStyleBackColor = False
        '
        'chkEDMDRotation
        '
        Me.chkEDMDRotation.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.chkEDMDRotation.AutoEllipsis = True
        Me.chkEDMDRotation.BackColor = System.Drawing.Color.Transparent
        Me.chkEDMDRotation.Location = New System.Drawing.Point(35, 462)
        Me.chkEDMDRotation.Name = "chkEDMDRotation"
        Me.chkEDMDRotation.Size = New System.Drawing.Size(495, 29)
        Me.chkEDMDRotation.TabIndex = 63
        Me.chkEDMDRotation.Text = "Reverse rotation direction of components on the underside of the board"
        Me.chkEDMDRotation.UseVisualStyleBackColor = False
        '
        'lblEDMDDelimiter
        '
        Me.lblEDMDDelimiter.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.lblEDMDDelimiter.AutoEllipsis = True
        Me.lblEDMDDelimiter.BackColor = System.Drawing.Color.Transparent
        Me.lblEDMDDelimiter.Location = New System.Drawing.Point(32, 67)
        Me.lblEDMDDelimiter.Name = "lblEDMDDelimiter"
        Me.lblEDMDDelimiter.Size = New System.Drawing.Size(287, 21)
        Me.lblEDMDDelimiter.TabIndex = 61
        Me.lblEDMDDelimiter.Text = "Using this decimal delimiter:"
        Me.lblEDMDDelimiter.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboEDMDDelimiter
        '
        Me.cboEDMDDelimiter.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.cboEDMDDelimiter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboEDMDDelimiter.FormattingEnabled = True
        Me.cboEDMDDelimiter.Items.AddRange(New Object() {"MM", "THOU"})
        Me.cboEDMDDelimiter.Location = New System.Drawing.Point(323, 68)
        Me.cboEDMDDelimiter.Name = "cboEDMDDelimiter"
        Me.cboEDMDDelimiter.Size = New System.Drawing.Size(207, 21)
        Me.cboEDMDDelimiter.TabIndex = 62
        '
        'chkAnimate
        '
        Me.chkAnimate.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.chkAnimate.AutoEllipsis = True
        Me.chkAnimate.BackColor = System.Drawing.Color.Transparent
        Me.chkAnimate.Location = New System.Drawing.Point(35, 438)
        Me.chkAnimate.Name = "chkAnimate"
        Me.chkAnimate.Size = New System.Drawing.Size(495, 29)
        Me.chkAnimate.TabIndex = 60
        Me.chkAnimate.Text = "Animate change when selected in tree"
        Me.chkAnimate.UseVisualStyleBackColor = False
        '
        'chkSync
        '
        Me.chkSync.AutoSize = True
        Me.chkSync.BackColor = System.Drawing.Color.Transparent
        Me.chkSync.Location = New System.Drawing.Point(35, 357)
        Me.chkSync.Name = "chkSync"
        Me.chkSync.Size = New System.Drawing.Size(208, 17)
        Me.chkSync.TabIndex = 59
        Me.chkSync.Text = "Sync with ECAD automatically on build"
        Me.chkSync.UseVisualStyleBackColor = False
        '
        'chkEmailBased
        '
        Me.chkEmailBased.AutoSize = True
        Me.chkEmailBased.BackColor = System.Drawing.Color.Transparent
        Me.chkEmailBased.Location = New System.Drawing.Point(35, 381)
        Me.chkEmailBased.Name = "chkEmailBased"
        Me.chkEmailBased.Size = New System.Drawing.Size(181, 17)
        Me.chkEmailBased.TabIndex = 58
        Me.chkEmailBased.Text = "Use email-based communication:"
        Me.chkEmailBased.UseVisualStyleBackColor = False
        '
        'txtReceiverEmail
        '
        Me.txtReceiverEmail.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.txtReceiverEmail.Enabled = False
        Me.txtReceiverEmail.Location = New System.Drawing.Point(323, 402)
        Me.txtReceiverEmail.Name = "txtReceiverEmail"
        Me.txtReceiverEmail.Size = New System.Drawing.Size(208, 20)
        Me.txtReceiverEmail.TabIndex = 52
        '
        'lblSharedfolder
        '
        Me.lblSharedfolder.AutoEllipsis = True
        Me.lblSharedfolder.BackColor = System.Drawing.Color.Transparent
        Me.lblSharedfolder.Enabled = False
        Me.lblSharedfolder.Location = New System.Drawing.Point(32, 122)
        Me.lblSharedfolder.Name = "lblSharedfolder"
        Me.lblSharedfolder.Size = New System.Drawing.Size(166, 21)
        Me.lblSharedfolder.TabIndex = 50
        Me.lblSharedfolder.Text = "Shared folder:"
        Me.lblSharedfolder.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblReceiverEmail
        '
        Me.lblReceiverEmail.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.lblReceiverEmail.AutoEllipsis = True
        Me.lblReceiverEmail.BackColor = System.Drawing.Color.Transparent
        Me.lblReceiverEmail.Enabled = False
        Me.lblReceiverEmail.Location = New System.Drawing.Point(53, 405)
        Me.lblReceiverEmail.Name = "lblReceiverEmail"
        Me.lblReceiverEmail.Size = New System.Drawing.Size(266, 21)
        Me.lblReceiverEmail.TabIndex = 45
        Me.lblReceiverEmail.Text = "Default recipient email addresses:"
        '
        'chkOpenProStepAutomatically
        '
        Me.chkOpenProStepAutomatically.AutoSize = True
        Me.chkOpenProStepAutomatically.BackColor = System.Drawing.Color.Transparent
        Me.chkOpenProStepAutomatically.Location = New System.Drawing.Point(35, 333)
        Me.chkOpenProStepAutomatically.Name = "chkOpenProStepAutomatically"
        Me.chkOpenProStepAutomatically.Size = New System.Drawing.Size(231, 17)
        Me.chkOpenProStepAutomatically.TabIndex = 40
        Me.chkOpenProStepAutomatically.Text = "Open all ProStep files in folder automatically"
        Me.chkOpenProStepAutomatically.UseVisualStyleBackColor = False
        '
        'cboProStepVersion
        '
        Me.cboProStepVersion.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.cboProStepVersion.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboProStepVersion.FormattingEnabled = True
        Me.cboProStepVersion.Items.AddRange(New Object() {"MM", "THOU"})
        Me.cboProStepVersion.Location = New System.Drawing.Point(322, 95)
        Me.cboProStepVersion.Name = "cboProStepVersion"
        Me.cboProStepVersion.Size = New System.Drawing.Size(208, 21)
        Me.cboProStepVersion.TabIndex = 39
        '
        'lblProStepVersion
        '
        Me.lblProStepVersion.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.lblProStepVersion.AutoEllipsis = True
        Me.lblProStepVersion.BackColor = System.Drawing.Color.Transparent
        Me.lblProStepVersion.Location = New System.Drawing.Point(32, 93)
        Me.lblProStepVersion.Name = "lblProStepVersion"
        Me.lblProStepVersion.Size = New System.Drawing.Size(288, 21)
        Me.lblProStepVersion.TabIndex = 38
        Me.lblProStepVersion.Text = "Read and write ProStep version:"
        Me.lblProStepVersion.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboEDMDUnits
        '
        Me.cboEDMDUnits.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.cboEDMDUnits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboEDMDUnits.FormattingEnabled = True
        Me.cboEDMDUnits.Items.AddRange(New Object() {"MM", "THOU"})
        Me.cboEDMDUnits.Location = New System.Drawing.Point(322, 42)
        Me.cboEDMDUnits.Name = "cboEDMDUnits"
        Me.cboEDMDUnits.Size = New System.Drawing.Size(208, 21)
        Me.cboEDMDUnits.TabIndex = 37
        '
        'lblEDMDUnits
        '
        Me.lblEDMDUnits.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.lblEDMDUnits.AutoEllipsis = True
        Me.lblEDMDUnits.BackColor = System.Drawing.Color.Transparent
        Me.lblEDMDUnits.Location = New System.Drawing.Point(32, 42)
        Me.lblEDMDUnits.Name = "lblEDMDUnits"
        Me.lblEDMDUnits.Size = New System.Drawing.Size(288, 21)
        Me.lblEDMDUnits.TabIndex = 36
        Me.lblEDMDUnits.Text = "Write ProStep files in these units:"
        Me.lblEDMDUnits.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkUseEDMD
        '
        Me.chkUseEDMD.AutoSize = True
        Me.chkUseEDMD.BackColor = System.Drawing.Color.Transparent
        Me.chkUseEDMD.Location = New System.Drawing.Point(15, 19)
        Me.chkUseEDMD.Name = "chkUseEDMD"
        Me.chkUseEDMD.Size = New System.Drawing.Size(121, 17)
        Me.chkUseEDMD.TabIndex = 35
        Me.chkUseEDMD.Text = "Use ProStep EDMD"
        Me.chkUseEDMD.UseVisualStyleBackColor = False
        '
        'tabProStep
        '
        Me.tabProStep.AttachedControl = Me.TabControlPanel16
        Me.tabProStep.Name = "tabProStep"
        Me.tabProStep.Text = "ProStep"
        '
        'TabControlPanel15
        '
        Me.TabControlPanel15.Controls.Add(Me.chkSwapPADSExport)
        Me.TabControlPanel15.Controls.Add(Me.cboPADSUnits)
        Me.TabControlPanel15.Controls.Add(Me.lblPADSUnits)
        Me.TabControlPanel15.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlPanel15.Location = New System.Drawing.Point(0, 0)
        Me.TabControlPanel15.Name = "TabControlPanel15"
        Me.TabControlPanel15.Padding = New System.Windows.Forms.Padding(1)
        Me.TabControlPanel15.Size = New System.Drawing.Size(542, 570)
        Me.TabControlPanel15.Style.BackColor1.Color = System.Drawing.Color.FromArgb(253, 253, 254)
        Me.TabControlPanel15.Style.BackColor2.Color = System.Drawing.Color.FromArgb(157, 188, 227)
        Me.TabControlPanel15.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.TabControlPanel15.Style.BorderColor.Color = System.Drawing.Color.FromArgb(146, 165, 199)
        Me.TabControlPanel15.Style.BorderSide = CType(7, DevComponents.DotNetBar.eBorderSide)
        Me.TabControlPanel15.Style.GradientAngle = -90
        Me.TabControlPanel15.TabIndex = 19
        Me.TabControlPanel15.TabItem = Me.tabPADSExport
        '
        'chkSwapPADSExport
        '
        Me.chkSwapPADSExport.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.chkSwapPADSExport.AutoEllipsis = True
        Me.chkSwapPADSExport.BackColor = System.Drawing.Color.Transparent
        Me.chkSwapPADSExport.Location = New System.Drawing.Point(18, 46)
        Me.chkSwapPADSExport.Name = "chkSwapPADSExport"
        Me.chkSwapPADSExport.Size = New System.Drawing.Size(518, 21)
        Me.chkSwapPADSExport.TabIndex = 20
        Me.chkSwapPADSExport.Text = "Swap Part Name and Part Number"
        Me.chkSwapPADSExport.UseVisualStyleBackColor = False
        '
        'cboPADSUnits
        '
        Me.cboPADSUnits.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.cboPADSUnits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPADSUnits.FormattingEnabled = True
        Me.cboPADSUnits.Items.AddRange(New Object() {"MM", "THOU"})
        Me.cboPADSUnits.Location = New System.Drawing.Point(322, 19)
        Me.cboPADSUnits.Name = "cboPADSUnits"
        Me.cboPADSUnits.Size = New System.Drawing.Size(207, 21)
        Me.cboPADSUnits.TabIndex = 19
        '
        'lblPADSUnits
        '
        Me.lblPADSUnits.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.lblPADSUnits.AutoEllipsis = True
        Me.lblPADSUnits.BackColor = System.Drawing.Color.Transparent
        Me.lblPADSUnits.Location = New System.Drawing.Point(15, 16)
        Me.lblPADSUnits.Name = "lblPADSUnits"
        Me.lblPADSUnits.Size = New System.Drawing.Size(307, 21)
        Me.lblPADSUnits.TabIndex = 17
        Me.lblPADSUnits.Text = "Write PADS files in these units:"
        Me.lblPADSUnits.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tabPADSExport
        '
        Me.tabPADSExport.AttachedControl = Me.TabControlPanel15
        Me.tabPADSExport.Name = "tabPADSExport"
        Me.tabPADSExport.Text = "PADS Export"
        '
        'TabControlPanel4
        '
        Me.TabControlPanel4.Controls.Add(Me.Panel1)
        Me.TabControlPanel4.Controls.Add(Me.pnlSQLInstructions)
        Me.TabControlPanel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlPanel4.Location = New System.Drawing.Point(0, 0)
        Me.TabControlPanel4.Name = "TabControlPanel4"
        Me.TabControlPanel4.Padding = New System.Windows.Forms.Padding(1)
        Me.TabControlPanel4.Size = New System.Drawing.Size(542, 570)
        Me.TabControlPanel4.Style.BackColor1.Color = System.Drawing.Color.FromArgb(253, 253, 254)
        Me.TabControlPanel4.Style.BackColor2.Color = System.Drawing.Color.FromArgb(157, 188, 227)
        Me.TabControlPanel4.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.TabControlPanel4.Style.BorderColor.Color = System.Drawing.Color.FromArgb(146, 165, 199)
        Me.TabControlPanel4.Style.BorderSide = CType(7, DevComponents.DotNetBar.eBorderSide)
        Me.TabControlPanel4.Style.GradientAngle = -90
        Me.TabControlPanel4.TabIndex = 14
        Me.TabControlPanel4.TabItem = Me.TabDatabase
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Transparent
        Me.Panel1.Controls.Add(Me.btnSQLTest)
        Me.Panel1.Controls.Add(Me.rdUseSQLServer)
        Me.Panel1.Controls.Add(Me.chkSQLWinAuth)
        Me.Panel1.Controls.Add(Me.rdUseAccess)
        Me.Panel1.Controls.Add(Me.lblSQLUsername)
        Me.Panel1.Controls.Add(Me.txtSQLUserName)
        Me.Panel1.Controls.Add(Me.lblSQLPassword)
        Me.Panel1.Controls.Add(Me.txtSQLServerName)
        InitializeComponentPart2()
        InitializeComponentPart3()
        InitializeComponentPart4()
        InitializeComponentPart5()
    End Sub

End Class
