Imports SW = SolidWorks.Interop.sldworks
Imports SWConst = SolidWorks.Interop.swconst
Imports System.Windows.Forms

Imports System.Math

Imports cwUDTDEF.Constants

Partial Public Class clsSWFunc

    ''' <summary>
    ''' model must be a part document, since it is cast to IPartDoc. matProps needs at least nine
    ''' elements: indices 3 to 6 and 8 are passed through, and dtVal takes the place of index 7.
    ''' </summary>
    Private Function CreateFeatureFromBody(model As SW.ModelDoc2, body As SW.Body2, featureName As String, matProps As Object, featureColour As Long, dtVal As Double, asSurface As Boolean) As Boolean
        Dim feat As SW.Feature, fmod As SW.ModelDoc2
        Dim nameSelections As String

        If asSurface Then
            nameSelections = "REFSURFACE"
        Else
            nameSelections = "BODYFEATURE"
        End If

        If (model Is Nothing) Or (body Is Nothing) Then
            Return False
        End If

        fmod = model
        feat = CType(fmod, SW.IPartDoc).CreateFeatureFromBody3(body, asSurface, 2)

        If (Not (feat Is Nothing)) Then

            'Success
            feat.Name = featureName

            'select
            With fmod.Extension
                ' The feature was renamed first, so it is selected by the new name. The selection
                ' type follows asSurface. SelectedFeatureProperties acts on this selection, so the
                ' select must come before it.
                .SelectByID2(feat.Name, nameSelections, 0.0, 0.0, 0.0, False, 0, Nothing, 0)
            End With

            'apply colour and Material Props
            With fmod
                Call .SelectedFeatureProperties(featureColour, matProps(3), matProps(4), matProps(5), matProps(6), dtVal, matProps(8), False, False, featureName)
            End With

            'clear selection
            fmod.ClearSelection2(True)
        End If

        Return (feat IsNot Nothing)
    End Function

    ''' <summary>
    ''' Verifies that a document is open in Solidworks
    ''' </summary>
    ''' <returns>True if a document is open, false otherwise</returns>
    ''' <remarks></remarks>
    Public Function CurrentlyOpenDocument() As Boolean
        Try

            'See if Solidworks has a doc open
            objSWModel = objSWApp.ActiveDoc

            'Make sure we get back an object
            If objSWModel Is Nothing Then
                Return False
            Else
                Return True
            End If

        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Verifies that a document is open in Solidworks
    ''' </summary>
    ''' <returns>In a part, assembly or drawing doc returns | 1 - part | | 2 - assembly | | 3 - drawing | else returns 0</returns>
    ''' <remarks></remarks>
    Public Function CurrentlyOpenDocument2() As Byte
        Try

            'See if Solidworks has a doc open
            objSWModel = objSWApp.ActiveDoc

            'Make sure we get back an object
            If objSWModel Is Nothing Then
                Return 0
            Else
                ' GetType gives 1 for a part, 2 for an assembly and 3 for a drawing. This call
                ' also stores the active document in objSWModel, which GetCustomProperty reads.
                Return objSWModel.GetType()
            End If

        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Returns False for no document, for parts and drawings, and on any error.
    ''' </summary>
    Public Function IsAssemblyViewOnly() As Boolean
        Try
            IsAssemblyViewOnly = False
            objSWModel = objSWApp.ActiveDoc

            If IsNothing(objSWModel) Then
                Return False
            End If

            If objSWModel.GetType = SWConst.swDocumentTypes_e.swDocASSEMBLY Then

                If objSWModel.IsOpenedViewOnly Then
                    IsAssemblyViewOnly = True
                End If
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function
    Public Function ShowMessage(ByVal msg As String, ByVal icon As MessageBoxIcon, ByVal btns As MessageBoxButtons) As DialogResult
        'Map the icon enumeration to that of SWconst
        Dim swIcon As SWConst.swMessageBoxIcon_e
        ' Exclamation and Hand share values with Warning and Error, so they map the same way.
        ' None, Information and Asterisk fall to the information icon.
        Select Case icon
            Case MessageBoxIcon.Warning
                swIcon = SWConst.swMessageBoxIcon_e.swMbWarning
            Case MessageBoxIcon.Question
                swIcon = SWConst.swMessageBoxIcon_e.swMbQuestion
            Case MessageBoxIcon.Error
                swIcon = SWConst.swMessageBoxIcon_e.swMbStop
            Case Else
                swIcon = SWConst.swMessageBoxIcon_e.swMbInformation
        End Select

        'Map the btns enumeration to that of SWconst
        Dim swBtns As SWConst.swMessageBoxBtn_e
        Select Case btns
            Case MessageBoxButtons.YesNo
                swBtns = SWConst.swMessageBoxBtn_e.swMbYesNo
            Case MessageBoxButtons.YesNoCancel
                swBtns = SWConst.swMessageBoxBtn_e.swMbYesNoCancel
            Case MessageBoxButtons.OK
                swBtns = SWConst.swMessageBoxBtn_e.swMbOk
            Case MessageBoxButtons.OKCancel
                swBtns = SWConst.swMessageBoxBtn_e.swMbOkCancel
            Case MessageBoxButtons.RetryCancel
                swBtns = SWConst.swMessageBoxBtn_e.swMbRetryCancel
            Case MessageBoxButtons.AbortRetryIgnore
                swBtns = SWConst.swMessageBoxBtn_e.swMbAbortRetryIgnore
        End Select

        Dim dlgResult As DialogResult
        ' A result not listed below returns DialogResult.None.
        Select Case objSWApp.SendMsgToUser2(msg, swIcon, swBtns)
            Case SWConst.swMessageBoxResult_e.swMbHitOk
                dlgResult = DialogResult.OK
            Case SWConst.swMessageBoxResult_e.swMbHitAbort
                dlgResult = DialogResult.Abort
            Case SWConst.swMessageBoxResult_e.swMbHitCancel
                dlgResult = DialogResult.Cancel
            Case SWConst.swMessageBoxResult_e.swMbHitIgnore
                dlgResult = DialogResult.Ignore
            Case SWConst.swMessageBoxResult_e.swMbHitNo
                dlgResult = DialogResult.No
            Case SWConst.swMessageBoxResult_e.swMbHitRetry
                dlgResult = DialogResult.Retry
            Case SWConst.swMessageBoxResult_e.swMbHitYes
                dlgResult = DialogResult.Yes
        End Select

        Return dlgResult

    End Function


    ''' <summary>
    ''' Returns title of currently open document (without extension)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCurrentDocName() As String
        objSWModel = objSWApp.ActiveDoc

        Try
            If (objSWModel Is Nothing) Then
                Return ""
            Else
                Return StripSuffix(objSWModel.GetTitle, ".", "")
            End If
        Catch Except As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Reads from objSWModel as last stored by CurrentlyOpenDocument, CurrentlyOpenDocument2,
    ''' IsAssemblyViewOnly or GetCurrentDocName. If no document was stored, it returns "" with
    ''' Success True.
    ''' </summary>
    Public Function GetCustomProperty(ConfigName As String, PropertyName As String, ByRef Success As Boolean) As String
        'will only get custom properties for the currently open document

        GetCustomProperty = ""

        Try
            If Not IsNothing(objSWModel) Then
                GetCustomProperty = objSWModel.GetCustomInfoValue(ConfigName, PropertyName)
            End If
            Success = True
            Return GetCustomProperty
        Catch Except As Exception
            Success = False
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Compares full paths ignoring case. Unsaved documents have no path and never match. Returns
    ''' Nothing if the file is not open.
    ''' </summary>
    Private Function GetOpenDocByFilename(fileName As String) As SW.ModelDoc2

        'Setting up the return value
        Dim swModel As SW.ModelDoc2 = Nothing
        '-------------------------------

        'Initialization of variables
        Dim intModelType As Integer = 0
        Dim strFilename As String = ""

        '-------------------------------

        If Not objSWApp Is Nothing Then

            Dim openDocs As SW.EnumDocuments2 = objSWApp.EnumDocuments2

            If Not openDocs Is Nothing Then

                '-------------------------------------------------------------------------------------------------------------------------
                'Prepare the list of documents
                openDocs.Reset()
                '-------------------------------------------------------------------------------------------------------------------------

                '-------------------------------------------------------------------------------------------------------------------------
                'First Model - If a model is not found in the list then this would be nothing
                openDocs.Next(1, swModel, intModelType)
                '-------------------------------------------------------------------------------------------------------------------------

                While Not swModel Is Nothing

                    strFilename = swModel.GetPathName

                    If Not strFilename = "" AndAlso strFilename.ToUpper = fileName.ToUpper Then

                        Return swModel

                    End If

                    'Next model
                    openDocs.Next(1, swModel, intModelType)
                    '-------------------------------------------------------------------------------------------------------------------------

                End While

            End If  'If Not openDocs Is Nothing Then

        End If  'If Not objSWApp Is Nothing Then

        Return Nothing
    End Function

    ''' <summary>
    ''' A blank sToCheck and blank entries never match. Reaching the end returns False.
    ''' </summary>
    Private Function ExistsInStringArray(sArray As String(), sToCheck As String) As Boolean
        If sToCheck = "" Then
            Return False
        End If
        If Not sArray Is Nothing Then
            For Each r In sArray
                If r <> "" Then
                    If (r.ToUpper = sToCheck.ToUpper) Then
                        Return True
                    End If
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Returns 0 when the file is not open in SolidWorks, since it is never opened here. Returns -1
    ''' when a save is requested but the document is read-only. Otherwise returns the number of
    ''' names processed, blank ones included. propertyValues must be at least as long as
    ''' propertyNames.
    ''' </summary>
    Public Function SetCustomPropertiesOfComponent(fileName As String, cfgName As String, propertyNames As String(), propertyValues As String(), saveFile As Boolean) As Integer
        'populate the custom properties of the component
        '=========================================================================================
        '1.   Find the component document if it is loaded in SW (SolidWorks)               [=]
        '2.   Fill component custom properties from the supplied names and values          [=]
        '3.   Save changes if requested                                                    [=]
        '=========================================================================================

        Dim customPropertyValue As String

        'set up variables
        Dim swModel As SW.ModelDoc2 = GetOpenDocByFilename(fileName)
        Dim i As Integer = 0
        Dim cPropsSet As Integer = 0

        If Not swModel Is Nothing Then

            '-----------------------------------------------------------------------
            'Insert all custom properties  into the configuration in SW
            For Each r In propertyNames
                customPropertyValue = propertyValues(i)
                If r <> "" Then
                    ' Existing names are matched ignoring case and overwritten. New names are
                    ' added as text properties.
                    If ExistsInStringArray(swModel.GetCustomInfoNames2(cfgName), r) Then
                        swModel.CustomInfo2(cfgName, r) = customPropertyValue
                    Else
                        swModel.AddCustomInfo3(cfgName, r, CInt(SWConst.swCustomInfoType_e.swCustomInfoText), customPropertyValue)

                    End If
                End If
                i = i + 1
            Next

            '-----------------------------------------------------------------------
            cPropsSet = i

            If saveFile Then

                If Not swModel.IsOpenedReadOnly Then
                    swModel.Save2(True)
                Else
                    cPropsSet = -1
                End If

            End If

            '-----------------------------------------------------------------------
        End If  'If Not swModel Is Nothing Then

        Return cPropsSet

    End Function

    Public Function CheckAndAddComponentConfigurations(ByRef ComponentIn As cwUDTDEF.clsComponent) As Boolean
        'function checks the local set of configurations against those added to the document
        'if any are missing they are added (from the local set)
        'named after the height value e.g. 300 for a 300 mm height component.

        'Solidworks Operations
        Dim swPartModel As SW.ModelDoc2 = Nothing
        Dim cfgNames() As String
        'get solidworks app and model

        Dim s As Boolean = objSWApp.GetDocumentVisible(1)
        Dim bOpenLocal As Boolean = False
        Dim swErrs As Long
        Dim swWarns As Long
        Dim hList As New List(Of Double)
        Try
            If Not (ComponentIn.Buildstatus = cwUDTDEF.clsBaseComponent.enmBuildStatus.NotValid) Then
                For nIdx As Integer = 0 To (ComponentIn.nInstances - 1)
                    Dim bExists As Boolean = False

                    'get instance height
                    If ComponentIn.Instances(nIdx).InstanceHeight <> 0 Then
                        Dim hgt As Double = ComponentIn.Instances(nIdx).InstanceHeight

                        For nH As Integer = 0 To (ComponentIn.ConfigValues.Count - 1)
                            ' Heights match within 0.01 mm, so 300 and 300.005 count as the same
                            ' configuration.
                            If Abs(ComponentIn.ConfigValues(nH) - hgt) < 0.01 Then
                                bExists = True
                                Exit For
                            End If
                        Next

                        If Not (bExists) Then

                            ' Two instances with the same new height are both listed here.
                            ' cfgNames is re-read after each addition, so the later entry is
                            ' checked against the configuration just created.
                            hList.Add(hgt)

                        End If

                    End If
                Next

                ' A document that is already open is used as it is, and is neither closed nor
                ' hidden afterwards. Only a document opened by this function is closed below.
                swPartModel = objSWApp.GetOpenDocumentByName(ComponentIn.CADPath)

                For nH As Integer = 0 To (hList.Count - 1)

                    'check against current component variations

                    'open the file if needed
                    If IsNothing(swPartModel) Then
                        'get the model 
                        objSWApp.DocumentVisible(False, 1)
                        swPartModel = objSWApp.OpenDoc6(ComponentIn.CADPath, 1, 1, "", swErrs, swWarns)
                        bOpenLocal = True
                    End If

                    'Get all Configurations
                    cfgNames = swPartModel.GetConfigurationNames

                    Dim bConfigFound As Boolean = False
                    '-----------------------------------------------------------------------

                    'retrieve information pertaining to each configuration
                    For i As Integer = 0 To (cfgNames.Count - 1)
                        ' Once a configuration matches the height being checked, the rest are not
                        ' shown or read.
                        If (bConfigFound) Then Exit For

                        'retrieve the solidworks configuration object
                        Dim sldCfg As SW.Configuration = swPartModel.GetConfigurationByName(cfgNames(i))

                        'show the configuration
                        swPartModel.ShowConfiguration(sldCfg.Name)

                        Dim unitTypes As Short() = swPartModel.GetUnits

                        Dim pNames(1) As String
                        Dim pVals(1) As String

                        sldCfg.GetParameters(pNames, pVals)

                        'get the height of the extrusion from the sketch (height of extension feature in solidworks is therefore more reliably retrieved from thesketch)
                        Dim paramName As String = "D1@Component_Outline"
                        paramName = paramName.ToLower
                        Dim value As Double = 0

                        'GetHeight from feature list
                        For sIdx As Integer = 0 To (pNames.Count - 1)
                            pNames(sIdx) = pNames(sIdx).ToLower
                            If pNames(sIdx) = paramName Then
                                value = Convert.ToDouble(pVals(sIdx))
                                Exit For
                            ElseIf ((pNames(sIdx).Contains("height") = True) Or pNames(sIdx).Contains("thickness") = True) Then
                                value = Convert.ToDouble(pVals(sIdx))
                                Exit For
                            End If
                        Next

                        ' A height of 0 counts as not found, so such a configuration never
                        ' matches.
                        If value <> 0 Then
                            'convert the height of the object in SolidWorks into serVision Units

                            'convert to mm
                            Select Case unitTypes(0)
                                Case 0
                                    'ok (mm)
                                    value = value
                                Case 1
                                    'centimetres
                                    value /= 0.1
                                Case 2
                                    'metres
                                    value /= 0.001
                                Case 3
                                    'inches
                                    value *= 25.4
                            End Select

                            'test if exists

                            hList(nH).ToString()
                            If Abs(value - hList(nH)) < 0.01 Then
                                'test passed
                                bConfigFound = True
                            End If

                        End If

                    Next

                    'if the configuration does not exist then add it
                    'need to also add the configuration specific
                    'custom properties into the custom properties table
                    If Not (bConfigFound) Then
                        Dim pNames(1) As String
                        Dim pVals(1) As String

                        'new configuration name is the height e.g. 100
                        Dim sldCfg As SW.Configuration = swPartModel.AddConfiguration3(hList(nH).ToString, "Height", "Comp_Height", 128)

                        'add all parameters
                        pNames(0) = "D1@Component_Outline"
                        ' The unit is written out so the value is taken as millimetres whatever
                        ' units the document uses.
                        pVals(0) = hList(nH).ToString & " mm"

                        sldCfg.SetParameters(pNames, pVals)

                        'add config specific custom properties
                        If cwOPTDEF.clsOptions.Instance.DisplayUnits = 0 Then
                            'add custom property based on metric
                            swPartModel.AddCustomInfo3(hList(nH).ToString, cwOPTDEF.clsOptions.Instance.PropCompHeight, CInt(SWConst.swCustomInfoType_e.swCustomInfoDouble), hList(nH))
                        Else
                            swPartModel.AddCustomInfo3(hList(nH).ToString, cwOPTDEF.clsOptions.Instance.PropCompHeight, CInt(SWConst.swCustomInfoType_e.swCustomInfoDouble), hList(nH) / 0.0254)
                        End If

                        ' Both lists grow together so the component now carries the new height.
                        ComponentIn.ConfigNames.Add(hList(nH).ToString)
                        ComponentIn.ConfigValues.Add(hList(nH).ToString)

                        cfgNames = swPartModel.GetConfigurationNames()

                    End If

                Next

                'add user-defined custom properties to the component
            End If
            ' Runs for NotValid components too, and saves even when no configuration was added.
            If Not swPartModel Is Nothing Then
                AddUserDefinedCustomPropertiesToComponents(ComponentIn.ID, swPartModel, ComponentIn.CADPath)
                swPartModel.Save2(True)

                If bOpenLocal Then
                    'close the document - was opened by this function
                    objSWApp.CloseDoc(ComponentIn.CADPath)
                    objSWApp.DocumentVisible(True, 1)
                End If
            Else
                'call this function anyway to get base props into the part file
                AddUserDefinedCustomPropertiesToComponents(CInt(ComponentIn.ID), Nothing, ComponentIn.CADPath)
            End If


        Catch ex As Exception
            ' A document opened by this function is closed and part visibility is switched back on.
            If bOpenLocal Then
                objSWApp.CloseDoc(ComponentIn.CADPath)
                objSWApp.DocumentVisible(True, 1)
            End If
            Return False

        End Try

        Return True
    End Function

    Public Function GetConfigurationNamesAndValues(ByRef objComponent As cwUDTDEF.clsComponent, Optional FilePath As String = "") As Boolean
        'the path is retrieved from the ComponentEntry object; if it is empty, FilePath is used
        Dim filePathToLoad As String = objComponent.CADPath
        If filePathToLoad.Trim.Length = 0 Then
            If FilePath.Trim.Length = 0 Then
                Return False
            Else
                filePathToLoad = FilePath
            End If
        End If

        Dim curDocAvail As Boolean = objSWApp.GetDocumentVisible(1)
        Dim bOpenLocal As Boolean = False
        Dim missingValueCount As Integer = 0

        Dim notDoneYet As Boolean = False

        Dim swPartModel As SW.ModelDoc2
        Dim swErrs As Long
        Dim swWarns As Long
        Dim cfgNames() As String
        Try
            'get the model 

            swPartModel = objSWApp.GetOpenDocumentByName(filePathToLoad)

            'open the file if needed
            If IsNothing(swPartModel) Then
                objSWApp.DocumentVisible(False, 1)
                swPartModel = objSWApp.OpenDoc6(filePathToLoad, 1, 1, "", swErrs, swWarns)

                ' If the file cannot be opened, nothing has been added to the component lists yet.
                If IsNothing(swPartModel) Then
                    objSWApp.DocumentVisible(curDocAvail, 1)
                    Return False
                End If
                bOpenLocal = True
            End If

            'Get all Configurations
            cfgNames = swPartModel.GetConfigurationNames

            '-----------------------------------------------------------------------

            For j As Integer = 0 To (cfgNames.Count - 1)
                ' Names are appended, not replaced, so calling twice on the same component lists
                ' each configuration twice.
                objComponent.ConfigNames.Add(cfgNames(j))
            Next

            'retrieve information pertaining to each configuration
            For i As Integer = 0 To (objComponent.ConfigNames.Count - 1)

                Dim bFound As Boolean = False

                'retrieve the solidworks configuration object
                Dim sldCfg As SW.Configuration = swPartModel.GetConfigurationByName(objComponent.ConfigNames(i))

                If notDoneYet Then
                    objComponent.ConfigValues.Add("0")
                Else

                    'show the configuration
                    swPartModel.ShowConfiguration(sldCfg.Name)

                    'find the first configuration after the missing values 
                    If (missingValueCount = 5) And (i = missingValueCount) Then
                        'Do not test for missing values any further
                        notDoneYet = True
                    End If

                    Dim unitTypes As Short() = swPartModel.GetUnits

                    Dim pNames(1) As String
                    Dim pVals(1) As String

                    sldCfg.GetParameters(pNames, pVals)
                    Dim count As Integer = sldCfg.GetParameterCount

                    'get the height of the extrusion from the sketch (height of extension feature in solidworks is therefore more reliably retrieved from thesketch)
                    Dim paramName As String = "D1@Component_Outline"
                    paramName = paramName.ToLower
                    Dim value As Double = 0

                    'GetHeight from feature list
                    For sIdx As Integer = 0 To (pNames.Count - 1)
                        Dim n As String = pNames(sIdx).ToLower
                        If n = paramName Then
                            value = Convert.ToDouble(pVals(sIdx))
                            bFound = True
                            Exit For
                        ElseIf ((n.Contains("height") = True) Or n.Contains("thickness") = True) Then
                            value = Convert.ToDouble(pVals(sIdx))
                            bFound = True
                            Exit For
                        End If
                    Next

                    If bFound Then

                        'convert the height of the object in SolidWorks into serVision Units

                        'convert to mm
                        Select Case unitTypes(0)
                            Case 0
                                'ok (mm)
                                value = value
                            Case 1
                                'centimetres
                                value /= 0.1
                            Case 2
                                'metres
                                value /= 0.001
                            Case 3
                                'inches
                                value *= 25.4
                        End Select

                        'NOW the value is in mm

                        value = Round(value, 2)

                        objComponent.ConfigValues.Add(value.ToString)

                    Else
                        ' "0" keeps ConfigValues aligned with ConfigNames for a configuration that
                        ' has no height parameter.
                        missingValueCount += 1
                        objComponent.ConfigValues.Add("0")
                    End If
                End If
            Next

            '-----------------------------------------------------------------------
            If bOpenLocal Then
                'close the document - was opened by this function
                objSWApp.CloseDoc(filePathToLoad)
                ' Restores the visibility read on entry rather than forcing it on.
                objSWApp.DocumentVisible(curDocAvail, 1)
            End If

        Catch ex As Exception
            If bOpenLocal Then
                objSWApp.CloseDoc(filePathToLoad)
                objSWApp.DocumentVisible(curDocAvail, 1)
            End If
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' If objSWPartModel is Nothing the file is opened here, and since the parameter is ByRef the
    ''' caller's variable receives the opened document. Only a document opened here is saved and
    ''' closed; a supplied one is left for the caller to save.
    ''' </summary>
    Public Function AddUserDefinedCustomPropertiesToComponents(compId As Integer, ByRef objSWPartModel As SW.ModelDoc2, PathIn As String) As Boolean
        'populate the custom properties of the component
        '=========================================================================================
        '1.   Get component custom properties from database                                [=]
        '2.   Load component document into SW (SolidWorks) if its not loaded in already    [=]
        '3.   Fill component custom properties from the database values                    [=]
        '4.   Save changes and close the document (if not already loaded)                  [=]
        '=========================================================================================

        'set up variables
        Dim customPropertyValue As String = ""
        Dim customPropertyList As New List(Of KeyValuePair(Of Integer, String))
        Dim customPropertyNameExists As Boolean = False
        Dim bOpenLocal As Boolean = False
        Try
            '-----------------------------------------------------------------------

            'get active (User-defined) custom properties from database
            customPropertyList = objDatabase.GetAllCustomProperties

            ' With no user-defined properties, nothing is opened and the function returns True.
            If (customPropertyList IsNot Nothing AndAlso customPropertyList.Count > 0) Then

                'if the input object is not supplied, open a local version
                If (IsNothing(objSWPartModel)) Then
                    'get the model 
                    objSWApp.DocumentVisible(False, 1)
                    Dim swErrs As Long
                    Dim swWarns As Long
                    objSWPartModel = objSWApp.OpenDoc6(PathIn, 1, 1, "", swErrs, swWarns)
                    bOpenLocal = True
                End If

                'insert all custom properties into the document. Overwrites existing values
                For Each r As KeyValuePair(Of Integer, String) In customPropertyList
                    customPropertyValue = objDatabase.GetCustomComponentPropertiesValue(compId, r.Key)
                    ' Called only for its Success flag, which GetCustomProperty2 sets whenever the
                    ' read does not throw.
                    GetCustomProperty2("", r.Value, objSWPartModel, customPropertyNameExists)
                    ' The flag holds only if the name is also listed among the document-level names.
                    customPropertyNameExists = customPropertyNameExists AndAlso ExistsInStringArray(objSWPartModel.GetCustomInfoNames2(""), r.Value)
                    If customPropertyNameExists Then
                        ' The empty configuration name writes document-level properties, not
                        ' configuration-specific ones.
                        objSWPartModel.CustomInfo2("", r.Value) = customPropertyValue

                    Else
                        'add custom properties by name (if not existing) and value
                        objSWPartModel.AddCustomInfo3("", r.Value, CInt(SWConst.swCustomInfoType_e.swCustomInfoText), customPropertyValue)
                    End If
                Next

                If bOpenLocal Then
                    objSWPartModel.Save2(True)
                    objSWApp.CloseDoc(PathIn)
                    objSWApp.DocumentVisible(True, 1)
                End If
            End If

        Catch ex As Exception
            If bOpenLocal Then
                objSWApp.CloseDoc(PathIn)
                objSWApp.DocumentVisible(True, 1)
            End If
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Atempts to get the requested property from the document during database submission. Document does not get attached.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCustomProperty2(ConfigName As String, PropertyName As String, ByRef objSWPartModel As SW.ModelDoc2, ByRef Success As Boolean) As String
        Dim CustomPropertyValue As String
        Try
            CustomPropertyValue = objSWPartModel.GetCustomInfoValue(ConfigName, PropertyName)
            Success = True
            Return CustomPropertyValue
        Catch Except As Exception
            Success = False
            Return ""
        End Try

    End Function
End Class
