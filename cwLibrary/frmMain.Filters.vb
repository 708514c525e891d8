' Filters the component list view through per-column filter combo boxes, and lets the user remove
' or swap list columns together with their filter controls. Each column header's text keys three
' controls on the left panel of SplitContainerMain: a "btnFilter_" button, a "cbFilter_" combo box
' and a "btnClearFilter_" button. Every handler finds them by composing that key from the header
' text. The filter button fills and enables the combo, and the clear button disables and empties
' it. RebuildComponentListBasedOnFilters then treats each enabled combo with a selection as an
' active filter and matches rows in copyOfComponentList, which is refilled from the fully built
' list whenever no filter is active.
#Region "Imports"

Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports cwSetupWizardGUI.clsSetupWizard
Imports cwSetupWizardGUI.frmSetupWizard
Imports cwLanguage
Imports cwLanguage.clsLanguage
Imports cwLibrary.clsMain

#End Region

Partial Public Class frmMain
    Inherits Office2007Form

#Region "Variables"

    'Variables

#End Region

#Region "Control Procedures"

    ''' <summary>
    ''' Collects the active filters and rebuilds ComponentList from them. A filter counts only when
    ''' its cbFilter_ combo exists, is Enabled and has a selection, and an identical header/value
    ''' pair is kept once. With no active filter, the full list is rebuilt and copied. With only the
    ''' excluded headers, the pairs go to BuildFilteredComponentList. Otherwise the matching rows of
    ''' copyOfComponentList are reduced to their Tag IDs and reloaded through
    ''' BuildCustomPropertiesFilteredComponentList.
    ''' </summary>
    Private Sub RebuildComponentListBasedOnFilters()
        Try
            Dim listviewHeaders As ListView.ColumnHeaderCollection = ComponentList.Columns
            Dim filtersList As New List(Of KeyValuePair(Of String, String))


            'MODIFIED: This version rebuilds the filters list based on columns currently enabled
            Dim filter As KeyValuePair(Of String, String)
            For Each header As ColumnHeader In listviewHeaders
                'This could be replaced by checking for Visible Property of control, but setting that as false failed once.
                If SplitContainerMain.Panel1.Controls.ContainsKey("cbFilter_" & header.Text) AndAlso SplitContainerMain.Panel1.Controls.Item("cbFilter_" & header.Text).Enabled Then
                    ' Keeps the clear button drawn above the filter button for each active column.
                    ' Both buttons must exist under the same header text, because a missing key
                    ' yields no control here and the resulting exception ends up in the Catch
                    ' block.
                    SplitContainerMain.Panel1.Controls.Item("btnFilter_" & header.Text).SendToBack()
                    SplitContainerMain.Panel1.Controls.Item("btnClearFilter_" & header.Text).BringToFront()
                    Dim filterComboBox As ComboBox = CType(SplitContainerMain.Panel1.Controls.Item("cbFilter_" & header.Text), ComboBox)

                    If filterComboBox.SelectedItem IsNot Nothing Then
                        filter = New KeyValuePair(Of String, String)(header.Text, filterComboBox.SelectedItem.ToString)
                        If Not filtersList.Contains(filter) Then
                            filtersList.Add(filter)
                        End If
                        ' Every active combo other than the one named in baseFilterName is cut
                        ' down to its single selected value, so its drop-down offers no other
                        ' choices. The base filter keeps its full list.
                        If baseFilterName <> "cbFilter_" & header.Text Then
                            Dim filterValue As String = filterComboBox.SelectedItem.ToString
                            filterComboBox.Items.Clear()
                            filterComboBox.Items.Add(filterValue)
                            ' The handler is detached while the selection is reassigned, so
                            ' setting SelectedItem on the rebuilt combo does not fire
                            ' FilterComboBox_SelectedIndexChanged from inside this loop.
                            RemoveHandler filterComboBox.SelectedIndexChanged, AddressOf FilterComboBox_SelectedIndexChanged
                            filterComboBox.SelectedItem = filterComboBox.Items(0)
                            AddHandler filterComboBox.SelectedIndexChanged, AddressOf FilterComboBox_SelectedIndexChanged
                        End If
                    End If
                End If
            Next

            ' filtercount counts only filters whose header is not one of the five excluded
            ' language-string headers, which the existing comment identifies as part number
            ' columns. realFiltersList holds just those filters.
            Dim filtercount As Integer = 0
            Dim realFiltersList As New List(Of KeyValuePair(Of String, String))

            For Each filter In filtersList
                If filter.Key.Equals(langStr(383)) Or filter.Key.Equals(langStr(382)) Or filter.Key.Equals(langStr(2125)) Or filter.Key.Equals(langStr(812)) Or filter.Key.Equals(langStr(337)) Then
                    'Part number or alternate part number filters
                Else
                    filtercount += 1
                    realFiltersList.Add(New KeyValuePair(Of String, String)(filter.Key, filter.Value))
                End If
            Next

            Dim componentIDs As New ArrayList

            If filtercount <> 0 Then
                ' This path needs exactly one filter overall, and that filter must not be
                ' excluded. Example: a single filter on column A gives filtercount 1 and Count 1,
                ' so it lands here. A part number filter plus column A gives filtercount 1 but
                ' Count 2, so it falls to the general path.
                If filtercount = 1 And filtersList.Count = 1 Then
                    'Build list with just the default filter.

                    Dim colIndex As Integer = -1
                    Dim filterToChange = realFiltersList(0)
                    For Each column As ColumnHeader In listviewHeaders
                        If column.Text.Equals(filterToChange.Key) Then
                            colIndex = column.Index
                            Exit For
                        End If
                    Next
                    ' If the header is not found, no IDs are collected and the "no components"
                    ' state follows. SubItems(0) is the item's own text, so a first-column filter
                    ' needs no special case here.
                    If colIndex <> -1 Then
                        For Each listitem As ListViewItem In copyOfComponentList.Items
                            If listitem.SubItems(colIndex).Text.Equals(filterToChange.Value) Then
                                ' The row's Tag carries the component ID that is later quoted into
                                ' the SQL IN list.
                                componentIDs.Add(listitem.Tag)
                            End If
                        Next
                    End If

                Else


                    ' In the general path every filter in filtersList, excluded headers included,
                    ' is mapped to its column index and must match.
                    Dim selectedFilters As New List(Of KeyValuePair(Of Integer, String))


                    For Each filter In filtersList
                        For Each column As ColumnHeader In listviewHeaders
                            If filter.Key.Equals(column.Text) Then
                                selectedFilters.Add(New KeyValuePair(Of Integer, String)(column.Index, filter.Value))
                                Exit For
                            End If
                        Next
                    Next


                    ' test is not reset per row. The first filter checked overwrites it, so it
                    ' ends True only when the row matched every filter.
                    Dim test As Boolean = False

                    For Each listitem As ListViewItem In copyOfComponentList.Items

                        For Each filtered In selectedFilters
                            ' Column 0 is compared against the item's Text, and Continue For skips
                            ' the subitem comparison below. A mismatch on any filter exits with
                            ' test False, so filters combine with AND.
                            If filtered.Key = 0 Then
                                If listitem.Text.Equals(filtered.Value) Then
                                    test = True
                                    Continue For
                                Else
                                    test = False
                                    Exit For
                                End If
                            End If

                            If listitem.SubItems(filtered.Key).Text.Equals(filtered.Value) Then
                                test = True
                            Else
                                test = False
                                Exit For
                            End If
                        Next

                        If test Then
                            componentIDs.Add(listitem.Tag)
                        End If
                    Next

                End If
                ' No row matched, so the list is cleared and the empty state is shown instead of
                ' querying the database.
                If componentIDs Is Nothing Or componentIDs.Count = 0 Then
                    ComponentList.Items.Clear()
                    ShowNoComponents()
                Else
                    BuildCustomPropertiesFilteredComponentList(componentIDs)
                End If



            ElseIf filtersList Is Nothing Or filtersList.Count = 0 Then
                'I did not want Filters applied to Part # and description.
                BuildComponentList(False)

                ' The snapshot is refreshed with clones of the rows just built, so later filter
                ' passes match against the full set rather than a filtered view. Clones are needed
                ' because a ListViewItem can belong to only one ListView.
                copyOfComponentList.Items.Clear()

                For Each item As ListViewItem In ComponentList.Items
                    lvItemClone = item.Clone
                    copyOfComponentList.Items.Add(lvItemClone)
                Next
            Else
                ' Only excluded-header filters reach this branch (filtercount 0 but the list is
                ' not empty). They are passed on as header/value pairs.
                BuildFilteredComponentList(filtersList)
            End If

        Catch ex As Exception
            ' Any error while rebuilding is shown as the full exception text, and the list is left
            ' as it was at that point.
            MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the components whose IDs the filter pass collected and refills ComponentList with
    ''' them. The caller passes a non-empty list, and each ID is read as a String.
    ''' </summary>
    Private Sub BuildCustomPropertiesFilteredComponentList(ByVal componentIDs As ArrayList)
        Dim comps() As cwUDTDEF.clsComponent = Nothing
        Dim newProperty As Boolean = False
        Try
            Cursor = Cursors.WaitCursor
            ComponentList.Items.Clear()

            ' Builds an IN clause. Example: IDs 12 and O'B give WHERE ID In ('12','O''B').
            ' Doubling each quote keeps a quote inside an ID from ending the SQL literal.
            Dim SQLString As String = "WHERE ID In ("

            For Each id As String In componentIDs

                SQLString += "'" & Replace(id, "'", "''") & "',"
            Next
            ' Drops the comma left after the last ID before the closing parenthesis is appended.
            SQLString = SQLString.Remove(SQLString.Length - 1)
            SQLString += ")"

            ' newProperty starts False. Rows are added only if it is True after this call and an
            ' array came back.
            comps = objDatabase.GetCustomPropertyFilteredComponents(SQLString, newProperty)

            If newProperty And comps IsNot Nothing Then
                ' UBound gives the last index, so the loop visits every returned component and
                ' RefreshComponentListItem fills a fresh item for each.
                For lCt = 0 To UBound(comps, 1)
                    Dim lv As New ListViewItem
                    RefreshComponentListItem(lv, comps(lCt), False)

                    ComponentList.Items.Add(lv)
                Next
            End If

            ' With rows present, the item menus are enabled, the counter reads e.g. "1/7" for
            ' seven rows, and the list is sorted ascending on the first column.
            If ComponentList.Items.Count > 0 Then

                'Enable or disable the buttons based on the items in the lists
                mnuOpen.Enabled = True
                mnuRHOpen.Enabled = True
                mnuRHEdit.Enabled = True
                mnuEdit.Enabled = True
                mnuRHDelete.Enabled = True
                mnuDelete.Enabled = True
                mnuRHFind.Enabled = True
                mnuSelectAll.Enabled = True
                mnuExport.Enabled = True
                mnuRemove.Enabled = True
                lblCount.Text = "1/" & ComponentList.Items.Count
                SortAscending = True
                SortColumns(0)
            Else
                ShowNoComponents()
            End If


        Catch ex As Exception
            ' The message is prefixed with language string 339 and captioned with AppName.
            MessageBox.Show(langStr(339) & " " & ex.ToString, AppName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Finally
            ' Runs on both success and error, so the feedback label is cleared and the wait cursor
            ' never stays on.
            lblFeedback.Text = ""
            Cursor = Cursors.Default
        End Try
    End Sub


#Region "Filter Button"
    ''' <summary>
    ''' The sender's Tag holds "btnFilter_" plus the header text, compared without regard to case.
    ''' The matching combo is filled with distinct, trimmed, non-empty values from ComponentList as
    ''' currently shown, so its choices narrow under filters already applied. Values already in the
    ''' combo are kept, and Contains prevents duplicates.
    ''' </summary>
    Private Sub FilterButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim name As String = CType(sender, Button).Tag.ToString
        Dim listviewHeaders As ListView.ColumnHeaderCollection = ComponentList.Columns
        Try
            'For each filter button check if this is the one that was clicked
            For Each header As ColumnHeader In listviewHeaders
                If ("btnFilter_" & header.Text).ToUpper().Equals(name.ToUpper()) Then
                    'If this is so then find the appropriate combobox.

                    'Then hide the filter button behind the now enabled combobox. Combobox will be visible above the button.
                    If SplitContainerMain.Panel1.Controls.ContainsKey("cbFilter_" & header.Text) Then
                        SplitContainerMain.Panel1.Controls.Item("cbFilter_" & header.Text).Enabled = True
                        SplitContainerMain.Panel1.Controls.Item("cbFilter_" & header.Text).Show()
                        Dim comboBoxRight As ComboBox = CType(SplitContainerMain.Panel1.Controls.Item("cbFilter_" & header.Text), ComboBox)
                        Dim ItemList As ListView.ListViewItemCollection = ComponentList.Items
                        Dim prop As String = ""
                        ' Column 0 values come from the item's Text; other columns read the
                        ' subitem at the header's index.
                        If header.Index = 0 Then
                            For Each listitem As ListViewItem In ItemList
                                prop = listitem.Text
                                prop = prop.Trim
                                If comboBoxRight.Items.Contains(prop) = False And prop <> "" Then
                                    comboBoxRight.Items.Add(prop)
                                End If
                            Next
                        Else
                            For Each listitem As ListViewItem In ItemList
                                prop = listitem.SubItems.Item(header.Index).Text
                                prop = prop.Trim
                                If comboBoxRight.Items.Contains(prop) = False And prop <> "" Then
                                    comboBoxRight.Items.Add(prop)
                                End If
                            Next
                        End If
                    End If

                    'Then show the clear filter button and disable the filter button. Allow the clear filter button access
                    If SplitContainerMain.Panel1.Controls.ContainsKey("btnFilter_" & header.Text) Then
                        ' The filter button is disabled, sent back and hidden so the combo takes
                        ' its place. The clear button is then enabled and brought to the front.
                        SplitContainerMain.Panel1.Controls.Item("btnFilter_" & header.Text).Enabled = False
                        SplitContainerMain.Panel1.Controls.Item("btnFilter_" & header.Text).SendToBack()
                        SplitContainerMain.Panel1.Controls.Item("btnFilter_" & header.Text).Hide()
                        SplitContainerMain.Panel1.Controls.Item("btnFilter_" & header.Text).Enabled = False
                    End If
                    If SplitContainerMain.Panel1.Controls.ContainsKey("btnClearFilter_" & header.Text) Then
                        SplitContainerMain.Panel1.Controls.Item("btnClearFilter_" & header.Text).Enabled = True
                        SplitContainerMain.Panel1.Controls.Item("btnClearFilter_" & header.Text).BringToFront()
                        SplitContainerMain.Panel1.Controls.Item("btnClearFilter_" & header.Text).Show()
                    End If
                    Exit For
                End If

            Next

        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Sub


#End Region

#Region "Clear Filter Button"
    ''' <summary>
    ''' Reverses FilterButton_Click for the matching column. Disabling the combo is what removes it
    ''' from the active filters, because the rebuild reads only enabled combos. Clearing its items
    ''' means the next filter click repopulates it from scratch.
    ''' </summary>
    Private Sub ClearFilterButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim name As String = CType(sender, Button).Tag.ToString

        Dim listviewHeaders As ListView.ColumnHeaderCollection = ComponentList.Columns

        Try
            'For each clear filter button check if this is the one that was clicked
            For Each header As ColumnHeader In listviewHeaders
                If ("btnClearFilter_" & header.Text).ToUpper().Equals(name.ToUpper()) Then

                    'If this is so then find the appropriate combobox and clear it out and hide it.
                    If SplitContainerMain.Panel1.Controls.ContainsKey("cbFilter_" & header.Text) Then
                        SplitContainerMain.Panel1.Controls.Item("cbFilter_" & header.Text).Enabled = False
                        SplitContainerMain.Panel1.Controls.Item("cbFilter_" & header.Text).Hide()
                        CType(SplitContainerMain.Panel1.Controls.Item("cbFilter_" & header.Text), ComboBox).Items.Clear()
                    End If

                    'Then show the filter button and hide the clear filter button
                    If SplitContainerMain.Panel1.Controls.ContainsKey("btnFilter_" & header.Text) Then
                        SplitContainerMain.Panel1.Controls.Item("btnFilter_" & header.Text).Enabled = True
                        SplitContainerMain.Panel1.Controls.Item("btnFilter_" & header.Text).BringToFront()
                        SplitContainerMain.Panel1.Controls.Item("btnFilter_" & header.Text).Show()
                        SplitContainerMain.Panel1.Controls.Item("btnFilter_" & header.Text).Enabled = True
                    End If

                    If SplitContainerMain.Panel1.Controls.ContainsKey("btnClearFilter_" & header.Text) Then
                        SplitContainerMain.Panel1.Controls.Item("btnClearFilter_" & header.Text).Enabled = False
                        SplitContainerMain.Panel1.Controls.Item("btnClearFilter_" & header.Text).SendToBack()
                        SplitContainerMain.Panel1.Controls.Item("btnClearFilter_" & header.Text).Hide()
                    End If
                    Exit For
                End If
            Next

            'Now we rebuild the component list based upon all of the filters that have been selected if any are currently selected.
            RebuildComponentListBasedOnFilters()

            ' After the rebuild, the search box text is reapplied. A row is kept when its first or
            ' second column contains the text, ignoring case. Example: "res" keeps a row whose
            ' first column reads "RES-10k". Every row must therefore have at least a second
            ' column.
            Dim sText As String = componentsSearchBox.Text
            sText = sText.Trim()
            If Not sText.Equals("") Then
                ' The rebuilt rows are cloned into filteredComponentList so ComponentList can be
                ' cleared and refilled from them. Cloning is needed because an item cannot sit in
                ' two lists.
                filteredComponentList.Items.Clear()

                For Each item As ListViewItem In ComponentList.Items
                    lvItemClone = item.Clone
                    filteredComponentList.Items.Add(lvItemClone)
                Next
                If ComponentList IsNot Nothing Then
                    ComponentList.Items.Clear()
                End If
                For i As Integer = 0 To filteredComponentList.Items.Count - 1
                    If filteredComponentList.Items(i).Text.ToUpper.Contains(sText.ToUpper()) Then
                        Dim item As ListViewItem = filteredComponentList.Items(i)
                        ComponentList.Items.Add(CType(item.Clone, ListViewItem))
                    ElseIf filteredComponentList.Items(i).SubItems(1).Text.ToUpper.Contains(sText.ToUpper()) Then
                        Dim item As ListViewItem = filteredComponentList.Items(i)
                        ComponentList.Items.Add(CType(item.Clone, ListViewItem))
                    End If
                Next
            End If

            ' The first remaining row is selected. The custom-property buttons on ctlComponent are
            ' enabled only when rows remain; otherwise the control is cleared and the buttons are
            ' disabled.
            If ComponentList.Items.Count > 0 Then
                ComponentList.Items(0).Selected = True
                ctlComponent.EnableAddNewCustomPropertyButton(True)
                ctlComponent.EnableDeleteCustomPropertyButton(True)
                ctlComponent.EnableEditPropertyButton(True)
            Else
                ctlComponent.ClearControl()
                ctlComponent.EnableAddNewCustomPropertyButton(False)
                ctlComponent.EnableDeleteCustomPropertyButton(False)
                ctlComponent.EnableEditPropertyButton(False)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' A value of -1 means the right click hit no column. The filter controls are repositioned to
    ''' follow the horizontal scroll either way.
    ''' </summary>
    Private Sub mnuColHeaderRemove_Click(sender As Object, e As EventArgs) Handles mnuColHeaderRemove.Click
        If rightClickedColIndex <> -1 Then
            RemoveColumnFromListOnly(rightClickedColIndex)
        End If
        PositionFilterControlsAccordingToHScrollBar()
    End Sub

    Private Sub mnuColHeaderChange_Click(sender As Object, e As EventArgs) Handles mnuColHeaderChange.Click
        If rightClickedColIndex <> -1 Then
            ChangeColumn(rightClickedColIndex)
        End If
        PositionFilterControlsAccordingToHScrollBar()
    End Sub

    ''' <summary>
    ''' Removes the column and its filter controls, then writes False for the header text under the
    ''' ini section named by language string 2164. The header object keeps its Text after removal,
    ''' so the key is still available.
    ''' </summary>
    Private Sub RemoveColumnFromListOnly(colIndex As Integer)

        Dim header As ColumnHeader = ComponentList.Columns.Item(colIndex)
        DeleteColumnAndFilterControls(header)

        iniFileObj.IniWriteBooleanValue(langStr(2164), header.Text, False)

    End Sub


    ''' <summary>
    ''' Offers the properties visible in ctlComponent plus every custom property from the database,
    ''' then replaces the column at colIndex with the chosen one. A name that matches an existing
    ''' column, ignoring case, is refused. The dialog is reused until it has been disposed.
    ''' </summary>
    Private Sub ChangeColumn(colIndex As Integer)
        Dim customPropList As List(Of KeyValuePair(Of Integer, String)) = Nothing
        Dim activeProptoTag As Boolean = False
        Dim activeProps As New ArrayList
        Dim msgDuplicateColumn As String = langStr(2126)

        ctlComponent.GetVisiblePropertiesForColumn(activeProps)
        ' Get all custom Properties from pmxdb
        customPropList = objDatabase.GetAllCustomProperties()

        ' Show choose form
        If objAddPropertyColumn Is Nothing OrElse objAddPropertyColumn.IsDisposed Then
            objAddPropertyColumn = New frmAddPropertyColumn
        End If

        objAddPropertyColumn.cbAddColumn.Items.Clear()

        For Each col As String In activeProps
            objAddPropertyColumn.cbAddColumn.Items.Add(col)
        Next

        If customPropList IsNot Nothing Then
            For Each kvp In customPropList
                objAddPropertyColumn.cbAddColumn.Items.Add(kvp.Value)
            Next
        End If

        Dim newPropColumnHeader As ColumnHeader

        If objAddPropertyColumn.ShowDialog() = Windows.Forms.DialogResult.OK Then

            If objAddPropertyColumn.cbAddColumn.SelectedItem IsNot Nothing Then

                newPropColumnHeader = New ColumnHeader

                newPropColumnHeader.Text = objAddPropertyColumn.cbAddColumn.SelectedItem.ToString
                newPropColumnHeader.Width = CInt(100 * dpiScaleFactor) 'If width is not set then it is 0 causing problems with resizing column
                newPropColumnHeader.TextAlign = HorizontalAlignment.Left
                Dim bDuplicate As Boolean = False
                For Each existingColumn As ColumnHeader In ComponentList.Columns
                    ' On a duplicate, the "%1" placeholder in language string 2126 is replaced by
                    ' the chosen name and the column is left unchanged.
                    If existingColumn.Text.ToUpper.Equals(newPropColumnHeader.Text.ToUpper) Then
                        bDuplicate = True
                        Exit For
                    End If
                Next
                If bDuplicate Then
                    msgDuplicateColumn = msgDuplicateColumn.Replace("%1", newPropColumnHeader.Text)
                    MessageBox.Show(msgDuplicateColumn)
                Else


                    Dim currentHeader As ColumnHeader = ComponentList.Columns.Item(colIndex)
                    Dim HeadersCount As Integer = ComponentList.Columns.Count
                    ' In the lower branch, DeleteColumnAndCreateFilterControls handles the old
                    ' column first, then the new header is inserted at the same index so it takes
                    ' the old column's position.
                    If rightClickedColIndex = HeadersCount Then

                        DeleteColumnAndFilterControls(currentHeader)

                        ' The column is appended and the list rebuilt before CreateFilterControls
                        ' runs. The rebuild therefore finds no cbFilter_ combo for the new column
                        ' and treats it as unfiltered.
                        ComponentList.Columns.Add(newPropColumnHeader)
                        RebuildComponentListBasedOnFilters()
                        CreateFilterControls(newPropColumnHeader.Text)
                        SetFilterControlPositions()
                    ElseIf rightClickedColIndex < HeadersCount Then

                        DeleteColumnAndCreateFilterControls(currentHeader, newPropColumnHeader)

                        ComponentList.Columns.Insert(rightClickedColIndex, newPropColumnHeader)
                        RebuildComponentListBasedOnFilters()
                        SetFilterControlPositions()
                    End If

                End If


            End If
            PositionFilterControlsAccordingToHScrollBar()
        Else
            ' On cancel the dialog is disposed, so the IsDisposed check above builds a new one on
            ' the next call.
            objAddPropertyColumn.Dispose()
            objAddPropertyColumn.Close()
        End If

    End Sub

    ''' <summary>
    ''' Removes a column, its three keyed controls from the panel, and the matching entries in
    ''' cbBoxControls, filterBtnControls and clearFilterBtnControls (matched by Tag), disposing
    ''' each. It then repositions the remaining controls and rebuilds, so a filter on the removed
    ''' column stops applying.
    ''' </summary>
    Private Sub DeleteColumnAndFilterControls(header As ColumnHeader)
        Try

            ComponentList.Columns.Remove(header)

            If SplitContainerMain.Panel1.Controls.ContainsKey("cbFilter_" & header.Text) Then
                'Remove the combo box of the column

                SplitContainerMain.Panel1.Controls.RemoveByKey("cbFilter_" & header.Text)
            End If
            If SplitContainerMain.Panel1.Controls.ContainsKey("btnFilter_" & header.Text) Then
                SplitContainerMain.Panel1.Controls.RemoveByKey("btnFilter_" & header.Text)
            End If
            If SplitContainerMain.Panel1.Controls.ContainsKey("btnClearFilter_" & header.Text) Then
                SplitContainerMain.Panel1.Controls.RemoveByKey("btnClearFilter_" & header.Text)
            End If

            ' Exit For right after Remove is required, because continuing a For Each over a list
            ' that was just modified throws InvalidOperationException. Only the first match in
            ' each list is removed.
            For Each box As ComboBox In cbBoxControls
                If box.Tag.Equals("cbFilter_" & header.Text) Then
                    cbBoxControls.Remove(box)
                    box.Dispose()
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

            ' The remaining filter controls are repositioned before the rebuild, which also brings
            ' the clear buttons of active filters to the front.
            SetFilterControlPositions()

            RebuildComponentListBasedOnFilters()
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try

    End Sub


#End Region

#Region "Designer-generated"

#End Region

End Class
