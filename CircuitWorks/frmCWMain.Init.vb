' Builds and starts the main ribbon window. Both constructors load colors and the logo, run the
' designer setup, take the UI language from the CAD interface, subscribe to CAD and EDMD messaging
' events, and then call SetUpForm. SetUpForm scales the minimum size to the screen DPI, translates
' the UI, reads one command-line argument to pick the app type or a file to open, and restores the
' saved size and toolbar layout. NotifyTask works only once isMainWindowOpen is True; it asks the
' platform client whether a task is waiting and shows a modal notice if so.
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.IO
Imports System.ComponentModel
Imports cwUDTDEF.clsECADRevisions
Imports DevComponents.DotNetBar
Imports cwDPIHelper.clsCWDPIHelper
Imports cwOPTDEF

Partial Public Class frmCWMain
    Inherits DevComponents.DotNetBar.Office2007RibbonForm

#Region "Fields"

    Private UseNewPreview As Boolean = True
    'Design Cations
    Private objRevisions As cwUDTDEF.clsECADRevisions
    'Compare
    Private objCompare As New cwUDTDEF.clsCWCompare
    'Interface
    Private objCADInterface As swCADFunc.clsSWFunc = swCADFunc.clsSWFunc.Instance()
    'Database
    Private objDatabase As belbeLor.clsLibrary = belbeLor.clsLibrary.Instance()

    ''' <summary>
    ''' scaleFactor stays 1.0 unless SetUpForm finds a horizontal DPI above 96, in which case it
    ''' becomes DpiX / 96; at 144 DPI that is 1.5, which raises the minimum form size from 800x450
    ''' to 1200x675.
    ''' </summary>
    Private objDPIHelper As cwDPIHelper.clsCWDPIHelper = cwDPIHelper.clsCWDPIHelper.Instance()
    Private scaleFactor As Single = 1.0F   'set to 1.25 for DPI as 120

    'MRU
    Private objMRU As New clsMRU
    'resource manage to retrieve embedded resources, including the Images
    Private rm As Resources.ResourceManager = New Resources.ResourceManager("CircuitWorks.ResImages", _
       System.Reflection.Assembly.GetExecutingAssembly())
    'The main form holes list used to compare the holes on the assembly when it's updated
    Private objMainFormHoleslist As New cwUDTDEF.clsHolesList
    'Overwrite form
    Private objOverwriteForm As New frmOverwriteBoard("")
    ''' <summary>
    ''' Created fresh for each notice in NotifyTask and disposed and set back to Nothing when the
    ''' dialog closes, so it is non-Nothing only while a notice is showing.
    ''' </summary>
    Private objEcadUpdateNotification As frmECADUpdateNotification
    ''' <summary>
    ''' NotifyTask returns False at once while this is False.
    ''' </summary>
    Private isMainWindowOpen As Boolean = False

    Private tempPath As String = IO.Path.GetTempPath
    'Timer File
    Private timerFileName As String = tempPath & "CW_timer.txt"
    Private cadPathList As New List(Of String) 'Save the CAD document path before swapping MCD file

    Private nWindows As Integer = 0

    Private Appname As String
    Private ShortAppname As String
    Private CADSystemName As String
    Private HelpID As Integer = 50
    Private SortAscending As Boolean = False
    Private Obj1View As Boolean = True
    Private isAPI As Boolean = False
    Private isPreviewTabClickedFirstTime As Boolean = True
    Private isEDMDTabClickedFirstTime As Boolean = True
    Private isConnectedIDXWorkflow As Boolean = False
    Private changeAccepted As Boolean = False
    Private updateTaskAfterBuildModel As Boolean = False
    Private m_bIsUsingLogoToDrag As Boolean = False
    Private isRevertMCADChangesBtnClicked As Boolean = False
    Private isUpdateAssemblyRequired = True
    Private engReleaseAssemId As String = ""
    Private globalPlmID As String = ""
    Private platformClient As _cw3DXWebClient.API.Interfaces.IPlatformClient

#End Region

    ''' <summary>
    ''' The language is copied from the CAD interface before AddHandlers and SetUpForm, so the
    ''' TranslateForm call inside SetUpForm already uses the CAD language.
    ''' </summary>
    Public Sub New()

        LoadSWColorsAndLogo()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0F, 96.0F)
        ' Set after InitializeComponent so these values replace the designer's scaling settings,
        ' with 96 DPI as the base the layout scales from.
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        ' Always start in the language set by CAD.
        clsOptions.Instance.CurrentLanguage = objCADInterface.CurrentCADLang 'use the Language set by CAD
        cwLanguage.clsLanguage.CurrentLanguage = clsOptions.Instance.CurrentLanguage

        AddHandlers()
        'end translation

        SetUpForm()

    End Sub
    ''' <summary>
    ''' Create a new instance of the form and set to the ViewOnly type.
    ''' </summary>
    ''' <remarks>This code is called when the form opens from the Windows Explorer preview pane</remarks>
    Public Sub New(ShowViewOnly As Boolean)

        ' This constructor also builds the quick access toolbar in code, marks the app type as
        ' ViewOnly, and starts EDMD messaging, none of which the default constructor does.
        LoadSWColorsAndLogo()

        '-----------DotNetBar2 initialization-------------
        InitializeComponent()

        Me.Font = New Font("Segoe UI", 8.25F) 'Convert Calibri to Segoe UI
        RibbonMain.RibbonStrip.Font = SWColorScheme.boldFont

        QatCustomizeItem1.PopupFont = SWColorScheme.regularFont

        ' The customize item is sized from the helper's image size; an image size of 16 gives 14
        ' wide by 22 high.
        QatCustomizeItem1.Size = New System.Drawing.Size(objDPIHelper.GetImageSize() * 0.875, objDPIHelper.GetImageSize() * 1.375)

        ' The logo is a disabled button whose DisabledImage is the same logo, so it is drawn
        ' normally but cannot be clicked.
        btnLogo = New ButtonItem
        btnLogo.Image = SWColorScheme.imgLogo
        btnLogo.Enabled = False
        btnLogo.DisabledImage = SWColorScheme.imgLogo
        btnLogo.Name = "btnLogo"

        btnLogo.CanCustomize = False
        ' The caption height is matched to the logo image height so the logo fits in the title
        ' area.
        RibbonMain.CaptionHeight = btnLogo.Image.Height

        'Since it is always only to view on TaskPane, the IDM will not show so in order to show logo, it has to add to QAT
        RibbonMain.QuickToolbarItems.AddRange((New DevComponents.DotNetBar.BaseItem() _
                                                {btnLogo, btnOpen, btnSave, QatCustomizeItem1, btnHelp, btnMinimize, btnMaximize, btnClose}))
        'end DotNetBar2

        ' Add any initialization after the InitializeComponent() call.
        clsOptions.Instance.AppType = clsOptions.eAppType.ViewOnly
        ' Always start in the language set by CAD.
        clsOptions.Instance.CurrentLanguage = objCADInterface.CurrentCADLang 'use the Language set by CAD
        cwLanguage.clsLanguage.CurrentLanguage = clsOptions.Instance.CurrentLanguage

        AddHandlers()

        ' Messaging is started before SetUpForm, which clears the message table and resets the
        ' same shared folder if that folder exists.
        If clsOptions.Instance.UseEDMD Then
            cwEDMDUDT.Messaging.Start(clsOptions.Instance.EDMDSharedFolder)
        End If
        SetUpForm()

        'If ~ 3.0 initialize settings and save
        If clsOptions.Instance.Version < 3 Then
            ' Options saved with a version below 3 have every feature reset once; stamping the
            ' version as 3 and saving means later starts skip this step.
            clsOptions.Instance.ResetAllFeatures()
            clsOptions.Instance.Version = 3.0  'update version flag to current version
            clsOptions.Instance.Save()

        End If

    End Sub
    ''' <summary>
    ''' Subscribes six CAD interface events, the toolbar library's localization event and two EDMD
    ''' messaging events; RemoveHandlers removes exactly this set, so any handler added here must
    ''' also be removed there.
    ''' </summary>
    Private Sub AddHandlers()
        AddHandler objCADInterface.SendFeedback, AddressOf objCADInterface_SendFeedback
        AddHandler objCADInterface.SendProgress, AddressOf objCADInterface_SendProgress
        AddHandler objCADInterface.WizardCompleted, AddressOf objCADInterface_WizardCompleted
        AddHandler objCADInterface.FillMainFormHolesList, AddressOf objCADInterface_FillMainFormHolesList
        AddHandler objCADInterface.ShowCollaborationUIInTaskPane, AddressOf objCADInterface_ShowCollaborationUIInTaskPane
        AddHandler objCADInterface.SWKeypress, AddressOf objCADInterface_SWKeypress
        'translate events
        AddHandler DevComponents.DotNetBar.LocalizationKeys.LocalizeString, AddressOf LocalizeString

        AddHandler cwEDMDUDT.Messaging.MessageCreated, AddressOf EDMDMessageCreated
        AddHandler cwEDMDUDT.Messaging.OpenBaseline, AddressOf OpenBaselineFileFromPlatform
    End Sub
    Private Sub RemoveHandlers()
        RemoveHandler objCADInterface.SendFeedback, AddressOf objCADInterface_SendFeedback
        RemoveHandler objCADInterface.SendProgress, AddressOf objCADInterface_SendProgress
        RemoveHandler objCADInterface.SWKeypress, AddressOf objCADInterface_SWKeypress
        RemoveHandler objCADInterface.WizardCompleted, AddressOf objCADInterface_WizardCompleted
        RemoveHandler objCADInterface.FillMainFormHolesList, AddressOf objCADInterface_FillMainFormHolesList
        RemoveHandler objCADInterface.ShowCollaborationUIInTaskPane, AddressOf objCADInterface_ShowCollaborationUIInTaskPane
        'translate events
        RemoveHandler DevComponents.DotNetBar.LocalizationKeys.LocalizeString, AddressOf LocalizeString

        RemoveHandler cwEDMDUDT.Messaging.MessageCreated, AddressOf EDMDMessageCreated
        RemoveHandler cwEDMDUDT.Messaging.OpenBaseline, AddressOf OpenBaselineFileFromPlatform

    End Sub

#Region "Notify Task"
    ''' <summary>
    ''' Returns True only when a task is available and the notice has been shown and closed; an
    ''' unopened window or a missing assembly PLM id returns False without asking the platform.
    ''' </summary>
    Public Function NotifyTask() As Boolean
        If Me.isMainWindowOpen = False Then
            Return False
        End If

        Dim docPlmID As String = GetAssemblyDocumentPlmId()
        ' Without docPlmID, plugin can't This will happen signify new release

        If String.IsNullOrEmpty(docPlmID) Then

            Return False 'No need assembly Doc plmid
        End If

        ' Login info is refreshed first so the availability check runs with current credentials.
        fetchPlatformLoginInfo(False) ' Refresh login info
        Dim isTaskAvailable As Boolean = platformClient.IsTaskAvailableToPull(docPlmID, _cw3DXWebClient.API.TaskSynopsis.None)

        If isTaskAvailable Then
            StatusMessage(cwLanguage.clsLanguage.langStr(2930), 2)
            objEcadUpdateNotification = New frmECADUpdateNotification
            'position the frmECADupdateNotification
            SetEcadUpdateNotificationPosition()
            If objEcadUpdateNotification IsNot Nothing Then
                ' ShowDialog blocks until the user closes the notice; the status message set above
                ' stays visible until then and is cleared afterwards.
                objEcadUpdateNotification.ShowDialog()
                objEcadUpdateNotification.Dispose()
                objEcadUpdateNotification = Nothing
            End If
            StatusMessage("", 0)
            Return isTaskAvailable
        End If

        Return False
    End Function

    Private Sub SetEcadUpdateNotificationPosition()
        If Not (IsNothing(objEcadUpdateNotification)) Then
            Dim position As New System.Drawing.Point(Me.Location.X, Me.Location.Y)
            Try
                ' Centers the notice horizontally and places it 20 pixels above the form's bottom
                ' edge. With the form at X 100, Y 50, size 800x600 and a notice of 400x150, the
                ' position is 100 + (400 - 200) = 300 and 50 + 600 - 150 - 20 = 480. If the
                ' arithmetic throws, the form's top-left corner is used.
                position.X = Me.Location.X + ((Me.Width / 2) - (objEcadUpdateNotification.Width / 2))
                position.Y = (Me.Location.Y + (Me.Height - objEcadUpdateNotification.Height - 20))
            Catch ex As Exception

            End Try
            objEcadUpdateNotification.setLocation(position)
        End If

    End Sub
#End Region

#Region "Set Up Form"
    Private Sub SetUpForm()

        Dim FileToOpen As String = ""
        Dim sArgs As String()

        ' The DPI is read from a temporary Graphics object, which is disposed straight away; at 96
        ' DPI or below scaleFactor keeps its value.
        Dim formGraphics As Graphics = Me.CreateGraphics
        If formGraphics.DpiX > 96 Then
            scaleFactor = formGraphics.DpiX / 96.0F
        End If
        formGraphics.Dispose()

        Try
            'Translate btns on the form
            TranslateForm()

            'Reset the EDMD if it is using message and folder exists
            If clsOptions.Instance.UseEDMD And System.IO.Directory.Exists(clsOptions.Instance.EDMDSharedFolder) Then
                ' The message table is cleared and the shared folder reset only when EDMD is
                ' enabled and the folder exists, so a missing folder is silently skipped.
                belbeLor.clsDatabase.Message.ClearMessageTable()
                cwEDMDUDT.Messaging.Reset(clsOptions.Instance.EDMDSharedFolder, True)
            End If

            'Make sure selectedRibbonTab is the tools one
            Me.RibbonMain.SelectedRibbonTabItem = rbTabTools

            ' Calls the localize handler directly, passing Nothing as its event arguments.
            Me.RibbonMain_LocalizeString(Me, Nothing)

            sArgs = Environment.GetCommandLineArgs()

            ' UBound of 1 means exactly one argument after the executable path; with none, or with
            ' two or more, every argument is ignored. The checks use Contains on the uppercased
            ' text, so "/VIEWER" also selects Viewer, and if one argument holds both switches
            ' StandAlone wins because it is checked last.
            If UBound(sArgs) = 1 Then
                If sArgs(1).ToUpper.Contains("/VIEW") = True Then
                    clsOptions.Instance.AppType = clsOptions.eAppType.Viewer
                End If
                If sArgs(1).ToUpper.Contains("/STANDALONE") = True Then
                    clsOptions.Instance.AppType = clsOptions.eAppType.StandAlone
                End If
                ' The same argument is used as the file to open when it names an existing file,
                ' whether or not it also held a switch.
                If My.Computer.FileSystem.FileExists(sArgs(1)) Then

                    FileToOpen = sArgs(1)
                End If

            End If

            ' The names are read only after the command line has set the app type.
            Appname = clsOptions.Instance.AppName
            ShortAppname = clsOptions.Instance.ShortAppName
            CADSystemName = clsOptions.Instance.CADSystemName
            cwLanguage.clsLanguage.CurrentLanguage = clsOptions.Instance.CurrentLanguage

            GetFormPosition()

            'Configure colors for SolidWorks
            ApplySWColors()

            'resize the form based on the previous size
            If My.Settings.frmWidth < 800 * scaleFactor Then
                Me.Width = (800 * scaleFactor)
            Else
                Me.Width = My.Settings.frmWidth
            End If
            If My.Settings.frmHeight < 450 * scaleFactor Then
                Me.Height = (450 * scaleFactor)
            Else
                Me.Height = My.Settings.frmHeight
            End If

            Me.Text = Appname

            RefreshMRU()

            ' A ViewOnly start with no CAD installed warns the user and falls back to StandAlone,
            ' then reloads the names and title for the new app type.
            If IsCADInstalled() = False And clsOptions.Instance.AppType = clsOptions.eAppType.ViewOnly Then
                ShowMessage(cwLanguage.clsLanguage.langStr(154), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                clsOptions.Instance.AppType = clsOptions.eAppType.StandAlone
                Appname = clsOptions.Instance.AppName
                ShortAppname = clsOptions.Instance.ShortAppName
                Me.Text = Appname
            End If

            SetToolbars(objRevisions)

            sArgs = Environment.GetCommandLineArgs()

            If FileToOpen <> "" Then
                ' Existence is checked again right before opening because the file was found near
                ' the start of the method.
                If My.Computer.FileSystem.FileExists(FileToOpen) Then
                    OpenECADFile(FileToOpen)
                End If
            End If

            Dim QATLayout As String = My.Settings.QATLayout
            If QATLayout <> "" And QATLayout IsNot Nothing Then
                ' The saved quick access toolbar layout is applied first, and ConvertQATButtons
                ' then runs on the restored items.
                Me.RibbonMain.QatLayout = QATLayout
                ConvertQATButtons()
            End If

        Catch e As Exception
            ' Any exception in setup ends the remaining steps and shows the app name with the full
            ' exception text; the constructor then carries on.
            ShowMessage(cwLanguage.clsLanguage.langStr(155, Appname, e.ToString), _
                        MessageBoxButtons.OK, _
                        MessageBoxIcon.Exclamation, _
                        MessageBoxDefaultButton.Button1)
        End Try

    End Sub
#End Region

#Region "Miscellaneous Functions"
    ''' <summary>
    ''' The header and body are looked up by language resource id, so the tooltip follows the
    ''' current language when it is set; the footer comes from SetTooltipFooter.
    ''' </summary>
    Private Sub AddTooltip(btn As ButtonItem, titleResource As Integer, descResource As Integer)
        Dim superTooltipInfo1 As New DevComponents.DotNetBar.SuperTooltipInfo
        SetTooltipFooter(superTooltipInfo1)
        superTooltipInfo1.HeaderText = cwLanguage.clsLanguage.langStr(titleResource)
        superTooltipInfo1.BodyText = cwLanguage.clsLanguage.langStr(descResource)
        SuperTooltip1.SetSuperTooltip(btn, superTooltipInfo1)
    End Sub
#End Region

End Class
