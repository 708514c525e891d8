' Handles the component list panel of the main form: it imports components from the 3DEXPERIENCE
' component table into the desktop component table, and it drives the list's context menus,
' add/edit/cancel/OK flow, help calls and custom-property handling. The export path runs
' ExportDataFrom3DXCompToDesktopComp, then CheckAndAdd3DXCompsToDesktopComps, then
' CheckAndDownloadComponentsFromPlatfrom, which may rewrite a component's CADPath before it is
' stored. Custom-property handlers keep the database, the ListView columns, the filter controls,
' the ini settings and the unfiltered copyOfComponentList in step. AddMode and EditMode are shared
' flags that the menu and ctlComponent handlers set before EnableEditWindow is called.
Imports System.ComponentModel
Imports cwLanguage.clsLanguage
Imports cwOPTDEF
Imports DevComponents.DotNetBar
Imports swCADFunc

Partial Public Class frmMain
    Inherits Office2007Form

    ''' <summary>
    ''' Returns False when there is nothing to import or the user declines, and True otherwise. If
    ''' the desktop table is empty, all 3DX components are offered. Otherwise only those whose name
    ''' and part number (ignoring case) match no desktop entry are offered. When none are missing,
    ''' the files of all 3DX components are still checked and downloaded.
    ''' </summary>
    Private Function ExportDataFrom3DXCompToDesktopComp() As Boolean
        Dim cancel As Boolean = False
        ' The second argument selects the source table; the same call with "Components" reads the
        ' desktop table below.
        Dim obj3DXComps() As cwUDTDEF.clsComponent = Me.objDatabase.GetAllComponents(cancel, "'3DXCOMPONENTS'")
        ' A null or empty 3DX result ends the import at once, before any question is asked.
        If obj3DXComps Is Nothing Then
            Return False
        Else
            If obj3DXComps.Length <= 0 Then
                Return False
            End If
        End If
        ' obj3DXCompsNew carries the full 3DX list, and obj3DXCompsCopy only the components still
        ' absent from the desktop table.
        Dim obj3DXCompsNew As New List(Of cwUDTDEF.clsComponent)
        Dim obj3DXCompsCopy As New List(Of cwUDTDEF.clsComponent)
        Dim objDesktopComps() As cwUDTDEF.clsComponent = Me.objDatabase.GetAllComponents(cancel, "Components")
        Dim bAskToAddDesktopComps As Boolean = False
        ' A null desktop result is treated the same as an empty table, so every 3DX component
        ' becomes a candidate.
        If objDesktopComps Is Nothing Then
            bAskToAddDesktopComps = True
        Else
            If objDesktopComps.Length <= 0 Then
                bAskToAddDesktopComps = True
            End If
        End If
        If bAskToAddDesktopComps = True Then
            'Ask if 3DX Comp should be imported to desktop comp
            'Question: Do you want to import the corresponding desktop components from the 3DX Components?
            If MessageBox.Show(langStr(3105, obj3DXComps.Length) & " " & langStr(3104), Me.AppName, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                Return False
            Else
                'the 3DX components are also required in the CW desktop components
                'so that the CW-defined properties can be added
                obj3DXCompsNew = obj3DXComps.ToList()
                CheckAndAdd3DXCompsToDesktopComps(obj3DXCompsNew)
            End If
        Else
            'Check differences between 3DX and CW desktop components
            For Each obj3DXComp As cwUDTDEF.clsComponent In obj3DXComps
                Dim bCompAlreadyInDesktop As Boolean = False
                For Each objDesktopComp As cwUDTDEF.clsComponent In objDesktopComps
                    ' Both Name and PartNumber must match, ignoring case. A component with the
                    ' same name but another part number counts as missing and is offered again.
                    If obj3DXComp.Name.ToLower.Equals(objDesktopComp.Name.ToLower) And obj3DXComp.PartNumber.ToLower.Equals(objDesktopComp.PartNumber.ToLower) Then
                        bCompAlreadyInDesktop = True
                        Exit For
                    End If
                Next
                If bCompAlreadyInDesktop = False Then
                    obj3DXCompsCopy.Add(obj3DXComp)
                End If
            Next
            ' Example: with 10 3DX components and 8 matched on the desktop, the question shows 2
            ' and only those 2 are added.
            If obj3DXCompsCopy.Count > 0 Then
                'Ask if 3DX Comp should be imported to desktop comp
                'Question: "Do you want to import the corresponding desktop components from the 3DX Components?"
                If MessageBox.Show(langStr(3105, obj3DXCompsCopy.Count) & " " & langStr(3104), Me.AppName, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                    Return False
                End If
                CheckAndAdd3DXCompsToDesktopComps(obj3DXCompsCopy)
            Else
                ' Nothing is missing, so no rows are added; instead every 3DX component's file is
                ' checked locally and downloaded if absent.
                obj3DXCompsNew = obj3DXComps.ToList()
                ' A False result here means no file was downloaded and copied, which includes the
                ' case where every file already exists locally.
                Dim bSuccessfullDownload As Boolean = CheckAndDownloadComponentsFromPlatfrom(obj3DXCompsNew)
                If bSuccessfullDownload = False Then
                    MessageBox.Show(langStr(3106), Me.AppName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return False
                End If
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Downloading runs first because it may set CADPath to the Components folder. The directory
    ''' taken from CADPath afterwards is then the one passed to AddComponent. The list is passed
    ''' ByRef and its items are changed in place.
    ''' </summary>
    Private Sub CheckAndAdd3DXCompsToDesktopComps(ByRef obj3DxCompsIn As List(Of cwUDTDEF.clsComponent))
        ' The download result is ignored here, so components are added to the desktop table even
        ' if some downloads failed.
        Call CheckAndDownloadComponentsFromPlatfrom(obj3DxCompsIn)
        For Each obj3DXComp As cwUDTDEF.clsComponent In obj3DxCompsIn
            ' The trailing separator is appended because AddComponent receives a folder path, not
            ' a file name.
            Dim strFilePath As String = IO.Path.GetDirectoryName(obj3DXComp.CADPath) & IO.Path.DirectorySeparatorChar
            Call Me.objDatabase.AddComponent(obj3DXComp, strFilePath, "Components", True)
        Next

    End Sub

    ''' <summary>
    ''' Returns True if at least one file was downloaded and copied during the loop, not only if all
    ''' succeeded. Components whose CADPath file already exists are skipped and do not count.
    ''' </summary>
    Private Function CheckAndDownloadComponentsFromPlatfrom(ByRef obj3DxCompsIn As List(Of cwUDTDEF.clsComponent)) As Boolean
        Dim bSuccessfullyDownloadedComp As Boolean = False
        For Each obj3DXComp As cwUDTDEF.clsComponent In obj3DxCompsIn
            If IO.File.Exists(obj3DXComp.CADPath) = False Then
                'The Comp is not available in the Components folder
                If Not String.IsNullOrEmpty(obj3DXComp.swDocID) And obj3DXComp.swDocID <> "Temp" Then
                    'Download comp from platform
                    Dim strDownloadFilePath As String = ""
                    ' The download path comes back through the second argument; an empty string
                    ' after the call is taken as a failed download.
                    clsSWFunc.Instance().DownloadFileFromPlatform(obj3DXComp.swDocID, strDownloadFilePath)
                    If Not String.IsNullOrEmpty(strDownloadFilePath) Then
                        'File is successfully downloaded, copy it to the Components folder
                        Try
                            ' File.Copy is called without overwrite, so an existing file of that
                            ' name in ComponentPath throws. The exception is swallowed, and the
                            ' success flag stays unset for that component.
                            IO.File.Copy(strDownloadFilePath, clsOptions.Instance.ComponentPath & IO.Path.GetFileName(strDownloadFilePath))
                            ' ComponentPath is compared with the CAD directory plus a separator,
                            ' ignoring case, so it is expected to end with a separator. Example:
                            ' CADPath "<Components>\Sub\x.sldprt" gives "<components>\sub\", which
                            ' differs from "<components>\", so CADPath becomes
                            ' "<Components>\x.sldprt".
                            If Not String.Concat(IO.Path.GetDirectoryName(obj3DXComp.CADPath), IO.Path.DirectorySeparatorChar).ToLower.Equals(clsOptions.Instance.ComponentPath.ToLower) Then
                                'the file was copied to the root of the Components folder --> change path
                                obj3DXComp.CADPath = clsOptions.Instance.ComponentPath & IO.Path.GetFileName(strDownloadFilePath)
                            End If
                            bSuccessfullyDownloadedComp = True
                        Catch ex As Exception
                        End Try
                    End If
                End If
            End If
        Next
        Return bSuccessfullyDownloadedComp
    End Function

    Private Sub mnuRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuRemove.Click
        RemoveUnrefComps(False)
    End Sub

    ''' <summary>
    ''' All three help entry points make the same call with the same argument.
    ''' </summary>
    Private Sub mnuContents_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuContents.Click
        clsSWFunc.Instance().ShowCWHelp(Me, 600)
    End Sub

    Private Sub frmMain_HelpButtonClicked(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.HelpButtonClicked
        clsSWFunc.Instance().ShowCWHelp(Me, 600)
    End Sub

    Private Sub frmMain_HelpRequested(ByVal sender As System.Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        clsSWFunc.Instance().ShowCWHelp(Me, 600)
    End Sub

    ''' <summary>
    ''' Decides which menu applies to a right click. Clicks in the header band cancel the row menu
    ''' and show the column-header menu instead; clicks in the body only update the enabled states
    ''' of the row menu.
    ''' </summary>
    Private Sub mnuRHContext_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles mnuRHContext.Opening
        'Check, if right click was on header ----> different context menu
        Me.rightClickedColIndex = -1
        Dim cursorPosition As Point = MousePosition
        Dim clientPosition As Point = ComponentList.PointToClient(cursorPosition)
        Dim hitTestInfo As ListViewHitTestInfo = ComponentList.HitTest(clientPosition.X, clientPosition.Y)
        ' Client Y below 23 pixels is treated as the header band, so the hit test at the cursor
        ' itself would find no row.
        If clientPosition.Y < 23 Then
            'Header clicked
            e.Cancel = True
            ' The header holds no rows, so the column under the cursor is looked up on the top
            ' visible row.
            If ComponentList.TopItem IsNot Nothing Then
                hitTestInfo = ComponentList.HitTest(clientPosition.X, ComponentList.TopItem.Bounds.Top)
            End If
            ' With an empty list TopItem is Nothing, the hit test stays at the header position and
            ' finds no item, so both column actions are disabled.
            If hitTestInfo.Item IsNot Nothing Then
                'click on column header
                rightClickedColIndex = hitTestInfo.Item.SubItems.IndexOf(hitTestInfo.SubItem)
                ' Columns 0 to 4 cannot be removed or renamed. IndexOf returns -1 when the subitem
                ' is not found, which also falls into this branch.
                If rightClickedColIndex <= 4 Then
                    'no read only columns should be removed
                    mnuColHeaderRemove.Enabled = False
                    mnuColHeaderChange.Enabled = False
                Else
                    mnuColHeaderRemove.Enabled = True
                    mnuColHeaderChange.Enabled = True
                End If
            Else
                mnuColHeaderRemove.Enabled = False
                mnuColHeaderChange.Enabled = False
            End If
            mnuColHeaderContext.Show(ComponentList.PointToScreen(clientPosition))
        Else
            'Mouse click in List, but not in header --> use standard ListView context menu
            ShowContextMenuOnListView(ComponentList)
        End If
    End Sub

    ''' <summary>
    ''' Only sets Enabled on the row menu items; the menu itself is shown by the ContextMenuStrip
    ''' that raised Opening. The 3DX state and component table name are refreshed first, so the
    ''' upload check reads current values.
    ''' </summary>
    Private Sub ShowContextMenuOnListView(ByRef lv As xListView)
        Call clsSWFunc.Instance().GetSW3DExperienceState()
        Call clsSWFunc.Instance().GetComponentTableName()
        ' A state value of 1 enables both upload items. This is set again below for non-empty
        ' lists, and an empty list overrides it with disabled.
        If clsOptions.Instance.SW3DExperienceState = 1 Then
            mnuUpload.Enabled = True
            mnuUploadComp.Enabled = True
        Else
            mnuUpload.Enabled = False
            mnuUploadComp.Enabled = False
        End If
        If lv.Items.Count > 0 Then
            If lv.SelectedItems.Count > 0 Then
                'Item is selected
                If lv.SelectedItems.Count = 1 Then
                    ' A single selected item with image index 2 cannot be opened; every other
                    ' single selection can.
                    If lv.SelectedItems.Item(0).ImageIndex = 2 Then
                        mnuRHOpen.Enabled = False
                    Else
                        mnuRHOpen.Enabled = True
                    End If
                Else
                    mnuRHOpen.Enabled = False
                End If
                mnuRHDelete.Enabled = True
                mnuRHEdit.Enabled = True
            Else
                'No items selected
                mnuRHOpen.Enabled = False
                mnuRHEdit.Enabled = False
                mnuRHDelete.Enabled = False
                ' Find and Select All are only set in the no-selection and empty-list branches.
                ' With a selection they keep whatever state they had before.
                mnuRHFind.Enabled = True
                mnuSelectAll.Enabled = True
            End If

            If clsOptions.Instance.SW3DExperienceState = 1 Then
                mnuUpload.Enabled = True
                mnuUploadComp.Enabled = True
            Else
                mnuUpload.Enabled = False
                mnuUploadComp.Enabled = False
            End If
        Else
            'No items in list
            mnuRHOpen.Enabled = False
            mnuRHEdit.Enabled = False
            mnuRHDelete.Enabled = False
            mnuRHFind.Enabled = False
            mnuSelectAll.Enabled = False
            'disable upload
            mnuUpload.Enabled = False
            mnuUploadComp.Enabled = False
        End If
    End Sub

    Private Sub mnuRHOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRHOpen.Click
        OpenComponent()
    End Sub

    ''' <summary>
    ''' Add mode clears the editor so a new component starts blank, whereas edit mode below keeps
    ''' the shown component's data.
    ''' </summary>
    Private Sub mnuRHNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRHNew.Click
        AddMode = True
        EditMode = False
        ctlComponent.ClearControl()
        EnableEditWindow(True)
    End Sub
    Private Sub mnuRHEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRHEdit.Click
        AddMode = False
        EditMode = True
        EnableEditWindow(True)
    End Sub

    Private Sub mnuRHDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRHDelete.Click
        DeleteSelectedComponents()
    End Sub

    Private Sub mnuSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSelectAll.Click
        ' The wait cursor covers the loop because selecting each item raises selection events one
        ' by one on large lists.
        Me.Cursor = Cursors.WaitCursor
        For i As Integer = 0 To ComponentList.Items.Count - 1
            ComponentList.Items(i).Selected = True
        Next
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub mnuRHFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRHFind.Click
        Try
            ' The find dialog is given the current list before each showing, since the list object
            ' can be rebuilt between calls.
            objFind.SetComponentList(ComponentList)
            objFind.ShowDialog()
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Leaves both modes off and locks the editor. With a selection, the details are shown again;
    ''' otherwise the editor keeps its current content.
    ''' </summary>
    Private Sub ctlComponent_CancelButton() Handles ctlComponent.CancelButton
        AddMode = False
        EditMode = False
        EnableEditWindow(False)
        If ComponentList.SelectedItems.Count > 0 Then
            ShowDetails()
        End If
    End Sub

    ''' <summary>
    ''' Saves an add or an edit: it commits custom properties, writes the component to the database,
    ''' rebuilds the filtered list and raises LibraryInfoChanged.
    ''' </summary>
    Private Sub ctlComponent_OKButton() Handles ctlComponent.OKButton
        ' An already set objEditedComponent is reused, except in add mode. The control's component
        ' is taken when none is held or a new one is added.
        If objEditedComponent Is Nothing OrElse AddMode Then
            objEditedComponent = ctlComponent.GetComponent
        End If
        ' A -1 result refreshes the details. The database update and list rebuild still run
        ' afterwards in either case.
        If UpdateCustomProperties(objEditedComponent) = -1 Then
            ShowDetails()
        End If
        UpdateDatabase(objEditedComponent)
        RebuildComponentListBasedOnFilters()
        RaiseEvent LibraryInfoChanged()
    End Sub

#Region "Custom property functions called from context menue list right click"

    ''' <summary>
    ''' Adds a custom property: the name goes into the property-name table, a default value is
    ''' written for the chosen components, and optionally a list column with filter controls is
    ''' added. The dialog form is reused across calls and only recreated once it has been disposed.
    ''' </summary>
    Private Sub ctlComponent_AddNewCustomProperty() Handles ctlComponent.AddNewCustomPropertyButton
        'Adds a custom property
        Try
            If objNewCustomProp Is Nothing OrElse objNewCustomProp.IsDisposed = True Then
                objNewCustomProp = New frmNewCustomProperty
            End If
            ' With no selection, the dialog starts with "apply to all" checked, since there is no
            ' component to apply it to otherwise.
            If ComponentList.SelectedItems.Count = 0 Then
                objNewCustomProp.chkApplyToAllComp.CheckState = CheckState.Checked
            Else
                objNewCustomProp.chkApplyToAllComp.CheckState = CheckState.Unchecked
            End If
            If objNewCustomProp.ShowDialog = DialogResult.OK Then
                Dim strNewCustomPropName As String = ""
                Dim strDefaultValue As String = ""

                strNewCustomPropName = objNewCustomProp.txtPropName.Text.Trim
                strDefaultValue = objNewCustomProp.txtPropValue.Text.Trim
                ' Trim never returns Nothing, so an empty or blank name is what triggers this
                ' message.
                If strNewCustomPropName Is Nothing OrElse strNewCustomPropName = "" Then
                    MessageBox.Show(langStr(2132))
                Else
                    Dim allPropertyNames As List(Of KeyValuePair(Of Integer, String)) = objDatabase.GetAllCustomProperties()
                    Dim isPropertyExist As Boolean = False
                    If allPropertyNames IsNot Nothing Then
                        'Check, if custom prop name already exist
                        For Each itemPropertyName As KeyValuePair(Of Integer, String) In allPropertyNames
                            ' The duplicate check ignores case, so "Mass" is rejected when "MASS"
                            ' exists.
                            If itemPropertyName.Value.ToUpper.Equals(strNewCustomPropName.ToUpper) Then
                                isPropertyExist = True
                                Exit For
                            End If
                        Next
                        If isPropertyExist Then
                            MessageBox.Show(langStr(2133).Replace("%1", strNewCustomPropName))
                        Else
                            'Create new Property Name in CustomPropertyNames table
                            objDatabase.AddNewCustomProperty(strNewCustomPropName)

                            ' The list is read again because AddNewCustomProperty does not return
                            ' the new ID.
                            allPropertyNames = objDatabase.GetAllCustomProperties()
                            Dim propertyID As Integer = 0
                            If allPropertyNames IsNot Nothing Then
                                'Get the ID of the new custom property
                                For Each itemPropertyName As KeyValuePair(Of Integer, String) In allPropertyNames
                                    ' This lookup compares case-sensitively. If no entry matches
                                    ' exactly, propertyID stays 0 and the values are written with
                                    ' ID 0.
                                    If itemPropertyName.Value.Equals(strNewCustomPropName) Then
                                        propertyID = itemPropertyName.Key
                                        Exit For
                                    End If
                                Next

                            End If
                            If objNewCustomProp.chkApplyToAllComp.Checked Then
                                'loop over entire component list --> use Component list with real index!!!
                                For i As Integer = 0 To copyOfComponentList.Items.Count - 1
                                    objDatabase.AddNewCustomPropertyValue(CInt(copyOfComponentList.Items(i).Tag), propertyID, strDefaultValue)
                                Next
                            Else
                                'Add new Property Value in CustomPropertyValues table for every selected component
                                For Each sel As ListViewItem In ComponentList.SelectedItems
                                    objDatabase.AddNewCustomPropertyValue(CInt(sel.Tag), propertyID, strDefaultValue)
                                Next
                            End If
                            ctlComponent.SetCustomPropertyControlsInRightPanel(strNewCustomPropName, strDefaultValue)
                            'Create new listview column to display the newly added Custom Property
                            Cursor.Current = Cursors.Default

                            ' A new column requires rebuilding the visible list, refreshing the
                            ' unfiltered copy by cloning each row, and creating filter controls
                            ' named after the column text.
                            If objNewCustomProp.chkShowPropInTable.Checked Then
                                Dim ch As New ColumnHeader() With {
                                    .Text = strNewCustomPropName,
                                    .Width = CInt(100 * Me.dpiScaleFactor),
                                    .TextAlign = HorizontalAlignment.Left
                                }
                                ComponentList.Columns.Add(ch)

                                ' After the rebuild the visible list is unfiltered, so
                                ' copyOfComponentList is refreshed from it.
                                ' RebuildComponentListBasedOnFilters below then applies the
                                ' filters again.
                                BuildComponentList(False)
                                copyOfComponentList.Items.Clear()
                                Dim item As ListViewItem
                                For Each item In ComponentList.Items
                                    lvItemClone = DirectCast(item.Clone, ListViewItem)
                                    copyOfComponentList.Items.Add(lvItemClone)
                                Next
                                CreateFilterControls(ch.Text)
                                SetFilterControlPositions()
                                ' The visibility of the column is recorded in the ini file, under
                                ' a section taken from a language string and keyed by the property
                                ' name, whether or not it is shown.
                                iniFileObj.IniWriteBooleanValue(langStr(2164), strNewCustomPropName, True)
                            Else
                                iniFileObj.IniWriteBooleanValue(langStr(2164), strNewCustomPropName, False)
                            End If

                            RebuildComponentListBasedOnFilters()
                            If ComponentList.Items.Count > 0 Then
                                'Set selction
                                ComponentList.Items(0).Selected = True
                            Else
                                'clear control
                                ctlComponent.ClearControl()
                            End If
                        End If
                    End If
                End If
                ' Runs after every confirmed dialog, including the rejected-name paths, so the
                ' filter controls follow the current horizontal scroll.
                PositionFilterControlsAccordingToHScrollBar()
            Else
                'Process canceled
                objNewCustomProp.Close()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes a custom property chosen from a combo box listing all property names. Its values and
    ''' its name are removed from the database, then its list column and the three filter controls
    ''' tied to that column are removed, and the list and its unfiltered copy are rebuilt.
    ''' </summary>
    Private Sub ctlComponent_DeleteCustomProperty() Handles ctlComponent.DeleteCustomPropertyButton
        'Remove a custom property
        Dim allCustomProperties As List(Of KeyValuePair(Of Integer, String)) = Nothing
        Dim selectedCustomProp As String = Nothing
        Dim propertyID As Integer = 0
        Try
            If objAddPropertyColumn Is Nothing OrElse objAddPropertyColumn.IsDisposed Then
                objAddPropertyColumn = New frmAddPropertyColumn
            End If
            objAddPropertyColumn.Text = langStr(2142)
            objAddPropertyColumn.lblAvailableProperties.Text = langStr(2143)
            ' A new ToolTip is created on each call and attached to the reused dialog's combo box.
            Dim toolTip1 As New System.Windows.Forms.ToolTip()
            toolTip1.SetToolTip(objAddPropertyColumn.cbAddColumn, langStr(2136))

            objAddPropertyColumn.cbAddColumn.Items.Clear()
            allCustomProperties = objDatabase.GetAllCustomProperties()
            If allCustomProperties IsNot Nothing Then
                For Each itemPropertyName As KeyValuePair(Of Integer, String) In allCustomProperties
                    objAddPropertyColumn.cbAddColumn.Items.Add(itemPropertyName.Value)
                Next
            End If
            If objAddPropertyColumn.ShowDialog() = DialogResult.OK Then
                'Remove
                If objAddPropertyColumn.cbAddColumn.SelectedItem Is Nothing = False AndAlso MessageBox.Show(langStr(2145), langStr(2146), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    Me.Cursor = Cursors.WaitCursor
                    selectedCustomProp = objAddPropertyColumn.cbAddColumn.SelectedItem.ToString
                    ' The ID is looked up by exact, case-sensitive name; if none matches,
                    ' propertyID stays 0 and the deletes run with 0.
                    allCustomProperties = objDatabase.GetAllCustomProperties()
                    If allCustomProperties IsNot Nothing Then
                        For Each itemPropertyName As KeyValuePair(Of Integer, String) In allCustomProperties
                            If itemPropertyName.Value.Equals(selectedCustomProp) Then
                                propertyID = itemPropertyName.Key
                                Exit For
                            End If
                        Next
                    End If
                    ' Values are deleted before the name, so no value rows remain that point to a
                    ' removed name.
                    objDatabase.DeleteCustomPropertyValues(propertyID)
                    objDatabase.DeleteCustomPropertyName(propertyID)

                    'Remove column from ListView
                    Dim foundItem As Boolean = False
                    Dim header As ColumnHeader = Nothing
                    ' After the loop, header holds the matching column, matched without regard to
                    ' case; if none matched, foundItem stays False and the column cleanup is
                    ' skipped.
                    For Each header In ComponentList.Columns
                        If header.Text.ToUpper.Equals(selectedCustomProp.ToUpper) Then
                            foundItem = True
                            Exit For
                        End If
                    Next
                    If foundItem Then
                        ComponentList.Columns.Remove(header)
                        ' Filter controls are found by key, built from the fixed prefix plus the
                        ' column text, so the key must match how CreateFilterControls named them.
                        If SplitContainerMain.Panel1.Controls.ContainsKey("cbFilter_" & header.Text) Then
                            SplitContainerMain.Panel1.Controls.RemoveByKey("cbFilter_" & header.Text)
                        End If
                        If SplitContainerMain.Panel1.Controls.ContainsKey("btnFilter_" & header.Text) Then
                            SplitContainerMain.Panel1.Controls.RemoveByKey("btnFilter_" & header.Text)
                        End If
                        If SplitContainerMain.Panel1.Controls.ContainsKey("btnClearFilter_" & header.Text) Then
                            SplitContainerMain.Panel1.Controls.RemoveByKey("btnClearFilter_" & header.Text)
                        End If
                        ' Each loop leaves right after Remove, because changing a list inside For
                        ' Each would throw on the next iteration; only the first control with that
                        ' tag is removed.
                        For Each cb As ComboBox In cbBoxControls
                            ' The Tag of each control holds the same key as its name, which is
                            ' what the three loops match on.
                            If cb.Tag.Equals("cbFilter_" & header.Text) Then
                                cbBoxControls.Remove(cb)
                                cb.Dispose()
                                Exit For
                            End If
                        Next
                        For Each btn As Button In filterBtnControls
                            If btn.Tag.Equals("btnFilter_" & header.Text) Then
                                filterBtnControls.Remove(btn)
                                btn.Dispose()
                                Exit For
                            End If
                        Next
                        For Each btn As Button In clearFilterBtnControls
                            If btn.Tag.Equals("btnClearFilter_" & header.Text) Then
                                clearFilterBtnControls.Remove(btn)
                                btn.Dispose()
                                Exit For
                            End If
                        Next

                        SetFilterControlPositions()

                        ' The rebuild runs without filters, so the unfiltered copy is refreshed
                        ' from it before the filters are applied again below.
                        BuildComponentList(False)

                        Dim item As ListViewItem
                        copyOfComponentList.Items.Clear()
                        For Each item In ComponentList.Items
                            lvItemClone = DirectCast(item.Clone, ListViewItem)
                            copyOfComponentList.Items.Add(lvItemClone)
                        Next
                    End If

                    ctlComponent.DeleteCustomPropertyControlFromRightPanel(selectedCustomProp)

                    ResetCustomPropertyControls()
                End If
                ' Runs whether or not anything was deleted, so a confirmed dialog with no
                ' selection or a declined question still refreshes the list.
                RebuildComponentListBasedOnFilters()
                If ComponentList.Items.Count > 0 Then
                    'Set selction
                    ComponentList.Items(0).Selected = True
                Else
                    'clear control
                    ctlComponent.ClearControl()
                End If
                PositionFilterControlsAccordingToHScrollBar()
            Else
                'Process canceled
                objAddPropertyColumn.Dispose()
                objAddPropertyColumn.Close()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        Finally

            ' Restores the cursor on every path, including exceptions after the wait cursor was
            ' set.
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Fills the right panel's custom-property controls with the stored values of the selected
    ''' component, one database read per property name. With zero or several selected items, nothing
    ''' is changed.
    ''' </summary>
    Private Sub ctlComponent_SetCustomPropertiesValuesInRightPanel() Handles ctlComponent.SetCustomPropertiesValuesInRightPanel
        'User selects single component from Component List
        'the custom property values are shown in the right panel
        Dim compID As Integer = 0
        Dim customPropValue As String = ""
        If ComponentList.SelectedItems.Count = 1 Then
            compID = CInt(ComponentList.SelectedItems.Item(0).Tag)
            'CustomPropertyName (key and Value)
            Dim allPropertyNames As List(Of KeyValuePair(Of Integer, String)) = objDatabase.GetAllCustomProperties()
            For Each propertyValue As KeyValuePair(Of Integer, String) In allPropertyNames
                customPropValue = objDatabase.GetCustomComponentPropertiesValue(compID, propertyValue.Key)
                ctlComponent.SetValuesInCustomPropControl(propertyValue.Value, customPropValue)
            Next
        End If
    End Sub

#End Region

    Private Sub ctlComponent_CheckSW3DExperienceState() Handles ctlComponent.ReadSW3DExperienceState
        Call clsSWFunc.Instance().GetSW3DExperienceState()
    End Sub

    Private Sub ctlComponent_CheckSW3DXConnectorTableName() Handles ctlComponent.ReadSW3DXConnectorTableName
        Call clsSWFunc.Instance().GetComponentTableName()
    End Sub


    Private Sub ctlComponent_EditProperties() Handles ctlComponent.EditPropertiesButton
        AddMode = False
        EditMode = True
        EnableEditWindow(True)
    End Sub

    Private Sub ctlComponent_GetCompFileNameAndDocID(ByVal strFileNameIn As String, ByRef docNameOut As String, ByRef docIDOut As String) Handles ctlComponent.GetComponentFileNameAndDocID
        Call clsSWFunc.Instance().GetFileNameAndDocID(strFileNameIn, docNameOut, docIDOut)
    End Sub

    ''' <summary>
    ''' Writes one custom-property value for the component in firstSelectedListViewItem. The row is
    ''' inserted if the lookup returns Nothing and updated otherwise.
    ''' </summary>
    Private Sub ctlComponent_SetNewCustomPropertValueInDatabase(ByVal customPropNewValue As String, ByVal propKey As Integer, ByVal propName As String) Handles ctlComponent.SetNewCustomPropertValueInDatabase
        'Event is raised only in Edit Component (not in Add Comp); therefore lv.Selecteditems should be >0)
        If ComponentList.SelectedItems.Count = 0 Then Exit Sub
        ' The component ID comes from firstSelectedListViewItem, not from SelectedItems, so it
        ' follows the item tracked in that field.
        If Not firstSelectedListViewItem Is Nothing Then
            Dim compID As Integer = CInt(firstSelectedListViewItem.Tag)
            'check, if ComponentID is already in table
            Dim obj As Object = objDatabase.GetCustomComponentPropertiesValue(compID, propKey)
            If obj Is Nothing Then
                objDatabase.InsertIntoCustomComponentPropertyValue(compID, propKey, customPropNewValue)
            Else
                objDatabase.UpdateCustomComponentPropertyValue(customPropNewValue, compID, propKey)

            End If

        End If

    End Sub

    ''' <summary>
    ''' Moves the filter controls to match the list's horizontal scroll offset, so they stay aligned
    ''' with their columns after columns change.
    ''' </summary>
    Private Sub PositionFilterControlsAccordingToHScrollBar()
        'Resets position of filter controls according to horizontal scroll bar
        Dim hScrollPosition As Integer = 0
        hScrollPosition = ComponentList.HScrollPos
        SetFilterControlPositionsAfterHScroll(hScrollPosition)
        ' Keeps the add-column button above the filter controls that were just moved.
        btnAddNewPropertyColumn.BringToFront()
    End Sub
End Class
