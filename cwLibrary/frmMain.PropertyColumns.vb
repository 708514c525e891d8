' Implements the component search box, its right-click menu and the user-added property columns of
' the main form's component list view. Typing a search first reapplies the column filters, clones
' the filtered rows into filteredComponentList, and refills ComponentList with only the rows whose
' text or second column contains the search string. Adding a property column adds a header,
' rebuilds the rows, refreshes the copyOfComponentList snapshot used for filtering, creates filter
' controls for the column and stores the column's visible state in the ini file.
' SetCustomPropertyControls uses those ini flags to put the columns back.
' GetUpdatedValueForSubitem works out a cell's text from a column header and a component number.
Option Strict On
Option Explicit On

Imports System.Math

Imports System.ComponentModel
Imports System.Linq
Imports System.Drawing.Imaging
Imports cwLibrary.cwGlobals
Imports cwLibrary.modMain
Imports cwUDTDEF
Imports swCADFunc
Imports cwDatabase.modMain
Imports cwLanguage.clsLanguage

Partial Public Class frmMain
	Inherits DevComponents.DotNetBar.Office2007Form

#Region "Declarations"

#End Region

#Region "Component Search"
	Private Sub componentLibrary_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles componentsSearchBox.TextChanged
		Dim strSearchString As String = componentsSearchBox.Text
		Dim searchItemResult As ListViewItem
		Dim bHadFocus As Boolean = componentsSearchBox.Focused

		Try
			' The box is disabled while the list is rebuilt, and Finally re-enables it even when
			' an exception was shown, and gives focus back if the box had it.
			componentsSearchBox.Enabled = False

			' Pending edits of the single selected component are saved first, because the list is
			' about to be rebuilt and its items replaced.
			If EditMode AndAlso ComponentList.SelectedItems.Count = 1 Then
				SaveChangesToCurrentSelectedItem()
			End If

			' Remove blanks before and after search string 
			strSearchString = strSearchString.Trim()

			' An empty search, including one made only of blanks, restores the filtered list with
			' its earlier selection, puts the clear button behind the search picture and reruns
			' the selection handler so the detail panel matches the new selection.
			If strSearchString = "" Then
				SetActualListViewComponentsSelected()
				btnClearComponentSearch.SendToBack()
				PictureSearch.Show()
				ComponentList_SelectedIndexChanged(sender, e)
			Else
				btnClearComponentSearch.BringToFront()
				PictureSearch.Hide()
				' The column filters are reapplied first, so the text search narrows the filtered
				' rows rather than the full list.
				RebuildComponentListBasedOnFilters()
				filteredComponentList.Items.Clear()

				' Create a full list of listview items for the filtered list
				For Each LvItem As ListViewItem In ComponentList.Items
					' Each item is cloned because a ListViewItem can belong to only one ListView
					' at a time, and the originals are cleared from ComponentList just below.
					lvItemClone = CType(LvItem.Clone, ListViewItem)
					filteredComponentList.Items.Add(lvItemClone)
				Next

				' Make sure that the ListView is available before clearing
				If ComponentList IsNot Nothing Then
					ComponentList.Items.Clear()
				End If

				Dim intI As Int32 = 0
				For intI = 0 To filteredComponentList.Items.Count - 1 Step 1
					' Matching ignores case and checks the item text, then the second column; for
					' example "bolt" matches "M6 Bolt". The ElseIf adds an item that matches in
					' both places only once.
					If filteredComponentList.Items(intI).Text.ToUpper.Contains(strSearchString.ToUpper) Then
						searchItemResult = filteredComponentList.Items.Item(intI)
						ComponentList.Items.Add(CType(searchItemResult.Clone, ListViewItem))
					ElseIf filteredComponentList.Items(intI).SubItems(1).Text.ToUpper.Contains(strSearchString.ToUpper) Then
						searchItemResult = filteredComponentList.Items.Item(intI)
						ComponentList.Items.Add(CType(searchItemResult.Clone, ListViewItem))
					End If
				Next

				' The first match is selected, and the property buttons are enabled only when at
				' least one row matched.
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
			End If
		Catch ex As Exception
			MessageBox.Show(ex.Message.ToString)
		Finally
			componentsSearchBox.Enabled = True
			If bHadFocus Then
				componentsSearchBox.Focus()
			End If
		End Try
	End Sub

	''' <summary>
	''' The selection is kept and the list rebuilt before the text is cleared. Clearing the text
	''' raises TextChanged again, which then takes the empty-search path.
	''' </summary>
	Private Sub btnClearComponentSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClearComponentSearch.Click
		Try
			componentsSearchBox.Enabled = False
			SetActualListViewComponentsSelected()
			componentsSearchBox.Clear()
			componentsSearchBox.Focus()
			btnClearComponentSearch.SendToBack()
			PictureSearch.Show()
			ComponentList_SelectedIndexChanged(sender, e)
		Catch ex As Exception
			MessageBox.Show(ex.Message.ToString)
		Finally
			componentsSearchBox.Enabled = True
		End Try
	End Sub

	''' <summary>
	''' Remembers the Tag numbers of the selected rows, rebuilds the list from the filters, then
	''' selects the rows whose Tag matches again. For example, if 12 and 40 were selected and only
	''' 12 is left after the rebuild, only 12 is selected. If no remembered number is left, nothing
	''' is selected.
	''' </summary>
	Private Sub SetActualListViewComponentsSelected()
		Try
			Dim lstSelectedComponentNumbers As New ArrayList
			Dim i As Int32

			' With several rows selected every item is scanned; with exactly one, SelectedItems(0)
			' is used directly. Both paths expect Tag to hold a component number that converts to
			' Int32.
			If ComponentList.SelectedItems.Count > 1 Then
				For i = 0 To ComponentList.Items.Count - 1 Step 1
					If ComponentList.Items(i).Selected Then
						lstSelectedComponentNumbers.Add(CInt(ComponentList.Items(i).Tag))
					End If
				Next i
			ElseIf ComponentList.SelectedItems.Count = 1 Then
				lstSelectedComponentNumbers.Add(ComponentList.SelectedItems.Item(0).Tag)
			End If

			RebuildComponentListBasedOnFilters()

			' Handle when the listview doesn't contain any items
			If ComponentList.Items.Count = 0 Then
				ctlComponent.ClearControl()
				ctlComponent.EnableAddNewCustomPropertyButton(False)
				ctlComponent.EnableDeleteCustomPropertyButton(False)
				ctlComponent.EnableEditPropertyButton(False)
			Else
				' The first row is selected only when nothing was selected before the rebuild.
				If lstSelectedComponentNumbers.Count = 0 Then
					' If no components where selected, set the first component to selected
					ComponentList.Items(0).Selected = True
				Else
					For Each selectedComponentNumber As Int32 In lstSelectedComponentNumbers
						For i = 0 To ComponentList.Items.Count - 1
							If selectedComponentNumber.Equals(CInt(ComponentList.Items.Item(i).Tag)) Then
								ComponentList.Items(i).Selected = True
								Exit For
							End If
						Next
					Next
				End If

				ctlComponent.EnableAddNewCustomPropertyButton(True)
				ctlComponent.EnableDeleteCustomPropertyButton(True)
				ctlComponent.EnableEditPropertyButton(True)
			End If
		Catch ex As Exception
			MessageBox.Show(ex.Message.ToString)
		End Try
	End Sub

	''' <summary>
	''' Escape empties the search box only while it has focus; the TextChanged handler then restores
	''' the list. Ctrl+F shows the find dialog modally on the current ComponentList, reusing the
	''' dialog unless it has been disposed.
	''' </summary>
	Private Sub frmMain_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
		Select Case e.KeyData
			Case Keys.Escape
				If componentsSearchBox.Focused Then
					componentsSearchBox.Clear()
				End If
			Case Keys.Control Or Keys.F
				If objFind Is Nothing OrElse objFind.IsDisposed Then
					objFind = New frmFind
				End If
				objFind.SetComponentList(ComponentList)
				objFind.ShowDialog()
		End Select
	End Sub

#End Region

#Region "RMB ComponentSearchbox"

	''' <summary>
	''' The menu items are enabled from the box's state at the moment the menu opens. Undo needs
	''' CanUndo, cut, copy and delete need a selection, paste needs text on the clipboard, and
	''' select all needs any text.
	''' </summary>
	Private Sub mnuRMBSearchBox_Opening(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles mnuRMBSearchBox.Opening
		If componentsSearchBox.CanUndo Then
			mnuRMBSearchBox.Items("mnuUndoText").Enabled = True
		Else
			mnuRMBSearchBox.Items("mnuUndoText").Enabled = False
		End If

		If componentsSearchBox.SelectedText.Length = 0 Then
			mnuRMBSearchBox.Items("mnuCutText").Enabled = False
			mnuRMBSearchBox.Items("mnuCopyText").Enabled = False
			mnuRMBSearchBox.Items("mnuDeleteText").Enabled = False
		Else
			mnuRMBSearchBox.Items("mnuCutText").Enabled = True
			mnuRMBSearchBox.Items("mnuCopyText").Enabled = True
			mnuRMBSearchBox.Items("mnuDeleteText").Enabled = True
		End If

		If Clipboard.ContainsText() Then
			mnuRMBSearchBox.Items("mnuPasteText").Enabled = True
		Else
			mnuRMBSearchBox.Items("mnuPasteText").Enabled = False
		End If

		If componentsSearchBox.TextLength = 0 Then
			mnuRMBSearchBox.Items("mnuSelectAllText").Enabled = False
		Else
			mnuRMBSearchBox.Items("mnuSelectAllText").Enabled = True
		End If
	End Sub

	Private Sub mnuUndoText_Click(sender As System.Object, e As System.EventArgs) Handles mnuUndoText.Click
		componentsSearchBox.Undo()
	End Sub

	Private Sub mnuCutText_Click(sender As System.Object, e As System.EventArgs) Handles mnuCutText.Click
		componentsSearchBox.Cut()
	End Sub

	Private Sub mnuCopyText_Click(sender As System.Object, e As System.EventArgs) Handles mnuCopyText.Click
		componentsSearchBox.Copy()
	End Sub

	Private Sub mnuPasteText_Click(sender As System.Object, e As System.EventArgs) Handles mnuPasteText.Click
		componentsSearchBox.Paste()
	End Sub

	Private Sub mnuDeleteText_Click(sender As System.Object, e As System.EventArgs) Handles mnuDeleteText.Click
		Dim iSelectionStart As Int32
		Dim iSelectionLength As Int32

		' The selection is read before Text is replaced, because assigning Text resets the caret.
		' For example, "bracket" with start 2 and length 3 becomes "brket" with the caret at 2.
		' The new Text also raises TextChanged, so the search runs again.
		iSelectionStart = componentsSearchBox.SelectionStart
		iSelectionLength = componentsSearchBox.SelectionLength
		componentsSearchBox.Text = componentsSearchBox.Text.Remove(iSelectionStart, iSelectionLength)
		componentsSearchBox.SelectionStart = iSelectionStart
	End Sub

	Private Sub mnuSelectAllText_Click(sender As System.Object, e As System.EventArgs) Handles mnuSelectAllText.Click
		componentsSearchBox.SelectAll()
	End Sub

#End Region

#Region "Add Property Column"
	Private Sub btnAddNewPropertyColumn_Click(sender As System.Object, e As System.EventArgs) Handles btnAddNewPropertyColumn.Click
		Dim colProperties As List(Of KeyValuePair(Of Int32, String)) = Nothing
		Dim bColumnAlreadyExist As Boolean = False
		Dim objColumn As ColumnHeader
		Dim lstAlreadyAddedProperties As New ArrayList
		' A localized message with a %1 placeholder, which is replaced by the column name when the
		' column already exists.
		Dim sColumnAlreadyAdded As String = langStr(2126)

		' The dialog offers the predefined properties visible in the detail control first,
		' followed by every custom property from the database.
		ctlComponent.GetVisiblePropertiesForColumn(lstAlreadyAddedProperties)
		colProperties = objDatabase.GetAllCustomProperties

		' The dialog is reused across clicks, and a new one is created only after the old one has
		' been disposed.
		If objAddPropertyColumn Is Nothing OrElse objAddPropertyColumn.IsDisposed Then
			objAddPropertyColumn = New frmAddPropertyColumn
		End If

		objAddPropertyColumn.cbAddColumn.Items.Clear()
		For Each colHeaderText As String In lstAlreadyAddedProperties
			objAddPropertyColumn.cbAddColumn.Items.Add(colHeaderText)
		Next colHeaderText

		If Not colProperties Is Nothing Then
			For Each kvPair As KeyValuePair(Of Int32, String) In colProperties
				objAddPropertyColumn.cbAddColumn.Items.Add(kvPair.Value)
			Next
		End If

		objAddPropertyColumn.Text = langStr(2123)
		If objAddPropertyColumn.ShowDialog = Windows.Forms.DialogResult.OK Then
			If Not objAddPropertyColumn.cbAddColumn.SelectedItem Is Nothing Then
				objColumn = New ColumnHeader
				objColumn.Text = objAddPropertyColumn.cbAddColumn.SelectedItem.ToString
				' The base width of 100 is scaled for the display, so a dpiScaleFactor of 1.5
				' gives 150 pixels.
				objColumn.Width = CInt(100 * dpiScaleFactor)	' Compensate for dpi scaling
				objColumn.TextAlign = HorizontalAlignment.Left

				' Check that the added column has not been added before
				For Each columnFromListView As ColumnHeader In ComponentList.Columns
					' The duplicate check ignores case, so "weight" counts as already present when
					' a "Weight" column exists.
					If columnFromListView.Text.ToUpper.Equals(objColumn.Text.ToUpper) Then
						bColumnAlreadyExist = True
						Exit For
					End If
				Next
				If bColumnAlreadyExist Then
					sColumnAlreadyAdded = sColumnAlreadyAdded.Replace("%1", objColumn.Text)
					MessageBox.Show(sColumnAlreadyAdded)
				Else
					' The order of the steps matters. The header is added before
					' BuildComponentList so the rows get a cell for the new column, and the
					' snapshot is refreshed from those rows before the filter controls for the
					' column are created and positioned. The ini entry is keyed by column name
					' under section langStr(2164), and the filters are reapplied last.
					ComponentList.Columns.Add(objColumn)
					BuildComponentList(False)
					copyOfComponentList.Items.Clear()
					For Each LvItem As ListViewItem In ComponentList.Items
						lvItemClone = CType(LvItem.Clone, ListViewItem)
						copyOfComponentList.Items.Add(lvItemClone)
					Next

					' Create filter controls
					CreateFilterControls(objColumn.Text)

					' Calculate the position for each filter control
					SetFilterControlPositions()

					' Write the state of the custompropertyname column to ini
					iniFileObj.IniWriteBooleanValue(langStr(2164), objColumn.Text, True)

					RebuildComponentListBasedOnFilters()
				End If
			End If
			' The filter controls are realigned with the horizontal scroll after any OK, including
			' when the column was a duplicate or nothing was picked.
			PositionFilterControlsAccordingToHScrollBar()
		Else
			' On cancel the dialog is disposed, so the IsDisposed check makes the next click
			' create a fresh one.
			objAddPropertyColumn.Dispose()
			objAddPropertyColumn.Close()
		End If
	End Sub

	''' <summary>
	''' Restores every column whose ini flag is True, first for the visible predefined properties
	''' and then for the custom properties. Each restored column causes a full BuildComponentList
	''' and a refresh of the snapshot. Unlike the add handler, this path has no duplicate check and
	''' does not call SetFilterControlPositions.
	''' </summary>
	Private Sub SetCustomPropertyControls()
		Dim objColumn As ColumnHeader = Nothing
		Dim bMustBeAdded As Boolean = False
		Dim colProperties As List(Of KeyValuePair(Of Int32, String)) = Nothing
		Dim lstAlreadyAddedProperties As New ArrayList

		Try
			ctlComponent.GetVisiblePropertiesForColumn(lstAlreadyAddedProperties)

			' Add predefined properties
			If Not lstAlreadyAddedProperties Is Nothing Then
				For Each colHeaderText As String In lstAlreadyAddedProperties
					bMustBeAdded = False
					' The flag is read from the same ini section that
					' btnAddNewPropertyColumn_Click writes, using the property name as the key.
					bMustBeAdded = iniFileObj.IniReadBooleanValue(langStr(2164), colHeaderText)

					If bMustBeAdded.Equals(True) Then
						objColumn = New ColumnHeader
						objColumn.Text = colHeaderText
						objColumn.Width = CInt(100 * dpiScaleFactor)	' Compensate for dpi scaling
						objColumn.TextAlign = HorizontalAlignment.Left
						ComponentList.Columns.Add(objColumn)
						BuildComponentList(False)
						copyOfComponentList.Items.Clear()

						' Add a copy of the listview items to another listview, so the list can be filtered
						For Each LvItem As ListViewItem In ComponentList.Items
							lvItemClone = CType(LvItem.Clone, ListViewItem)
							copyOfComponentList.Items.Add(lvItemClone)
						Next

						' Create custom property controls in top area
						CreateFilterControls(objColumn.Text)
					End If
				Next colHeaderText
			End If

			' Add custom properties
			colProperties = objDatabase.GetAllCustomProperties

			If Not colProperties Is Nothing Then

				For Each kvPair As KeyValuePair(Of Int32, String) In colProperties
					bMustBeAdded = False
					bMustBeAdded = iniFileObj.IniReadBooleanValue(langStr(2164), kvPair.Value)

					If bMustBeAdded.Equals(True) Then
						objColumn = New ColumnHeader
						objColumn.Text = kvPair.Value
						objColumn.Width = CInt(100 * dpiScaleFactor)	' Compensate for dpi scaling
						objColumn.TextAlign = HorizontalAlignment.Left
						ComponentList.Columns.Add(objColumn)
						BuildComponentList(False)
						copyOfComponentList.Items.Clear()

						' Add a copy of the listview items to another listview, so the list can be filtered
						For Each LvItem As ListViewItem In ComponentList.Items
							lvItemClone = CType(LvItem.Clone, ListViewItem)
							copyOfComponentList.Items.Add(lvItemClone)
						Next

						' Create custom property controls in top area
						CreateFilterControls(objColumn.Text)
					End If

					' Every custom property gets a control in the right panel, whether or not its
					' column is shown.
					ctlComponent.SetCustomPropertyControlsInRightPanel(kvPair.Value, "")
				Next
			End If
		Catch ex As Exception
			MessageBox.Show(ex.ToString)
		End Try
	End Sub

	''' <summary>
	''' Removes the right-panel control of every custom property, resets the splitter height and
	''' then adds the controls again, so the height reset happens while the panel has no custom
	''' property controls.
	''' </summary>
	Private Sub ResetCustomPropertyControls()
		Dim colProperties As List(Of KeyValuePair(Of Int32, String)) = objDatabase.GetAllCustomProperties

		For Each kvPair As KeyValuePair(Of Int32, String) In colProperties
			ctlComponent.DeleteCustomPropertyControlFromRightPanel(kvPair.Value)
		Next
		ctlComponent.ResetVerticalSplitContainerHeight()
		For Each kvPair As KeyValuePair(Of Int32, String) In colProperties
			ctlComponent.SetCustomPropertyControlsInRightPanel(kvPair.Value, "")
		Next
	End Sub

	''' <summary>
	''' Returns the text for one cell: the column header decides the source, and the component is
	''' found by comparing its ID with the number in the row's Tag. For the fixed columns, the
	''' result stays Nothing when no component has that ID.
	''' </summary>
	Private Function GetUpdatedValueForSubitem(ByVal colName As String, ByVal lvSelectedItemTag As Int32) As String
		Dim result As String = Nothing
		Dim bFound As Boolean = False

		' Read components from database if they have not been read before
		If objComponentsFromDatabase Is Nothing Then
			' All components are loaded once and kept in objComponentsFromDatabase. Later calls
			' read that cache and do not query the database again while the field is set.
			objComponentsFromDatabase = objDatabase.GetAllComponents(bFound, "")
		End If

		' The cases compare against localized header texts, so colName must be the exact header
		' text in the current language.
		Select Case colName
			Case langStr(1669) 'Type

				For Each component As clsComponent In objComponentsFromDatabase
					If component.ID.Equals(lvSelectedItemTag.ToString) Then
						' The type is decided by the enum name: only ctELEC_COMP gives Electrical,
						' and any other type gives Mechanical.
						If CType(component, clsComponent).Type.ToString.Equals("ctELEC_COMP") Then
							result = langStr(431) 'Electrical
							Exit For
						Else
							result = langStr(430) 'Mechanical
							Exit For
						End If
					End If
				Next


			' The Description column always shows the placeholder text and does not look up the
			' component.
			Case langStr(425) 'Description
				result = langStr(429) 'TBD

			Case langStr(1671)

				For Each component As clsComponent In objComponentsFromDatabase
					If component.ID.Equals(lvSelectedItemTag.ToString) Then
						If Not component.CADPath Is Nothing Then
							result = component.CADPath
							Exit For
						Else
							result = ""
							Exit For
						End If
					End If
				Next


			Case langStr(1672) 'CAD Config

				For Each component As clsComponent In objComponentsFromDatabase
					If component.ID.Equals(lvSelectedItemTag.ToString) Then
						' An empty configuration is shown as the localized word for none, in
						' parentheses.
						If Not component.CADConfig = "" Then
							result = component.CADConfig
							Exit For
						Else
							result = "(" & langStr(340) & ")" 'None
							Exit For
						End If
					End If
				Next

			Case langStr(812) 'Refdes prefix

				For Each component As clsComponent In objComponentsFromDatabase
					If component.ID.Equals(lvSelectedItemTag.ToString) Then
						If Not CType(component, clsComponent).RefDesPrefix Is Nothing Then
							result = CType(component, clsComponent).RefDesPrefix
							Exit For
						Else
							result = ""
							Exit For
						End If
					End If
				Next

			' Both position headers, one for each unit, give the three coordinates joined by
			' commas, for example "10,20,0".
			Case langStr(814) & " (" & langStr(1015) & ")", langStr(814) & " (" & langStr(1014) & ")" 'Position (X,Y,Z)(inch)

				For Each component As clsComponent In objComponentsFromDatabase
					If component.ID.Equals(lvSelectedItemTag.ToString) Then
						Dim data As String
						data = CType(component, clsComponent).Shape.Xpos.ToString & "," & CType(component, clsComponent).Shape.Ypos.ToString & "," & CType(component, clsComponent).Shape.Zpos.ToString

						If Not data Is Nothing Then
							result = data
							Exit For
						Else
							result = ""
							Exit For
						End If
					End If
				Next

			Case langStr(461) 'Angle

				For Each component As clsComponent In objComponentsFromDatabase
					If component.ID.Equals(lvSelectedItemTag.ToString) Then
						If Not CType(component, clsComponent).Shape.Rotation.ToString Is Nothing Then
							result = CType(component, clsComponent).Shape.Rotation.ToString
							Exit For
						Else
							result = ""
							Exit For
						End If
					End If
				Next

			Case langStr(815) & " (" & langStr(816) & ")" 'Orientation

				For Each component As clsComponent In objComponentsFromDatabase
					If component.ID.Equals(lvSelectedItemTag.ToString) Then
						If Not CType(component, clsComponent).Orientation.ToString Is Nothing Then
							result = component.Orientation.ToString
							Exit For
						Else
							result = ""
							Exit For
						End If
					End If
				Next

			Case langStr(2723) 'Document Status

				For Each component As clsComponent In objComponentsFromDatabase
					If component.ID.Equals(lvSelectedItemTag.ToString) Then
						' The swDocID value "Temp" is shown as Offline and any other value as
						' Online. These two words are fixed English and are not taken from
						' langStr.
						If component.swDocID = "Temp" Then
							result = "Offline"
							Exit For
						Else
							result = "Online"
							Exit For
						End If
					End If
				Next
			' Any other header is first matched by exact, case-sensitive name against the property
			' table. If it is found there, the value is read by that property number; if not, the
			' number of the custom property with that name is used instead.
			Case Else
				Dim bIsAPredefinedProperty As Boolean = False	' Boolean to determine of the property is defined in the swProperty table
				Dim colProperties As List(Of KeyValuePair(Of Int32, String)) = objDatabase.GetAllProperties()
				Dim iPropertyNo As Integer

				' Check if the "column name" is a property defined in the swProperty table
				If Not colProperties Is Nothing Then
					For Each kvPair As KeyValuePair(Of Int32, String) In colProperties
						If kvPair.Value.Equals(colName) Then
							bIsAPredefinedProperty = True
							iPropertyNo = kvPair.Key
							Dim tempVar As String = kvPair.Value.ToString
							Exit For
						End If
					Next
				End If

				' Check first if the property is a predefined property
				If bIsAPredefinedProperty Then
					result = objDatabase.GetComponentPropertiesValue(lvSelectedItemTag, iPropertyNo)
					' A Nothing value from the database becomes an empty string, so the caller
					' always gets text on this path.
					If Not result Is Nothing Then
					Else
						result = ""
					End If

				Else
					' Custom propertiesadded to a swComponent.Properties XML structure 
					Dim colCustomProperties As List(Of KeyValuePair(Of Int32, String)) = objDatabase.GetAllCustomProperties
					Dim iCustomPropertyNo As Int32

					If Not colCustomProperties Is Nothing Then
						For Each kvPair As KeyValuePair(Of Int32, String) In colCustomProperties
							If kvPair.Value.Equals(colName) Then
								iCustomPropertyNo = kvPair.Key
								Dim tempVar As String = kvPair.Value
								Exit For
							End If
						Next
					End If
					result = objDatabase.GetCustomComponentPropertiesValue(lvSelectedItemTag, iCustomPropertyNo)
					If Not result Is Nothing Then
					Else
						result = ""
					End If
				End If
		End Select
		Return result
	End Function

#End Region
End Class
