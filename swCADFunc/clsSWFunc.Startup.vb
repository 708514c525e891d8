Imports cwEDMDUDT.clsEDMDUDT
Imports cwUDTDEF
Imports cwUDTDEF.clsTraces
Imports cwUDTDEF.clsZone
Imports cwUDTTreeCtl
Imports cwDPIHelper
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorksTools
Imports System.Collections.Generic
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Xml

Imports Microsoft.VisualBasic.FileIO
Imports System.Windows.Forms
Imports System.Windows.Forms.VisualStyles
Imports System.Threading
Imports SolidWorks.Interop.SWRoutingLib
Imports cwOPTDEF
Imports System.Linq

Partial Public Class clsSWFunc

#Region " CircuitWorks Database "

    Public objDatabase As belbeLor.clsLibrary = belbeLor.clsLibrary.Instance
#End Region

    Public Event ShowCollaborationUIInTaskPane As ShowCollaborationUIInTaskPaneEventHandler


#Region " Control Variables "

    ' Executible name information
    Protected swExecutible As String = ""

    ' Connected CAD application

    ' Hooks into windows operating system

    ' Handles internal logic event handlers

    ' Assembly Document Handler
    ' Part Document Handler

#End Region

#Region "Static Function"

    'Global variable used to expose methods and properties within this class

	Dim mainUserControl As New MainUserControl

    ''' <summary>
    ''' Every call builds a new instance and replaces mInstance. Each new instance installs its own
    ''' keyboard hook and attaches its own handlers.
    ''' </summary>
    Public Shared Function CreateInstance(ByVal swApp As SldWorks) As clsSWFunc

        mInstance = New clsSWFunc(swApp)

        Return mInstance

    End Function


    ''' <summary>
    ''' The lazy path uses the parameterless constructor, which may start the application and blocks
    ''' until it connects, or until no application runs to connect to.
    ''' </summary>
    Public Shared Function Instance() As clsSWFunc

        If mInstance Is Nothing Then

            mInstance = New clsSWFunc

        End If

        Return mInstance

    End Function


    ''' <summary>
    ''' A Nothing argument means the application's active document is used. Without a connected
    ''' application, objSWModel is left unchanged.
    ''' </summary>
    Public Sub SetActiveDoc(ByRef ModelDocIn As ModelDoc2)

        If objSWApp IsNot Nothing Then
            If ModelDocIn Is Nothing Then
                objSWModel = objSWApp.ActiveDoc
            Else
                objSWModel = ModelDocIn
            End If
        End If

    End Sub

    'objects which describe file type and an event handler for the model
    Dim pmpOptions As ProgressBarMsgPump

#End Region

#Region " Variable Definations "

    Public AttIdentifier As String = "CWX_Ident"
    Public AttRefDesName As String = "CWX_Refdes"
    Public AttPartNoName As String = "CWX_PartNo"
    Public AttPackName As String = "CWX_PartName"

    Public AttID As Integer = 0
    Public AttributeType As Integer = 0

#End Region

#Region " Sketch Attribute "

    'Holds the SW attribute for sketches containing pad and hole information

    'Holds the name of this special attribute
    Private swSketchAttIdentifier As String = "CWX_SketchInfo"

    'Holds the name of the parameter in the SW attribute containing pad and hole information
    Private swSketchIdIdentifier As String = "CWX_SketchIds"

    Dim originalSketchSnappingOption As Boolean = False

    Dim throughExportWizard As Boolean = False

#End Region

#Region " ReUse Status Parameter "

    ''' <summary>
    ''' A list of pairs rather than a dictionary, so duplicate keys are allowed and order is kept.
    ''' </summary>
    Public mapPlaneNameToZOffsetVal As New List(Of KeyValuePair(Of String, Double))
    Public mapSWSketchNameToCWCADName As New List(Of KeyValuePair(Of String, String))

    'Settings Form Variables
    'Save & Repair Settings
    Public lCancelledScan As Boolean = False

#End Region

    'Holds value of zoom before turning grid on.
    Dim LastZoom As Integer = 0


    Dim LastZoomSelectOnly As Boolean = True

    Dim AttributeRegistered As Boolean = False

#Region " Add Reference Designator Variables "
    Public RefDesList As New List(Of RefDesData)
    Public IndexerList As New List(Of RefDesIndexer)
#End Region


    Dim TaskPaneAdded As Boolean = False

    Dim UDTTreeTaskPaneAdded As Boolean = False

    'Variable controls amount of extrusions for the board outline
    Dim CombinedBoardExtrusionsToSingle As Boolean = False

#Region " Board Variables "

    Dim currentBoardAlignment As Integer = 0

    Dim conductiveBaseHeight As Double = 0.01

#End Region

    'object used when displaying the SW progress bar within the status bar

#Region " Board Outline Creation "
#End Region

    Public useTracesDecal As Boolean = False

    Public storeDecalsInModel As Boolean = False

    Dim bringCompInstanceHeight As Boolean = False

#Region " Hole/Keepout Variables "

    'Modifies hole list during component mating or board outline creation
    Dim objModifiedHolesList As clsHolesList = New clsHolesList

    Dim ObjModifiedHoleParameterList As clsHolesList = New clsHolesList

    Dim objModifiedKeepoutsList As clsModifiedKeepouts = New clsModifiedKeepouts

#End Region

    Dim createLogFiles As String = ""
    Dim uploadedfilePath As String = ""

    Dim methodAFailing As Boolean = False
    Dim methodBFailing As Boolean = False
    Dim testPartTrialDone As Boolean = False
    Dim tempPath As String = System.IO.Path.GetTempPath
    ''' <summary>
    ''' A fixed file name in the user's temp folder, so all sessions append to the same log.
    ''' </summary>
    Dim logFileName As String = tempPath + "CW_logFile.txt"

#Region "CW Log File"
    Public Function GetLogFilesFlag() As String
        Return createLogFiles
    End Function
    Public Sub WriteLogFileData(ByVal value As String)
        ' IsSwXDotWorks always logs. Otherwise the connector only logs when the registry flag is
        ' exactly "1". Each call appends one line, creating the file if it does not exist.
        If clsOptions.Instance.IsSwXDotWorks Or (clsOptions.Instance.Is3DEXPConnector And createLogFiles = "1") Then
            Dim oWrite As StreamWriter
            oWrite = File.AppendText(logFileName)
            oWrite.WriteLine(value)
            oWrite.Close()

        End If

    End Sub
#End Region

    Public Sub StartSWProgressBar(ByVal count As Integer)
        ' The progress bar object is fetched once and reused. StartSWProgressBar must be called
        ' before UpdateSWProgressBar or EndSWProgressBar, which use it directly.
        If IsNothing(objSWProgressBar) Then
            objSWApp.GetUserProgressBar(objSWProgressBar)
        End If
        ' The range is 0 to count, so values passed to UpdateSWProgressBar are expected within it.
        objSWProgressBar.Start(0, count, "")
    End Sub

    Public Sub UpdateSWProgressBar(ByVal count As Integer)
        objSWProgressBar.UpdateProgress(count)
    End Sub
    Public Sub EndSWProgressBar()
        objSWProgressBar.End()
    End Sub

#Region " constructors - Deconstructors"

    ''' <summary>
    ''' Empty Constructor
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub New()
        ' ConnectToCAD must run before Initialise, because CreateDPIHelper only queries icon sizes
        ' when objSWApp is set.
        ConnectToCAD()
        Initialise()
    End Sub
    Protected Sub New(ByVal swApp As SldWorks)
        objSWApp = swApp
        Initialise()
        If objSWApp IsNot Nothing Then
            swVersion = MajorRevision(objSWApp.RevisionNumber())
        Else 'SW Not installed so dev machine
            swVersion = 20
        End If
    End Sub

    ''' <summary>
    ''' Sub to initialise the application instance of IJT
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub Initialise()

		objHook.Install()

		AttachEventHandlers()
		' The log flag is read once per instance; later registry changes take effect only for a
		' new instance.
		createLogFiles = GetRegistryKey("CW_Connected_CreateLog")
		Dim val = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\\Tellenix Systemes\\SOLIDWORKSPDM\\Servers\\3DEXPERIENCE")
		' The key is optional; when absent, uploadedfilePath stays empty.
		If Not (val Is Nothing) Then
			uploadedfilePath = val.GetValue("ShellRoot")
			val.Close()
		End If
		CreateDPIHelper()
	End Sub

#End Region

    'connects to SW application or , if swApp <> nothing, defines and does not need to connect
    Private Function ConnectToCAD() As Boolean

        ' Any runtime error in this function continues at the next statement instead of
        ' propagating.
        On Error Resume Next

        Dim swProcess As Process = Nothing

        If IsSolidWorksRunning() = False Then

            ' Returns False without starting the application whenever ReadOEMFile returns True.
            If clsOptions.ReadOEMFile("", clsOptions.Instance) Then Return False

            objSWApp = Nothing

            RaiseEvent SendFeedback(cwLanguage.clsLanguage.langStr(600), MSGICON.MSG_INFORMATION)

            If swExecutible = "" Then
                swExecutible = GetCADExePath()
            End If

            If swExecutible <> "" Then
                swProcess = Process.Start(swExecutible)
                ' The five-second wait gives the started process time to register before GetObject
                ' is tried.
                Thread.Sleep(5000) 'Introduce delay if SW was not redy and .active object will throw exception
            End If

        End If

        ' This polls once a second until an application instance answers GetObject, and stops
        ' when no application runs (none was found to start, or it failed to start). With On
        ' Error Resume Next a failing GetObject simply leaves objSWApp Nothing for the next pass.
        Do
            objSWApp = DirectCast(GetObject(Nothing, clsOptions.OEMProgId), SldWorks)
            Thread.Sleep(1000)
        Loop While objSWApp Is Nothing AndAlso IsSolidWorksRunning()

        If (objSWApp Is Nothing) Then
            ConnectToCAD = False
        Else
            swVersion = MajorRevision(objSWApp.RevisionNumber())
            DefineAttributeDef()
            DefineSketchAttributeDef()
            objSWModel = objSWApp.ActiveDoc
            ConnectToCAD = True
        End If

    End Function

#Region " Sketch Attributes "

    'Gets the sketch belonging to the given feature
    'return nothing if the feature has no sketch
    Private Function GetSketchFromFeature(ByVal feat As Feature) As Sketch

        If Not feat Is Nothing Then
            Dim subFeat As Feature
            Dim spFeat As Object

            subFeat = feat.GetFirstSubFeature
            While Not subFeat Is Nothing
                spFeat = subFeat.GetSpecificFeature2
                If TypeOf spFeat Is Sketch Then
                    Return spFeat
                End If
                subFeat = subFeat.GetNextSubFeature
            End While
        End If
        Return Nothing

    End Function

    'Gets the special attribute belonging to the given sketch
    'return nothing if the sketch has no such attribute
    Private Function GetAttributeFromSketch(ByVal sketch As Sketch) As SolidWorks.Interop.sldworks.Attribute
        Dim att As SolidWorks.Interop.sldworks.Attribute = Nothing
        Dim ent As SolidWorks.Interop.sldworks.Entity = Nothing

        ' The definition must exist before FindAttribute, which looks instances up by that
        ' definition object.
        DefineSketchAttributeDef()
        If Not sketch Is Nothing Then

            Try
                ' If the sketch cannot be used as an Entity or the lookup throws, the error is
                ' swallowed and Nothing is returned.
                ent = sketch
                If Not ent Is Nothing Then
                    ' Index 0 returns only the first instance on the sketch.
                    att = ent.FindAttribute(swSketchAttDef, 0)
                End If
            Catch ex As Exception
            End Try

            If Not att Is Nothing Then
                Return att
            End If
        End If
        Return Nothing

    End Function

    'Gets the string containing the pad and hole ids from the given attribute
    'Returns an empty string is the given attribute is null or is not a sketch attribute
    Private Function GetSketchIdsFromAttribute(ByVal att As SolidWorks.Interop.sldworks.Attribute) As String
        Dim para As Parameter = Nothing

        If Not att Is Nothing Then
            para = att.GetParameter(swSketchIdIdentifier)
            If Not para Is Nothing Then
                Return para.GetStringValue
            End If
        End If
        Return ""
    End Function

    'Define the SW sketch attribute
    Private Sub DefineSketchAttributeDef()
        Try

            ' The definition is registered once per instance. If a step throws, the error is
            ' swallowed, and a definition that did not get created is retried on the next call.
            If swSketchAttDef Is Nothing Then

                swSketchAttDef = objSWApp.DefineAttribute(swSketchAttIdentifier)
                ' A single string parameter holds the whole id list for the sketch.
                swSketchAttDef.AddParameter(swSketchIdIdentifier, swParamType_e.swParamTypeString, 0, 0)
                swSketchAttDef.Register()

            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Function GetHoleById(ByVal holes() As clsHole, ByVal id As String) As clsHole

        If Not holes Is Nothing Then
            For Each hole In holes
                ' An empty ID never matches, so the empty entry after the trailing "|" cannot
                ' stamp a hole. When IDs are duplicated, the first matching hole wins.
                If (hole.ID = id) And (hole.ID <> "") Then
                    Return hole
                End If
            Next
        End If
        Return Nothing

    End Function

    'Gets the SW sketch ids from the board sketches and also passes this back as an ID
    'thereby stamping the holes of the issued holes.
    'This allows componentMating to locate the Sketch during componentReplacement
    'and also board->Off via ExportWizard
    Public Sub GetSketchIds(ByVal plated As Boolean, ByVal holes() As clsHole)

        Dim att As SolidWorks.Interop.sldworks.Attribute
        Dim ids As String
        Dim hole As clsHole

        att = GetSketchAttribute(plated, Nothing)

        ids = ""
        If Not att Is Nothing Then
            ids = GetSketchIdsFromAttribute(att)
            If ids <> "" Then
                ' Entries look like "H1=12|H2=15|". With the trailing "|", Split gives "H1=12",
                ' "H2=15" and "". H1 gets SWSketchId "12", H2 gets "15", and the empty entry
                ' matches no hole.
                Dim idList() As String = ids.Split("|")
                For Each Id In idList
                    hole = GetHoleById(holes, Id.Split("=")(0))
                    If hole IsNot Nothing Then
                        hole.SWSketchId = Id.Split("=")(1)
                    End If
                Next
            End If
        End If
    End Sub

    'Gets the special attribute belonging to the board outline or holes extrusion
    'the feature name is determined from the 'plated' operator
    'Only 1 attribute should be associated with an extrude this, if any, is passed back.
    'NOTE: 'ByRef' can be used in the DLL to pass backa sketch reference tested from this method
    'this prevents the sketch being found twice once here and once in e.g. GetSketchIds.
    Private Function GetSketchAttribute(ByVal platedHole As Boolean, ByRef sketchWithAtt As Sketch) As SolidWorks.Interop.sldworks.Attribute
        ' Plated hole IDs are kept on the board outline sketch and non-plated ones on the
        ' non-plated holes sketch, so the flag picks the feature name.
        Dim sketchName As String = clsOptions.Instance.GetCADFeatureName(clsBaseComponent.ComponentType.Board_Outline)
        Dim att As SolidWorks.Interop.sldworks.Attribute
        Dim objComponent As Component2 = Nothing
        Dim feats() As Feature

        att = Nothing

        If Not platedHole Then
            sketchName = clsOptions.Instance.GetCADFeatureName(clsBaseComponent.ComponentType.Holes_Non_Plated)
        End If

        'Locate the sketch to de-select.
        'pass in objComponent. GetBoardComponent name might supply objComp depending
        'on whether assemblies or parts are being saved.
        'If sketch name is Board outline it does not matter is objComponent is non-nothing or not
        Dim boardComponentName As String = GetBoardComponentName(objComponent)

        feats = Nothing

        'work out just for cadFeatureName*
        If Not (objComponent Is Nothing) Then
            ' The trailing "*" matches every feature whose name starts with sketchName, so renamed
            ' copies with a suffix are found too.
            feats = GetFeaturesByName(objComponent.GetModelDoc2, sketchName + "*")
        Else
            feats = GetFeaturesByName(objSWModel, sketchName + "*")
        End If

        If Not feats Is Nothing Then

            ' The first feature whose sketch carries the attribute wins. When none does,
            ' sketchWithAtt is left holding the last sketch examined. If no feature matched the
            ' name at all, it keeps the value the caller passed in.
            For Each feat In feats

                sketchWithAtt = GetSketchFromFeature(feat)

                att = GetAttributeFromSketch(sketchWithAtt)

                If Not att Is Nothing Then

                    Return att

                End If

            Next

        End If
        Return Nothing
    End Function

    'sets the string containing the pad and hole ids in the given attribute
    'returns false if the given attribute is null or is not a sketch attribute
    Private Function SetSketchIdAttribute(ByVal att As SolidWorks.Interop.sldworks.Attribute, ByVal value As String) As Boolean
        Dim para As Parameter = Nothing

        If Not att Is Nothing Then
            para = att.GetParameter(swSketchIdIdentifier)
            If Not para Is Nothing Then
                ' The value is written for all configurations; the call's own success flag is
                ' returned.
                Return para.SetStringValue2(value, swInConfigurationOpts_e.swAllConfiguration, "")
            End If
        End If
        Return False
    End Function
    'Sets the SW sketch ids for either or both a plated and unplated extrude
    'These are returned by DebugStats as: 	
    '  objIdStringPlated.BuildString()
    '  objIDStringNonPlated.BuildString()
    'format is <CWId>=<SW_Sketch_id>|<CWId>=<SW_Sketch_id>| for plated, same for non-plated
    'CW id is the id of the hole issued with the 'master hole' creation
    'the SW_Sketch_Id of the hole created by the 'Extrude protruded-cut'
    'reference: BuildComponentWizard.vb - Function BuildUDT4Component(...) has a call to
    '  Protected Overridable Sub BuildSchematic(...)
    '	It is in BuildSchematic that the call is made to DebugStats(...)
    Public Function AddSketchAttributeIdStrings(ByVal platedIdString As String, ByVal unplatedIdString As String) As Boolean
        Dim sketchWithName As Sketch = Nothing
        Dim sketchWithOtherName As Sketch = Nothing
        Dim result As Boolean = True
        Dim att As SolidWorks.Interop.sldworks.Attribute = Nothing

        ' An empty id string leaves that attribute untouched.
        If Not platedIdString = "" Then

            ' When no attribute exists, sketchWithName holds the last sketch GetSketchAttribute
            ' looked at, and the new attribute instance is created on that sketch.
            att = GetSketchAttribute(True, sketchWithName)
            If att Is Nothing Then
                'create a sketch and set sketch att
                att = AddSketchAttribute(sketchWithName, True)
            End If
            result = SetSketchIdAttribute(att, platedIdString) AndAlso result

        End If

        If Not unplatedIdString = "" Then

            att = GetSketchAttribute(False, sketchWithOtherName)
            If att Is Nothing Then
                'create a sketch and set sketch att
                att = AddSketchAttribute(sketchWithOtherName, False)
            End If

            result = SetSketchIdAttribute(att, unplatedIdString) AndAlso result
        End If

        Return result
    End Function

    'Define the SW sketch attribute
    Private Function AddSketchAttribute(ByVal sketch As Sketch, ByVal plated As Boolean) As SolidWorks.Interop.sldworks.Attribute
        Dim attInst As SolidWorks.Interop.sldworks.Attribute
        Dim nRetCode As Integer = 0
        Dim appendix As String = "_PTH"

        attInst = GetAttributeFromSketch(sketch)

        If Not plated Then
            appendix = "_NPTH"
        End If

        If attInst Is Nothing Then
            ' The instance name gets a suffix by hole type, e.g. "CWX_SketchInfo_PTH" or
            ' "CWX_SketchInfo_NPTH". It is created in objSWModel for all configurations, and only
            ' when the sketch has no instance yet.
            attInst = swSketchAttDef.CreateInstance5(objSWModel, sketch, swSketchAttIdentifier & appendix, nRetCode, swInConfigurationOpts_e.swAllConfiguration)
        End If

        Return attInst
    End Function

#End Region

#Region "Is CAD Installed Functions"

    Private Function IsSolidWorksRunning() As Boolean
        Dim objProcess As Process

        Try
            ' List opened processes associated with the machine and compare to SLDIJT.ID
            For Each objProcess In Process.GetProcesses(Environment.MachineName.ToString)
                ' Names are compared without extension and case, e.g. process "sldworks" matches
                ' "SLDWORKS.exe". Any exception counts as not running, which leads ConnectToCAD to
                ' start the application.
                If objProcess.ProcessName.ToUpper = Path.GetFileNameWithoutExtension(GetCADExePath()).ToUpper Then
                    Return True
                End If
            Next
            Return False

        Catch
            Return False
        End Try

    End Function

    Public Function GetCADExePath() As String

        ' Find path of SLDWORKS
        Dim objClassesRoot As Microsoft.Win32.RegistryKey
        Dim objSDLWorksCLSID As Microsoft.Win32.RegistryKey
        Dim objSWInstallDir As Microsoft.Win32.RegistryKey
        Dim strSLDWORKSCLSID As String = ""
        Dim strExecFile As String = ""

        Try

            ' access HKEY_CLASSES_ROOT from regitry for 64-bit machines
            objClassesRoot = Microsoft.Win32.Registry.ClassesRoot

            ' A configured CADExecPath bypasses the registry. A configured OEMClsId bypasses the
            ' CLSID lookup.
            If clsOptions.Instance.CADExecPath = "" Then

                ' from HKEY_CLASSES_ROOT.OpenSubKey() locate/open the SolidWorks application key
                ' and get the value from the default CLSID
                If clsOptions.OEMClsId = "" Then
                    objSDLWorksCLSID = objClassesRoot.OpenSubKey("SldWorks.Application\CLSID", False)
                    strSLDWORKSCLSID = objSDLWorksCLSID.GetValue("").ToString
                    objSDLWorksCLSID.Close()
                Else
                    strSLDWORKSCLSID = clsOptions.OEMClsId
                End If

                If strSLDWORKSCLSID <> "" Then
                    ' use the CLSID to find out from registry where SLDWORKS installed
                    ' add CLSID value to where SW installs from regitry and should
                    ' SOFTWARE\Classes\CLSID\{GUID}\LocalServer32
                    ' Get Value from (default), this gives you your setup location
                    objSWInstallDir = objClassesRoot.OpenSubKey("CLSID\" & strSLDWORKSCLSID & "\LocalServer32", False)
                    ' The LocalServer32 default value may be quoted, so quotes are stripped before
                    ' path handling.
                    strExecFile = Replace(objSWInstallDir.GetValue("").ToString, """", "")

                    ' Take only the executable not the full path
                    strExecFile = Replace(Path.GetFullPath(strExecFile), " (x86)", "")

                    objSWInstallDir.Close()

                    Return strExecFile
                Else
                    Return ""
                End If
            Else
                Return clsOptions.Instance.CADExecPath
            End If

        Catch
            ' Any missing key or value yields "". IsCADInstalled then reports False, and
            ' ConnectToCAD does not start a process.
            Return ""
        End Try

    End Function

    Private Function IsCADInstalled() As Boolean

        If GetCADExePath() = "" Then
            Return False
        End If
        Return True

    End Function

#End Region

    Public Function IsBrowsedFileValid(ByRef BrowsedFile As String, ByRef AdminFileName As String, Optional ByRef showErrorMsg As Boolean = True) As Boolean
        Dim oLocalXmlDoc As New XmlDocument()
        Dim oAdminXmlDoc As New XmlDocument()

        Dim MissingOptionList As New List(Of String)
        Dim AdminFileNodeList As New List(Of String)
        Dim localfileNodeList As New List(Of String)

        Try

            oAdminXmlDoc.Load(AdminFileName)
            For Each ix As XmlNode In oAdminXmlDoc.DocumentElement.SelectNodes("*")
                MissingOptionList.Add(ix.Name)
            Next

            oLocalXmlDoc.Load(BrowsedFile)
            For Each ix As XmlNode In oLocalXmlDoc.DocumentElement.SelectNodes("*")
                localfileNodeList.Add(ix.Name)
            Next

            ' Missing options are the admin top-level element names absent from the browsed file,
            ' e.g. admin {A,B,C} and local {A,C} give {B}. Except also drops duplicate names.
            MissingOptionList = MissingOptionList.Except(localfileNodeList).ToList

            Dim oLocalDir As String = Path.GetDirectoryName(BrowsedFile)
            Dim OlocalfileName = Path.GetFileName(BrowsedFile)

            ' Merging only happens for major revision above 25 and a file named ecadopt.xml in any
            ' case. Otherwise missing options just fail validation. When options are missing, this
            ' needs a connected application; without one the Catch branch is taken.
            If MissingOptionList.Count > 0 AndAlso (MajorRevision(objSWApp.RevisionNumber()) > 25) AndAlso (OlocalfileName.ToLower = "ecadopt.xml") Then

                If clsOptions.Instance.HasWritePermissionOnDir(oLocalDir) Then
                    ' here we need to update the oLocalXmlDoc in the Local appdata path
                    ' So the next time it is loaded it contains the new options from the latest
                    ' admin file.
                    ' The missing options are in the administration file - oAdminXmlDoc
                    ' these options need to be added to the oLocalXmlDoc and the local file
                    ' Once this has been added we need to update the clsOptions data object
                    ' containing the options.

                    For Each [option] As String In MissingOptionList
                        ' The local root element must be named clsOptions for the new node to be
                        ' appended.
                        Dim x = oLocalXmlDoc.SelectSingleNode("clsOptions")
                        Dim y = oAdminXmlDoc.SelectSingleNode([option])
                        Dim AppendNode As XmlNode = oLocalXmlDoc.CreateNode(XmlNodeType.Element, [option], "")
                        Dim InnerNodeElem = oAdminXmlDoc.DocumentElement([option])
                        ' The admin element's text is parsed as XML content of the new node, so
                        ' any child markup in the admin element is reduced to its text first.
                        AppendNode.InnerXml = InnerNodeElem.InnerText  ' "defaultvalue"
                        x.AppendChild(AppendNode)
                        ' Saving after each option means options added before a failure stay in
                        ' the file.
                        oLocalXmlDoc.Save(BrowsedFile)

                    Next

                    ' everything has been added to the local file - reload the xml data
                    oLocalXmlDoc.Load(BrowsedFile)

                    ' now clear the listOfNodes in the local file
                    ' update the list with new data and check
                    ' again and should be 0
                    ' if 0 instance can be updated

                    localfileNodeList.Clear()
                    For Each ix As XmlNode In oLocalXmlDoc.DocumentElement.SelectNodes("*")
                        localfileNodeList.Add(ix.Name)
                    Next

                    ' At this point the new data has been added to the local file and detail must be loaded into the clsOptions
                    ' object, copy the contents of the admin options file. over the current option - local instance of clsOptions
                    clsLocalOptions.Instance.CopyAdminOptionsToLocalInstanceObject(BrowsedFile)

                    clsLocalOptions.Instance.Save()

                    ' After a successful merge this should be empty, so no warning follows.
                    MissingOptionList = MissingOptionList.Except(localfileNodeList).ToList

                Else
                    ' Without write permission this warns and fails even when showErrorMsg is
                    ' False.
                    MessageBox.Show(cwLanguage.clsLanguage.langStr(2313), cwLanguage.clsLanguage.langStr(2308), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False
                End If

            End If


            If showErrorMsg Then
                If MissingOptionList.Count <> 0 Then
                    MessageBox.Show(cwLanguage.clsLanguage.langStr(2309), cwLanguage.clsLanguage.langStr(2308), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False
                End If
            End If

        Catch
            ' When showErrorMsg is False, a load or parse error still ends in True.
            If showErrorMsg Then
                MessageBox.Show(cwLanguage.clsLanguage.langStr(2309), cwLanguage.clsLanguage.langStr(2308), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
        End Try
        Return True

    End Function
#Region "Registry Functions"

    ''' <summary>
    ''' CreateSubKey creates the per-user CircuitWorks key if it is missing; write errors are
    ''' ignored.
    ''' </summary>
    Public Sub SetRegistryKey(ByVal KeyIn As String, ByVal ValueIn As String)

        Dim Registry As Microsoft.Win32.RegistryKey
        Dim SubKey As Microsoft.Win32.RegistryKey

        Dim CADRegLoc As String = "SOFTWARE\SolidWorks\SolidWorks 2026\"
        CADRegLoc = CADRegLoc & "CircuitWorks\"
        Registry = Microsoft.Win32.Registry.CurrentUser

        Try

            SubKey = Registry.CreateSubKey(CADRegLoc)
            SubKey.SetValue(KeyIn, ValueIn)
            SubKey.Close()

        Catch

        End Try

    End Sub

    Public Function GetRegistryKey(ByVal KeyIn As String) As String

        Dim Registry As Microsoft.Win32.RegistryKey
        Dim SubKey As Microsoft.Win32.RegistryKey

        Dim value As String = "SOFTWARE\SolidWorks\SolidWorks 2026\"
        value = value & "CircuitWorks\"
        Registry = Microsoft.Win32.Registry.CurrentUser

        Try
            ' A missing key returns "" rather than throwing.
            SubKey = Registry.OpenSubKey(value, True)
            If Not (SubKey Is Nothing) Then
                Dim returnvalue As String = CStr(SubKey.GetValue(KeyIn))
                SubKey.Close()
                Registry.Close()
                Return returnvalue
            Else
                Return ""
            End If
        Finally
            SubKey = Nothing
            Registry = Nothing
        End Try

    End Function

#End Region

    Public Sub ResetSketchNameMap()
        If Not mapSWSketchNameToCWCADName Is Nothing Then
            If mapSWSketchNameToCWCADName.Count > 0 Then
                mapSWSketchNameToCWCADName.Clear()
            End If
        End If
    End Sub

    Public Sub ResetPlaneNameMap()
        If Not mapPlaneNameToZOffsetVal Is Nothing Then
            If mapPlaneNameToZOffsetVal.Count > 0 Then
                mapPlaneNameToZOffsetVal.Clear()
            End If
        End If
    End Sub
    Public Sub RenameDefaultSketchNamesToCWFeatureName()
        If Not objSWModel Is Nothing Then
            If mapSWSketchNameToCWCADName.Count > 0 Then
                Dim i As Integer = 0
                Dim objFeature As Feature
                For i = 0 To mapSWSketchNameToCWCADName.Count - 1
                    ' Features are renamed from the generated name (Key) to the CircuitWorks name
                    ' (Value) in list order, e.g. "Sketch12" to the board outline name. Names not
                    ' found in the model are skipped.
                    objFeature = CObj(objSWModel).FeatureByName(mapSWSketchNameToCWCADName.Item(i).Key)
                    If Not objFeature Is Nothing Then
                        objFeature.Name = mapSWSketchNameToCWCADName.Item(i).Value
                    End If
                Next i
            End If
        End If
    End Sub

    Public Sub UpdateActiveCADModel()
        If Not objSWModel Is Nothing Then
            objSWModel.EditRebuild3()
        End If
    End Sub

    Public Sub CreateDPIHelper()
        Dim iconsize As Integer = 20
        Dim iconPartwidth As Integer = 20
        Dim iconAssembly As Integer = 32
        Dim iconDrawing As Integer = 40
        If Not objSWApp Is Nothing Then
            ' The default sizes are used only when no application is connected.
            iconsize = objSWApp.GetImageSize(iconPartwidth, iconAssembly, iconDrawing)
        End If
        clsCWDPIHelper.CreateInstance(iconsize, iconPartwidth, iconAssembly, iconDrawing)
    End Sub

End Class
