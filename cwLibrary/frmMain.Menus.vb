' Menu handlers and helpers for the main component library form. They change the component
' database through objDatabase, rebuild ComponentList with BuildComponentList, and then clone
' every item into copyOfComponentList so that the two lists stay in step. The clsOptions flags
' decide whether a path runs desktop-only or with the platform. On the platform path, a component
' whose swDocID is "Temp" is a record that still has to be saved to the platform. Uploads and the
' desktop-to-3DEXPERIENCE import save local CAD files through clsSWFunc, read back a PLM ID and
' write it into the component record. AddMode and EditMode are shared flags: the New and Edit
' menus set them and UpdateDatabase clears them.
Imports System.IO
Imports cwOPTDEF
Imports cwLanguage.clsLanguage

Partial Public Class frmMain
    Inherits DevComponents.DotNetBar.Office2007Form

#Region "Private Member Variables"

#End Region


#Region "Functions"

    ''' <summary>
    ''' Deletes unreferenced components and refreshes both lists. It returns False if the user does
    ''' not answer Yes or if an exception occurs, and True otherwise, even when nothing was deleted.
    ''' Passing MsgPrompt as False skips the confirmation.
    ''' </summary>
    Private Function RemoveUnrefComps(MsgPrompt As Boolean) As Boolean

        Dim blnBool As Boolean
        Dim lngCount As Integer = 0

        Try

            Cursor = Cursors.WaitCursor

            'ask user what to do
            If MsgPrompt = True Then
                ' Both No and Cancel abort. The cursor is reset here and again in Finally.
                If MessageBox.Show(langStr(343), AppName, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question) <> DialogResult.Yes Then
                    Cursor = Cursors.Default
                    Return False
                End If
            End If

            For Each li_Item As ListViewItem In ComponentList.Items
                ' With neither platform option set, an item counts as unreferenced when its list
                ' icon index is 2. With either option set, the decision comes from trying to
                ' download the component's file.
                If Not clsOptions.Instance.IsSwXDotWorks And Not clsOptions.Instance.Is3DEXPConnector Then
                    If li_Item.ImageIndex = 2 Then
                        'if we get this far we can delete the unreferenced component from the database
                        blnBool = objDatabase.DeleteComponent(CInt(li_Item.Tag))
                        If blnBool = True Then lngCount += 1
                    End If
                Else
                    ' The download is only attempted for a component that was looked up
                    ' successfully.
                    Dim component = objDatabase.GetComponent(CInt(li_Item.Tag), blnBool, "")
                    If blnBool Then
                        Dim filePath = ""
                        blnBool = swCADFunc.clsSWFunc.Instance().DownloadFileFromPlatform(component.swDocID, filePath)
                        ' The record is deleted only when the download call returns True and the
                        ' returned file path is empty after trimming.
                        If blnBool And filePath.Trim Is String.Empty Then
                            blnBool = objDatabase.DeleteComponent(CInt(li_Item.Tag))
                            If blnBool Then lngCount += 1
                        End If
                    End If
                End If
            Next

            ' The summary appears only if at least one record was removed; for example, three
            ' deletions pass "3" into string 344.
            If lngCount > 0 Then
                MessageBox.Show(langStr(344, lngCount.ToString), AppName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

            'rebuild the lists
            BuildComponentList(False)
            ' Items are cloned because a ListViewItem can belong to only one ListView at a time.
            ' Adding the originals to the copy would fail.
            copyOfComponentList.Items.Clear()
            For Each li_Item As ListViewItem In ComponentList.Items
                lvItemClone = CType(li_Item.Clone, ListViewItem)
                copyOfComponentList.Items.Add(lvItemClone)
            Next

            ' With items present, the first item is selected and the property buttons are enabled.
            ' An empty list clears the detail control and disables them.
            If ComponentList.Items.Count > 0 Then
                ComponentList.Items.Item(0).Selected = True
                ctlComponent.EnableAddNewCustomPropertyButton(True)
                ctlComponent.EnableDeleteCustomPropertyButton(True)
                ctlComponent.EnableEditPropertyButton(True)
            Else
                ctlComponent.ClearControl()
                ctlComponent.EnableAddNewCustomPropertyButton(False)
                ctlComponent.EnableDeleteCustomPropertyButton(False)
                ctlComponent.EnableEditPropertyButton(False)
            End If

            Return True

        Catch ex As Exception
            MessageBox.Show(langStr(345, AppName) & " " & ex.ToString, AppName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        Finally
            Cursor = Cursors.Default
        End Try

    End Function


    ''' <summary>
    ''' Copies the component's properties into the CAD file. The first writer's result decides the
    ''' outcome: a positive result returns the number of names written, and -1 shows a warning and
    ''' returns -1. Any other result falls back to clsSWDocument and returns that call's result. A
    ''' Nothing component or Nothing Properties returns -1 without calling either writer.
    ''' </summary>
    Public Shared Function UpdateCustomProperties(objComponentIn As cwUDTDEF.clsComponent) As Integer

        Dim intReturnValue As Integer = -1
        Dim arPropNames() As String = Nothing
        Dim arPropVals() As String = Nothing
        Dim lngCount As Integer = 0

        If objComponentIn IsNot Nothing Then
            If objComponentIn.Properties Is Nothing = False Then

                For Each objProp As cwUDTDEF.clsProperty In objComponentIn.Properties
                    If objProp.Name <> "" Then
                        ' Both arrays grow by one for each kept property, so a name and its value
                        ' share an index. For example, properties named "A", "" and "B" fill
                        ' indices 0 and 1 with A and B. If every name is empty, both arrays stay
                        ' Nothing.
                        Array.Resize(arPropNames, lngCount + 1)
                        Array.Resize(arPropVals, lngCount + 1)
                        ' Each library property name is mapped to its CAD property name before
                        ' writing.
                        arPropNames(lngCount) = clsOptions.Instance.GetSWPropertyNameByPropertyName(objProp.Name, False)
                        arPropVals(lngCount) = objProp.Value
                        lngCount += 1
                    End If
                Next

                intReturnValue = swCADFunc.clsSWFunc.Instance().SetCustomPropertiesOfComponent(objComponentIn.CADPath, "", arPropNames, arPropVals, True)

                If intReturnValue > 0 Then
                    Return arPropNames.Count
                ElseIf intReturnValue = -1 Then
                    MessageBox.Show(langStr(1918), langStr(1919), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return intReturnValue
                Else
                    ' Fallback writer, used only when the first call returned neither a positive
                    ' value nor -1.
                    intReturnValue = swDocManger.clsSWDocument.Instance.SetCustomProperties(objComponentIn.CADPath, arPropNames, arPropVals)
                    If intReturnValue = -1 Then
                        MessageBox.Show(langStr(1917), langStr(1919), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                End If

            End If
        End If

        Return intReturnValue

    End Function

    ''' <summary>
    ''' Saves the component shown in the detail control. A new record is added when AddMode is set
    ''' or the ID is empty; otherwise the existing record is updated. Invalid details end the method
    ''' before anything is changed, so the edit window stays enabled.
    ''' </summary>
    Private Sub UpdateDatabase(ByRef objComponentIn As cwUDTDEF.clsComponent)

        Try

            If ctlComponent.ValidateComponentDetails = False Then
                Exit Sub
            End If

            ' The edit window is disabled before the write, because from this point on the method
            ' commits the change.
            EnableEditWindow(False)

            Dim blnBool As Boolean
            If AddMode = True Or objComponentIn.ID = "" Then
                blnBool = objDatabase.AddComponent(objComponentIn)
                If blnBool = True Then
                    ' After an add, the whole list is rebuilt so the new row appears, and the add
                    ' flag is cleared before ShowDetails runs.
                    BuildComponentList(False)
                    AddMode = False
                    ShowDetails()
                End If
            Else
                ' In the update branch, the list row is found by objEditedComponent.ID and
                ' refreshed from objEditedComponent, not from the parameter.
                blnBool = objDatabase.UpdateComponent(CInt(objComponentIn.ID), objComponentIn)
                'set default value for ListviewItem
                Dim listviewitem As ListViewItem = Nothing
                For i As Integer = 0 To ComponentList.Items.Count - 1
                    'check each ID of the items if it is identical
                    If ComponentList.Items(i).Tag.ToString = objEditedComponent.ID Then
                        listviewitem = ComponentList.Items(i)
                        'break the loop if the correct listview item is found
                        Exit For
                    End If
                Next
                'only if the Listviewitem is identified refresh the data
                If listviewitem IsNot Nothing Then
                    RefreshComponentListItem(listviewitem, objEditedComponent, True)
                End If
            End If

            'exit add mode
            AddMode = False
            EditMode = False

            'reassign objComponentsFromDatabase array so it has the new item
            If ComponentList.Items.Count = 0 Then
                'do nothing
            Else
                ' The copy's entry for the selected row is replaced with a fresh clone, matched by
                ' Tag, so copyOfComponentList shows the edited values.
                If ComponentList.SelectedItems.Count > 0 Then
                    Dim lvItemToClone As ListViewItem = ComponentList.SelectedItems(0)
                    For i As Integer = 0 To copyOfComponentList.Items.Count - 1
                        If lvItemToClone.Tag.Equals(copyOfComponentList.Items(i).Tag) Then
                            copyOfComponentList.Items(i).Remove()
                            copyOfComponentList.Items.Add(CType(lvItemToClone.Clone, ListViewItem))
                        End If
                    Next
                End If
            End If
            ' The cached component array is fetched again so that it includes the added or changed
            ' record.
            objComponentsFromDatabase = objDatabase.GetAllComponents(blnBool)

        Catch exp As Exception
            MessageBox.Show(langStr(361, AppName, exp.ToString), AppName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

    End Sub
#End Region

#Region "Menu Events"

    ''' <summary>
    ''' Sets which File menu items are enabled as the menu opens. Both upload items are always
    ''' enabled. Open needs exactly one selected item whose icon index is not 2, the same index
    ''' RemoveUnrefComps treats as unreferenced. Edit needs exactly one selected item. Delete needs
    ''' any selection.
    ''' </summary>
    Private Sub mnuFile_Click(sender As Object, e As EventArgs) Handles mnuFile.Click

        mnuUpload.Enabled = True
        mnuUploadComp.Enabled = True

        'if nothing is selected, then disable all menu commands
        If ComponentList.SelectedItems.Count = 0 Then
            mnuOpen.Enabled = False
            mnuEdit.Enabled = False
            mnuDelete.Enabled = False
            Exit Sub
        End If

        'if only 1 component is selected, then we can open and edit it
        If ComponentList.SelectedItems.Count = 1 Then
            If ComponentList.SelectedItems(0).ImageIndex = 2 Then
                mnuOpen.Enabled = False
            Else
                mnuOpen.Enabled = True
            End If
            mnuEdit.Enabled = True
        Else
            mnuOpen.Enabled = False
            mnuEdit.Enabled = False
        End If

        'if we get this far then we can delete the items
        mnuDelete.Enabled = True

    End Sub

    Private Sub mnuOpen_Click(sender As Object, e As EventArgs) Handles mnuOpen.Click

        OpenComponent()

    End Sub

    ''' <summary>
    ''' Enters add mode with an empty detail control, so UpdateDatabase will take the AddComponent
    ''' path.
    ''' </summary>
    Private Sub mnuNew_Click(sender As Object, e As EventArgs) Handles mnuNew.Click

        AddMode = True
        EditMode = False

        ctlComponent.ClearControl()
        EnableEditWindow(True)

    End Sub

    ''' <summary>
    ''' Imports components from a folder. The cached array is refreshed only if the import succeeds,
    ''' but the list is always rebuilt and copied.
    ''' </summary>
    Private Sub mnuAddExisting_Click(sender As Object, e As EventArgs) Handles mnuAddExisting.Click

        Dim blnBool As Boolean

        blnBool = ImportFromFolder2()

        If blnBool = True Then
            objComponentsFromDatabase = objDatabase.GetAllComponents(blnBool)
        End If

        BuildComponentList(True)

        copyOfComponentList.Items.Clear()
        For Each li_Item As ListViewItem In ComponentList.Items
            lvItemClone = CType(li_Item.Clone, ListViewItem)
            copyOfComponentList.Items.Add(lvItemClone)
        Next

    End Sub

    ''' <summary>
    ''' Enters edit mode. UpdateDatabase will then update the record in place unless its ID is
    ''' empty.
    ''' </summary>
    Private Sub mnuEdit_Click(sender As Object, e As EventArgs) Handles mnuEdit.Click

        AddMode = False
        EditMode = True

        EnableEditWindow(True)

    End Sub

    Private Sub mnuDelete_Click(sender As Object, e As EventArgs) Handles mnuDelete.Click

        If ComponentList.SelectedItems.Count > 0 Then DeleteSelectedComponents()

    End Sub

    Private Sub mnuExit_Click(sender As Object, e As EventArgs) Handles mnuExit.Click

        Close()

    End Sub

    ''' <summary>
    ''' Both upload menu items run the same routine.
    ''' </summary>
    Private Sub mnuUploadComp_Click(sender As Object, e As EventArgs) Handles mnuUploadComp.Click
        UploadComponentsToPlatform()
    End Sub

    Private Sub mnuUpload_Click(sender As Object, e As EventArgs) Handles mnuUpload.Click
        UploadComponentsToPlatform()
    End Sub

    ''' <summary>
    ''' Saves offline components to the platform. It requires the stored 3DEXPERIENCE state to be
    ''' LoggedIn; otherwise it warns and returns. Only components whose swDocID is "Temp" and whose
    ''' CAD file exists are saved.
    ''' </summary>
    Private Sub UploadComponentsToPlatform()

        Dim state = swCADFunc.clsSWFunc.Instance().GetSW3DExperienceState()
        Dim componentTable = swCADFunc.clsSWFunc.Instance.GetComponentTableName()
        If clsOptions.Instance.SW3DExperienceState <> swCADFunc.clsSWFunc.State.LoggedIn Then
            MessageBox.Show(langStr(2726), langStr(2722), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If

        ' Finds the status column by comparing header text with localized string 2723. For
        ' example, a match in the third column gives index 2. Without a match, columnIsFound stays
        ' False and no status cell is changed.
        Dim columnIsFound As Boolean = False
        Dim columnIndex As Integer = 0
        Dim platformStatusHeaderText = langStr(2723)
        Dim filesAreFound As Boolean = False
        For Each colHeader As ColumnHeader In ComponentList.Columns
            If colHeader.Text = platformStatusHeaderText Then
                columnIsFound = True
                Exit For
            Else
                columnIndex += 1
            End If
        Next

        ' With a selection, only the selected rows are processed; without one, the user is asked
        ' whether to upload every row. Each successful save marks that row's status cell "Online".
        If ComponentList.SelectedItems.Count > 0 Then
            For Each listItem As ListViewItem In ComponentList.SelectedItems
                Dim success As Boolean = False
                Dim component As cwUDTDEF.clsBaseComponent = objDatabase.GetComponent(CInt(listItem.Tag), success)
                If component.swDocID = "Temp" And File.Exists(component.CADPath) Then
                    filesAreFound = True
                    success = swCADFunc.clsSWFunc.Instance.SaveOfflineDesktopComponentToPlatform(component)
                    If success And columnIsFound Then listItem.SubItems.Item(columnIndex).Text = "Online"
                End If
            Next
            ' Shown when none of the selected rows was both "Temp" and backed by an existing file.
            If filesAreFound = False Then
                MessageBox.Show(langStr(2725), langStr(2722), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
        Else
            ' Answering Yes processes every item in the list; answering No does nothing.
            If DialogResult.Yes = MessageBox.Show(langStr(2721), langStr(2722), MessageBoxButtons.YesNo, MessageBoxIcon.Question) Then
                If ComponentList.Items.Count > 0 Then
                    For Each listItem As ListViewItem In ComponentList.Items
                        Dim success As Boolean = False
                        Dim component As cwUDTDEF.clsBaseComponent = objDatabase.GetComponent(CInt(listItem.Tag), success)
                        If component.swDocID = "Temp" And File.Exists(component.CADPath) Then
                            filesAreFound = True
                            success = swCADFunc.clsSWFunc.Instance.SaveOfflineDesktopComponentToPlatform(component)
                            If success And columnIsFound Then listItem.SubItems.Item(columnIndex).Text = "Online"
                        End If
                    Next
                End If
                'filesAreFound is used to determine from the code above if a swDocID is temp and the file exists or not
                If filesAreFound = False Then
                    MessageBox.Show(langStr(2725), langStr(2722), MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        End If

    End Sub


#Region "Find Menu"

    ''' <summary>
    ''' The Find dialog is given the live ComponentList and shown modally. Errors show only the
    ''' exception message.
    ''' </summary>
    Private Sub mnuFind_Click(sender As Object, e As EventArgs) Handles mnuFind.Click

        Try

            objFind.SetComponentList(ComponentList)
            objFind.ShowDialog()

        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString())
        End Try

    End Sub

#End Region

#Region "Import Menu"

    ''' <summary>
    ''' Both lists are rebuilt only when the text import reports success.
    ''' </summary>
    Private Sub mnuFromText_Click(sender As Object, e As EventArgs) Handles mnuFromText.Click

        If ImportFromFile() Then

            BuildComponentList(True)

            copyOfComponentList.Items.Clear()
            For Each li_Item As ListViewItem In ComponentList.Items
                lvItemClone = CType(li_Item.Clone, ListViewItem)
                copyOfComponentList.Items.Add(lvItemClone)
            Next

        End If

    End Sub


    ''' <summary>
    ''' Same rebuild-and-copy step as the text import, run after a successful database import.
    ''' </summary>
    Private Sub mnuFromDB_Click(sender As Object, e As EventArgs) Handles mnuFromDB.Click

        If ImportFromDatabase() Then

            BuildComponentList(False)

            copyOfComponentList.Items.Clear()
            For Each li_Item As ListViewItem In ComponentList.Items
                lvItemClone = CType(li_Item.Clone, ListViewItem)
                copyOfComponentList.Items.Add(lvItemClone)
            Next

        End If

    End Sub


    ''' <summary>
    ''' On success, the list is rebuilt and the form is set TopMost before the confirmation. TopMost
    ''' stays set after this handler returns.
    ''' </summary>
    Private Sub mnuImportDataFromDesktop_Click(sender As Object, e As EventArgs) Handles mnuImportDataFromDesktop.Click

        Try

            If ImportDataFromDesktopCompTo3DXComp() Then

                BuildComponentList(True)
                TopMost = True
                MessageBox.Show(langStr(3107), AppName, MessageBoxButtons.OK, MessageBoxIcon.Information)

            End If

        Catch ex As Exception
            MessageBox.Show(ex.ToString())
        End Try

    End Sub

    ''' <summary>
    ''' Copies desktop components from the "Components" table into '3DXCOMPONENTS'. It returns False
    ''' when there are no desktop components or when the user declines. If the target table is
    ''' empty, every component is copied; otherwise only components not yet present are added, and
    ''' then any pending records are uploaded.
    ''' </summary>
    Private Function ImportDataFromDesktopCompTo3DXComp() As Boolean
        Dim blnSuccess As Boolean = False
        Dim objDesktopComponents As cwUDTDEF.clsComponent() = objDatabase.GetAllComponents(blnSuccess, "Components")
        If objDesktopComponents Is Nothing Then Return False
        If objDesktopComponents.Length <= 0 Then Return False
        'user is forced to convert 3DXComponents to desktop components first
        Dim objDesktopToPlatformComponents As cwUDTDEF.clsComponent() = objDatabase.GetAllComponents(blnSuccess, "'3DXCOMPONENTS'")
        Dim ifEmpty As Boolean = False
        If objDesktopToPlatformComponents Is Nothing Then
            ifEmpty = True
        ElseIf objDesktopToPlatformComponents.Length <= 0 Then
            ifEmpty = True
        End If

        Dim filePaths As New List(Of String)
        Dim filenames As New List(Of String)
        ' Empty target: the user confirms the full count, then existing CAD files are saved to the
        ' platform in a single call.
        If ifEmpty Then
            If MessageBox.Show(langStr(3105, objDesktopComponents.Length) & " " & langStr(3103), AppName, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                Return False
            End If
            For Each objDesktopComp In objDesktopComponents
                If Not String.IsNullOrEmpty(objDesktopComp.CADPath.Trim) Then
                    If File.Exists(objDesktopComp.CADPath.Trim) Then
                        filePaths.Add(objDesktopComp.CADPath.Trim)
                    Else
                        filenames.Add(objDesktopComp.CADPath.Trim)
                    End If
                End If
            Next
            If filePaths.Count > 0 Then
                blnSuccess = swCADFunc.clsSWFunc.Instance.SaveFilesOnPlatformWithoutOpen(filePaths.ToArray)
            End If

            ' Each desktop component is added. Those whose file was uploaded get a PLM ID; the
            ' rest keep "Temp" for a later upload. For example, if two components exist but only
            ' one file is on disk, one record gets an ID and the other gets "Temp".
            For Each objDesktopComp In objDesktopComponents
                Dim swDocID = "Temp"
                If filePaths.Contains(objDesktopComp.CADPath.Trim) Then
                    swDocID = swCADFunc.clsSWFunc.Instance.GetFileConfigPLMID(objDesktopComp.CADPath.Trim)
                End If
                objDesktopComp.swDocID = swDocID
                objDatabase.AddComponent(objDesktopComp, objDesktopComp.CADPath.Trim, "'3DXCOMPONENTS'", True)
            Next
        Else
            ' Non-empty target: a component is skipped when a 3DX record has the same Name and
            ' PartNumber. Both comparisons are exact and case-sensitive.
            Dim listToImport As New List(Of cwUDTDEF.clsComponent)
            For Each objDesktopComp In objDesktopComponents
                Dim compIsFound As Boolean = False
                For Each objDesktopToPlatformComp In objDesktopToPlatformComponents
                    'if a component with the same name and partnumber is already available
                    'as a 3DXcomponent then skip it
                    If objDesktopComp.Name.Equals(objDesktopToPlatformComp.Name) And objDesktopComp.PartNumber.Equals(objDesktopToPlatformComp.PartNumber) Then
                        compIsFound = True
                        Exit For
                    End If
                Next
                'if not found then add to the list to import
                If Not compIsFound Then
                    listToImport.Add(objDesktopComp)
                End If
            Next
            If listToImport.Count > 0 Then
                ' The confirmation counts only the new components that are not yet present.
                If MessageBox.Show(langStr(3105, listToImport.Count) & " " & langStr(3103), AppName, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                    Return False
                End If
                For Each objDesktopComp In listToImport
                    objDatabase.AddComponent(objDesktopComp, objDesktopComp.CADPath.Trim, "'3DXCOMPONENTS'", False)
                Next
                ' The table is read again so that the upload step sees the newly added rows with
                ' their IDs.
                objDesktopToPlatformComponents = objDatabase.GetAllComponents(blnSuccess, "'3DXCOMPONENTS'")
            End If
            Dim lst = objDesktopToPlatformComponents.ToList
            ' This step also runs when nothing new was imported, so records still marked "Temp" or
            ' blank get another upload attempt.
            Dim generalSave = CheckAndUploadComponentsToPlatform(obj3DxCompsIn:=lst)

            ' False with message 3106 is returned only when nothing was imported and no record
            ' received a new ID.
            If listToImport.Count <= 0 And Not generalSave Then
                MessageBox.Show(langStr(3106), AppName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If
        End If
        Return True
    End Function


    ''' <summary>
    ''' Uploads 3DX records whose swDocID is blank or "Temp" and whose CAD file exists, in one
    ''' batch. It then writes each uploaded file's PLM ID back to the database. It returns True if
    ''' at least one record was updated, and False for a Nothing or empty list.
    ''' </summary>
    Private Function CheckAndUploadComponentsToPlatform(ByRef obj3DxCompsIn As List(Of cwUDTDEF.clsComponent)) As Boolean
        Dim notificated As Boolean = False
        If obj3DxCompsIn IsNot Nothing AndAlso obj3DxCompsIn.Count > 0 Then
            Dim filePaths As New List(Of String)
            Dim filenames As New List(Of String)
            For Each xComp In obj3DxCompsIn
                If String.IsNullOrEmpty(xComp.swDocID.Trim) Or xComp.swDocID.Trim.Equals("Temp") Then
                    If File.Exists(xComp.CADPath.Trim) Then
                        filePaths.Add(xComp.CADPath.Trim)
                    Else
                        filenames.Add(xComp.CADPath.Trim)
                    End If
                End If
            Next
            If filePaths.Count > 0 Then
                Call swCADFunc.clsSWFunc.Instance.SaveFilesOnPlatformWithoutOpen(filePaths.ToArray)
            End If
            ' For each uploaded path, only the first record with a matching CADPath is updated,
            ' because of the Exit For below.
            For Each filePath In filePaths
                Dim swDocID As String = "Temp"
                For Each comp In obj3DxCompsIn
                    If filePath.Equals(comp.CADPath.Trim) Then
                        Try
                            ' If reading the ID throws, swDocID stays "Temp", and the record is
                            ' still saved as pending so a later run can retry it.
                            swDocID = swCADFunc.clsSWFunc.Instance.GetFileConfigPLMID(comp.CADPath.Trim)
                        Catch ex As Exception
                        End Try
                        comp.swDocID = swDocID
                        objDatabase.UpdateComponent(CInt(comp.ID), comp, comp.CADPath.Trim, "'3DXCOMPONENTS'", True)
                        notificated = True
                        Exit For
                    End If
                Next
            Next
        End If
        Return notificated
    End Function
#End Region

#Region "Export Menu"

    Private Sub mnuToText_Click(sender As Object, e As EventArgs) Handles mnuToText.Click

        SaveDatabaseToTextfile()

    End Sub


    Private Sub mnuToDB_Click(sender As Object, e As EventArgs) Handles mnuToDB.Click

        SaveDatabase()

    End Sub

    ''' <summary>
    ''' Mirrors the desktop import handler: on success it rebuilds the list, sets TopMost and shows
    ''' the same confirmation string.
    ''' </summary>
    Private Sub mnuExportDataFrom3DExperience_Click(sender As Object, e As EventArgs) Handles mnuExportDataFrom3DExperience.Click
        Try

            If ExportDataFrom3DXCompToDesktopComp() Then

                BuildComponentList(True)
                TopMost = True
                MessageBox.Show(langStr(3107), AppName, MessageBoxButtons.OK, MessageBoxIcon.Information)

            End If

        Catch ex As Exception
            MessageBox.Show(ex.ToString())
        End Try
    End Sub

#End Region
#End Region

End Class
