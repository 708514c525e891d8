Imports System.IO
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports cwEDMDUDT.clsEDMDRef
Imports cwOPTDEF
Imports SolidWorks.Interop.sldworks
Imports System.ComponentModel

Imports cwPropertiesCtl
Imports cwUDTDEF
Imports SolidWorks.Interop.swconst

Partial Public Class clsSWFunc

#Region "Embedded Components Section"
    'Region of code to handle processing of components embedded in board designs
    'Attribute Instance Support

#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42106 ' Function doesn't return a value on all code paths. Are you missing a 'Return' statement?
    ''' <summary>
    ''' Only an assembly (type 2) is handled. Any other document, or an exception, returns the
    ''' default False.
    ''' </summary>
    Public Function SetSelectedItemProperties(ByRef PartName As String, ByRef PartNo As String, ByRef RefDes As String, ByRef Identifier As String) As Boolean
        Try
            objSWModel = objSWApp.ActiveDoc
            Select Case objSWModel.GetType
                Case 2  'Assembly
                    objSWAssy = objSWApp.ActiveDoc()
                    'Retrieve Properties of New Component
                    'Activate Component 
                    With CType(objSWAssy.SelectionManager(), SelectionMgr)
                        ' Selection indices start at 1, so this is the first selected object. With
                        ' nothing selected, name, number and refdes are cleared, and Identifier
                        ' keeps its value.
                        If .GetSelectedObject5(1) Is Nothing = True Then
                            PartName = ""
                            PartNo = ""
                            RefDes = ""
                            Return False
                        End If
                        Return SetComponentProperties(objSWAssy, .GetSelectedObjectsComponent2(1), PartName, PartNo, RefDes, Identifier)
                    End With
            End Select
        Catch ex As Exception
        End Try

    End Function
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42106 ' Function doesn't return a value on all code paths. Are you missing a 'Return' statement?
    Private Function SetComponentProperties(ByRef objSWAssy As SolidWorks.Interop.sldworks.AssemblyDoc, ByRef objComponent As SolidWorks.Interop.sldworks.Component2, PartName As String, PartNo As String, RefDes As String, Identifier As String) As Boolean
        'Check to see if an existing component attribute is in place
        If UpdateExistingAttribute(objSWAssy, objComponent, PartName, PartNo, RefDes, Identifier) = True Then
            Return True
        Else
            'Determine the name of component and PackageName
            Return AddComponentAttribute(objSWAssy, objComponent, PartName, PartNo, RefDes, Identifier)
        End If
    End Function
    Private Sub DefineAttributeDef()
        Dim objModDoc As ModelDoc2
        Dim CwAttr As Feature
        Dim swAtt As SolidWorks.Interop.sldworks.Attribute
        Dim swAttDefOfAttr As AttributeDef
        Dim AttrFeatName As String

        CwAttr = Nothing
        AttrFeatName = ""
        ' Reset first, so any failure below leaves Attr_None and the next caller runs this
        ' definition again.
        AttributeType = AttributeTypes.Attr_None
        Try
            Cursor.Current = Cursors.WaitCursor
            'CHECK FOR ANY PREVIOUS REGISTERED ATTRIBUTE
            objModDoc = objSWApp.ActiveDoc
            If Not objModDoc Is Nothing Then
                CwAttr = objModDoc.FirstFeature
                Do While Not CwAttr Is Nothing
                    If CwAttr.GetTypeName2.ToString = "Attribute" Then
                        swAtt = CwAttr.GetSpecificFeature2
                        swAttDefOfAttr = swAtt.GetDefinition
                        ' From here CwAttr holds the result of this command, not the attribute
                        ' feature found above. Its name decides which definition is registered. If
                        ' the command returns Nothing, reading Name throws and AttributeType stays
                        ' Attr_None.
                        CwAttr = objSWApp.Command(60020, swAttDefOfAttr)
                        AttrFeatName = CwAttr.Name
                        Exit Do
                    End If
                    CwAttr = CwAttr.GetNextFeature
                Loop
            End If
            'CHECK FOR FEATURE NAME
            If AttrFeatName = "CWX_data" Then
                swAttDef = objSWApp.DefineAttribute("CWX_data")
                swAttDef.AddParameter(AttRefDesName, swParamType_e.swParamTypeString, 0, Nothing)
                swAttDef.AddParameter(AttPartNoName, swParamType_e.swParamTypeString, 0, Nothing)
                swAttDef.AddParameter(AttPackName, swParamType_e.swParamTypeString, 0, Nothing)
                If swAttDef.Register = True Then
                    AttributeType = AttributeTypes.Attr_3Param
                Else
                    ' Reached only when "CWX_data" is in use and cannot be registered with three
                    ' parameters. The feature is renamed so the four-parameter definition can take
                    ' its place.
                    CwAttr.Name = "2010_CWX_data"
                    swAttDef2010 = objSWApp.DefineAttribute("2010_CWX_data")
                    swAttDef2010.AddParameter(AttRefDesName, swParamType_e.swParamTypeString, 0, Nothing)
                    swAttDef2010.AddParameter(AttPartNoName, swParamType_e.swParamTypeString, 0, Nothing)
                    swAttDef2010.AddParameter(AttPackName, swParamType_e.swParamTypeString, 0, Nothing)
                    swAttDef2010.AddParameter(AttIdentifier, swParamType_e.swParamTypeString, 0, Nothing)
                    If swAttDef2010.Register = True Then
                        AttributeType = AttributeTypes.Attr_4Param
                    Else
                        AttributeType = AttributeTypes.Attr_None
                    End If
                End If
            Else
                swAttDef2010 = objSWApp.DefineAttribute("2010_CWX_data")
                swAttDef2010.AddParameter(AttRefDesName, swParamType_e.swParamTypeString, 0, Nothing)
                swAttDef2010.AddParameter(AttPartNoName, swParamType_e.swParamTypeString, 0, Nothing)
                swAttDef2010.AddParameter(AttPackName, swParamType_e.swParamTypeString, 0, Nothing)
                swAttDef2010.AddParameter(AttIdentifier, swParamType_e.swParamTypeString, 0, Nothing)
                If swAttDef2010.Register = True Then
                    AttributeType = AttributeTypes.Attr_4Param
                Else
                    AttributeType = AttributeTypes.Attr_None
                End If
            End If
        Catch ex As Exception
            'Do Nothing
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42106 ' Function doesn't return a value on all code paths. Are you missing a 'Return' statement?
    Private Function AddComponentAttribute(ByRef objSWAssy As SolidWorks.Interop.sldworks.AssemblyDoc, ByRef CurrentComponent As SolidWorks.Interop.sldworks.Component2, PackageName As String, PartNo As String, RefDes As String, Identifier As String) As Boolean
        Dim swAtt As SolidWorks.Interop.sldworks.Attribute = Nothing
        Dim baseAttName As String = "CWX"
        Dim AttName As String = ""
        Try
            'Add relavent attribute information
            'Check that the attribute has been defined
            If AttributeType = AttributeTypes.Attr_None Then DefineAttributeDef()
            ' If the definition still cannot be registered, nothing is written and the function
            ' still returns True.
            If AttributeType > AttributeTypes.Attr_None Then
                ' Tries CWX_0, CWX_1, … until an instance is created, and stops when a name not in
                ' use still gives no instance. AttID is class-level and is
                ' incremented after every attempt, including the successful one. Example: AttID 3,
                ' CWX_3 fails, CWX_4 succeeds, so AttID ends at 5 and the next call starts at
                ' CWX_5.
                Do Until swAtt IsNot Nothing
                    AttName = baseAttName + "_" + CStr(AttID)
                    If (AttributeType = AttributeTypes.Attr_4Param) Then
                        swAtt = swAttDef2010.CreateInstance5(objSWAssy, CurrentComponent, AttName, 1, 1)
                    Else
                        swAtt = swAttDef.CreateInstance5(objSWAssy, CurrentComponent, AttName, 1, 1)
                    End If
                    AttID += 1
                    If swAtt Is Nothing AndAlso CType(objSWAssy, ModelDoc2).FeatureByName(AttName) Is Nothing Then Return False
                Loop
                AttRefDesValue = swAtt.GetParameter(AttRefDesName)
                If RefDes <> "" Then
                    AttRefDesValue.SetStringValue2(RefDes, swInConfigurationOpts_e.swAllConfiguration, "")
                    'Add refdes to instance
                    If swVersion > 17 Then 'Not supported for version 17 without service pack 4
                        ' Only an empty component reference is filled; an existing one is kept.
                        If CurrentComponent.ComponentReference = "" Then
                            CurrentComponent.ComponentReference = RefDes
                        End If
                    End If
                End If
                AttPartNoValue = swAtt.GetParameter(AttPartNoName)
                If PartNo <> "" Then AttPartNoValue.SetStringValue2(PartNo, swInConfigurationOpts_e.swAllConfiguration, "")
                AttPackValue = swAtt.GetParameter(AttPackName)
                If PackageName <> "" Then AttPackValue.SetStringValue2(PackageName, swInConfigurationOpts_e.swAllConfiguration, "")


                If (AttributeType = AttributeTypes.Attr_4Param) Then
                    AttIdentifierValue = swAtt.GetParameter(AttIdentifier)
                    If Identifier <> "" Then AttIdentifierValue.SetStringValue2(Identifier, swInConfigurationOpts_e.swAllConfiguration, "")
                End If
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42106 ' Function doesn't return a value on all code paths. Are you missing a 'Return' statement?
    Public Function UpdateComponentRefDes(ByRef objRevisions As cwUDTDEF.clsECADRevisions, ByRef ObjDictionary As Dictionary(Of String, String)) As Boolean
        ' An empty dictionary or a non-assembly document returns False without touching the model.
        ' Only board 0 of the latest revision is searched.
        If ObjDictionary.Count = 0 Then Return False
        If CurrentlyOpenDocument2() <> swDocumentTypes_e.swDocASSEMBLY Then Return False
        Try
            objSWAssy = CType(objSWApp.ActiveDoc, AssemblyDoc)
            'Iterate through the dictionary
            For Each Items In ObjDictionary
                'Details
                Dim key As String = Items.Key
                Dim value As String = Items.Value

                'Start his pack of code to give the new property revision option
                'This function will update the refdes for every instance of component found in model
                'That follow the correct pack section
                Dim blnFound As Boolean = False
                For i As Integer = 0 To objRevisions.latest.objECAD.Boards(0).nComponents - 1
                    ' Components are scanned in order only while their build status is
                    ' blnCADEXISTS. The first component without it ends the search for this
                    ' refdes, and so does the first matching instance.
                    If (blnFound Or objRevisions.latest.objECAD.Boards(0).Components(i).Buildstatus <> clsBaseComponent.enmBuildStatus.blnCADEXISTS) Then Exit For
                    For x As Integer = 0 To objRevisions.latest.objECAD.Boards(0).Components(i).nInstances - 1
                        If objRevisions.latest.objECAD.Boards(0).Components(i).Instances(x).RefDes = value Then
                            Dim fullPath As String = objRevisions.latest.objECAD.Boards(0).Components(i).CADPath
                            If fullPath.Length > 0 Then
                                ' Get Filename
                                Dim findChar As Char = IO.Path.DirectorySeparatorChar
                                ' Instance names are file name without extension plus "-" plus the
                                ' one-based instance number. Example: CADPath
                                ' "C:\lib\R0603.SLDPRT", x = 0 gives "R0603-1". A file name with
                                ' no "." makes Index -1, Substring throws and the whole update
                                ' returns False.
                                Dim newFullName As String = fullPath.Substring(fullPath.LastIndexOf(findChar) + 1)
                                Dim Index As Integer = -1
                                Index = newFullName.LastIndexOf(".")
                                Dim filePath As String = newFullName.Substring(0, Index)
                                filePath = filePath & "-" & (x + 1).ToString
                                Dim compInstance = objSWAssy.GetComponentByName(filePath)
                                If Not IsNothing(compInstance) Then
                                    'Write refdes to instance property
                                    compInstance.ComponentReference = value
                                End If
                            End If
                            ' Set even when CADPath is empty or no component has that name, so one
                            ' refdes is applied to at most one instance.
                            blnFound = True
                            Exit For
                        End If
                    Next
                Next
            Next
            ' Rebuilds once after all refdes writes, and only when none of them threw.
            RebuildAssembly()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    Private Function UpdateExistingAttribute(ByRef objSWAssy As SolidWorks.Interop.sldworks.AssemblyDoc, ByRef objComponent As SolidWorks.Interop.sldworks.Component2, PartName As String, PartNo As String, RefDes As String, Identifier As String) As Boolean
        Dim swAtt As SolidWorks.Interop.sldworks.Attribute = Nothing
        Dim i As Long = 0
        Try
            'Update attribute with Package name part no if they have been supplied
            Do While (swAtt Is Nothing And i < 2)
                If AttributeType = AttributeTypes.Attr_4Param Then
                    swAtt = objComponent.FindAttribute(swAttDef2010, i)
                Else
                    swAtt = objComponent.FindAttribute(swAttDef, i)
                End If
                i = i + 1
            Loop
            If swAtt Is Nothing Then Return False

            ' And, not AndAlso, so all four state queries run. An attribute in any of these states
            ' counts as missing, and SetComponentProperties then adds a new one.
            If (Not swAtt.GetEntityState(swAssociatedEntityStates_e.swIsEntityInvalid) And Not swAtt.GetEntityState(swAssociatedEntityStates_e.swIsEntitySuppressed) And _
            Not swAtt.GetEntityState(swAssociatedEntityStates_e.swIsEntityAmbiguous) And Not swAtt.GetEntityState(swAssociatedEntityStates_e.swIsEntityDeleted)) Then

                AttRefDesValue = swAtt.GetParameter(AttRefDesName)
                If RefDes <> "" Then
                    AttRefDesValue.SetStringValue2(RefDes, swInConfigurationOpts_e.swAllConfiguration, "")
                    'Add refdes to instance
                    If swVersion > 17 Then 'Not supported for version 17 without service pack 4
                        ' Unlike AddComponentAttribute, an existing component reference is
                        ' overwritten when it differs.
                        If objComponent.ComponentReference <> RefDes Then objComponent.ComponentReference = RefDes
                    End If
                End If

                If AttributeType = AttributeTypes.Attr_4Param Then
                    AttIdentifierValue = swAtt.GetParameter(AttIdentifier)
                    If Identifier <> "" Then AttIdentifierValue.SetStringValue2(Identifier, swInConfigurationOpts_e.swAllConfiguration, "")
                End If

                ' If this returns Nothing, the property writes below are skipped. The attribute
                ' values above are already written by then.
                Dim objModDoc As ModelDoc2 = objComponent.GetModelDoc2
                If PartName <> "" AndAlso objModDoc IsNot Nothing Then
                    ' The property is deleted first so the add writes a fresh text property
                    ' instead of meeting an existing one.
                    objModDoc.DeleteCustomInfo2("", "CW_Name")
                    objModDoc.AddCustomInfo3("", "CW_Name", CInt(swCustomInfoType_e.swCustomInfoText), PartName)
                    Call SetSaveFlag(objModDoc)
                End If

                If PartNo <> "" AndAlso objModDoc IsNot Nothing Then
                    objModDoc.DeleteCustomInfo2("", "CW_Number")
                    objModDoc.AddCustomInfo3("", "CW_Number", CInt(swCustomInfoType_e.swCustomInfoText), PartNo)
                    Call SetSaveFlag(objModDoc)
                End If
                Return True
            Else
                Return False
            End If
        Catch
            Return False
        End Try
        Return False
    End Function
    Private Function GetComponentAttribute(ByRef CurrentComponent As SolidWorks.Interop.sldworks.Component2, ByRef PackageName As String, ByRef PartNo As String, ByRef RefDes As String, ByRef Identifier As String) As Boolean
        Dim swAtt As SolidWorks.Interop.sldworks.Attribute = Nothing
        Dim i As Integer = 0
        Try
            'CHECK IF CWX ATTRIBUTES ARE DEFINED
            If AttributeType = AttributeTypes.Attr_None Then DefineAttributeDef()
            Dim objModDoc As ModelDoc2 = CurrentComponent.GetModelDoc2
            ' Returns False before any output is assigned.
            If IsNothing(objModDoc) Then Return False
            ' Custom properties on the model take precedence. Attribute values below only fill the
            ' outputs still empty.
            PackageName = objModDoc.GetCustomInfoValue("", "CW_Name")
            PartNo = objModDoc.GetCustomInfoValue("", "CW_Number")

            Do While swAtt Is Nothing And i < 2
                If AttributeType = AttributeTypes.Attr_4Param Then
                    swAtt = CurrentComponent.FindAttribute(swAttDef2010, i)
                Else
                    swAtt = CurrentComponent.FindAttribute(swAttDef, i)
                End If
                i = i + 1
            Loop
            If Not swAtt Is Nothing Then
                'Check that the state is ok for reading
                If (Not swAtt.GetEntityState(swAssociatedEntityStates_e.swIsEntityInvalid) And _
                Not swAtt.GetEntityState(swAssociatedEntityStates_e.swIsEntitySuppressed) And _
                Not swAtt.GetEntityState(swAssociatedEntityStates_e.swIsEntityAmbiguous) And _
                Not swAtt.GetEntityState(swAssociatedEntityStates_e.swIsEntityDeleted)) Then
                    'Cycle through the definition parameters
                    'Get RefDes from swAtt RefDes
                    AttRefDesValue = swAtt.GetParameter(AttRefDesName)
                    AttPartNoValue = swAtt.GetParameter(AttPartNoName)
                    AttPackValue = swAtt.GetParameter(AttPackName)
                    AttIdentifierValue = swAtt.GetParameter(AttIdentifier)
                    RefDes = AttRefDesValue.GetStringValue()
                    'v2.3.2
                    If CurrentComponent.ComponentReference <> "" Then
                        RefDes = CurrentComponent.ComponentReference
                    Else
                        If clsOptions.Instance.IgnoreWithoutRefDes Then
                            RefDes = ""
                        End If
                    End If

                    If PackageName = "" Then PackageName = AttPackValue.GetStringValue()
                    If PartNo = "" Then
                        PartNo = AttPartNoValue.GetStringValue()
                    End If
                    If AttributeType = AttributeTypes.Attr_4Param Then
                        Identifier = AttIdentifierValue.GetStringValue()
                    End If
                    ' True only when a readable attribute was found. Otherwise the result is False
                    ' even though PackageName, PartNo and possibly RefDes were already set.
                    Return True
                Else
                    Return False
                End If
            Else
                'RefDes may still exist on component
                '2.3.2
                If CurrentComponent.ComponentReference <> "" Then
                    RefDes = CurrentComponent.ComponentReference
                Else
                    If clsOptions.Instance.IgnoreWithoutRefDes Then
                        RefDes = ""
                    End If
                End If

            End If
        Catch
            Return False
        End Try

        Return False
    End Function
    Private Sub SetSaveFlag(modDoc As SolidWorks.Interop.sldworks.ModelDoc2)
        ' The save flag is set only for documents whose file is not marked read-only.
        If IsReadOnly(modDoc) = False Then modDoc.SetSaveFlag()
    End Sub
    Private Function IsReadOnly(modDoc As SolidWorks.Interop.sldworks.ModelDoc2) As Boolean
        Dim strPathName As String
        strPathName = modDoc.GetPathName
        Try
            If strPathName IsNot Nothing Then
                ' For an unsaved document the path is empty, GetAttributes throws, and the
                ' document counts as not read-only.
                Return (File.GetAttributes(strPathName) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly
            End If

        Catch ex As Exception
        End Try

        Return False
    End Function
#End Region

#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42106 ' Function doesn't return a value on all code paths. Are you missing a 'Return' statement?
    Private Sub GetECADComponentDetails(FeatureName As String, ByVal objComponent As Object, ByRef CompName As String, ByRef CompNumber As String, ByRef refDes As String, ByRef Identifier As String)
        Dim FeatureCompName As String = ""
        Dim FeatureCompNumber As String = ""
        If Not objComponent Is Nothing Then
            'Get Component Name and Number if CWX Attribute have been set
            GetComponentAttribute(objComponent, CompName, CompNumber, refDes, Identifier)
        End If

        'Get part name from feature Name if not defined by name attribute
        GetComponentDetailsFromSWName(FeatureName, FeatureCompName, FeatureCompNumber)
        If CompName = "" Then CompName = FeatureCompName
        If CompNumber = "" Then CompNumber = FeatureCompNumber


    End Sub
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42106 ' Function doesn't return a value on all code paths. Are you missing a 'Return' statement?

#Region "Current assembly Alignment States"
    Public Function SetCurrentAssyAlignment(AlignmentIn As Byte) As Boolean
        objSWModel = objSWApp.ActiveDoc
        If objSWModel Is Nothing Then Return False
        ' Stored as the CW_Orientation custom property of the active document and read back by
        ' GetCurrentAssyAlignment.
        Return SetCustomProperty("", "CW_Orientation", AlignmentIn)
    End Function
    Public Function GetCurrentAssyAlignment() As Byte
        Dim vLookRtn As Boolean
        Dim AlignmentStr As String = ""
        Dim AlignmentIn As Byte = 0
        Try
            If Not objSWModel Is Nothing Then
                ' Lightweight components are resolved before the property is read.
                If objSWModel.GetType = swDocumentTypes_e.swDocASSEMBLY Then objSWModel.ResolveAllLightWeightComponents(False)
                AlignmentStr = GetCustomProperty("", "CW_Orientation", vLookRtn)

                If AlignmentStr = "" Then
                    AlignmentIn = cwUDTDEF.clsECADRevisions.enmAlignment.notDefined
                Else
                    ' A non-numeric value or one above 255 makes CByte throw, giving notDefined.
                    ' Example: "3" gives 3, "300" gives notDefined.
                    AlignmentIn = CByte(AlignmentStr)
                End If
                If vLookRtn = False Then AlignmentIn = cwUDTDEF.clsECADRevisions.enmAlignment.notDefined
            End If
        Catch
            AlignmentIn = cwUDTDEF.clsECADRevisions.enmAlignment.notDefined
        End Try

        Try
            'PDM may obscure this, if it can not find it via getcontainingdoc
            ' so ignore if a value has been found via getcontainingdoc
            If AlignmentIn = cwUDTDEF.clsECADRevisions.enmAlignment.notDefined Then
                objSWModel = GetActiveModelDoc2()
                If Not objSWModel Is Nothing Then
                    If objSWModel.GetType = swDocumentTypes_e.swDocASSEMBLY Then objSWModel.ResolveAllLightWeightComponents(False)
                    AlignmentStr = GetCustomProperty("", "CW_Orientation", vLookRtn)
                    If AlignmentStr = "" Then
                        AlignmentIn = cwUDTDEF.clsECADRevisions.enmAlignment.notDefined
                    Else
                        AlignmentIn = CByte(AlignmentStr)
                    End If
                    If vLookRtn = False Then AlignmentIn = cwUDTDEF.clsECADRevisions.enmAlignment.notDefined
                End If
            End If

            Return AlignmentIn

        Catch ex As Exception
            Return cwUDTDEF.clsECADRevisions.enmAlignment.notDefined
        End Try

    End Function
#End Region

#Region "Wizard Form Handling Section"
    Public Event WizardCompleted As WizardCompletedEventHandler

#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42106 ' Function doesn't return a value on all code paths. Are you missing a 'Return' statement?
    Public Function ShowExportWizard(alignmentPromptOnly As Boolean, Optional IsSourceProstepEDMD As Boolean = False) As Boolean
        Dim bytesData(5) As String
        Try
            objSWModel = objSWApp.ActiveDoc
            If objSWModel Is Nothing Then Return False
            ' A pane already created is reused; no second pane is made.
            If TaskPaneAdded = True Then Return True

            ' For an EDMD source the wizard is skipped unless UseNewIDX3Project is set and
            ' SelectBoardFace is non-zero. A skipped wizard still raises WizardCompleted and
            ' returns True, so callers continue as if the user had finished it.
            If IsSourceProstepEDMD = True And (clsOptions.Instance.UseNewIDX3Project = True And clsOptions.Instance.SelectBoardFace) = 0 Then
                RaiseEvent WizardCompleted()
                Return True
            End If

            'If The current document selected is an existing assembly then skip the options selection process
            If objSWModel.GetType = swDocumentTypes_e.swDocASSEMBLY And GetCurrentAssyAlignment() <> 0 And FoundBoardComponent() = True And clsOptions.Instance.SelectBoardFace = 0 Then
                RaiseEvent WizardCompleted()
                Return True
            End If

            'Get the bitmap data from the assembly of the addin
            Dim TaskpaneAssembly As System.Reflection.Assembly
            ' One embedded bitmap per size, in ascending order 20 to 128. bytesData(5) gives the
            ' six elements 0 to 5.
            Dim bitmapHandler As New SolidWorksTools.File.BitmapHandler
            TaskpaneAssembly = System.Reflection.Assembly.GetAssembly(Me.GetType)
            bytesData(0) = bitmapHandler.CreateFileFromResourceBitmap("swCADFunc.FeatureManager_20.png", TaskpaneAssembly)
            bytesData(1) = bitmapHandler.CreateFileFromResourceBitmap("swCADFunc.FeatureManager_32.png", TaskpaneAssembly)
            bytesData(2) = bitmapHandler.CreateFileFromResourceBitmap("swCADFunc.FeatureManager_40.png", TaskpaneAssembly)
            bytesData(3) = bitmapHandler.CreateFileFromResourceBitmap("swCADFunc.FeatureManager_64.png", TaskpaneAssembly)
            bytesData(4) = bitmapHandler.CreateFileFromResourceBitmap("swCADFunc.FeatureManager_96.png", TaskpaneAssembly)
            bytesData(5) = bitmapHandler.CreateFileFromResourceBitmap("swCADFunc.FeatureManager_128.png", TaskpaneAssembly)

            'Create the taskpane
            Dim TaskPaneTitle As String = cwLanguage.clsLanguage.langStr(1727)
            swTaskPane = objSWApp.CreateTaskpaneView3(bytesData, TaskPaneTitle)
            ' TaskPaneAdded stays False here, so a later call tries to create the pane again.
            If swTaskPane Is Nothing Then Return True

            'Create an instance of the user control
            objExpWizard = New ctlExportWizard
            ' Reading Handle creates the control's window, which the task pane then hosts.
            swTaskPane.DisplayWindowFromHandlex64(objExpWizard.Handle.ToInt64)

            AttachTaskPaneEventHandlers()

            'Get components for selection 
            Dim RefList As New List(Of String)
            ' Refdes values are de-duplicated, keeping the order of first occurrence. An empty
            ' list falls back to scanning the assembly.
            If (RefDesList.Count > 0) Then 'ShowExportWizard function shared in both swCADFuncPlugin as well as swCADFuncAddin
                For Each Item In RefDesList
                    If Not RefList.Contains(Item.RefDes1) Then
                        RefList.Add(Item.RefDes1)
                    End If
                Next
            Else
                GetComponentsRefDesList(RefList)
            End If

            'Effectively component Import
            objExpWizard.InitialiseControl(objSWApp, objSWModel, alignmentPromptOnly, RefList)
            'Cycle through and show the relavent controls'
            objExpWizard.ShowPage(1, True)
            Dim clientRect As RECT
            If Not swTaskPane Is Nothing AndAlso GetClientRect(CType(swTaskPane.GetTaskpaneViewWndx64(), IntPtr), clientRect) Then
                ' GetClientRect API gives you the inner size of the window and excludes its borders.
                Dim width As Integer = clientRect.Right - clientRect.Left
                Dim height As Integer = clientRect.Bottom - clientRect.Top
                objExpWizard.Size = New Size(width, height)
            End If
            ' Set only after the pane is fully built; an exception on the way leaves it False.
            TaskPaneAdded = True
            Return True
        Catch
            Return False
        End Try
    End Function
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42106 ' Function doesn't return a value on all code paths. Are you missing a 'Return' statement?
#End Region
End Class
