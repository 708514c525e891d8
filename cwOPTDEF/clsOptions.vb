''' <summary>
''' The program's settings. One shared instance holds the values every part reads; it is saved
''' as XML (root element clsOptions, one element per option) in the user's application data
''' folder. Values that describe the running session rather than a choice of the user are not
''' saved.
''' </summary>
Partial Public Class clsOptions

#Region "Enums"

    ''' <summary>
    ''' Holds the program's settings as one class whose public read-write properties are the
    ''' options. Instance creates the shared object on first use and loads it. The XML serializer
    ''' writes every property not marked XmlIgnore, so the XmlIgnore values start again from their
    ''' initializers in each process. The seven folder properties go to clsLocalOptions only while
    ''' the object is the shared instance, so any other object, such as the hybrid settings object,
    ''' keeps its own folders. Helpers at the end read the stored strings SourceSystems and
    ''' EDMDDelimiter, build the EDMD folder and probe whether a folder can be written.
    ''' </summary>
    Public Enum eAppType
        CircuitWorks = 0
        Integrated = 1
        Library = 2
        StandAlone = 3
        ViewOnly = 4
        Viewer = 5
        AT_IDX3D = 6
        AT_IDXbasic = 7
        cwADD2PDM = 8
        cwESTIMATOR = 9
        cwIDFXTND = 10
        cwPDMUI = 11
        cwSIMULATION = 12
    End Enum

    ''' <summary>Default orientation of a board model (Orientation).</summary>
    Public Enum enmOrientation
        NotSpecified = 0
        Top = 1
        Front = 2
        Side = 3
    End Enum

    ''' <summary>How EDMD files are exchanged (EDMDCommunication).</summary>
    Public Enum enumEDMDCommunication
        ''' <summary>
        ''' These members reuse the values of eEMDMDTransfer, so the Integer kept in
        ''' EDMDCommunication (default eFileTransfer) compares equal through either enum.
        ''' </summary>
        ecFile = eEMDMDTransfer.eFileTransfer
        ecMail = eEMDMDTransfer.eEmail
    End Enum

    ''' <summary>State of the collaboration platform connection (SW3DExperienceState).</summary>
    Public Enum E3dExperienceState
        sw3DExpDeactivated = 0
        sw3DExpActivated = 1
    End Enum

    Public Enum SW3DExperienceStatus
        eDisabled = 0
        eEnabled = 1
    End Enum

    Public Enum eSW3DExperienceState
        Offline = 0
        Online = 1
    End Enum

    Public Enum emSW3DExperienceState
        Disconnected = 0
        Connected = 1
    End Enum

#End Region

#Region "Shared"

    ''' <summary>
    ''' Set only by Instance. IsShared compares against it, so before the first Instance call no
    ''' object counts as shared and every folder property uses its own field.
    ''' </summary>
    Private Shared m_Instance As clsOptions

    ''' <summary>Column and row delimiters of the thermal property tables.</summary>
    Public Const ThermalPropertyColumnDelimiter As String = ","
    Public Const ThermalPropertyRowDelimiter As String = "|"

    ''' <summary>The program's folder under the user's application data.</summary>
    Public Const AppFolderName As String = "CircuitWorks"
    ''' <summary>
    ''' Both names resolve inside OptionsFolder. Load with no argument reads both files and fills
    ''' the user's missing elements from the admin copy.
    ''' </summary>
    Public Const OptionsFileName As String = "ecadopt.xml"
    Public Const AdminOptionsFileName As String = "ecadoptAdmin.xml"

    ''' <summary>
    ''' m_Instance is assigned before Load runs, so the object already counts as shared while
    ''' loading. Load deserializes into a separate object and CopySrcObjectToDest skips the folder
    ''' properties, so loading writes no folders into clsLocalOptions. A False from Load is ignored,
    ''' and the instance then keeps the defaults of the initializers below.
    ''' </summary>
    Public Shared ReadOnly Property Instance As clsOptions
        Get
            If m_Instance Is Nothing Then
                m_Instance = New clsOptions()
                m_Instance.Load()
            End If
            Return m_Instance
        End Get
    End Property

    ''' <summary>
    ''' Lets callers test for the shared object without starting the create-and-load in Instance.
    ''' </summary>
    Public Shared ReadOnly Property HasInstance As Boolean
        Get
            Return m_Instance IsNot Nothing
        End Get
    End Property

    ''' <summary>%APPDATA%\CircuitWorks, where the user's options and the admin copy live.</summary>
    Public Shared ReadOnly Property OptionsFolder As String
        Get
            ' Recomputed on every call and never created here; WriteXml creates the folder when it
            ' first saves.
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), AppFolderName)
        End Get
    End Property

    Public Shared ReadOnly Property UserOptionsFile As String
        Get
            Return Path.Combine(OptionsFolder, OptionsFileName)
        End Get
    End Property

    Public Shared ReadOnly Property AdminOptionsFile As String
        Get
            Return Path.Combine(OptionsFolder, AdminOptionsFileName)
        End Get
    End Property

    ''' <summary>A folder path that ends with the directory separator, as callers join names to it.</summary>
    Friend Shared Function FolderPath(ByVal ParamArray parts() As String) As String
        ' Trimming before appending leaves exactly one trailing separator whether or not the last
        ' part had one. For example, "C:\Data" and "EDMD\" give "C:\Data\EDMD\".
        Return Path.Combine(parts).TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
    End Function

#End Region

#Region "Session values (not saved)"

    Private m_AppType As eAppType = eAppType.CircuitWorks
    Private m_CurrentLanguage As String = "english"
    ''' <summary>
    ''' Starts True and changes only through SetAsAdminUser, so a user counts as an administrator
    ''' until CopyAdminFileToUserLocation finds the admin folder not writable.
    ''' </summary>
    Private m_IsAdminUser As Boolean = True

    ''' <summary>
    ''' Besides its own value, AppType chooses the suffix that AppName returns, so changing it
    ''' renames the program in titles without touching m_BaseAppName.
    ''' </summary>
    <XmlIgnore()> Public Property AppType As eAppType
        Get
            Return m_AppType
        End Get
        Set(value As eAppType)
            m_AppType = value
        End Set
    End Property

    ''' <summary>The program's name as shown in titles; the viewing modes add the viewer word.</summary>
    <XmlIgnore()> Public Property AppName As String
        Get
            ' For example, with m_BaseAppName "CircuitWorks" and AppType Viewer the getter returns
            ' "CircuitWorks Viewer". The setter stores only the base name, so assigning that
            ' returned title back would add the viewer word a second time.
            Select Case m_AppType
                Case eAppType.ViewOnly, eAppType.Viewer
                    Return m_BaseAppName & " Viewer"
                Case Else
                    Return m_BaseAppName
            End Select
        End Get
        Set(value As String)
            m_BaseAppName = value
        End Set
    End Property
    Private m_BaseAppName As String = AppFolderName

    ''' <summary>
    ''' These stay out of the options file because of XmlIgnore. ReadOEMFile overwrites ShortAppName
    ''' and CADSystemName, and AppName's base, when it is given an Options object.
    ''' </summary>
    <XmlIgnore()> Public Property ShortAppName As String = AppFolderName
    <XmlIgnore()> Public Property CADSystemName As String = "SOLIDWORKS"
    <XmlIgnore()> Public Property IsSwXDotWorks As Boolean = False
    <XmlIgnore()> Public Property Is3DEXPConnector As Boolean = False
    <XmlIgnore()> Public Property SW3DExperienceState As Integer = 0
    <XmlIgnore()> Public Property IsIDXFile As Boolean = False
    ''' <summary>
    ''' Both restart at eNotAsked in every session, because XmlIgnore keeps them out of the saved
    ''' file.
    ''' </summary>
    <XmlIgnore()> Public Property LastOverwriteStatusForBoard As Integer = eOverwriteStatus.eNotAsked
    <XmlIgnore()> Public Property LastOverwriteStatusForComponents As Integer = eOverwriteStatus.eNotAsked

    ''' <summary>
    ''' Read-only from outside; SetAsAdminUser is the only writer of m_IsAdminUser.
    ''' </summary>
    <XmlIgnore()> Public ReadOnly Property IsAdminUser As Boolean
        Get
            Return m_IsAdminUser
        End Get
    End Property

    Public Sub SetAsAdminUser(ByVal bAdmin As Boolean)
        m_IsAdminUser = bAdmin
    End Sub

    ''' <summary>
    ''' The language of the texts. Setting it also sets the language of the texts themselves; a
    ''' language that has no texts falls back to English.
    ''' </summary>
    Public Property CurrentLanguage As String
        Get
            Return m_CurrentLanguage
        End Get
        Set(value As String)
            ' Nothing becomes "" and the value is lowercased before it reaches clsLanguage. The
            ' field then takes back whatever clsLanguage reports, so it holds the language
            ' actually in use, e.g. English after a fallback. This property is saved, so loading a
            ' file sets the global language through this setter. A new object only has "english"
            ' in the field and never calls clsLanguage.
            cwLanguage.clsLanguage.CurrentLanguage = If(value, "").ToLower
            m_CurrentLanguage = cwLanguage.clsLanguage.CurrentLanguage
        End Set
    End Property

#End Region

#Region "Saved options"

    Public Property Version As Double = 3.0

    ' General
    Public Property DisplayUnits As Integer = CwLmDisplayUnit.eSameAsCAD
    Public Property MoveComponents As Boolean = False
    ''' <summary>
    ''' Like most choices below, this is stored as an Integer with an enum member as default. The
    ''' file holds a number, and the serializer loads any integer without checking it against the
    ''' enum.
    ''' </summary>
    Public Property TreeSortOrder As Integer = eTreeSortOrder.eNone
    Public Property ShowSetupWizard As Boolean = True
    Public Property HelpFile As String = ""
    Public Property CADExecPath As String = ""
    Public Property CADPartExt As String = ".SLDPRT"
    Public Property CADAssyExt As String = ".SLDASM"
    Public Property LastFolder As String = ""
    Public Property LastCustomFolder As String = ""
    Public Property LastLibraryFolder As String = ""

    ' IDF import
    Public Property SwapName As Boolean = False
    Public Property LinkIDFFilesByNameOnly As Boolean = False
    Public Property IDFEncoding As Integer = CWENCODING.cwASCII
    ''' <summary>Source ECAD systems as "name,checked|name,checked"; checked means underside rotation is clockwise.</summary>
    Public Property SourceSystems As String = "Unknown,0"

    ' IDF export
    Public Property ExportUnits As Integer = options.EnumExportUnits.idf_SameAsCAD
    Public Property LinearPrecision As Integer = 4
    Public Property ExportDelimiter As Integer = options.EnumExportDelimiter.Period
    Public Property BlankFilename As Integer = options.EnumBlankFilename._False
    Public Property DefaultHoleOwner As Integer = CwLmHoleOwner.eHole_HOLE_OWNER_NONE
    Public Property DefaultHoleType As Integer = CwLmHoleType.eHole_HOLE_AGNOSTIC

    ' PADS import and export
    Public Property PADSEncoding As Integer = CWENCODING.cwASCII
    Public Property PADSMountingHolePrefix As String = "MH"
    Public Property PADSSwapName As Boolean = False
    Public Property ShowMultipleLayerVias As Boolean = False
    Public Property IgnoreDecal As Boolean = False
    Public Property PADSExportUnits As Integer = PADSUNITS.Mils
    Public Property PADSSwapNameExport As Boolean = False
    Public Property PADSOnlyTopAndBottomLayers As Boolean = True
    Public Property PADSCreateTeardrops As Boolean = False
    Public Property PADSCreateViaHoles As Boolean = False

    ' EDMD (collaboration files)
    Public Property UseEDMD As Boolean = False
    Public Property EDMDExportUnits As Integer = CWEDMDDisplayUnits.eSameAsCAD
    Public Property EDMDDelimiter As Integer = 0
    Public Property EDMDExportVersion As Integer = XMLVersions.eXMLv03
    Public Property EDMDOpenFiles As Boolean = False
    Public Property EDMDAutoSync As Boolean = False
    Public Property EDMDCommunication As Integer = eEMDMDTransfer.eFileTransfer
    ''' <summary>
    ''' Both EDMD folders default to CircuitWorks\EDMD under the common application data folder,
    ''' ending in a separator from FolderPath. SetEDMDSharedFolder later points the shared folder at
    ''' a subfolder of the base.
    ''' </summary>
    Public Property EDMDSharedBaseFolder As String = FolderPath(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "SOLIDWORKS", AppFolderName, "EDMD")
    Public Property EDMDSharedFolder As String = FolderPath(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "SOLIDWORKS", AppFolderName, "EDMD")
    Public Property EDMDReceiverEmail As String = ""
    Public Property EDMDFileFormat As Integer = FileFormatOption.eIDX
    Public Property EDMDChangeFiles As Integer = HandleChangeOption.eCreateNew
    Public Property EDMDAnimate As Boolean = False
    Public Property EDMDRotate As Boolean = False
    Public Property EDMDCheckChangeInSW As Boolean = False
    Public Property EDMDShowCurrentFilesOnly As Boolean = False
    Public Property UseNewIDX3Project As Boolean = True
    ''' <summary>
    ''' It has no initializer, so it is Nothing until set. XmlSerializer writes no element for a
    ''' null string, which lets MergeDocuments fill this value from the admin file.
    ''' </summary>
    Public Property NewIDX3ECADPARTNER As String

    ' Collaboration spaces
    Public Property searchCriterion As Integer = cwOPTDEF.SearchCriterion.nameBased
    Public Property UseGMTDateFormat As Boolean = False
    Public Property UseParentChildAssociation As Boolean = False
    Public Property ShowCollaborationOptionUIPage As Boolean = True
    Public Property AutoSaveTo3dexperience As Boolean = False
    Public Property ComponentTableName As String = ""
    Public Property nCollabSpaces As Integer = 0
    ''' <summary>
    ''' CopySrcObjectToDest rebuilds this list item by item, so the source and destination never
    ''' share clsCollabSpaces objects. nCollabSpaces is a separate saved value, and nothing in this
    ''' class ties it to the list's count.
    ''' </summary>
    Public Property CollabSpacesNames As New List(Of clsCollabSpaces)

    ' Building models
    Public Property ConstrainGeometry As Boolean = False
    Public Property FixComponents As Boolean = True
    Public Property SetConfigurationToPart As Boolean = False
    Public Property UseInstanceConfig As Boolean = False
    Public Property AddCWXtoComponent As Boolean = False
    Public Property AddComponentProperties As Boolean = False
    Public Property PropPackageName As String = "PackageName"
    Public Property PropPartNumber As String = "PartNumber"
    Public Property PropCompHeight As String = "ComponentHeight"
    Public Property UseTemplates As Boolean = False
    Public Property PartTemplatePath As String = ""
    Public Property AssemblyTemplatePath As String = ""
    Public Property FeatureTreeName As Integer = 0
    Public Property KeepoutsAsFeatures As Boolean = False
    Public Property ZeroHeightComponents As Boolean = False
    Public Property ModelCopperFeaturesAs As Integer = eCopperModelling.eCM_Extrusion
    Public Property ShowCreation As Boolean = False

    ' Export from the model
    Public Property SelectBoardFace As Integer = 0
    Public Property FeatureNamesWarning As Boolean = True
    Public Property UCSName As String = "ECAD_ORIGIN"
    Public Property UseConfigNames As Boolean = False
    Public Property IgnoreBelowBoardSurface As Boolean = False
    Public Property IgnoreWithoutRefDes As Boolean = False

    ' Model names
    Public Property Orientation As Integer = enmOrientation.Top
    Public Property UserInvalidChars As String = ""
    ''' <summary>
    ''' The VB literal holds nine characters, \ / : * ? " &lt; &gt; |, because the doubled quote
    ''' stands for one quote character.
    ''' </summary>
    Public Property LibraryInvalidChars As String = "\/:*?""<>|"
    Public Property PrimaryName As Integer = 0
    Public Property NameDelimiter As Integer = 0
    Public Property SecondaryName As Integer = 0

    ' Features and colours
    Public Property ColourPartBy As Integer = 0
    ''' <summary>
    ''' LoadHybridObject refuses a whole file if any feature fails IsValid. CopySrcObjectToDest
    ''' copies each feature through Clone.
    ''' </summary>
    Public Property Features As New List(Of clsFeature)

    ' Warnings
    Public Property NewComponentWarning As Integer = 1000
    Public Property HoleWarning As Integer = 1000
    Public Property OutlineWarning As Integer = 1000
    Public Property TraceWarning As Integer = 1000
    Public Property PadWarning As Integer = 1000
    Public Property AreaWarning As Integer = 1000
    Public Property NoteWarning As Integer = 1000
    Public Property PromptBoardSave As Boolean = True
    Public Property PromptComponentSave As Boolean = True
    Public Property SilhouetteEdges As Integer = 0
    Public Property ShowProgressMessages As Integer = 0
    Public Property ShowErrorPrompt As Boolean = True

    ' Compare
    Public Property IgnoreFilteredCpts As Boolean = False

    ' Library
    Public Property MatchNameBy As Integer = 0
    Public Property FieldDelimiter As String = ","
    Public Property ComponentLibrayIntegrity As Boolean = False
    Public Property ShowLibraryOffsets As Boolean = False
    Public Property AddOnExport As Boolean = False
    Public Property VerifyComponentsInVault As Boolean = False
    Public Property Overwrite2DCpts As Integer = 0

    ' PDM
    Public Property UseEnterprisePDM As Boolean = False
    Public Property ENTVaultViewName As String = ""
    Public Property PDMLocalFolder As String = ""

    ' Database
    Public Property UseSQLServer As Boolean = False
    Public Property SQLUser As String = ""
    Public Property SQLPassword As String = ""
    Public Property SQLServerName As String = ""
    Public Property UseWindowsAuthentication As Boolean = False

    ' Thermal properties (rows "name,ECAD name,model name,default value,unit" joined by "|")
    Public Property ThermalSetBoardProperties As Boolean = False
    Public Property ThermalSetComponentProperties As Boolean = False
    Public Property ThermalBoardProperties As String = ""
    Public Property ThermalComponentProperties As String = ""

#End Region

#Region "Folders (held per machine by clsLocalOptions)"

    ' On the shared instance these read and write the machine's folder scheme. Any other
    ' instance (the hybrid settings object) keeps its own copy, which is what the settings file
    ' exchanges.
    Private m_DatabasePath As String
    Private m_ComponentPath As String
    Private m_BoardPath As String
    Private m_OutlinePath As String
    Private m_DecalsPath As String
    Private m_AssyModelsPath As String
    Private m_FiltersPath As String

    ''' <summary>
    ''' Compares references, not values. A fresh clsOptions, the object the serializer fills inside
    ''' Load, and the hybrid object all keep folders in their m_ fields. If LoadHybridObject were
    ''' given the shared instance, its folder loop would write into clsLocalOptions.
    ''' </summary>
    Private ReadOnly Property IsShared As Boolean
        Get
            Return m_Instance Is Me
        End Get
    End Property

    ''' <summary>
    ''' The same pattern holds for all seven folder properties. They lack XmlIgnore, so the
    ''' serializer writes and reads them. SavedProperties still leaves them out of copying because
    ''' their names appear in FolderOptionNames.
    ''' </summary>
    Public Property DatabasePath As String
        Get
            Return If(IsShared, clsLocalOptions.Instance.DatabasePath, m_DatabasePath)
        End Get
        Set(value As String)
            If IsShared Then clsLocalOptions.Instance.DatabasePath = value Else m_DatabasePath = value
        End Set
    End Property

    Public Property ComponentPath As String
        Get
            Return If(IsShared, clsLocalOptions.Instance.ComponentPath, m_ComponentPath)
        End Get
        Set(value As String)
            If IsShared Then clsLocalOptions.Instance.ComponentPath = value Else m_ComponentPath = value
        End Set
    End Property

    Public Property BoardPath As String
        Get
            Return If(IsShared, clsLocalOptions.Instance.BoardPath, m_BoardPath)
        End Get
        Set(value As String)
            If IsShared Then clsLocalOptions.Instance.BoardPath = value Else m_BoardPath = value
        End Set
    End Property

    Public Property OutlinePath As String
        Get
            Return If(IsShared, clsLocalOptions.Instance.OutlinePath, m_OutlinePath)
        End Get
        Set(value As String)
            If IsShared Then clsLocalOptions.Instance.OutlinePath = value Else m_OutlinePath = value
        End Set
    End Property

    Public Property DecalsPath As String
        Get
            Return If(IsShared, clsLocalOptions.Instance.DecalsPath, m_DecalsPath)
        End Get
        Set(value As String)
            If IsShared Then clsLocalOptions.Instance.DecalsPath = value Else m_DecalsPath = value
        End Set
    End Property

    Public Property AssyModelsPath As String
        Get
            Return If(IsShared, clsLocalOptions.Instance.AssyModelsPath, m_AssyModelsPath)
        End Get
        Set(value As String)
            If IsShared Then clsLocalOptions.Instance.AssyModelsPath = value Else m_AssyModelsPath = value
        End Set
    End Property

    Public Property FiltersPath As String
        Get
            Return If(IsShared, clsLocalOptions.Instance.FiltersPath, m_FiltersPath)
        End Get
        Set(value As String)
            If IsShared Then clsLocalOptions.Instance.FiltersPath = value Else m_FiltersPath = value
        End Set
    End Property

    ''' <summary>Names of the folder options, which clsLocalOptions owns.</summary>
    Friend Shared ReadOnly FolderOptionNames() As String = {"DatabasePath", "ComponentPath", "BoardPath", "OutlinePath", "DecalsPath", "AssyModelsPath", "FiltersPath"}

#End Region

    ''' <summary>
    ''' Joins a folder name to the shared EDMD base folder, creates that folder and makes it the
    ''' shared folder, e.g. the base folder plus "PCB-0001" for a new board assembly.
    ''' </summary>
    Public Sub SetEDMDSharedFolder(ByVal FolderName As String)
        ' FolderPath ends the result in one separator, e.g. a base of "...\EDMD\" and "PCB-0001"
        ' give "...\EDMD\PCB-0001\". A rooted FolderName makes Path.Combine return that name
        ' alone, ignoring the base.
        EDMDSharedFolder = FolderPath(EDMDSharedBaseFolder, FolderName)
        ' Runs after the property has already changed, so an invalid path throws here with
        ' EDMDSharedFolder already updated. An existing folder is left as it is.
        Directory.CreateDirectory(EDMDSharedFolder)
    End Sub

    ''' <summary>The decimal separator chosen for EDMD files: "." or ",".</summary>
    Public Function GetEDMDDecimalDelimiter() As String
        ' Any stored value other than 0, not only 1, selects the comma.
        If EDMDDelimiter = 0 Then Return "." Else Return ","
    End Function

    ''' <summary>
    ''' True when SourceSystems marks the named ECAD system (case ignored) as one whose underside
    ''' rotation is clockwise.
    ''' </summary>
    Public Function IsUndersideRotationClockwise(ByVal SystemName As String) As Boolean
        If String.IsNullOrEmpty(SourceSystems) Or String.IsNullOrEmpty(SystemName) Then Return False
        For Each entry As String In SourceSystems.Split("|"c)
            Dim parts() As String = entry.Split(","c)
            ' Trace: with SourceSystems "Unknown,0|Cadence,1" and SystemName "cadence ", the
            ' second entry splits into "Cadence" and "1", and the names match after trimming and
            ' ignoring case. Entries without a comma are skipped. Only the first matching entry is
            ' checked; later duplicates are ignored.
            If parts.Length > 1 AndAlso String.Equals(parts(0).Trim, SystemName.Trim, StringComparison.OrdinalIgnoreCase) Then
                Dim state As Integer
                ' "1" parses to a nonzero number and gives True. "0" or text that does not parse,
                ' such as "yes", gives False without trying later entries.
                Return Integer.TryParse(parts(1), state) AndAlso state <> 0
            End If
        Next
        Return False
    End Function

    ''' <summary>True when the current user may create files in the folder.</summary>
    Public Function HasWritePermissionOnDir(ByVal DirPath As String) As Boolean
        Try
            ' A missing folder counts as not writable; it is not created.
            If Not Directory.Exists(DirPath) Then Return False
            ' The random file name and FileMode.CreateNew make sure no existing file is opened or
            ' overwritten. DeleteOnClose removes the probe when the Using block ends, and any
            ' exception, such as access denied, gives False.
            Dim probe As String = Path.Combine(DirPath, Path.GetRandomFileName())
            Using fs As New FileStream(probe, FileMode.CreateNew, FileAccess.Write, FileShare.None, 1, FileOptions.DeleteOnClose)
            End Using
            Return True
        Catch
            Return False
        End Try
    End Function

End Class

''' <summary>One collaborative space and whether it is searched.</summary>
Public Class clsCollabSpaces
    ''' <summary>
    ''' These are plain public properties, so XmlSerializer can write each space inside
    ''' CollabSpacesNames. CopySrcObjectToDest copies these two properties by name, so a property
    ''' added here would not be copied.
    ''' </summary>
    Public Property CollabSpaceName As String = ""
    Public Property isIncluded As Boolean = False
End Class
