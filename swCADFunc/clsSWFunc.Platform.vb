' Wraps the running CAD application (objSWApp) for three jobs: sorting feature names into
' component types, small help, theme and language queries, and exchanging files and PLM
' identifiers with the 3DEXPERIENCE platform. Many platform calls go through
' GetRoutingCompManager. It returns the routing component manager of the active document, or of a
' briefly created blank part, and the caller then invokes a method on that manager by name through
' reflection. Shared state lives in clsOptions.Instance. GetComponentTableName and
' GetSW3DExperienceConnectorState set the Is3DEXPConnector and IsSwXDotWorks flags that
' DownloadFileFromPlatform and SaveFilesOnPlatformWithoutOpen read later, so one of them has to
' run first. Most methods catch exceptions and report failure as False, Nothing, an empty string
' or a default value.
Imports System.IO
Imports System.Runtime.InteropServices
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.SWRoutingLib
Imports cwOPTDEF
Imports cwUDTDEF


Partial Public Class clsSWFunc

#Region " Methods "

    ''' <summary>
    ''' Maps a feature name to a component type by testing, case-insensitively, whether the name
    ''' contains each type's configured CAD feature name, in a fixed order; the first hit wins and a
    ''' name matching none gives None. Because matching is by substring, a configured name contained
    ''' in another one (say "Keepin" inside "PlacementKeepin") lets the earlier branch claim both,
    ''' so reordering the branches changes results.
    ''' </summary>
    Private Function FeatureTypeFromName(ByVal FeatureName As String) As clsBaseComponent.ComponentType
        Dim featureType As clsBaseComponent.ComponentType
        ' Both sides are upper-cased, so "board_1" and "BOARD_1" classify alike. Each branch reads
        ' the option again, so changed names take effect on the next call.
        If FeatureName.ToUpper.Contains(clsOptions.Instance.GetCADFeatureName(clsBaseComponent.ComponentType.Board).ToUpper) Then
            featureType = clsBaseComponent.ComponentType.Board
        ElseIf FeatureName.ToUpper.Contains(clsOptions.Instance.GetCADFeatureName(clsBaseComponent.ComponentType.Panel).ToUpper) Then
            featureType = clsBaseComponent.ComponentType.Panel
        ElseIf FeatureName.ToUpper.Contains(clsOptions.Instance.GetCADFeatureName(clsBaseComponent.ComponentType.Component).ToUpper) Then
            featureType = clsBaseComponent.ComponentType.Component
        ElseIf FeatureName.ToUpper.Contains(clsOptions.Instance.GetCADFeatureName(clsBaseComponent.ComponentType.ctHole_NPTH).ToUpper) Then
            featureType = clsBaseComponent.ComponentType.ctHole_NPTH
        ElseIf FeatureName.ToUpper.Contains(clsOptions.Instance.GetCADFeatureName(clsBaseComponent.ComponentType.ctHole_PTH).ToUpper) Then
            featureType = clsBaseComponent.ComponentType.ctHole_PTH
        ElseIf FeatureName.ToUpper.Contains(clsOptions.Instance.GetCADFeatureName(clsBaseComponent.ComponentType.Hole).ToUpper) Then
            ' A name matching only the generic hole name is classified as a non-plated hole; the
            ' Hole value itself is never returned.
            featureType = clsBaseComponent.ComponentType.ctHole_NPTH
        ElseIf FeatureName.ToUpper.Contains(clsOptions.Instance.GetCADFeatureName(clsBaseComponent.ComponentType.Cutout).ToUpper) Then
            featureType = clsBaseComponent.ComponentType.Cutout
        ElseIf FeatureName.ToUpper.Contains(clsOptions.Instance.GetCADFeatureName(clsBaseComponent.ComponentType.Keepin).ToUpper) Then
            featureType = clsBaseComponent.ComponentType.Keepin
        ElseIf FeatureName.ToUpper.Contains(clsOptions.Instance.GetCADFeatureName(clsBaseComponent.ComponentType.Keepout).ToUpper) Then
            featureType = clsBaseComponent.ComponentType.Keepout
        ElseIf FeatureName.ToUpper.Contains(clsOptions.Instance.GetCADFeatureName(clsBaseComponent.ComponentType.PlacementKeepin).ToUpper) Then
            featureType = clsBaseComponent.ComponentType.PlacementKeepin
        ElseIf FeatureName.ToUpper.Contains(clsOptions.Instance.GetCADFeatureName(clsBaseComponent.ComponentType.PlacementKeepout).ToUpper) Then
            featureType = clsBaseComponent.ComponentType.PlacementKeepout
        ElseIf FeatureName.ToUpper.Contains(clsOptions.Instance.GetCADFeatureName(clsBaseComponent.ComponentType.RouteKeepin).ToUpper) Then
            featureType = clsBaseComponent.ComponentType.RouteKeepin
        ElseIf FeatureName.ToUpper.Contains(clsOptions.Instance.GetCADFeatureName(clsBaseComponent.ComponentType.RouteKeepout).ToUpper) Then
            featureType = clsBaseComponent.ComponentType.RouteKeepout
        ElseIf FeatureName.ToUpper.Contains(clsOptions.Instance.GetCADFeatureName(clsBaseComponent.ComponentType.ViaKeepout).ToUpper) Then
            featureType = clsBaseComponent.ComponentType.ViaKeepout
        ElseIf FeatureName.ToUpper.Contains(clsOptions.Instance.GetCADFeatureName(clsBaseComponent.ComponentType.Pad).ToUpper) Then
            featureType = clsBaseComponent.ComponentType.Pad
        ElseIf FeatureName.ToUpper.Contains(clsOptions.Instance.GetCADFeatureName(clsBaseComponent.ComponentType.Trace).ToUpper) Then
            featureType = clsBaseComponent.ComponentType.Trace
        ElseIf FeatureName.ToUpper.Contains(clsOptions.Instance.GetCADFeatureName(clsBaseComponent.ComponentType.Bend).ToUpper) Then
            featureType = clsBaseComponent.ComponentType.Bend
        ElseIf FeatureName.ToUpper.Contains(clsOptions.Instance.GetCADFeatureName(clsBaseComponent.ComponentType.Silkscreen).ToUpper) Then
            featureType = clsBaseComponent.ComponentType.Silkscreen
        ElseIf FeatureName.ToUpper.Contains(clsOptions.Instance.GetCADFeatureName(clsBaseComponent.ComponentType.Copper).ToUpper) Then
            featureType = clsBaseComponent.ComponentType.Copper
        ElseIf FeatureName.ToUpper.Contains(clsOptions.Instance.GetCADFeatureName(clsBaseComponent.ComponentType.Via).ToUpper) Then
            featureType = clsBaseComponent.ComponentType.Via
        ElseIf FeatureName.ToUpper.Contains(clsOptions.Instance.GetCADFeatureName(clsBaseComponent.ComponentType.SolderMask).ToUpper) Then
            featureType = clsBaseComponent.ComponentType.SolderMask
        ElseIf FeatureName.ToUpper.Contains(clsOptions.Instance.GetCADFeatureName(clsBaseComponent.ComponentType.SolderPaste).ToUpper) Then
            featureType = clsBaseComponent.ComponentType.SolderPaste
        Else
            ' Reached when none of the configured names occurs in the input.
            featureType = clsBaseComponent.ComponentType.None
        End If
        Return featureType
    End Function

    ''' <summary>
    ''' Returns 1 if Part is constrained and 0 if part is Online Solution
    ''' </summary>
    Public Function UseConstrainedSketches() As Boolean
        Try
            Dim iStat As Boolean
            If iStat Then
                Return objSWApp.GetUserPreferenceToggle(11)
            End If
            Return False
        Catch
            Return False
        End Try
    End Function

    Public Function CurrentCADLang() As String

        ' Any exception from the language query yields "english".
        Try
            Return objSWApp.GetCurrentLanguage
        Catch ex As System.Exception
            Return "english"
        End Try

    End Function

    ''' <summary>
    ''' Returns the theme value the application reports; the colour array filled through the ByRef
    ''' argument is not used.
    ''' </summary>
    Public Function GetSWColorTheme() As Integer
        Dim swThemeColors As Object = Nothing
        Return objSWApp.GetInterfaceBrightnessThemeColors(swThemeColors)
    End Function


    ''' <summary>
    ''' Returns False when the configured help file does not exist or a call throws, and True in
    ''' every other case.
    ''' </summary>
    Public Function ShowCWHelp(ByRef ParentControl As Windows.Forms.Control, ByVal TopicID As Integer) As Boolean
        ' Argument array for the application command: help file path, topic ID as text, and an
        ' empty third entry.
        Dim ArgString(2) As String
        ArgString(0) = clsOptions.Instance.HelpFile
        ArgString(1) = String.Format(TopicID)
        ArgString(2) = ""
        Try
            If File.Exists(clsOptions.Instance.HelpFile) Then
                ' When the command's result reads "False", the same topic of the same file is
                ' opened through Windows Forms help instead; both branches count as success.
                If objSWApp.Command(7001, ArgString).ToString = "False" Then
                    System.Windows.Forms.Help.ShowHelp(ParentControl, clsOptions.Instance.HelpFile, Windows.Forms.HelpNavigator.TopicId, TopicID.ToString)
                    Return True
                Else
                    Return True
                End If
            Else
                Return False
            End If
        Catch
            Return False
        End Try
    End Function

    Public Function SaveActiveDocumentTo3DExperience(ByVal compFullPath As String, ByRef plmIdOut As String) As Boolean
        Try
            Dim partModel As ModelDoc2
            partModel = objSWApp.ActiveDoc
            Dim fileName As String
            fileName = Path.GetFileName(compFullPath)
            If Not partModel Is Nothing Then
                'Save part to 3DEX File
                Dim modelDocExt As ModelDocExtension = partModel.Extension
                If Not modelDocExt Is Nothing Then
                    ' The options object is late bound, so FileName is set by name at run time.
                    Dim swSaveTo3DEXPOptions As Object = objSWApp.GetSaveTo3DExperienceOptions()
                    swSaveTo3DEXPOptions.FileName = fileName
                    Dim errors As Integer
                    Dim warning As Integer
                    ' Only the Boolean result decides whether the IDs are read; the error and
                    ' warning codes are not examined.
                    If modelDocExt.SaveTo3DExperience(swSaveTo3DEXPOptions, errors, warning) = True Then
                        plmIdOut = modelDocExt.GetPLMID()
                        ' The configuration-level PLMID from the routing manager replaces the
                        ' document PLMID whenever it is nonempty and different. GetFileConfigPLMID
                        ' may briefly load the file and create a temporary part.
                        Dim configPLMID As String = GetFileConfigPLMID(compFullPath)
                        If Not String.IsNullOrEmpty(configPLMID) Then
                            If configPLMID <> plmIdOut Then
                                plmIdOut = configPLMID
                            End If
                        End If

                    End If
                End If
            End If
        Catch ex As System.Exception
            Return False
        End Try
        Return True
    End Function


    ''' <summary>
    ''' Reads Extension.GetPLMID of the active document; no active document and an exception both
    ''' give "".
    ''' </summary>
    Public Function GetActiveDocPLMID() As String
        'Returns PLMID of active document else returns empty string
        GetActiveDocPLMID = ""
        Try
            Dim objModelDoc As ModelDoc2 = Nothing
            objModelDoc = objSWApp.IActiveDoc2
            If IsNothing(objModelDoc) = False Then
                GetActiveDocPLMID = objModelDoc.Extension.GetPLMID()
            End If
        Catch ex As System.Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Finds the PLMID of the active configuration of the part at FilePath. An already open file is
    ''' used as it is and left open; otherwise it is loaded lightweight and silently, its
    ''' configuration ID is read, and it is closed again. The manager's GetConfigPLMID is then
    ''' called by reflection with (FilePath, configId). Any failure returns "".
    ''' </summary>
    Public Function GetFileConfigPLMID(ByVal FilePath As String) As String
        Dim configPLMID As String = ""
        Dim componentManager As RoutingComponentManager = Nothing
        ' Records whether part visibility was switched off, so the Catch block knows to restore
        ' it.
        Dim partsHidden As Boolean = False
        Try
            ' True only when this method opened the document itself, so only then is it closed
            ' again.
            Dim loadedByCircuitWorks1 As Boolean = False
            Dim modelDoc As ModelDoc2 = Nothing
            modelDoc = objSWApp.GetOpenDocumentByName(FilePath)
            If IsNothing(modelDoc) = True Then
                ' Parts are made invisible before OpenDoc7 so the temporary load opens no window.
                ' Visibility is switched back when the document is closed again, or if the load fails.
                objSWApp.DocumentVisible(False, swDocumentTypes_e.swDocPART)
                partsHidden = True
                Dim ds As DocumentSpecification = objSWApp.GetOpenDocSpec(FilePath)
                ds.Selective = True
                ds.DocumentType = swDocumentTypes_e.swDocPART
                ' The display-state name is passed as a fixed literal.
                ds.DisplayState = "Default_Display State-1"
                ds.UseLightWeightDefault = False
                ds.LightWeight = True
                ds.Silent = True
                ds.IgnoreHiddenComponents = True

                modelDoc = objSWApp.OpenDoc7(ds)
                Dim errorCode As Long = ds.Error
                Dim warningCode As Long = ds.Warning
                ' Load failed; visibility is restored here because this path returns without
                ' reaching the Catch block.
                If IsNothing(modelDoc) = True Then
                    objSWApp.DocumentVisible(True, swDocumentTypes_e.swDocPART)
                    Return configPLMID
                Else
                    loadedByCircuitWorks1 = True
                End If
            End If
            Dim configuration As Configuration
            configuration = modelDoc.GetActiveConfiguration()
            ' Stays 0 when the document has no active configuration, and 0 is then passed to the
            ' manager.
            Dim configId As Integer = 0
            If IsNothing(configuration) = False Then
                configId = configuration.GetID()
            End If
            If loadedByCircuitWorks1 = True Then
                objSWApp.CloseDoc(FilePath)
                objSWApp.DocumentVisible(True, swDocumentTypes_e.swDocPART)
            End If
            ' The manager is fetched after the temporary document is closed. GetRoutingCompManager
            ' may create and close a temporary part.
            componentManager = GetRoutingCompManager()
            If componentManager IsNot Nothing Then
                'Returns the Component "PLMID, Rev, type" if it exists on Active Document
                Dim methodToInvoke As String = "GetConfigPLMID"
                Dim t As Type = componentManager.GetType()
                Dim m As System.Reflection.MethodInfo
                m = t.GetMethod(methodToInvoke)
                Dim ArgString(1) As Object
                ArgString(0) = FilePath
                ArgString(1) = configId
                ' Late-bound call by name with the result converted by CStr; a null or empty
                ' result leaves configPLMID as "".
                Dim status As String = CStr(t.InvokeMember(methodToInvoke, System.Reflection.BindingFlags.InvokeMethod Or System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Public, Nothing, componentManager, ArgString))
                If Not status Is Nothing AndAlso Not String.IsNullOrEmpty(status) Then
                    configPLMID = status
                End If
            End If
        Catch ex As System.Exception
            If partsHidden Then
                objSWApp.DocumentVisible(True, swDocumentTypes_e.swDocPART)
            End If
            Return ""
        End Try
        Return configPLMID
    End Function

    ''' <summary>
    ''' Same lookup as GetFileConfigPLMID, but for the active document, which must be an assembly;
    ''' parts, other document types and no document all give "". As a side effect it stores the
    ''' active document in the shared field objSWModel.
    ''' </summary>
    Public Function GetActiveConfigPLMID() As String
        'Returns PLMID of active document else returns empty string
        GetActiveConfigPLMID = ""

        Dim componentManager As RoutingComponentManager = Nothing

        Try
            objSWModel = objSWApp.ActiveDoc
            If IsNothing(objSWModel) = False Then
                Dim docType As Integer = objSWModel.GetType()
                If docType = swDocumentTypes_e.swDocASSEMBLY Then
                    Dim configuration As Configuration
                    configuration = objSWModel.GetActiveConfiguration()
                    Dim configId As Integer = 0
                    ' A missing active configuration makes GetID throw, and the Catch block turns
                    ' that into "".
                    configId = configuration.GetID()
                    Dim filepath As String = ""
                    filepath = CType(objSWApp.IActiveDoc2, IModelDoc2).GetPathName
                    ' GetRoutingCompManager works from the active document, here the assembly, so
                    ' a temporary part is created only if the assembly yields no manager.
                    componentManager = GetRoutingCompManager()
                    If componentManager IsNot Nothing Then
                        'Returns the Component "PLMID, Rev, type" if it exists on Active Document
                        Dim methodToInvoke As String = "GetConfigPLMID"
                        Dim t As Type = componentManager.GetType()
                        Dim m As System.Reflection.MethodInfo
                        m = t.GetMethod(methodToInvoke)
                        Dim ArgString(1) As Object
                        ArgString(0) = filepath
                        ArgString(1) = configId
                        Dim status As String = CStr(t.InvokeMember(methodToInvoke, System.Reflection.BindingFlags.InvokeMethod Or System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Public, Nothing, componentManager, ArgString))
                        If Not status Is Nothing AndAlso Not String.IsNullOrEmpty(status) Then
                            GetActiveConfigPLMID = status
                        End If
                    End If
                End If
            End If
        Catch ex As System.Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Fills objRetString with the array returned by the manager's GetAllCollabSpaces, which is
    ''' called with no arguments. The array is cleared first, so on any failure the caller sees
    ''' Nothing; True only means the call ran, since the returned array may itself be Nothing.
    ''' </summary>
    Public Function GetAllCollabSpaces(ByRef objRetString() As String) As Boolean
        Dim componentManager As RoutingComponentManager = Nothing
        objRetString = Nothing
        Try

            componentManager = GetRoutingCompManager()
            If componentManager IsNot Nothing Then

                Dim methodToInvoke As String = "GetAllCollabSpaces"
                Dim t As Type = componentManager.GetType()
                Dim m As System.Reflection.MethodInfo
                m = t.GetMethod(methodToInvoke)

                ' The Object result is converted to String() by late binding; a result of another
                ' type throws and is reported as False.
                objRetString = t.InvokeMember(methodToInvoke, System.Reflection.BindingFlags.InvokeMethod Or System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Public, Nothing, componentManager, Nothing)
                Return True
            Else
                Return False
            End If
        Catch ex As System.Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Asks the manager to resolve strFileNameIn into a document name and a platform document ID.
    ''' Both outputs start as "" so they are set on every return path.
    ''' </summary>
    Public Function GetFileNameAndDocID(ByVal strFileNameIn As String, _
                                        ByRef docNameOut As String, _
                                        ByRef docIDOut As String) As Boolean
        Dim componentManager As RoutingComponentManager = Nothing
        docNameOut = ""
        docIDOut = ""
        Try

            componentManager = GetRoutingCompManager()
            If componentManager IsNot Nothing Then

                Dim methodToInvoke As String = "GetFileNameAndDocID"
                Dim t As Type = componentManager.GetType()
                Dim m As System.Reflection.MethodInfo
                m = t.GetMethod(methodToInvoke)
                Dim ArgString(0) As String
                ArgString.SetValue(strFileNameIn, 0)
                Dim status() As String
                status = t.InvokeMember(methodToInvoke, System.Reflection.BindingFlags.InvokeMethod Or System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Public, Nothing, componentManager, ArgString)
                If status IsNot Nothing Then
                    ' The length of the result decides what is filled: one element gives only the
                    ' name, two give name and ID, and any other length leaves both "" while still
                    ' returning True.
                    If status.Count = 1 Then
                        docNameOut = status(0)
                    ElseIf status.Count = 2 Then
                        docNameOut = status(0)
                        docIDOut = status(1)
                    End If

                End If
            Else
                Return False
            End If
        Catch ex As System.Exception
            Return False
        End Try
        Return True

    End Function

    ''' <summary>
    ''' Application types 2 and 1 both use the quoted table name '3DXCOMPONENTS', and anything else
    ''' uses Components. Branch 2 does not reset IsSwXDotWorks and branch 1 does not reset
    ''' Is3DEXPConnector, so a flag set by an earlier call stays set. Returns the table name set.
    ''' </summary>
    Public Function GetComponentTableName() As String
        Dim appType As swApplicationType_e
        appType = objSWApp.ApplicationType
        If appType = 2 Then
            clsOptions.Instance.Is3DEXPConnector = True
            clsOptions.Instance.ComponentTableName = "'3DXCOMPONENTS'"
        ElseIf appType = 1 Then
            clsOptions.Instance.IsSwXDotWorks = True
            clsOptions.Instance.ComponentTableName = "'3DXCOMPONENTS'"
        Else
            clsOptions.Instance.IsSwXDotWorks = False
            clsOptions.Instance.Is3DEXPConnector = False
            clsOptions.Instance.ComponentTableName = "Components"
        End If
        ' The name is also stored in clsOptions.Instance, so later code that reads
        ' ComponentTableName sees the value set by this call.
        Return clsOptions.Instance.ComponentTableName
    End Function
    ''' <summary>
    ''' Refreshes the cached state from the application when one is attached; with no application,
    ''' whatever value the option already holds is returned.
    ''' </summary>
    Public Function GetSW3DExperienceState() As Integer
        If Not IsNothing(objSWApp) Then
            clsOptions.Instance.SW3DExperienceState = objSWApp.Get3DExperienceState()
        End If
        Return clsOptions.Instance.SW3DExperienceState
    End Function
    ''' <summary>
    ''' Sets only Is3DEXPConnector, from application type 2; IsSwXDotWorks is untouched, and with no
    ''' application the flag keeps its previous value.
    ''' </summary>
    Public Sub GetSW3DExperienceConnectorState()
        If Not IsNothing(objSWApp) Then
            If objSWApp.ApplicationType = 2 Then
                clsOptions.Instance.Is3DEXPConnector = True
            Else
                clsOptions.Instance.Is3DEXPConnector = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Fetches the platform file with ID docIDIn and returns its local path in filePathOut. The IDs
    ''' "" and "Temp" are refused with False before any call. When no manager is obtained the result
    ''' is True and filePathOut is not assigned.
    ''' </summary>
    Public Function DownloadFileFromPlatform(ByVal docIDIn As String, ByRef filePathOut As String) As Boolean
        Dim componentManager As RoutingComponentManager = Nothing
        DownloadFileFromPlatform = True
        If docIDIn = "" Or docIDIn = "Temp" Then
            Return False
        End If
        Try
            componentManager = GetRoutingCompManager()
            If componentManager IsNot Nothing Then
                Dim methodToInvoke As String = ""
                ' Which manager method is called depends on Is3DEXPConnector, so the flag must
                ' already be set, for example by GetComponentTableName.
                If clsOptions.Instance.Is3DEXPConnector Then
                    methodToInvoke = "DownloadFileFromPlatformForUES"
                Else
                    methodToInvoke = "DownloadFileFromPlatform"
                End If
                Dim t As Type = componentManager.GetType()
                Dim m As System.Reflection.MethodInfo
                m = t.GetMethod(methodToInvoke)
                Dim ArgString(0) As String
                ArgString.SetValue(docIDIn, 0)

                filePathOut = CStr(t.InvokeMember(methodToInvoke, System.Reflection.BindingFlags.InvokeMethod Or System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Public, Nothing, componentManager, ArgString))
            End If
        Catch ex As System.Exception
            DownloadFileFromPlatform = False
        End Try
    End Function

    ''' <summary>
    ''' Passes docIDIn as the single argument to the manager's GetLoginInformation and returns its
    ''' text result in filePathOut. The result is True unless an exception occurs, including when no
    ''' manager is obtained.
    ''' </summary>
    Public Function Get3DXPlatformLoginInfo(ByVal docIDIn As Long, ByRef filePathOut As String) As Boolean
        Dim componentManager As RoutingComponentManager = Nothing
        Get3DXPlatformLoginInfo = True
        Try
            componentManager = GetRoutingCompManager()
            If componentManager IsNot Nothing Then
                Dim methodToInvoke As String = "GetLoginInformation"
                ' 1. Get the Type of RoutingComponentManager
                Dim t As Type = componentManager.GetType()
                Dim m As System.Reflection.MethodInfo
                m = t.GetMethod(methodToInvoke)
                Dim MethodParams(0) As Object
                MethodParams(0) = docIDIn
                filePathOut = CStr(t.InvokeMember(methodToInvoke, System.Reflection.BindingFlags.InvokeMethod Or System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Public, Nothing, componentManager, MethodParams))
            End If
        Catch ex As System.Exception
            Get3DXPlatformLoginInfo = False
        End Try
    End Function

    ''' <summary>
    ''' Asks the manager to save the file at filePath to disk. filePath is late bound and compared
    ''' with "" first, so an empty path returns False without calling the manager.
    ''' </summary>
    Public Function SaveFileOnDisk(ByRef filePath As Object) As Boolean
        Dim componentManager As RoutingComponentManager = Nothing
        SaveFileOnDisk = True
        If filePath = "" Then
            Return False
        End If
        Try
            componentManager = GetRoutingCompManager()
            If componentManager IsNot Nothing Then
                Dim methodToInvoke As String = "SaveFileOnDisk"
                Dim t As Type = componentManager.GetType()
                Dim m As System.Reflection.MethodInfo
                m = t.GetMethod(methodToInvoke)
                Dim ArgString(0) As String
                ArgString.SetValue(filePath, 0)

                ' The string result is converted to Boolean: "True" and "False" map directly, and
                ' any other text throws, which the Catch block reports as False.
                SaveFileOnDisk = CStr(t.InvokeMember(methodToInvoke, System.Reflection.BindingFlags.InvokeMethod Or System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Public, Nothing, componentManager, ArgString))
            End If
        Catch ex As System.Exception
            SaveFileOnDisk = False
        End Try
    End Function

    ''' <summary>
    ''' Supplies the routing component manager that the reflection-based helpers above call into.
    ''' Nothing is cached: each call asks again, so each call may create and close a temporary part.
    ''' Returns Nothing when no application is attached or an exception occurs.
    ''' </summary>
    Public Function GetRoutingCompManager() As RoutingComponentManager
        GetRoutingCompManager = Nothing
        Dim myModelView As ModelDoc2 = Nothing

        Try
            If objSWApp IsNot Nothing Then
                myModelView = objSWApp.IActiveDoc2
                If myModelView IsNot Nothing Then
                    GetRoutingCompManager = myModelView.Extension.GetRoutingComponentManager()
                End If
                ' When the active document gives no manager, or nothing is active, a new part is
                ' created only to obtain one. Then only that new part is closed again, so other
                ' open documents are left untouched.
                If GetRoutingCompManager Is Nothing Then
                    myModelView = objSWApp.NewPart
                    If myModelView IsNot Nothing Then
                        GetRoutingCompManager = myModelView.Extension.GetRoutingComponentManager()
                        ' The temporary part is closed before returning, and the manager obtained
                        ' from it is still returned.
                        objSWApp.CloseDoc(myModelView.GetTitle())
                    End If
                End If
            End If
        Catch ex As System.Exception
            Return Nothing
        End Try


    End Function

    ''' <summary>
    ''' Uploads the files in componentPaths to the platform without opening them, through the
    ''' application's internal interface. This happens only when IsSwXDotWorks or Is3DEXPConnector
    ''' was set earlier. Otherwise, and with no application, an empty array or any exception, the
    ''' method returns False.
    ''' </summary>
    Public Function SaveFilesOnPlatformWithoutOpen(ByRef componentPaths As String()) As Boolean

        Dim retValue As Boolean = False
        If objSWApp Is Nothing Then
            Return retValue
        End If
        If componentPaths.Count <= 0 Then
            Return retValue
        End If
        Try
            If clsOptions.Instance.IsSwXDotWorks = True Or clsOptions.Instance.Is3DEXPConnector = True Then
                ' The application object is assigned to the shared objSWInternal field so the
                ' internal interface can be reached by late binding.
                objSWInternal = objSWApp
                Dim circuitWorksApplicationID() As String = {"YOUR-APPLICATION-ID"}
                Dim token As SWDSInternalLib.Token
                ' A token is requested under a fixed caller name and the application-ID array,
                ' then passed to the save call, whose third argument is True.
                token = objSWInternal.GetToken("CircuitWorks", circuitWorksApplicationID)
                retValue = objSWInternal.SaveFilesOn3dExpPlatformWithoutOpen(token, componentPaths, True)

            End If
        Catch
        End Try
        Return retValue

    End Function

    ''' <summary>
    ''' Asks the application directly for the PLMID of filePath; no routing manager is used and no
    ''' document is loaded here. Returns "" when no application is attached. Exceptions are not
    ''' caught and reach the caller.
    ''' </summary>
    Public Function GetFilePLMID(ByRef filePath As String) As String
        Dim strPLMID As String = ""
        If objSWApp Is Nothing Then
            Return strPLMID
        End If
        strPLMID = objSWApp.GetFilePLMID(filePath)
        Return strPLMID
    End Function

    ''' <summary>
    ''' Cuts at the last dot: in "board.v2.sldprt" the last dot is at position 9, so Left keeps 8
    ''' characters, giving "board.v2". Input without a dot is returned unchanged, and a name that is
    ''' only a leading dot and suffix, as in ".cfg", gives "".
    ''' </summary>
    Private Function RemoveSuffix(ByVal StringIn As String) As String
        Dim dotPos As Integer = InStrRev(StringIn, ".")
        If dotPos > 0 Then
            Return Left(StringIn, dotPos - 1)
        Else
            Return StringIn
        End If
    End Function
#End Region

End Class
