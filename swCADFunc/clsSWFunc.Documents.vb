' Drives SolidWorks documents through the shared objSWApp and objSWModel: it creates parts and
' assemblies from the configured templates, opens, saves and closes documents, empties an
' assembly, adds configurations and custom properties, builds a coordinate system from a 3D
' sketch, and runs a one-time test save to the 3DEXPERIENCE platform. Most methods act on
' objSWModel and, when it is Nothing, take the active document first. CreateCADPart,
' CreateCADAssembly, OpenCADPart and CleanupActiveEngineeringReleaseAssembly replace objSWModel,
' and CloseAllDocuments clears it, so property and configuration calls land on whichever document
' was set last. Failures surface as a False result, with exceptions caught inside each method.
Imports System.IO
Imports System.Runtime.InteropServices
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorksTools
Imports System.Runtime.InteropServices.Marshal
Imports System.IO.Directory
Imports cwUDTDEF

Imports cwOPTDEF
Imports SolidWorks.Interop.SWRoutingLib

Partial Public Class clsSWFunc

#Region "    Variables"

#End Region

#Region "For creating the nstance of a component"

    ''' <summary>
    ''' Adds configurations to the a part/assembly document based on the heights of the the instances.
    ''' </summary>
    ''' <param name="ComponentIn">Component whose instance height is compared against the existing config names</param>
    ''' <returns>True/False</returns>
    Public Function AddComponentConfigurations(ByRef ComponentIn As clsComponent) As Boolean
        ' Height strings already turned into configurations during this call; it starts empty on
        ' every call, so it does not include names already held in ComponentIn.ConfigNames.
        Dim aConfigNames As New List(Of String)
        Try
            If objSWModel Is Nothing Then
                objSWModel = objSWApp.ActiveDoc
            End If

            For nw_Counter As Integer = 0 To ComponentIn.Instances.Count - 1
                ' The height converts to Boolean, so only a zero height is skipped and any
                ' non-zero height, negative included, goes on.
                If ComponentIn.Instances(nw_Counter).InstanceHeight Then
                    Dim bFound As Boolean = False
                    For count As Integer = 0 To aConfigNames.Count - 1
                        If aConfigNames(count) = ComponentIn.Instances(nw_Counter).InstanceHeight.ToString Then
                            bFound = True
                            Exit For
                        End If
                    Next
                    ' Each distinct height yields one configuration. For heights 100, 100 and 250,
                    ' the second 100 matches the string already in aConfigNames, so exactly two
                    ' configurations, "100" and "250", are added.
                    If bFound = False Then
                        Dim xDim(1) As String
                        Dim xVal(1) As String

                        ' The configuration is named by the height string and created without
                        ' activation, so the document stays on its current configuration.
                        Dim swConf As Configuration = objSWModel.AddConfiguration3(ComponentIn.Instances(nw_Counter).InstanceHeight.ToString, "Height", "Comp_Height", swConfigurationOptions2_e.swConfigOption_DontActivate)
                        ComponentIn.ConfigNames.Add(ComponentIn.Instances(nw_Counter).InstanceHeight.ToString) 'Config name
                        ComponentIn.ConfigValues.Add(ComponentIn.Instances(nw_Counter).InstanceHeight.ToString) 'Config value
                        aConfigNames.Add(ComponentIn.Instances(nw_Counter).InstanceHeight.ToString)

                        ' Only index 0 of the two-slot arrays is filled before both go to
                        ' SetParameters. The configuration drives dimension D1 of
                        ' Component_Outline to the height with a " mm" suffix, for example "250
                        ' mm".
                        xDim(0) = "D1@Component_Outline"
                        xVal(0) = ComponentIn.Instances(nw_Counter).InstanceHeight.ToString + " mm"
                        swConf.SetParameters(xDim, xVal)

                        ' The numeric property goes to the configuration named by the height. With
                        ' millimetre display units the raw height is stored; otherwise it is
                        ' divided by 0.0254, so a height of 0.0508 is stored as 2.
                        If clsOptions.Instance.DisplayUnits = DisplayUnit.eMM Then
                            Me.AddNumericCustomProperty(ComponentIn.Instances(nw_Counter).InstanceHeight.ToString, clsOptions.Instance.PropCompHeight, ComponentIn.Instances(nw_Counter).InstanceHeight)
                        Else
                            Me.AddNumericCustomProperty(ComponentIn.Instances(nw_Counter).InstanceHeight.ToString, clsOptions.Instance.PropCompHeight, (ComponentIn.Instances(nw_Counter).InstanceHeight) / 0.0254)
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            ' An exception stops the loop, but configurations and names added before it stay in
            ' the document and in ComponentIn.
            Return False
        End Try
        Return True
    End Function

    Public Function AddCustomProperty(ConfigName As String, PropertyName As String, PropertyValue As String) As Boolean
        Dim bRes As Boolean

        Try
            If objSWModel Is Nothing Then
                objSWModel = objSWApp.ActiveDoc
            End If

            ' Writes a text-type property on the named configuration. The result of AddCustomInfo3
            ' is passed back, so an existing property of that name reports False rather than being
            ' overwritten.
            bRes = objSWModel.AddCustomInfo3(ConfigName, PropertyName, swCustomInfoType_e.swCustomInfoText, PropertyValue)

        Catch ex As Exception
            Return False
        End Try
        Return bRes
    End Function

    ''' <summary>
    ''' Updates or creates a text custom property, choosing between AddCustomProperty and a direct
    ''' write depending on whether the name is already present.
    ''' </summary>
    Public Function SetCustomProperty(ConfigName As String, PropertyName As String, PropertyValue As String) As Boolean
        Try
            Dim b As Boolean
            If objSWModel Is Nothing Then
                objSWModel = objSWApp.ActiveDoc
            End If
            ' The names come from the "" configuration, while the add or write below targets
            ' ConfigName.
            Dim aNames As String() = objSWModel.GetCustomInfoNames2("")
            ' When the document reports no names at all, b stays False and nothing is written,
            ' though the save flag is still set below.
            If aNames Is Nothing Then
            Else
                If Not aNames.Contains(PropertyName) Then
                    b = AddCustomProperty(ConfigName, PropertyName, PropertyValue)
                Else
                    objSWModel.CustomInfo2(ConfigName, PropertyName) = PropertyValue
                    b = True
                End If
            End If
            ' Marks the model as needing a save after any path that reached this point.
            SetSaveFlag(objSWModel)
            Return b
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function AddNumericCustomProperty(ConfigName As String, PropertyName As String, PropertyValue As Double) As Boolean
        Dim bRes As Boolean

        Try
            If objSWModel Is Nothing Then
                objSWModel = objSWApp.ActiveDoc
            End If

            ' Same as AddCustomProperty but typed as Double, so the property holds a number rather
            ' than text.
            bRes = objSWModel.AddCustomInfo3(ConfigName, PropertyName, swCustomInfoType_e.swCustomInfoDouble, PropertyValue)

        Catch ex As Exception
            Return False
        End Try
        Return bRes
    End Function

    ''' <summary>
    ''' Empties the most recently written subfolder of uploadedfilePath. It deletes that folder's
    ''' top-level files only, leaving the folder and its subfolders in place.
    ''' </summary>
    Public Sub DeleteLatestCacheDir()
        If uploadedfilePath IsNot Nothing Then
            Dim arrcache() As String

            Dim cachedirs() As String = System.IO.Directory.GetDirectories(uploadedfilePath)
            Dim cacheTime As String = ""
            For Each cachedir As String In cachedirs
                ' The first folder seeds the choice; after that a folder wins only if its last
                ' write time is strictly later, so on a tie the earlier one in the list stays.
                If cacheTime.Length = 0 Then
                    cacheTime = cachedir
                ElseIf System.IO.Directory.GetLastWriteTime(cachedir) > System.IO.Directory.GetLastWriteTime(cacheTime) Then
                    cacheTime = cachedir
                End If
            Next
            ' No subfolders means there is nothing to delete.
            If cacheTime.Length = 0 Then
                Exit Sub
            End If
            arrcache = IO.Directory.GetFiles(cacheTime, "*.*")
            For i As Integer = 0 To arrcache.Count - 1
                ' Attributes are reset to Normal first so that read-only files can still be
                ' deleted.
                File.SetAttributes(arrcache(i), FileAttribute.Normal)
                System.IO.File.Delete(arrcache(i))
            Next
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Runs at most one successful trial: once testPartTrialDone is True, later calls do nothing.
    ''' It saves a hidden blank part to the 3DEXPERIENCE platform and sets methodAFailing when no
    ''' PLM ID comes back.
    ''' </summary>
    Public Sub UploadTestPartToPlatform()
        If testPartTrialDone = False Then
            Try
                WriteLogFileData("Inside Try block of UploadTestPartToPlatform()")
                If clsOptions.Instance.PartTemplatePath = "" Then
                    ' Uses the template from the options when one is set, and falls back to a
                    ' default part when the template yields no document.
                    objSWTestModel = objSWApp.NewPart()
                Else
                    objSWTestModel = objSWApp.NewDocument(clsOptions.Instance.PartTemplatePath, 0, 0, 0)
                End If

                If objSWTestModel Is Nothing Then
                    objSWTestModel = objSWApp.NewPart()
                End If
                objSWTestModel.Visible = False

                Dim ext As ModelDocExtension
                ext = objSWTestModel.Extension

                Dim options As SaveTo3DExperienceOptions = objSWApp.GetSaveTo3DExperienceOptions()
                ' The path is read before the platform save, and this value is what CloseDoc is
                ' given afterwards.
                Dim testmodelpath As String = objSWTestModel.GetPathName()
                Dim errors As Integer
                Dim warnings As Integer
                ' If the model has no extension, neither flag is set, so testPartTrialDone stays
                ' False and the next call tries again.
                If Not ext Is Nothing Then
                    options.FileName = "Test.sldprt"
                    WriteLogFileData("Calling SaveTo3DExperience() from Try block of UploadTestPartToPlatform()")
                    Call ext.SaveTo3DExperience(options, errors, warnings)
                    WriteLogFileData("SaveTo3DExperience() call successful from Try block of UploadTestPartToPlatform()")

                    Dim retCode As String
                    retCode = ext.GetPLMID()

                    ' The test document is closed and the trial marked done before the PLM ID is
                    ' judged, so a missing ID still counts as a finished attempt.
                    objSWApp.CloseDoc(testmodelpath)
                    testPartTrialDone = True

                    If retCode = "" Then
                        methodAFailing = True
                        ' An empty PLM ID is handled by throwing into the catch block, which
                        ' repeats the flag settings and clears the newest cache folder.
                        Throw New Exception
                    Else
                        ' On success the cache folder left by the upload is emptied as well.
                        Me.DeleteLatestCacheDir()
                        WriteLogFileData("Successfully got plm ID from Try block of UploadTestPartToPlatform()")
                    End If

                End If

            Catch ex As Exception
                methodAFailing = True
                testPartTrialDone = True
                DeleteLatestCacheDir()
                WriteLogFileData("Inside Catch block of UploadTestPartToPlatform(), this function failed.")
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Function to create a part document based on a template.
    ''' </summary>
    ''' <returns>True/False</returns>
    Public Function CreateCADPart() As Boolean
        ' Sets objSWModel to a new part, trying the template first and then a default part, and
        ' then applies the creation settings that later geometry calls rely on.
        Try
            If clsOptions.Instance.PartTemplatePath = "" Then
                objSWModel = objSWApp.NewPart()
            Else
                objSWModel = objSWApp.NewDocument(clsOptions.Instance.PartTemplatePath, 0, 0, 0)
            End If

            If objSWModel Is Nothing Then
                objSWModel = objSWApp.NewPart()
            End If

            If objSWModel Is Nothing Then Return False
            ' SetAddToDB(True) makes entities go straight into the model without snapping or
            ' inferencing as they are created.
            objSWModel.SetAddToDB(True)
            objSWModel.Visible = clsOptions.Instance.ShowCreation

            BlockSWModelUpdates()

            objSWModel.SetUserPreferenceToggle(swUserPreferenceToggle_e.swShadedFaceHighlight, False)
            ' The sketch plane name is set from the orientation option only the first time; once
            ' it holds a name, later parts keep it.
            If SketchPlaneName = "" Then
                Me.SetSketchPlaneName(clsOptions.Instance.Orientation)
            End If
        Catch ex As Exception
            Return False
        End Try

        Return True
    End Function
    ''' <summary>
    ''' Saves the active document silently, closes every open document and returns the saved
    ''' document's path through name, so it can be reopened later with OpenAssemblyDocument.
    ''' </summary>
    Public Function CloseAllDocuments(ByRef name As String) As Boolean
        Dim swmodelactive As ModelDoc2 = objSWApp.ActiveDoc

        If (IsNothing(swmodelactive)) Then
            Return False
        Else

            name = swmodelactive.GetPathName()
            swmodelactive.Save2(True)
            objSWApp.CloseAllDocuments(True)
            ' objSWModel is cleared because its document is now closed; later methods then fall
            ' back to the new active document.
            objSWModel = Nothing
            Return True
        End If
    End Function
    ''' <summary>
    ''' Opens name as an assembly. The result depends only on name being non-empty, since what
    ''' OpenDoc returns is not looked at.
    ''' </summary>
    Public Function OpenAssemblyDocument(ByRef name As String) As Boolean
        If name.Length = 0 Then
            Return False
        End If
        Dim errors As Integer
        Dim warnings As Integer
        objSWApp.OpenDoc(name, swDocumentTypes_e.swDocASSEMBLY)
        Return True
    End Function

    ''' <summary>
    ''' Deletes all components from the active assembly document.
    ''' </summary>
    ''' <returns>True/False</returns>
    Public Function CleanupActiveEngineeringReleaseAssembly() As Boolean
        ' Works only when the active document is an assembly. Any other document type is left
        ' alone, and the method still returns True.
        Try

            objSWModel = objSWApp.ActiveDoc
            If (objSWModel.GetType() = swDocumentTypes_e.swDocASSEMBLY) Then
                Dim vComponents
                Dim oComponent As Component2
                Dim nCount As Integer
                Dim infoType As Integer
                Dim bOk As Boolean

                ' GetComponents(False) returns components at every level, not only the top level.
                vComponents = DirectCast(objSWModel, AssemblyDoc).GetComponents(False)

                If (vComponents Is Nothing) Then
                    Return True
                Else
                    For nCount = 0 To UBound(vComponents)
                        oComponent = vComponents(nCount)
                        If oComponent Is Nothing = False Then
                            Dim configName As String = oComponent.GetPathName()
                            ' Each component is selected alone, replacing any earlier selection,
                            ' so EditDelete removes just that one component.
                            oComponent.Select2(False, 0)
                            objSWModel.EditDelete()
                        End If
                    Next nCount
                End If
                ' One rebuild after all deletions refreshes the now empty assembly.
                objSWModel.EditRebuild3()
            End If
        Catch
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Opens a particular configuration of a CAD part
    ''' </summary>
    ''' <param name="FullPathIn">Full file path.</param>
    ''' <param name="ConfigIn">Configuration name.</param>
    ''' <returns>"true" or "false" based on whether the configuration was successfully opened.</returns>
    Public Function OpenCADPart(FullPathIn As String, ConfigIn As String) As Boolean
        Dim DocumentType As Long
        Dim Options As Long

        Try
            Dim bAns As Boolean = True
            If bAns = True Then

                ' The extension test ignores case, so ".sldasm" also opens as an assembly; every
                ' other path, drawings included, is opened as a part.
                If FullPathIn.ToUpper.EndsWith(".SLDASM") Then
                    objSWModel = objSWApp.OpenDoc6(FullPathIn, swDocumentTypes_e.swDocASSEMBLY, swOpenDocOptions_e.swOpenDocOptions_Silent, ConfigIn, DocumentType, Options)
                Else
                    objSWModel = objSWApp.OpenDoc6(FullPathIn, swDocumentTypes_e.swDocPART, swOpenDocOptions_e.swOpenDocOptions_Silent, ConfigIn, DocumentType, Options)
                End If

                ' The fifth OpenDoc6 argument receives the error code, held here in DocumentType.
                ' Zero means no error, and only then is the document activated and True returned.
                If DocumentType = 0 Then
                    objSWApp.ActivateDoc(FullPathIn)
                    Return True
                Else
                    Return False
                End If
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Creates a new blank CAD Assembly and saves it.
    ''' </summary>
    ''' <param name="AssyNameIn">Name of the assembly to save with.</param>
    ''' <returns>True/False</returns>
    Public Function CreateCADAssembly(AssyNameIn As String) As Boolean
        ' Replaces objSWModel with a new assembly, from the template or else a default one,
        ' applies the same creation settings as CreateCADPart and gives it the title AssyNameIn.
        Try
            Dim bAns As Boolean = True
            If bAns = True Then
                If clsOptions.Instance.AssemblyTemplatePath = "" Then
                    objSWModel = objSWApp.NewAssembly()
                Else
                    objSWModel = objSWApp.NewDocument(clsOptions.Instance.AssemblyTemplatePath, 0, 0, 0)
                End If

                If objSWModel Is Nothing Then
                    objSWModel = objSWApp.NewAssembly()
                End If

                If objSWModel Is Nothing Then Return False
                objSWModel.SetAddToDB(True)

                BlockSWModelUpdates()
                objSWModel.SetUserPreferenceToggle(swUserPreferenceToggle_e.swShadedFaceHighlight, False)
                ' SetTitle2 only names the open document; nothing in this method writes it to
                ' disk.
                objSWModel.SetTitle2(AssyNameIn)
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Has an effect only when ShowCreation is off. It hides the model and stops new entities and
    ''' features from updating the display or the feature tree, which lets bulk creation run without
    ''' redrawing.
    ''' </summary>
    Public Sub BlockSWModelUpdates()
        If Not clsOptions.Instance.ShowCreation Then
            If objSWModel Is Nothing Then Exit Sub
            ' The string "False" converts to the Boolean False expected here.
            objSWModel.SetDisplayWhenAdded(Boolean.FalseString)

            objSWModel.SketchManager.AddToDB = True
            objSWModel.Visible = False

            objSWModel.SketchManager.DisplayWhenAdded = False
            objSWModel.FeatureManager.EnableFeatureTree = False

        End If

    End Sub

    ''' <summary>
    ''' Builds a coordinate system at the origin from a hidden 3D sketch. It draws a point and three
    ''' 1 mm lines (0.001 in the API's metre units), whose directions come from Orientation, and the
    ''' new feature is given the name in Name.
    ''' </summary>
    Public Function CreateCoOrdinateSystem(Orientation As Byte, Name As String) As Boolean
        Try

            If objSWModel Is Nothing Then
                objSWModel = objSWApp.ActiveDoc
            End If
            If objSWModel Is Nothing Then
                Return False
            End If

            Dim fm As FeatureManager = objSWModel.FeatureManager
            Dim swSketN As SketchManager
            Dim dwp(0) As DispatchWrapper
            Dim dwp1(0) As DispatchWrapper
            Dim dwp2(0) As DispatchWrapper
            Dim dp(0) As Object
            Dim dv(0) As Object
            Dim dv1(0) As Object
            Dim dv2(0) As Object
            Dim Edge1(2) As Double
            Dim Edge2(2) As Double
            Dim Edge3(2) As Double

            Dim swSketSegment As SketchSegment
            Dim swSketSegment1 As SketchSegment
            Dim swSketSegment2 As SketchSegment
            Dim swSketPnt As SketchPoint
            Dim boolstatus As Boolean
            Dim longstatus As Long, longstatus1 As Long, longstatus2 As Long, longstatus3 As Long, longstatus4 As Long
            Dim longwarnings As Long
            Dim swModelDocExt As ModelDocExtension = objSWModel.Extension
            Dim swSelmgr As SelectionMgr = objSWModel.SelectionManager
            fm = objSWModel.FeatureManager
            swSketN = objSWModel.SketchManager

            ' Each case sets the X, Y and Z axis directions. For case 2, X is +X, Y is -Z and Z is
            ' +Y, and X cross Y gives +Y, so the system stays right-handed. An Orientation outside
            ' 1 to 6 leaves every direction at zero, giving zero-length lines.
            Select Case Orientation
                Case 1
                    'Right face
                    Edge1(0) = 0.001
                    Edge1(1) = 0
                    Edge1(2) = 0
                    '*Up*
                    Edge2(0) = 0
                    Edge2(1) = 0.001
                    Edge2(2) = 0
                    'Out of screen
                    Edge3(0) = 0
                    Edge3(1) = 0
                    Edge3(2) = 0.001
                Case 2
                    'Top face
                    Edge1(0) = 0.001
                    Edge1(1) = 0
                    Edge1(2) = 0
                    '*Up*
                    Edge2(0) = 0
                    Edge2(1) = 0
                    Edge2(2) = -0.001
                    'Out of screen
                    Edge3(0) = 0
                    Edge3(1) = 0.001
                    Edge3(2) = 0
                Case 3
                    'Front face
                    Edge1(0) = 0
                    Edge1(1) = 0
                    Edge1(2) = -0.001
                    '*Up*
                    Edge2(0) = 0
                    Edge2(1) = 0.001
                    Edge2(2) = 0
                    'Out of screen
                    Edge3(0) = 0.001
                    Edge3(1) = 0
                    Edge3(2) = 0
                Case 4
                    'Left face
                    Edge1(0) = -0.001
                    Edge1(1) = 0
                    Edge1(2) = 0
                    '*Up*
                    Edge2(0) = 0
                    Edge2(1) = -0.001
                    Edge2(2) = 0
                    'Out of screen
                    Edge3(0) = 0
                    Edge3(1) = 0
                    Edge3(2) = -0.001
                Case 5
                    'Down face
                    Edge1(0) = -0.001
                    Edge1(1) = 0
                    Edge1(2) = 0
                    '*Up*
                    Edge2(0) = 0
                    Edge2(1) = 0
                    Edge2(2) = 0.001
                    'Out of screen
                    Edge3(0) = 0
                    Edge3(1) = -0.001
                    Edge3(2) = 0
                Case 6
                    'Back face
                    Edge1(0) = 0
                    Edge1(1) = 0
                    Edge1(2) = 0.001
                    '*Up*
                    Edge2(0) = 0
                    Edge2(1) = -0.001
                    Edge2(2) = 0
                    'Out of screen
                    Edge3(0) = -0.001
                    Edge3(1) = 0
                    Edge3(2) = 0
            End Select
            ' The first call opens a new 3D sketch and the second, after the geometry, closes it.
            objSWModel.SketchManager.Insert3DSketch(True)
            swSketPnt = swSketN.CreatePoint(0, 0, 0)
            swSketSegment = swSketN.CreateLine(0, 0, 0, Edge1(0), Edge1(1), Edge1(2))
            swSketSegment1 = swSketN.CreateLine(0, 0, 0, Edge2(0), Edge2(1), Edge2(2))
            swSketSegment2 = swSketN.CreateLine(0, 0, 0, Edge3(0), Edge3(1), Edge3(2))
            swSketN.Insert3DSketch(True)
            ' Hiding the sketch depends on it being named "3DSketch1", which holds only while it
            ' is the first 3D sketch in the document.
            boolstatus = swModelDocExt.SelectByID2("3DSketch1", "SKETCH", 0, 0, 0, False, 0, Nothing, 0)
            objSWModel.BlankSketch()
            dp(0) = swSketPnt
            ' The sketch segments are wrapped in DispatchWrapper so they cross COM as IDispatch
            ' arrays, as CreateCoordinateSystem expects.
            dwp(0) = New DispatchWrapper(swSketSegment)
            dwp1(0) = New DispatchWrapper(swSketSegment1)
            dwp2(0) = New DispatchWrapper(swSketSegment2)
            ' A failure to create or rename the coordinate system is swallowed here, so the method
            ' still returns True with the sketch left in place.
            Try
                fm.CreateCoordinateSystem(dp(0), dwp, dwp1, dwp2).Name = Name
            Catch ex As Exception

            End Try
            objSWModel.ClearSelection2(True)
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function
#Region "Draft Board Related"
    ''' <summary>
    ''' Stores the top and bottom bitmap paths. It also clears the saved face objects and face
    ''' names, so they are not left paired with the earlier images.
    ''' </summary>
    Public Sub SetDecalImages(topBMP As String, bottomBMP As String)
        Me.topTracesBMP = topBMP
        Me.bottomTracesBMP = bottomBMP
        Me.objTopFace = Nothing
        Me.objBottomFace = Nothing
        Me.strTopFaceName = ""
        Me.strBottomFaceName = ""

    End Sub

#End Region

#Region "Compare"

#End Region
End Class
