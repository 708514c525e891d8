' Builds the options dialog. The constructor refreshes the user's option file from an admin file
' named in the registry, snapshots the options, and applies the language and CAD system name. It
' then shows or hides navigation buttons and groups, either for database-only mode or by
' application type. Next it translates text, sizes labels and the form, locks controls for
' non-admin users and gathers collaboration spaces where needed. LoadFormData runs last, after
' every language and layout step. ShowHideControls compacts the folder and prompt layout, and
' GetSWMinorVersion turns the calling assembly's file version into a release label.
Imports cwLanguage.clsLanguage
Imports cwOPTDEF.clsOptions
Imports cwOPTDEF.clsOptions.bcReRouteAssemblySide
Imports cwOPTDEF.clsOptions.bcCompareSettings
Imports cwUDTDEF.clsUDTDEF
Imports cwCustomControls.cwLabel
Imports cwDPIHelper
Imports cwEDMDUDT
Imports cwDatabase.clsDatabaseLoc
Imports cwDatabase.clsDatabaseLoc.eServerLocation
Imports cwSetupWizardGui
Imports System.IO
Imports System.Drawing.Drawing2D
Imports swCADFunc

Partial Public Class frmOptions
    Inherits DevComponents.DotNetBar.Office2007Form

    Private CurrentFeatureID As Integer = 0
    ''' <summary>
    ''' Resource lookups go to the embedded "cwOptions.Resource1" set in this form's own assembly.
    ''' </summary>
    Private rm As Resources.ResourceManager = New Resources.ResourceManager("cwOptions.Resource1", System.Reflection.Assembly.GetExecutingAssembly())
    Private HelpID As Integer = 810
    Private ShowColourMsg As Boolean = True
    ''' <summary>
    ''' Shares the single DPI helper instance rather than creating one per form.
    ''' </summary>
    Private objDPIHelper As clsCWDPIHelper = clsCWDPIHelper.Instance()
    ''' <summary>
    ''' Two fractions that together make 1.0, splitting a width 20% to 80%.
    ''' </summary>
    Private ReadOnly _columnRatios() As Double = {0.2, 0.8}

    ''' <summary>
    ''' DatabaseTabOnly turns the dialog into a database-settings editor: every other navigation
    ''' button is hidden and the database tab is selected.
    ''' </summary>
    Public Sub New(DatabaseTabOnly As Boolean)
        'First check where the IcadSettings file will actually go. Older versions(CircuitWorks) went to CommonAppData folder. The fix was to put the data in the 
        ' Roaming folder to avoid problems accessing files in Win 7 and up
        Dim strOptionFile As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & IO.Path.DirectorySeparatorChar & "CircuitWorks" & IO.Path.DirectorySeparatorChar & "ecadoptAdmin.xml"

        'We will still check if the file path is coming from our registry
        Dim strCurrentAdminLoc As String = ""

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.AutoScaleDimensions = New SizeF(96.0F, 96.0F)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        ' Width over 96 is rounded to a whole number by CInt, so fractional scaling is lost in the
        ' pixel sums below.
        Dim scaleFactor As Integer = CInt(Me.AutoScaleDimensions.Width / 96.0F)

        strCurrentAdminLoc = clsSWFunc.Instance.GetRegistryKey("AdminFileName")

        ' With no registry entry, neither copy nor load happens here and the options already held
        ' by the shared instance are used as they are.
        If Not String.IsNullOrEmpty(strCurrentAdminLoc) Then
            'On every instantiation of this class we will load the options file
            If Not (cwOPTDEF.clsOptions.Instance.CopyAdminFileToUserLocation(strCurrentAdminLoc, strOptionFile)) Then
                ' Loading from the user path happens only when copying the admin file reports
                ' False; on success no load is made in this constructor.
                cwOPTDEF.clsOptions.Instance.Load(strOptionFile)
            End If
        End If


        'Save a copy of them to undo any changes
        cwOPTDEF.clsOptions.Instance.Copy()

        ' The language must be set before TranslateForm and the langStr call below, or text would
        ' come out in the previous language.
        cwLanguage.clsLanguage.CurrentLanguage = cwOPTDEF.clsOptions.Instance.CurrentLanguage
        CADSystemName = cwOPTDEF.clsOptions.Instance.CADSystemName



        ' In this mode the name comes from a language string instead of the options, and the short
        ' name is the same text.
        If DatabaseTabOnly = True Then
            AppName = langStr(368) 'eDatabaseSettings
            ShortAppName = AppName
            btnGeneral.Visible = False
            btnIDFImport.Visible = False
            btnPADSImport.Visible = False
            btnPADSExport.Visible = False
            btnPDM.Visible = False
            btnIDFExport.Visible = False
            btnSolidWorks.Visible = False
            btnSWExport.Visible = False
            btnModels.Visible = False
            btnWarnings.Visible = False
            btnLibrary.Visible = False
            btnFeatures.Visible = False
            btnResetAll.Visible = False
            btnResources.Visible = False
            btnCompare.Visible = False
            btnProStep.Visible = False
            btnCollaborationOptions.Visible = False
            ' btnDatabase is the one navigation button left visible here, and the SQL instructions
            ' panel is shown only in this mode.
            pnlSQLInstructions.Visible = True
            ' Tab index 9 is the database page; each app-type branch below except Case Else starts
            ' on index 0 instead.
            TabControl.SelectedTabIndex = 9
        Else
            pnlSQLInstructions.Visible = False
            AppName = cwOPTDEF.clsOptions.Instance.AppName
            ShortAppName = cwOPTDEF.clsOptions.Instance.ShortAppName
            Select Case cwOPTDEF.clsOptions.Instance.AppType
                Case cwOPTDEF.clsOptions.eAppType.cwIDFXTND
                    btnIDFExport.Visible = False
                    btnSolidWorks.Visible = False
                    btnSWExport.Visible = False
                    btnModels.Visible = False
                    btnResources.Visible = False
                    btnCompare.Visible = False
                    btnPADSExport.Visible = False
                    btnPDM.Visible = False
                    btnProStep.Visible = False
                    btnCollaborationOptions.Visible = False
                    gpModel.Visible = False
                    gpColour.Visible = False
                    ' Widths of 0 hide columns 1 and 3, and the list is made taller to fill the
                    ' space left by the hidden model and colour groups.
                    lvColours.Columns(0).Width = 210
                    lvColours.Columns(1).Width = 0
                    lvColours.Columns(3).Width = 0
                    lvColours.Columns(2).Width = 180
                    lvColours.Height = 340
                    btnWarnings.Visible = False
                    btnLibrary.Visible = False
                    btnDatabase.Visible = False
                    TabControl.SelectedTabIndex = 0
                Case cwOPTDEF.clsOptions.eAppType.cwADD2PDM
                    btnSolidWorks.Visible = False
                    btnSWExport.Visible = False
                    btnModels.Visible = False
                    btnResources.Visible = False
                    btnPDM.Visible = False
                    btnProStep.Visible = False
                    gpHoleExport.Visible = False
                    gpModel.Visible = False
                    gpColour.Visible = False
                    lvColours.Columns(0).Width = 210
                    lvColours.Columns(1).Width = 0
                    lvColours.Columns(3).Width = 0
                    lvColours.Columns(2).Width = 180
                    lvColours.Height = 340
                    btnWarnings.Visible = False
                    btnLibrary.Visible = False
                    btnDatabase.Visible = False
                    TabControl.SelectedTabIndex = 0
                Case cwOPTDEF.clsOptions.eAppType.cwESTIMATOR
                    TabControl.SelectedTabIndex = 0
                ' Here btnResources is forced visible rather than hidden, unlike the two branches
                ' above.
                Case cwOPTDEF.clsOptions.eAppType.cwPDMUI
                    gpHoleExport.Visible = False
                    btnSolidWorks.Visible = False
                    btnResources.Visible = True
                    btnCompare.Visible = False
                    btnProStep.Visible = False
                    lblEULA.Visible = False
                    TabControl.SelectedTabIndex = 0
                Case cwOPTDEF.clsOptions.eAppType.cwSIMULATION
                    btnPDM.Visible = False
                    TabControl.SelectedTabIndex = 0
                ' Other app types keep every button and the designer's selected tab.
                Case Else

            End Select
        End If

        TranslateForm()

        ' Routes the control library's own localization requests to this form, so its built-in
        ' strings follow the chosen language.
        AddHandler DevComponents.DotNetBar.LocalizationKeys.LocalizeString, AddressOf LocalizeString

        AddHandler TabControlPanel18.Resize, AddressOf TabControlPanel18_Resize

        ' Measured after TranslateForm so each trackbar label fits its translated text, and
        ' RecalcLayout applies the new width at once.
        Dim textSize = System.Windows.Forms.TextRenderer.MeasureText(tbPTransparency.Text, Font)
        tbPTransparency.LabelWidth = textSize.Width
        tbPTransparency.RecalcLayout()
        textSize = System.Windows.Forms.TextRenderer.MeasureText(tbMTransparency.Text, Font)
        tbMTransparency.LabelWidth = textSize.Width
        tbMTransparency.RecalcLayout()

        btnResetAll.SubItemsExpandWidth *= scaleFactor
        btnSettings.SubItemsExpandWidth *= scaleFactor
        Dim textToSolidWorksWidth As Integer = System.Windows.Forms.TextRenderer.MeasureText(btnSolidWorks.Text, Font).Width
        ' The left panel is sized from the measured label of btnSolidWorks plus a fixed margin,
        ' e.g. 61 + 90 = 151 pixels at factor 1.
        PanelLeft.Width = (61 * scaleFactor) + textToSolidWorksWidth
        ' A saved width is used only above 667; otherwise the form is built from the same label,
        ' e.g. 575 + 90 = 665 at factor 1.
        If My.Settings.frmWidth > 667 Then
            Width = My.Settings.frmWidth
        Else
            Width = (575 * scaleFactor) + textToSolidWorksWidth
        End If

        ' Non-admin users get the form with its controls disabled through EnableControls.
        If (cwOPTDEF.clsOptions.Instance.IsAdminUser = False) Then
            EnableControls(False)
        End If

        'Get list of Collab Spaces
        'do only for platform sw, sw.x and 3DEXP
        Call clsSWFunc.Instance().GetComponentTableName()
        ' The component table name is fetched in every case, but collaboration spaces are read
        ' into arrCollabSpaceNames only when either platform flag is set.
        If (cwOPTDEF.clsOptions.Instance.IsSwXDotWorks Or cwOPTDEF.clsOptions.Instance.Is3DEXPConnector) Then
            clsSWFunc.Instance.GetAllCollabSpaces(arrCollabSpaceNames)
        End If

        ' Runs last so the data fills controls that are already translated, shown or hidden, and
        ' sized.
        LoadFormData()


    End Sub

    ''' <summary>
    ''' Hides the component, board, outline and assembly folder rows and moves the decal and filter
    ''' rows into the first two freed slots.
    ''' </summary>
    Private Sub ShowHideControls()
        btnPDM.Visible = False
        lblComponents.Visible = False
        txtComponentPath.Visible = False
        btnOpenComponents.Visible = False
        lblBoards.Visible = False
        txtBoardPath.Visible = False
        btnOpenBoardPart.Visible = False
        lblOutlines.Visible = False
        txtOutlinesPath.Visible = False
        btnOpenOutlines.Visible = False
        lblAssymodels.Visible = False
        txtAssymodels.Visible = False
        btnOpenAssyModels.Visible = False

        ' The hidden controls still keep their positions, so their locations can be reused as
        ' targets.
        lblDecals.Location = lblComponents.Location
        txtDecalsPath.Location = txtComponentPath.Location
        btnOpenDecals.Location = btnOpenComponents.Location

        lblFilters.Location = lblBoards.Location
        txtFiltersFolderPath.Location = txtBoardPath.Location
        btnBrowseFiltersFolder.Location = btnOpenBoardPart.Location
        ' The folder group is shrunk to fit the two rows that remain.
        gbFolders.Size = New Size(531, 175)

        gbPrompt.Visible = False
        ' The progress group's position is saved before it is moved, so chkPromptOnError can take
        ' its old place.
        Dim pgLoc As Point = gpProgressOptions.Location
        gpProgressOptions.Location = gbPrompt.Location
        chkPromptOnError.Location = pgLoc
        ' Verification is unchecked as well as hidden, so the hidden option cannot stay on.
        chkVerifyComponents.Checked = False
        chkVerifyComponents.Visible = False
        ' Fixed coordinates move the overwrite label and its three choices up into the space freed
        ' above.
        lblLibOverwrite.Location = New Point(11, 150)
        rdAlwaysOverwrite.Location = New Point(20, 171)
        rdNeverOverwrite.Location = New Point(20, 193)
        rdPromptOverwrite.Location = New Point(20, 216)
    End Sub

    ''' <summary>
    ''' Version parts of the calling assembly's file choose a label; any minor part above 5 keeps
    ''' the default " Beta 1".
    ''' </summary>
    Private Function GetSWMinorVersion() As String
        Dim myFileVersionInfo As FileVersionInfo

        Dim revision As String = " Beta 1"

        myFileVersionInfo = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetCallingAssembly.Location)

        ' Minor part 0 with a private part under 5000 counts as pre-release in bands of 1000, e.g.
        ' 2345 falls in 2000–2999 and gives " Beta 2".
        If myFileVersionInfo.FileMinorPart = 0 And myFileVersionInfo.FilePrivatePart < 5000 Then
            If myFileVersionInfo.FilePrivatePart >= 0 And myFileVersionInfo.FilePrivatePart < 1000 Then
                revision = " Alpha 1"
            ElseIf myFileVersionInfo.FilePrivatePart >= 1000 And myFileVersionInfo.FilePrivatePart < 2000 Then
                revision = " Beta 1"
            ElseIf myFileVersionInfo.FilePrivatePart >= 2000 And myFileVersionInfo.FilePrivatePart < 3000 Then
                revision = " Beta 2"
            ElseIf myFileVersionInfo.FilePrivatePart >= 3000 And myFileVersionInfo.FilePrivatePart < 4000 Then
                revision = " Beta 3"
            ElseIf myFileVersionInfo.FilePrivatePart >= 4000 And myFileVersionInfo.FilePrivatePart < 5000 Then
                revision = " Pre Release 1"
            End If
        ElseIf myFileVersionInfo.FileMinorPart = 0 Then
            revision = " Service Pack 0"
        ElseIf myFileVersionInfo.FileMinorPart = 1 Then
            revision = " Service Pack 1"
        ElseIf myFileVersionInfo.FileMinorPart = 2 Then
            revision = " Service Pack 2"
        ElseIf myFileVersionInfo.FileMinorPart = 3 Then
            revision = " Service Pack 3"
        ElseIf myFileVersionInfo.FileMinorPart = 4 Then
            revision = " Service Pack 4"
        ElseIf myFileVersionInfo.FileMinorPart = 5 Then
            revision = " Service Pack 5"
        End If

        Return revision
    End Function

End Class
