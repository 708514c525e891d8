' Acts as the COM entry point the host CAD application loads. On connect it stores the host,
' checks out a license and, only if that succeeds, builds a command group, ribbon tabs and a
' context-menu item; their string callback names point at the public *_Item methods and the
' Tb*_FuncUpdate enable-state functions below. Each command goes through ConnectToCW, which
' creates or revives the single main form in objCircuitWorks and then hands the work to it.
' ProcessECADFiles feeds files to BuildAssembly in batch. DisconnectFromSW undoes the setup:
' license check-in, UI removal, event detach, then COM release and forced collection.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swpublished
Imports SolidWorksTools
Imports SolidWorksTools.File
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.IO
Imports System.Windows.Forms
Imports cwOPTDEF
Imports CircuitWorks
Imports swCADFunc
Imports cwLanguage.clsLanguage
Imports cwSetupWizardGui
Imports DevComponents.DotNetBar


#Region "ComRegister"
<ComVisible(True), Guid("de231369-f338-4851-8842-37c67f493077")> _
<SwAddinAttribute(Description:="Bidirectional ECAD to MCAD Interface", Title:="CircuitWorks", LoadAtStartup:=False)> _
Public Class SwAddin
    Implements SolidWorks.Interop.swpublished.SwAddin
    Implements ICwSwAddin


#Region "Private Member Variables"
    ''' <summary>
    ''' Host application, set in ConnectToSW and cleared in DisconnectFromSW; the SwApp property
    ''' returns Nothing outside that window.
    ''' </summary>
    Private iSwApp As SldWorks
    Private objSWModel As ModelDoc2

    ''' <summary>
    ''' Property manager page object created by AddPMP and shown by AnnoteComponents_Item.
    ''' </summary>
    Private objAnnotate As clsPMPageAnnotate

    ''' <summary>
    ''' Obtained with the add-in cookie in ConnectToSW and explicitly released with ReleaseComObject
    ''' during DisconnectFromSW.
    ''' </summary>
    Private iCmdMgr As ICommandManager

    ''' <summary>
    ''' Chooses between the PNG icon strips and the bitmap strips when ConnectToSW extracts toolbar
    ''' images.
    ''' </summary>
    Private UseNewIcons As Boolean = True

    ''' <summary>
    ''' The one main form shared by all commands; it may be Nothing or disposed, and ConnectToCW
    ''' handles both cases before any command uses it.
    ''' </summary>
    Private objCircuitWorks As frmCWMain

    ''' <summary>
    ''' Writes embedded image resources out to files, because the command group takes icon file
    ''' paths; disposed in RemoveCommandMgr.
    ''' </summary>
    Private iBmp As New BitmapHandler

    ''' <summary>
    ''' Filled in ConnectToSW before AddCommandMgr reads it, so that order of calls must be kept.
    ''' </summary>
    Private LargeToolbarPath As String

    Private SmallToolbarPath As String

    Private AppName As String = "CircuitWorks"

    ''' <summary>
    ''' Cookie given by the host; passed to SetAddinCallbackInfo and AddMenuPopupItem3 so command
    ''' callbacks reach this instance.
    ''' </summary>
    Private addinID As Integer 'home ID for the callback

    Private toolbarID As Integer 'Home ID for the ribbon  tab
    ''' <summary>
    ''' Major host version from GetSWMajorVersion; IsFutureVersion picks its threshold from it. It
    ''' is only set on the licensed path, so it stays 0 otherwise.
    ''' </summary>
    Private SWVer As Integer
#End Region

#Region "Property Manager"
    ''' <summary>
    ''' Friend, so other classes in this assembly can read or set these annotation defaults.
    ''' AnnotateAssembly has parameters with the same names, which shadow these fields inside that
    ''' method.
    ''' </summary>
    Friend AnnotateTop As Boolean = True
    Friend PrimaryAnno As Byte = 0
    Friend SecondaryAnno As Byte = 3
    Friend UseSecondary As Boolean = False
    Friend Delimiter As Byte = 0
#End Region

#Region "Licensing"
    ''' <summary>
    ''' Result of CheckOutLicense; DisconnectFromSW checks a license back in only when this is True.
    ''' </summary>
    Private IsLicensed As Boolean
    ''' <summary>
    ''' Request codes and product number passed unchanged to SanityCheck by CheckOutLicense and
    ''' CheckInLicense.
    ''' </summary>
    Private Const API_LICREQUEST_CHECKOUT As Integer = 2560
    Private Const API_LICREQUEST_CHECKIN As Integer = 2565
    Private Const SWSEC_PRODID_CircuitWorks As Integer = 42
#End Region

#Region "Public Properties"
    Public ReadOnly Property SwApp As SldWorks Implements ICwSwAddin.SwApp
        Get
            Return iSwApp
        End Get
    End Property

    Public ReadOnly Property CmdMgr As ICommandManager Implements ICwSwAddin.CmdMgr
        Get
            Return iCmdMgr
        End Get
    End Property
#End Region

#Region "ComRegisterFunction"

    ''' <summary>
    ''' Runs when the assembly is registered for COM. It loads the OEM file from the install folder
    ''' so clsOptions.OEMName can form the key path SOFTWARE\&lt;OEMName&gt;\&lt;addinkey&gt;\{guid}
    ''' under HKLM, then stores the title and description from the SwAddinAttribute there. Any
    ''' exception, such as a missing OEM file or no write access to HKLM, is swallowed, so
    ''' registration finishes without the key.
    ''' </summary>
    <ComRegisterFunctionAttribute()> _
    Public Shared Sub RegisterFunction(ByVal t As Type)
        Dim HKLM = Registry.LocalMachine
        Dim HKCU = Registry.CurrentUser

        Dim addinkey As String = "SolidWorks 2020\Addins"
        Dim swAtts() As Object

        Dim swAttr As SolidWorksTools.SwAddinAttribute = Nothing

        'Get our attribute instance
        Dim assembly_path As String = t.Assembly.Location

        ' Get the CW Inst Directory
        Try

            ' Install folder derivation, e.g. assembly in C:\Prog\CircuitWorksFull gives directory
            ' C:\Prog\CircuitWorksFull, uppercased to C:\PROG\CIRCUITWORKSFULL, and the replace
            ' leaves C:\PROG\ before OEMRegFileName is appended. Uppercasing is needed because
            ' Replace is case-sensitive.
            clsOptions.ReadOEMFile(Path.GetDirectoryName(assembly_path).ToUpper.Replace("CIRCUITWORKSFULL", "") & clsOptions.OEMRegFileName, Nothing)
            ' The attribute is read from the SwAddin class itself, not from t; only the first
            ' match is used.
            swAtts = System.Attribute.GetCustomAttributes(GetType(SwAddin), GetType(SwAddinAttribute))


            If swAtts.Length > 0 Then
                swAttr = CType(swAtts(0), SwAddinAttribute)
            End If

            'Store the add-in entry in the registry
            Dim keyname As String = "SOFTWARE\" + clsOptions.OEMName + "\" & addinkey & "\{" & t.GUID.ToString & "}"
            ' CreateSubKey opens the key if it already exists, so registering twice overwrites the
            ' same values.
            Dim addinkey_key = HKLM.CreateSubKey(keyname)

            ' A Nothing name writes the key's default (unnamed) value.
            addinkey_key.SetValue(Nothing, 0)
            addinkey_key.SetValue("Description", swAttr.Description)
            addinkey_key.SetValue("Title", swAttr.Title)


        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Must resolve the same OEMName as RegisterFunction, or the key path differs and the entry is
    ''' left behind; failures are swallowed the same way.
    ''' </summary>
    <ComUnregisterFunctionAttribute()> _
    Public Shared Sub UnregisterFunction(ByVal t As Type)
        Dim addinkey As String = "SolidWorks 2020\Addins"

        Dim HKLM = Registry.LocalMachine

        ' Get the CW Inst Directory
        Dim assembly_path As String = t.Assembly.Location

        Try
            clsOptions.ReadOEMFile(Path.GetDirectoryName(assembly_path).ToUpper.Replace("CIRCUITWORKSFULL", "") & clsOptions.OEMRegFileName, Nothing)

            'Remove the add-in entry from the registry
            Dim keyname As String = "SOFTWARE\" + clsOptions.OEMName + "\" & addinkey & "\{" & t.GUID.ToString & "}"
            ' False means no exception is raised when the key is already absent.
            HKLM.DeleteSubKey(keyname, False)

        Catch ex As Exception

        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Asks whether to run the setup wizard. Yes shows it modally. No checks for a per-user options
    ''' file under the roaming application data folder and, if one exists, shows an upgrade notice
    ''' and passes the user and admin option file paths to IsBrowsedFileValid.
    ''' </summary>
    Public Sub OpenFirstUseWizard()
        Dim newWizform As New wizForm
        ' Two wizard strings joined by a blank line form the question text.
        Dim firstUseStr As String = newWizform.sFirstUse & vbNewLine & vbNewLine & newWizform.sFirstUse2

        If MsgBox(firstUseStr, MsgBoxStyle.Question + MsgBoxStyle.YesNo, newWizform.Text) = vbYes Then
            newWizform.ShowDialog()
        Else

            ' e.g. <ApplicationData>\CircuitWorks\ecadopt.xml; the admin file sits next to it as
            ' ecadoptAdmin.xml.
            Dim userOptionsFile As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & Path.DirectorySeparatorChar & "CircuitWorks" & Path.DirectorySeparatorChar & "ecadopt.xml"
            Dim adminOptionsFile As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & Path.DirectorySeparatorChar & "CircuitWorks" & Path.DirectorySeparatorChar & "ecadoptAdmin.xml"

            If System.IO.File.Exists(userOptionsFile) Then
                MsgBox(newWizform.sSW2018OptionsUpgrade, MsgBoxStyle.Information, newWizform.Text)
                Dim swCADOPtions As clsSWFunc = clsSWFunc.Instance
                Dim valid As Boolean = False
                swCADOPtions.IsBrowsedFileValid(userOptionsFile, adminOptionsFile, valid)
            End If

        End If
    End Sub

#Region "ISwAddin Events"
    ''' <summary>
    ''' Returns True whenever no exception occurs, even when the license checkout fails. In that
    ''' case no callbacks, commands or page are set up, and the only effect is the message. Any
    ''' exception makes the host see a failed connect.
    ''' </summary>
    Public Function ConnectToSW(ByVal ThisSW As Object, ByVal Cookie As Integer) As Boolean Implements SolidWorks.Interop.swpublished.SwAddin.ConnectToSW
        iSwApp = CType(ThisSW, SldWorks)

        'create singleton
        clsSWFunc.CreateInstance(iSwApp)

        '''''''''''''''''''''''''''''''''''''''''''
        'Setup Callbacks           
        addinID = Cookie

        Try
            ' The host language is stored in options first; AddCommandMgr later copies it into the
            ' language module used by langStr.
            clsOptions.Instance.CurrentLanguage = iSwApp.GetCurrentLanguage

            IsLicensed = CheckOutLicense()
            If IsLicensed = True Then
                ' Registering this instance under the cookie lets the string callback names given
                ' later to AddCommandItem2 and AddMenuPopupItem3 resolve to methods of this class.
                iSwApp.SetAddinCallbackInfo(0, Me, addinID)

                'Setup the Command Manager
                iCmdMgr = iSwApp.GetCommandManager(Cookie)

                Dim thisAssembly As System.Reflection.Assembly
                thisAssembly = System.Reflection.Assembly.GetAssembly(Me.GetType())
                ' Both icon strips are written to files and their paths kept for AddCommandMgr.
                If UseNewIcons Then
                    LargeToolbarPath = iBmp.CreateFileFromResourceBitmap("cwSWAddIn.I_CWToolbar_32.png", thisAssembly)
                    SmallToolbarPath = iBmp.CreateFileFromResourceBitmap("cwSWAddIn.I_CWToolbar_20.png", thisAssembly)
                Else
                    LargeToolbarPath = iBmp.CreateFileFromResourceBitmap("cwSWAddIn.ToolbarLarge.bmp", thisAssembly)
                    SmallToolbarPath = iBmp.CreateFileFromResourceBitmap("cwSWAddIn.ToolbarSmall.bmp", thisAssembly)
                End If

                ' Reads LargeToolbarPath and SmallToolbarPath, so it must run after the extraction
                ' above.
                AddCommandMgr()

                ' Add the PMPage
                AddPMP()

                ' Read last; only IsFutureVersion, called from the enable-state callbacks, depends
                ' on it.
                SWVer = GetSWMajorVersion()
            Else
                MessageBoxEx.Show(langStr(cwLanguage.importedLanguage.LICENSE_FAIL1) & vbNewLine & langStr(cwLanguage.importedLanguage.LICENSE_FAIL2), AppName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If


            Return True

        Catch
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Parses the major number from the host revision string. For "28.1.0", InStr finds the dot at
    ''' position 3 and Left takes "28", giving 28. With no dot, InStr returns 0, Left gets length -1
    ''' and throws, and the default 20 is returned.
    ''' </summary>
    Private Function GetSWMajorVersion() As Integer
        Dim swVersion As Integer = 20
        Dim start As Integer

        Try
            start = InStr(SwApp.RevisionNumber, ".")
            swVersion = CInt(Left(SwApp.RevisionNumber, start - 1))
        Catch

        End Try


        Return swVersion
    End Function

    ''' <summary>
    ''' Teardown order matters: the license check-in and RemoveCommandMgr use iSwApp and iCmdMgr,
    ''' which the Finally block clears and releases. The Finally runs on both success and failure,
    ''' so references are always dropped. The double collect-and-wait lets remaining COM wrappers be
    ''' finalized before the host unloads the add-in.
    ''' </summary>
    Public Function DisconnectFromSW() As Boolean Implements SolidWorks.Interop.swpublished.SwAddin.DisconnectFromSW

        Try
            ' Only a license that was actually checked out is returned.
            If IsLicensed = True Then
                CheckInLicense()
            End If

            RemoveCommandMgr()
            RemovePMP()

            'Close Events
            clsSWFunc.Instance.DetachEventHandlers()

            'Close UI componets yet still unloaded
            If Not objCircuitWorks Is Nothing Then
                ' The form is hidden and the reference dropped rather than closed.
                objCircuitWorks.Visible = False
                objCircuitWorks = Nothing
            End If

            Return True

        Catch ex As Exception
            Return False

        Finally
            objSWModel = Nothing
            objAnnotate = Nothing

            iSwApp = Nothing
            System.Runtime.InteropServices.Marshal.ReleaseComObject(iCmdMgr)
            iCmdMgr = Nothing
            GC.Collect()
            GC.WaitForPendingFinalizers()
            GC.Collect()
            GC.WaitForPendingFinalizers()

        End Try

    End Function
#End Region

#Region "UI Methods"

    ''' <summary>
    ''' Builds command group 1 with five commands. Each AddCommandItem2 returns an index that
    ''' CommandID turns into the command id the ribbon boxes need. Ribbon tabs are added for
    ''' assemblies and parts, then a context-menu item. Any exception is swallowed, so a partial UI
    ''' can remain.
    ''' </summary>
    Public Sub AddCommandMgr()
        Dim iCmdGroup As ICommandGroup
        Dim thisAssembly As System.Reflection.Assembly

        Try
            clsOptions.Instance.CurrentLanguage = SwApp.GetCurrentLanguage
            ' Copies the stored language into the language module before the langStr lookups
            ' below.
            cwLanguage.clsLanguage.CurrentLanguage = clsOptions.Instance.CurrentLanguage

            '''''''''''''''''''''''''''''''''''''''''
            'Setup Command Group
            Dim iDocOpenGrpID As Integer
            Dim iDocExportGrpID As Integer
            Dim iImportGrpID As Integer
            Dim iAnnotateGrpID As Integer
            Dim iSettingsGrpID As Integer

            Dim docType As swDocumentTypes_e()
            ' ReDim docType(1) gives two slots, 0 and 1: assembly and part only, so drawings get
            ' menu entries but no ribbon tab.
            ReDim docType(1)
            docType(0) = swDocumentTypes_e.swDocASSEMBLY
            docType(1) = swDocumentTypes_e.swDocPART

            Dim toolbarName As String = AppName

            Dim toolbarTitle As String = langStr(cwLanguage.importedLanguage.CIRCUITWORKS_COMMANDS)

            thisAssembly = System.Reflection.Assembly.GetAssembly(Me.GetType())
            ' Group id 1 must match cmdGroupID in RemoveCommandMgr, or removal misses this group.
            iCmdGroup = iCmdMgr.CreateCommandGroup(1, toolbarName, "CircuitWorks", toolbarTitle, 5)
            iCmdGroup.MenuPosition(swDocumentTypes_e.swDocASSEMBLY) = 3
            iCmdGroup.MenuPosition(swDocumentTypes_e.swDocPART) = 5
            iCmdGroup.MenuPosition(swDocumentTypes_e.swDocDRAWING) = 5
            iCmdGroup.MenuPosition(swDocumentTypes_e.swDocNONE) = 5

            ' The fifth argument of each AddCommandItem2 below (0, 1, 2, 4, 6) selects a tile
            ' within these strips.
            iCmdGroup.LargeIconList = LargeToolbarPath
            iCmdGroup.SmallIconList = SmallToolbarPath

            iCmdGroup.LargeMainIcon = iBmp.CreateFileFromResourceBitmap("cwSWAddIn.MainIconLarge.bmp", thisAssembly)
            iCmdGroup.SmallMainIcon = iBmp.CreateFileFromResourceBitmap("cwSWAddIn.MainIconSmall.bmp", thisAssembly)


            ''''''''''''''''''''''''''''
            'Start the commands

            ''''''''''''''''''
            '"Document" Menu
            Dim cOpen As String = langStr(cwLanguage.importedLanguage.OPEN_FILE)

            ' Callbacks are bound by method name as strings ("OpenIDFFile_Item",
            ' "Tb0_FuncUpdate"), so renaming those methods breaks the command without a compile
            ' error.
            iDocOpenGrpID = iCmdGroup.AddCommandItem2(cOpen & "...", -1, langStr(cwLanguage.importedLanguage.OPEN), cOpen, 0, "OpenIDFFile_Item", _
            "Tb0_FuncUpdate", 0, swCommandItemType_e.swMenuItem Or swCommandItemType_e.swToolbarItem)
            ' Export gets its enable state from Tb1_FuncUpdate, which also checks document type
            ' and version.
            iDocExportGrpID = iCmdGroup.AddCommandItem2(langStr(cwLanguage.importedLanguage.EXPORT) & "...", -1, langStr(cwLanguage.importedLanguage.EXPORT_DESC), _
                langStr(cwLanguage.importedLanguage.EXPORT), 1, "ExportIDF_Item", "Tb1_FuncUpdate", 2, _
                    swCommandItemType_e.swMenuItem Or swCommandItemType_e.swToolbarItem)

            ''''''''''
            '"Library" Menu
            iImportGrpID = iCmdGroup.AddCommandItem2(langStr(cwLanguage.importedLanguage.LIBRARY_CW) & "...", -1, langStr(cwLanguage.importedLanguage.LIBRARY_DESC), _
                langStr(cwLanguage.importedLanguage.LIBRARY_CW), 2, "Library_Item", "Tb0_FuncUpdate", 0, _
                    swCommandItemType_e.swMenuItem Or swCommandItemType_e.swToolbarItem)

#Region "My Assemblies"

            ' Annotate uses Tb2_FuncUpdate, so it is enabled only for assemblies that have
            ' components.
            iAnnotateGrpID = iCmdGroup.AddCommandItem2(langStr(cwLanguage.importedLanguage.AUTO_ANNOTATE) & "...", -1, langStr(cwLanguage.importedLanguage.AUTO_ANNOTATE_DESC), _
    langStr(cwLanguage.importedLanguage.AUTO_ANNOTATE), 4, "AnnoteComponents_Item", "Tb2_FuncUpdate", 2, _
    swCommandItemType_e.swMenuItem Or swCommandItemType_e.swToolbarItem)


#End Region

#Region "My Manufacturing ECAD"
            ' Options shares Tb0_FuncUpdate with Open and Library, so it stays enabled even with
            ' no document open.
            iSettingsGrpID = iCmdGroup.AddCommandItem2(langStr(cwLanguage.importedLanguage.OPTIONS) & "...", -1, langStr(cwLanguage.importedLanguage.OPTIONS_DESC), _
                langStr(cwLanguage.importedLanguage.OPTIONS), 6, "Options_Item", "Tb0_FuncUpdate", 2, _
                    swCommandItemType_e.swMenuItem Or swCommandItemType_e.swToolbarItem)

#End Region


            iCmdGroup.AddSpacer(2)
            iCmdGroup.AddSpacer(5)

            iCmdGroup.HasToolbar = True
            iCmdGroup.HasMenu = True
            ' Called after HasToolbar and HasMenu are set so both take effect.
            iCmdGroup.Activate()


            ''''''''''''''''''''''
            'Add CommandTab for ecadTools

            Dim bFlyTab As Boolean
            ' A tab that already exists under this name for a document type is skipped, so
            ' reconnecting does not add a duplicate tab.
            For Each swDocType In docType
                bFlyTab = iCmdMgr.GetCommandTab(swDocType, toolbarName) Is Nothing
                If Not bFlyTab Then
                    Continue For
                End If

                Dim tabName As String = toolbarName
                Dim pCmdTab As CommandTab = iCmdMgr.AddCommandTab(swDocType, tabName)


                ''''''''''
                'Document, View
                Dim bVisProp As Boolean
                Dim bSketchTools As Boolean
                ' First box: Open and Library, each with text below the button.
                Dim myTabBox As CommandTabBox = pCmdTab.AddCommandTabBox()
                Dim cmdIDs(1) As Integer
                Dim txtType(1) As Integer

                cmdIDs(0) = iCmdGroup.CommandID(iDocOpenGrpID)
                txtType(0) = CInt(swCommandTabButtonTextDisplay_e.swCommandTabButton_TextBelow)
                cmdIDs(1) = iCmdGroup.CommandID(iImportGrpID)
                txtType(1) = CInt(swCommandTabButtonTextDisplay_e.swCommandTabButton_TextBelow)

                bVisProp = myTabBox.AddCommands(cmdIDs, txtType)


                '''''''''
                'Import, update, analysis, settings

                myTabBox = pCmdTab.AddCommandTabBox()

                ' New Integer(2) holds three elements, for the three commands of the second box.
                cmdIDs = New Integer(2) {}
                txtType = New Integer(2) {}

                cmdIDs(0) = iCmdGroup.CommandID(iDocExportGrpID)
                txtType(0) = CInt(swCommandTabButtonTextDisplay_e.swCommandTabButton_TextBelow)
                cmdIDs(1) = iCmdGroup.CommandID(iAnnotateGrpID)
                txtType(1) = CInt(swCommandTabButtonTextDisplay_e.swCommandTabButton_TextBelow)
                cmdIDs(2) = iCmdGroup.CommandID(iSettingsGrpID)
                txtType(2) = CInt(swCommandTabButtonTextDisplay_e.swCommandTabButton_TextBelow)

                bSketchTools = myTabBox.AddCommands(cmdIDs, txtType)


            Next

            ''''''''''''''''''''''''''''''''''''''
            'Add item to flyout
            Dim myType As Integer = 2
            Dim myGroupNum As Integer = 20

            ' Adds the component info entry to a context menu, routed through addinID to
            ' ComponentInfo_Item, with its enable state from Tb4_FuncUpdate.
            iSwApp.AddMenuPopupItem3(myType, addinID, myGroupNum, langStr(cwLanguage.importedLanguage.COMPONENT_INFO) & "...", _
                                     "ComponentInfo_Item", "Tb4_FuncUpdate", _
                                     langStr(cwLanguage.importedLanguage.COMPONENT_INFO_DESC), "")


        Catch e1 As Exception
        Finally
            ' Runs whether or not setup threw.
            thisAssembly = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Removes group 1 and the tabs for the same two document types used when adding them, looked
    ''' up by the same toolbar name, then disposes the bitmap handler.
    ''' </summary>
    Public Sub RemoveCommandMgr()
        Dim docType As swDocumentTypes_e() = {swDocumentTypes_e.swDocASSEMBLY, swDocumentTypes_e.swDocPART}
        Dim toolbarName As String

        toolbarName = AppName

        'Remove the command group and tabs added into the UI
        Dim cmdGroupID As Integer = 1

        iCmdMgr.RemoveCommandGroup(cmdGroupID)
        For Each swDocumentType In docType

            Dim pCmdTab As ICommandTab = iCmdMgr.GetCommandTab(swDocumentType, toolbarName)
            iCmdMgr.RemoveCommandTab(pCmdTab)
        Next

        iBmp.Dispose()

    End Sub

    ''' <summary>
    ''' Creates the annotation page and initializes it with the host and this add-in; the add-in's
    ''' annotation methods are exposed to it through ICwSwAddin.
    ''' </summary>
    Public Function AddPMP() As Boolean
        'Register the Property Manager
        objAnnotate = New clsPMPageAnnotate()
        objAnnotate.Init(iSwApp, Me)

    End Function

    Public Function RemovePMP() As Boolean
        ' Only the reference is dropped; nothing is called on the page.
        objAnnotate = Nothing
    End Function

#End Region

#Region "CircuitWorks Functions"

    ''' <summary>
    ''' Ensures objCircuitWorks is usable. A missing form is created in normal or API mode. A
    ''' disposed form is recreated in the mode of this call. A live form in normal mode is restored
    ''' only when ShowCW is set. A live form in API mode returns at once, skipping the wizard check
    ''' and Show. Every call in this class passes False for ShowCW.
    ''' </summary>
    Private Sub ConnectToCW(ByVal ShowCW As Boolean, Optional ByVal isAPI As Boolean = False)

        If Not (IsNothing(objCircuitWorks)) Then
            If Not isAPI Then
                If Not (objCircuitWorks.IsDisposed) Then
                    If (ShowCW) Then
                        objCircuitWorks.WindowState = FormWindowState.Normal
                        objCircuitWorks.BringToFront()
                    End If
                Else
                    objCircuitWorks = New frmCWMain(False)
                End If
            ElseIf Not (objCircuitWorks.IsDisposed) Then
                Return
            Else
                objCircuitWorks = New frmCWMain(False, True)
            End If

        Else
            If isAPI Then
                objCircuitWorks = New frmCWMain(False, True)
            Else
                objCircuitWorks = New frmCWMain(False)
            End If

        End If

        'Have you launced CircuitWorks for the first time
        If (clsOptions.Instance.ShowSetupWizard) Then
            OpenFirstUseWizard()
            clsOptions.Instance.ShowSetupWizard = False
            clsOptions.Instance.Save()
        End If


        ' And binds tighter than nothing here; both conditions must hold, so an already visible
        ' form is not shown again.
        If (ShowCW And Not objCircuitWorks.Visible) Then
            objCircuitWorks.Show()
        End If


    End Sub

    ''' <summary>
    ''' Opens a caller-given ECAD path in the main form. Visibility is recorded first so that, if
    ''' opening fails, a form that was hidden before is hidden again. Exceptions are swallowed, and
    ''' the Finally always restores the cursor.
    ''' </summary>
    Public Sub OpenCircuitWorksFiles(ByVal PathIn As String)

        Try
            Cursor.Current = Cursors.WaitCursor
            ConnectToCW(False, False)
            If Not (IsNothing(objCircuitWorks)) Then
                Dim isVisible As Boolean = objCircuitWorks.Visible

                If Not (objCircuitWorks.OpenECADFile(PathIn)) Then
                    If Not isVisible Then
                        objCircuitWorks.Hide()
                    End If

                End If
            End If

        Catch ex As Exception

        Finally
            Cursor.Current = Cursors.Default

        End Try

    End Sub


    ''' <summary>
    ''' Open a file
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub OpenIDFFile_Item()

        Try
            Cursor.Current = Cursors.WaitCursor
            ConnectToCW(False, False)

            Dim isVisible As Boolean = objCircuitWorks.Visible

            ' An empty path is passed, unlike OpenCircuitWorksFiles, and the same re-hide rule
            ' applies on failure.
            If Not (objCircuitWorks.OpenECADFile("")) Then
                If Not isVisible Then
                    objCircuitWorks.Hide()
                End If

            End If

        Catch ex As Exception

        Finally
            Cursor.Current = Cursors.Default

        End Try
    End Sub

    ''' <summary>
    ''' Export as Idf file
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ExportIDF_Item()

        Try
            Cursor.Current = Cursors.WaitCursor
            ConnectToCW(False, False)
            ' Starts the form's export wizard, which Tb1_FuncUpdate gates to parts and populated
            ' assemblies.
            objCircuitWorks.ShowExportWizard()

        Catch ex As Exception

        Finally
            Cursor.Current = Cursors.Default

        End Try
    End Sub

    ''''''''''''''''''''''''
    'Component info flyout

    Public Sub ComponentInfo_Item()
        ' Context-menu callback; the null check guards the form before showing properties.
        ConnectToCW(False, False)
        If Not objCircuitWorks Is Nothing Then
            objCircuitWorks.ShowPropertiesInSW()
        End If
    End Sub

#End Region

#Region "Annotate Functions"

    Public Sub AnnoteComponents_Item()
        Try
            Cursor.Current = Cursors.WaitCursor

            ' Shows the page directly without ConnectToCW; the form is created later when the
            ' page's action reaches AnnotateAssembly.
            objAnnotate.Show()


        Catch ex As Exception
            ' The full exception text, stack included, is put into the warning.
            MessageBoxEx.Show(langStr(cwLanguage.importedLanguage.ANNOTATION_FAIL, ex.ToString), AppName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Finally
            Cursor.Current = Cursors.Default

        End Try

    End Sub

#End Region

#Region "My ECAD Manefacuring Hub"
    Public Sub Library_Item()
        Try
            Cursor.Current = Cursors.WaitCursor
            ConnectToCW(False, False)
            ' The library is shown through the form made ready by ConnectToCW just before.
            objCircuitWorks.ShowLibrary(True)
            Cursor.Current = Cursors.Default
        Catch ex As Exception
            MessageBoxEx.Show(langStr(cwLanguage.importedLanguage.ECADLIB_ERROR, ex.ToString), AppName, MessageBoxButtons.OK, MessageBoxIcon.Warning)

        End Try

    End Sub

    Public Sub Options_Item()

        Try
            Cursor.Current = Cursors.WaitCursor
            ConnectToCW(False, False)

            ' CType converts whatever ShowOptions returns to Boolean.
            Dim result As Boolean = CType(objCircuitWorks.ShowOptions(), Boolean)

        Catch ex As Exception
            MessageBoxEx.Show(langStr(cwLanguage.importedLanguage.OPTIONS_ERROR1, ex.ToString), AppName, MessageBoxButtons.OK, MessageBoxIcon.Warning)

        Finally
            Cursor.Current = Cursors.Default

        End Try


    End Sub

#End Region

#Region "API Methods"
    ''' <summary>
    ''' Batch entry for API callers. ecadFolderList is split on ";" into entries. An existing file
    ''' is built if its extension is in the list; any other entry is searched as a folder,
    ''' recursively, once per pattern. UseEDMD is turned off for the run and restored afterwards. An
    ''' entry that is neither an existing file nor a folder, including the empty entry from an empty
    ''' list, makes GetFiles throw, which ends the whole batch through the Catch with False.
    ''' </summary>
    Public Function ProcessECADFiles(ByVal swAppIn As Object, ByVal ecadFolderList As String, ByVal logFileName As String, ByVal isAPI As Boolean) As Boolean Implements ICwSwAddin.ProcessECADFiles
        Try
            Dim wasVisible As Boolean
            Dim dotChar As Char = "."
            Dim usingEDMD As Boolean = clsOptions.Instance.UseEDMD
            ' Upper bound 10 gives eleven slots but only ten are filled; slot 10 stays Nothing,
            ' which is why the folder loop skips Nothing entries.
            Dim fileExt(10) As String
            fileExt(0) = "*" & ".emn"
            fileExt(1) = "*" & ".brd"
            fileExt(2) = "*" & ".bdf"
            fileExt(3) = "*" & ".idb"
            fileExt(4) = "*" & ".asc"
            fileExt(5) = "*" & ".idf"
            fileExt(6) = "*" & ".idx"
            fileExt(7) = "*" & ".xml"
            fileExt(8) = "*" & ".idz"
            fileExt(9) = "*" & ".cwx"

            clsOptions.Instance.UseEDMD = False

            Dim ecadFiles() As String = ecadFolderList.Split(";")

            ' API mode: a live form is reused as is, otherwise one is created with the API flag.
            ConnectToCW(False, True)

            wasVisible = objCircuitWorks.Visible
            ' Set for the whole batch and reset both at the end and in the Catch.
            objCircuitWorks.IsAPICall = True

            For Each thisFile In ecadFiles
                If System.IO.File.Exists(thisFile) Then
                    Dim lastDot As Integer = thisFile.LastIndexOf(dotChar)

                    If -1 <> lastDot Then
                        Dim ecadFileName As String = thisFile
                        Dim ext As String = ecadFileName.Substring(lastDot + 1)
                        ext = "*" & "." & ext

                        ' Exact string match: "board.EMN" yields "*.EMN", which is not in the
                        ' list, so that file is skipped, while the folder search below matches
                        ' patterns without regard to case.
                        If fileExt.Contains(ext) Then
                            BuildAssembly(ecadFileName)
                        End If
                    End If

                Else


                    For Each ext In fileExt
                        If Not IsNothing(ext) Then
                            For Each foundFile As String In My.Computer.FileSystem.GetFiles(thisFile, FileIO.SearchOption.SearchAllSubDirectories, ext)
                                BuildAssembly(foundFile)


                            Next
                        End If

                    Next
                End If


            Next

            If Not (wasVisible) Then
                objCircuitWorks.Hide()
            End If

            objCircuitWorks.IsAPICall = False
            clsOptions.Instance.UseEDMD = usingEDMD

            ' The form is closed at the end of every successful batch.
            objCircuitWorks.Close()


        Catch ex As Exception
            MsgBox(ex.Message)
            objCircuitWorks.IsAPICall = False
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Picks a free assembly path and asks the form to open and build from the file. For
    ''' C:\in\board.emn with AssyModelsPath D:\asm\, the name is board. plus sldasm, giving
    ''' D:\asm\board.sldasm; if that exists it tries board_1.sldasm, board_2.sldasm and so on.
    ''' AssyModelsPath is joined directly, so it needs a trailing separator. The result reflects
    ''' only whether the open succeeded.
    ''' </summary>
    Public Function BuildAssembly(ByVal filePath As String) As Boolean
        Dim slashChar As Char = Path.DirectorySeparatorChar
        Dim dotChar As Char = "."
        Dim ecadFileSaved As Boolean = False
        Dim newAsmPath As String

        Try

            'Parse file
            Dim lastSlash As Integer = filePath.LastIndexOf(slashChar)
            Dim ecadText As String = filePath.Substring(1 + lastSlash)
            Dim lastDot As Integer = ecadText.LastIndexOf(dotChar)
            Dim ecadExt As String = ecadText.Substring(1 + lastDot)
            newAsmPath = clsLocalOptions.Instance.AssyModelsPath

            newAsmPath = newAsmPath & ecadText.Substring(0, lastDot + 1) & "sldasm"

            lastDot = newAsmPath.LastIndexOf(dotChar)
            ' Computed once, so suffixes replace each other (board_2, not board_1_2).
            Dim newAsmPathNoExt As String = newAsmPath.Substring(0, lastDot)

            Dim didNotFindName As Boolean = True
            Dim newCount As Integer = 1

            While didNotFindName
                If System.IO.File.Exists(newAsmPath) Then
                    newAsmPath = newAsmPathNoExt & "_" & newCount.ToString & ".sldasm"
                    newCount = newCount + 1
                Else
                    didNotFindName = False
                End If
            End While


            ' The build runs only when the open reports success.
            ecadFileSaved = objCircuitWorks.OpenECADFileFromAPI(filePath)

            If (ecadFileSaved) Then
                objCircuitWorks.BuildFromAPI(True, newAsmPath)
            End If

        Catch
            Return False
        End Try

        Return ecadFileSaved

    End Function

#End Region

#Region "UI Callbacks"

    ''''''''''
    'Open file
    Public Function Tb0_FuncUpdate() As Integer

        ' Enabled by default, including when no document is open; an active property manager page
        ' or a SpeedPak configuration disables it. Used by Open, Library and Options.
        Dim myStatus As Integer = swCommandItemEnabledState_e.swCommandItem_Enabled

        Dim objModel As ModelDoc2 = CType(iSwApp.ActiveDoc, ModelDoc2)

        If Not IsNothing(objModel) Then
            If (objModel.Extension.GetActivePropertyManagerPage().Length > 0) Then
                Return swCommandItemEnabledState_e.swCommandItem_Disabled
            End If


            ' ActiveConfiguration is read without a null check, so this assumes an open document
            ' always has one.
            If (objModel.ConfigurationManager.ActiveConfiguration.IsSpeedPak()) Then
                Return swCommandItemEnabledState_e.swCommandItem_Disabled
            End If

        End If


        objModel = Nothing


        Return myStatus

    End Function

    '''''''''''''''''''
    'CW export

    Public Function Tb1_FuncUpdate() As Integer


        ' Disabled by default and with no document open. Parts are enabled unless opened view-only
        ' or saved by a newer version. Assemblies also need at least one top-level component.
        ' Drawings and any other type stay disabled.
        Dim myStatus As Integer = swCommandItemEnabledState_e.swCommandItem_Disabled

        Dim objModel As ModelDoc2 = CType(iSwApp.ActiveDoc, ModelDoc2)

        If Not IsNothing(objModel) Then
            If (objModel.Extension.GetActivePropertyManagerPage().Length > 0) Then
                Return myStatus
            End If


            If (objModel.ConfigurationManager.ActiveConfiguration.IsSpeedPak()) Then
                Return myStatus
            End If

            ' ModelDoc2.GetType is the document's own method returning a swDocumentTypes_e value,
            ' not the .NET Object.GetType.
            Select Case objModel.GetType()
                Case swDocumentTypes_e.swDocPART


                    ' Or does not short-circuit, so IsFutureVersion runs even for a view-only
                    ' part.
                    If objModel.IsOpenedViewOnly() = True Or IsFutureVersion(objModel) Then
                        Return swCommandItemEnabledState_e.swCommandItem_Disabled
                    Else
                        Return swCommandItemEnabledState_e.swCommandItem_Enabled
                    End If


                Case swDocumentTypes_e.swDocASSEMBLY

                    If (objModel.GetComponentCount(True) = 0) Or objModel.IsOpenedViewOnly() = True Then
                        Return swCommandItemEnabledState_e.swCommandItem_Disabled
                    Else

                        If IsFutureVersion(objModel) Then
                            Return swCommandItemEnabledState_e.swCommandItem_Disabled
                        End If

                        Return swCommandItemEnabledState_e.swCommandItem_Enabled
                    End If

                Case swDocumentTypes_e.swDocDRAWING

                    Return swCommandItemEnabledState_e.swCommandItem_Disabled
            End Select

            Return swCommandItemEnabledState_e.swCommandItem_Disabled
        End If


        objModel = Nothing

        Return myStatus

    End Function

    Public Function Tb2_FuncUpdate() As Integer


        ' Annotation gate: only assemblies with components that are not view-only are enabled,
        ' with no future-version check, unlike Tb1 and Tb4.
        Dim myStatus As Integer = swCommandItemEnabledState_e.swCommandItem_Disabled

        Dim objModel As ModelDoc2 = CType(iSwApp.ActiveDoc, ModelDoc2)

        If Not IsNothing(objModel) Then
            If (objModel.Extension.GetActivePropertyManagerPage().Length > 0) Then
                Return myStatus
            End If


            If (objModel.ConfigurationManager.ActiveConfiguration.IsSpeedPak()) Then
                Return myStatus
            End If

            Select Case objModel.GetType()
                Case swDocumentTypes_e.swDocPART
                    Return swCommandItemEnabledState_e.swCommandItem_Disabled

                Case swDocumentTypes_e.swDocDRAWING
                    Return swCommandItemEnabledState_e.swCommandItem_Disabled

                Case swDocumentTypes_e.swDocASSEMBLY

                    If ((objModel.GetComponentCount(True) = 0) Or objModel.IsOpenedViewOnly() = True) Then
                        Return swCommandItemEnabledState_e.swCommandItem_Disabled
                    Else

                        Return swCommandItemEnabledState_e.swCommandItem_Enabled
                    End If


            End Select

            Return swCommandItemEnabledState_e.swCommandItem_Disabled
        End If

        objModel = Nothing


        Return myStatus

    End Function

    ''''''''''''''''''''
    'Property Info

    Public Function Tb4_FuncUpdate() As Integer

        ' Context-menu gate: same as Tb2_FuncUpdate plus the future-version check, so only
        ' editable, populated assemblies saved by this host version or earlier enable it.
        Dim myStatus As Integer = swCommandItemEnabledState_e.swCommandItem_Disabled

        Dim objModel As ModelDoc2 = CType(iSwApp.ActiveDoc, ModelDoc2)

        If Not IsNothing(objModel) Then
            If (objModel.Extension.GetActivePropertyManagerPage().Length > 0) Then
                Return myStatus
            End If


            If (objModel.ConfigurationManager.ActiveConfiguration.IsSpeedPak()) Then
                Return myStatus
            End If

            Select Case objModel.GetType()
                Case swDocumentTypes_e.swDocPART
                    Return swCommandItemEnabledState_e.swCommandItem_Disabled

                Case swDocumentTypes_e.swDocDRAWING
                    Return swCommandItemEnabledState_e.swCommandItem_Disabled

                Case swDocumentTypes_e.swDocASSEMBLY

                    If ((objModel.GetComponentCount(True) = 0) Or
                        objModel.IsOpenedViewOnly() = True Or IsFutureVersion(objModel) = True) Then

                        Return swCommandItemEnabledState_e.swCommandItem_Disabled
                    Else

                        Return swCommandItemEnabledState_e.swCommandItem_Enabled
                    End If


            End Select

            Return swCommandItemEnabledState_e.swCommandItem_Disabled
        End If

        objModel = Nothing


        Return myStatus

    End Function

#End Region

#Region "PMPage Callbacks"

    ''' <summary>
    ''' Called through ICwSwAddin with the page's choices; the parameters shadow the fields of the
    ''' same names. ConnectToCW makes sure the form exists, and any exception leaves myStatus at its
    ''' default False.
    ''' </summary>
    Public Function AnnotateAssembly(ByVal PrimaryAnno As String, ByVal SecondaryAnno As String, ByVal Delimiter As Integer, ByVal AnnotateTop As Boolean) As Boolean Implements ICwSwAddin.AnnotateAssembly
        Dim myStatus As Boolean
        Try

            ConnectToCW(False, False)
            myStatus = objCircuitWorks.AddAnnotations(PrimaryAnno, SecondaryAnno, Delimiter, AnnotateTop)
        Catch
        End Try
        Return myStatus

    End Function

    ''' <summary>
    ''' Calls the form directly, so it expects an earlier AnnotateAssembly or command to have
    ''' created objCircuitWorks.
    ''' </summary>
    Public Function DeleteAnnotations() As Boolean Implements ICwSwAddin.DeleteAnnotations
        Return objCircuitWorks.DeleteAnnotations
    End Function

    Public Sub CancelAnnotations() Implements ICwSwAddin.CancelAnnotations
        objCircuitWorks.CancelAnnotations()
    End Sub

#End Region

#Region "Help"

    ''' <summary>
    ''' The cursor is reset before the help call, so help display is not covered by the wait cursor.
    ''' </summary>
    Public Sub ShowHelpTopics()
        Cursor.Current = Cursors.WaitCursor
        ConnectToCW(False, False)
        Cursor.Current = Cursors.Default
        objCircuitWorks.ShowHelpTopics(False, 700)

    End Sub

#End Region
#Region "License"
    ''' <summary>
    ''' Returns the host's answer for the checkout request; ConnectToSW builds the UI only on True.
    ''' </summary>
    Private Function CheckOutLicense() As Boolean

        Dim sanityCheckType As Integer = API_LICREQUEST_CHECKOUT
        Dim nLicensesRemaining As Integer = 0
        Return iSwApp.SanityCheck(SWSEC_PRODID_CircuitWorks, sanityCheckType, nLicensesRemaining)
        'return true if there are available licenses

    End Function

    ''' <summary>
    ''' Mirrors CheckOutLicense with the check-in code and is called only from DisconnectFromSW.
    ''' </summary>
    Private Function CheckInLicense() As Boolean

        Dim sanityCheckType As Integer = API_LICREQUEST_CHECKIN
        Dim nLicensesAvailable As Integer = 0
        Return iSwApp.SanityCheck(SWSEC_PRODID_CircuitWorks, sanityCheckType, nLicensesAvailable)
        'return true if license has been checked in

    End Function

#End Region

    ''' <summary>
    ''' Reports whether the file was saved by a newer host than the one running. An unsaved document
    ''' (empty path) gives False. The last VersionHistory entry is cut at the first "[" and the text
    ''' before it parsed. E.g. "6100[...]": "[" is at 5, Left takes "6100", and with SWVer 21 the
    ''' threshold is 6000, so True. Thresholds are 5000 + 1000 × (SWVer − 20) for 20 to 28. Other
    ''' SWVer values match no case and the function ends returning the default False. A parse
    ''' failure is caught and also gives False.
    ''' </summary>
    Private Function IsFutureVersion(ByRef objModelDoc As ModelDoc2) As Boolean
        Try
            Dim fileName As String = objModelDoc.GetPathName()

            If fileName = "" Then
                Return False
            End If

            Dim x() As String = SwApp.VersionHistory(fileName)
            Dim versionHistory As String
            Dim part1 As String
            Dim part1Length As Integer

            versionHistory = x(UBound(x))
            part1Length = InStr(versionHistory, "[")
            part1 = Left(versionHistory, part1Length - 1)
            part1Length = CInt(part1)

            Select Case SWVer
                Case 20
                    If part1Length > 5000 Then
                        Return True
                    Else
                        Return False
                    End If
                Case 21
                    If part1Length > 6000 Then
                        Return True
                    Else
                        Return False
                    End If
                Case 22
                    If part1Length > 7000 Then
                        Return True
                    Else
                        Return False
                    End If
                Case 23
                    If part1Length > 8000 Then
                        Return True
                    Else
                        Return False
                    End If
                Case 24
                    If part1Length > 9000 Then
                        Return True
                    Else
                        Return False
                    End If
                Case 25
                    If part1Length > 10000 Then
                        Return True
                    Else
                        Return False
                    End If
                Case 26
                    If part1Length > 11000 Then
                        Return True
                    Else
                        Return False
                    End If
                Case 27
                    If part1Length > 12000 Then
                        Return True
                    Else
                        Return False
                    End If
                Case 28
                    If part1Length > 13000 Then
                        Return True
                    Else
                        Return False
                    End If

            End Select

        Catch
            Return False
        End Try
    End Function


End Class
#End Region
