' Fills and maintains the library window's component list: it translates captions, loads every
' component from objDatabase into list rows, and marks each row with an icon and colour from its
' type, build status, height and file presence. When the form is shown, it builds the list, sorts
' by column 0, selects the first row, lays the per-column filter controls over the headers and
' snapshots the rows into copyOfComponentList. A selection change reloads objEditedComponent and
' shows it, offering first to save pending edits; open and delete act on the selected rows.
' TranslateForm sets ScaleFactor, which RefreshComponentListItem divides by, so it has to run
' before rows are built.
Option Explicit On

Imports System.IO
Imports cwBase
Imports belbeLor
Imports cwFilters
Imports cwForms
Imports cwLanguage
Imports cwOPTDEF
Imports swCADFunc
Imports swDocumentMgr
Imports DevComponents.DotNetBar
Imports cwPropertiesCtl
Imports cwUDTDEF
Imports cwCommand
Imports cwImport

Partial Public Class frmMain
  Inherits DevComponents.DotNetBar.Office2007Form

  Private Sub TranslateForm()

    ' The language is set before any langStr lookup so that every caption below comes from the
    ' chosen language.
    clsLanguage.CurrentLanguage = clsOptions.Instance.CurrentLanguage

    AppName = clsOptions.Instance.AppName

    ' ShowNoComponents restores this same title, and ShowDetails appends the shown component's
    ' name to it.
    Text = AppName & " " & clsLanguage.langStr(333)

    mnuFile.Text = clsLanguage.langStr(793)

    mnuOpen.Text = clsLanguage.langStr(794)
    mnuNew.Text = clsLanguage.langStr(1250)
    mnuAddExisting.Text = clsLanguage.langStr(1791)
    mnuEdit.Text = clsLanguage.langStr(796)
    mnuDelete.Text = clsLanguage.langStr(797)
    mnuExit.Text = clsLanguage.langStr(799)

    ' Both upload menu entries share one caption.
    mnuUpload.Text = clsLanguage.langStr(2720)
    mnuUploadComp.Text = clsLanguage.langStr(2720)
    mnuTools.Text = clsLanguage.langStr(621)
    mnuFind.Text = clsLanguage.langStr(803)

    mnuImportData.Text = clsLanguage.langStr(1247)
    mnuFromText.Text = clsLanguage.langStr(1248)
    mnuFromDB.Text = clsLanguage.langStr(1249)
    mnuImportDataFromDesktop.Text = clsLanguage.langStr(3101)

    mnuExport.Text = clsLanguage.langStr(798)
    mnuToText.Text = clsLanguage.langStr(1252)
    mnuToDB.Text = clsLanguage.langStr(1253)
    mnuExportDataFrom3DExperience.Text = clsLanguage.langStr(3102)

    mnuRemove.Text = clsLanguage.langStr(804)

    mnuHelp.Text = clsLanguage.langStr(805)
    mnuContents.Text = clsLanguage.langStr(806)

    mnuRHOpen.Text = clsLanguage.langStr(794)
    mnuRHNew.Text = clsLanguage.langStr(795)
    mnuRHEdit.Text = clsLanguage.langStr(796)
    mnuRHDelete.Text = clsLanguage.langStr(797)
    mnuSelectAll.Text = clsLanguage.langStr(935)
    mnuRHFind.Text = clsLanguage.langStr(803)

    mnuColHeaderRemove.Text = clsLanguage.langStr(2156)
    mnuColHeaderChange.Text = clsLanguage.langStr(2157)

    ' Columns 0 to 3 hold the row text and the subitems written by RefreshComponentListItem: name,
    ' part number, device class and raw height.
    ComponentList.Columns(0).Text = clsLanguage.langStr(383)
    ComponentList.Columns(1).Text = clsLanguage.langStr(382)
    ComponentList.Columns(2).Text = clsLanguage.langStr(2125)
    ComponentList.Columns(3).Text = clsLanguage.langStr(337)

    ' replace Height with Height (DisplayUnits) depending of options
    Select Case clsOptions.Instance.DisplayUnits
      ' DisplayUnits 1 picks UnitsThou and 2 picks UnitsInch; any other value keeps factor 1.0, so
      ' column 4 then shows the same number as column 3.
      Case 1
        ScaleFactor = UnitsThou
        ComponentList.Columns(4).Text = clsLanguage.langStr(337) & " (" & clsLanguage.langStr(1015) & ")"
      Case 2
        ScaleFactor = UnitsInch
        ComponentList.Columns(4).Text = clsLanguage.langStr(337) & " (INCH)"
      Case Else
        ScaleFactor = 1.0
        ComponentList.Columns(4).Text = clsLanguage.langStr(337) & " (" & clsLanguage.langStr(1014) & ")"
    End Select


  End Sub

  Private Sub frmLibrary_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown

    ' Lets the form paint before the slower database load below.
    Application.DoEvents()

    ' Both calls run before this handler reads the database.
    Call clsSWFunc.Instance().GetSW3DExperienceState()
    Call clsSWFunc.Instance().GetComponentTableName()

    ' After a database location change the library is set up again and the build skips file
    ' checks; otherwise the integrity option decides whether each CAD file is checked on disk.
    If objDatabase.DBLocationChanged Then
      objDatabase.SetupCWLibrary("", True)
      Call BuildComponentList(False)
    Else
      Call BuildComponentList(clsOptions.Instance.ComponentLibrayIntegrity)
    End If

    Call SetCustomPropertyControls()

    ' BuildComponentList already sorted by column 0. When SortingColumn starts as Nothing, that
    ' build sorts ascending, and this second call sorts ascending again and leaves SortAscending
    ' False, so the next click on column 0 sorts descending.
    If ComponentList.Items.Count > 0 Then

      SortColumns(0)

      ' Selecting the row raises SelectedIndexChanged, which loads and shows that component.
      ComponentList.Items(0).Selected = True

      ctlComponent.EnableEditPropertyButton(True)
      ctlComponent.EnableAddNewCustomPropertyButton(True)
      ctlComponent.EnableDeleteCustomPropertyButton(True)

    Else
      ctlComponent.ClearControl()

      ctlComponent.EnableEditPropertyButton(False)
      ctlComponent.EnableAddNewCustomPropertyButton(False)
      ctlComponent.EnableDeleteCustomPropertyButton(False)
    End If

    Call SetFilterControlPositions()

    ' The copy holds clones because a ListViewItem can belong to only one ListView at a time.
    copyOfComponentList.Items.Clear()

    For Each itm As ListViewItem In ComponentList.Items
      lvItemClone = itm.Clone
      copyOfComponentList.Items.Add(lvItemClone)
    Next

  End Sub

  Private Sub frmLibrary_Activated(sender As Object, e As System.EventArgs) Handles Me.Activated

    Call clsSWFunc.Instance().GetSW3DExperienceState()
    ' Each activation re-reads the state; the import and export menu entries are enabled only when
    ' SW3DExperienceState is 1.
    If clsOptions.Instance.SW3DExperienceState = 1 Then
      mnuImportDataFromDesktop.Enabled = True
      mnuExportDataFrom3DExperience.Enabled = True
    Else
      mnuImportDataFromDesktop.Enabled = False
      mnuExportDataFrom3DExperience.Enabled = False
    End If

  End Sub

  ''' <summary>
  ''' Positions the combo box, filter button and clear button at each index i, taken from three
  ''' parallel lists, over column i. Column i must exist, and the button lists must be at least as
  ''' long as cbBoxControls. Example with dpiScaleFactor 1, imgSize 16, loc.X 0 and columns 100 and
  ''' 150 wide: combo 1 sits at x 108 with width 126, and its buttons sit at x 234.
  ''' </summary>
  Private Sub SetFilterControlPositions()

    With ComponentList.Columns

      Dim padding As Integer = .Item(0).Width
      Dim loc As Rectangle = SplitContainerMain.Panel1.Bounds

      Try
        'now we have to set the postion for the filter controls
        For i As Integer = 0 To cbBoxControls.Count - 1

          Dim cbox As ComboBox = cbBoxControls(i)
          Dim btn As Button = filterBtnControls(i)
          Dim btnClear As Button = clearFilterBtnControls(i)

          If i = 0 Then

            ' The combo box sits above the list, raised by its own height plus 4 scaled pixels.
            cbox.Location = New Point((loc.X + CInt(8 * dpiScaleFactor)), ComponentList.Top - cbox.Height - CInt(4 * dpiScaleFactor))
            cbox.Width = .Item(i).Width - imgSize - CInt(8 * dpiScaleFactor)
            cbox.Width = .Item(i).Width - imgSize - CInt(8 * dpiScaleFactor)
            SplitContainerMain.Panel1.Controls.Add(cbox)

            ' The filter button sits 1 pixel below the list's top edge, over the header;
            ' BringToFront keeps it drawn above the list view in the same panel.
            btn.Location = New Point(.Item(i).Width - imgSize, ComponentList.Top + 1)
            SplitContainerMain.Panel1.Controls.Add(btn)
            btn.BringToFront()

            btnClear.Location = New Point(.Item(i).Width - imgSize, cbox.Top)
            SplitContainerMain.Panel1.Controls.Add(btnClear)

          Else

            Dim j As Integer = 0
            Dim locX As Integer = 0

            ' locX becomes the summed width of columns 0 to i-1, the left edge of column i.
            While j < i
              locX += .Item(j).Width
              j += 1
            End While

            cbox.Location = New Point(loc.X + locX + CInt(8 * dpiScaleFactor), ComponentList.Top - cbox.Height - CInt(4 * dpiScaleFactor))
            cbox.Width = .Item(i).Width - imgSize - CInt(8 * dpiScaleFactor)
            cbox.Width = .Item(i).Width - imgSize - CInt(8 * dpiScaleFactor)
            SplitContainerMain.Panel1.Controls.Add(cbox)

            Dim cumulativeWidth As Integer = 0
            j = 0

            ' This sum also includes column i, giving its right edge, so the buttons end flush
            ' with the column.
            While j <= i
              cumulativeWidth += .Item(j).Width
              j += 1
            End While

            btn.Location = New Point(loc.X + cumulativeWidth - imgSize, ComponentList.Top + 1)
            SplitContainerMain.Panel1.Controls.Add(btn)
            btn.BringToFront()

            btnClear.Location = New Point(loc.X + cumulativeWidth - imgSize, cbox.Top)
            SplitContainerMain.Panel1.Controls.Add(btnClear)

          End If

        Next

      Catch ex As Exception
        ' An exception stops the loop, so controls after the failing index are not placed.
        MessageBox.Show(ex.ToString)
      End Try

    End With

  End Sub

#Region "Component List Functions"

  ''' <summary>
  ''' Rebuilds every row from the database, sets the menu state from the row count and sorts by
  ''' column 0. CheckPaths decides whether each CAD file is checked on disk, which can grey the row
  ''' and change its icon.
  ''' </summary>
  Private Sub BuildComponentList(ByVal CheckPaths As Boolean)

    Dim arrComponents() As cwUDTDEF.clsComponent
    Dim success As Boolean

    Try
      Cursor = System.Windows.Forms.Cursors.WaitCursor

      ComponentList.Items.Clear()

      lblFeedback.Text = clsLanguage.langStr(1278)

      Application.DoEvents()

      ' Rows are added only when the read succeeds; otherwise the list stays empty and
      ' ShowNoComponents runs.
      arrComponents = objDatabase.GetAllComponents(success, "")
      If success = True Then

        If CheckPaths Then

          lblFeedback.Text = clsLanguage.langStr(338)

          Me.Refresh()
        End If

        For i As Integer = 0 To UBound(arrComponents)

          Dim lvw As New ListViewItem
          ' The item's default colour is kept before RefreshComponentListItem may grey it.
          Dim listviewForeColor As Color = lvw.ForeColor

          Call RefreshComponentListItem(lvw, arrComponents(i), CheckPaths)

          ' in 3DEXPERIENCE platform we only ask for downloading a file if the part has been saved locally before. If file is not completely downloaded, its status shall not be red
          If clsOptions.Instance.Is3DEXPConnector Then
            ' With Is3DEXPConnector, a row marked as missing its file (icon 2 or 6) is reset to
            ' icon 0 and the default colour when swDocID is neither empty nor "Temp". For example,
            ' a type-4 row with height 0 and a missing file goes from icon 6 to icon 0, not to 5.
            If (lvw.ImageIndex = 2 Or lvw.ImageIndex = 6) AndAlso ((arrComponents(i).swDocID <> "") And (arrComponents(i).swDocID <> "Temp")) Then
              lvw.ImageIndex = 0
              lvw.ForeColor = listviewForeColor
            End If
          End If

          ComponentList.Items.Add(lvw)

        Next i

      End If

      If ComponentList.Items.Count > 0 Then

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
        ' The count starts at the first row, for example "1/12".
        lblCount.Text = "1/" & ComponentList.Items.Count

        ' Sorting starts from ascending order.
        SortAscending = True
        SortColumns(0)

      Else

        ShowNoComponents()

      End If

    Catch ex As Exception
      MessageBox.Show(clsLanguage.langStr(339) & " " & ex.ToString, AppName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    Finally
      ' Runs on every path, so the feedback text and wait cursor never stay behind after an error.
      lblFeedback.Text = ""
      Cursor = System.Windows.Forms.Cursors.Default
    End Try

  End Sub

  ''' <summary>
  ''' With no components in the list, the commands that need one are turned off, the count reads
  ''' "0/0", and the title and the properties control drop the component shown before.
  ''' </summary>
  Private Sub ShowNoComponents()
    mnuOpen.Enabled = False
    mnuRHOpen.Enabled = False
    mnuRHEdit.Enabled = False
    mnuEdit.Enabled = False
    mnuRHDelete.Enabled = False
    mnuDelete.Enabled = False
    mnuRHFind.Enabled = False
    mnuSelectAll.Enabled = False
    mnuExport.Enabled = False
    mnuRemove.Enabled = False
    lblCount.Text = "0/0"
    Me.Text = AppName & " " & clsLanguage.langStr(333)
    ctlComponent.ClearControl()
  End Sub

  ''' <summary>
  ''' Chooses the icon first. Type 4 uses icons 4 to 7 and all other types use 0 to 3. NOTPUBLISHED
  ''' gives 7 or 3 and a missing file only greys the row. Otherwise height 0 gives 5 or 1 and any
  ''' other height gives 4 or 0, and with CheckPaths a missing file switches to 6 or 2 and greys the
  ''' row. It then rewrites the text and subitems.
  ''' </summary>
  Private Sub RefreshComponentListItem(ByRef lvw As ListViewItem, ByRef objComponentIn As cwUDTDEF.clsComponent, ByVal CheckPaths As Boolean)

    Try

      ' A Nothing item is left untouched.
      If lvw Is Nothing = False Then

        Dim tmpHeight As Double = objComponentIn.Height

        If objComponentIn.Type = 4 Then ' product

          If objComponentIn.Buildstatus = (cwUDTDEF.clsBaseComponent.enmBuildStatus.NOTPUBLISHED) Then '  2

            ' SOLIDWORKS not needed
            lvw.ImageIndex = 7

            If CheckPaths = True Then
              If File.Exists(objComponentIn.CADPath) = False Then
                lvw.ForeColor = System.Drawing.Color.Gray
              End If
            End If

          Else

            If tmpHeight = 0.0 Then
              lvw.ImageIndex = 5
            Else
              lvw.ImageIndex = 4
            End If

            If CheckPaths = True Then
              If File.Exists(objComponentIn.CADPath) = False Then
                lvw.ImageIndex = 6
                lvw.ForeColor = System.Drawing.Color.Gray
              End If
            End If
          End If

        Else

          If objComponentIn.Buildstatus = cwUDTDEF.clsBaseComponent.enmBuildStatus.NOTPUBLISHED Then ' 2

            ' ME not needed
            lvw.ImageIndex = 3

            If CheckPaths = True Then
              If File.Exists(objComponentIn.CADPath) = False Then
                lvw.ForeColor = System.Drawing.Color.Gray
              End If
            End If

          Else

            If tmpHeight = 0.0 Then
              lvw.ImageIndex = 1
            Else
              lvw.ImageIndex = 0
            End If

            If CheckPaths = True Then
              If File.Exists(objComponentIn.CADPath) = False Then
                lvw.ImageIndex = 2
                lvw.ForeColor = System.Drawing.Color.Gray
              End If
            End If

          End If

        End If

        ' The component ID in Tag is what selection, open and delete read back.
        lvw.Tag = objComponentIn.ID
        ' Subitems are rebuilt from scratch so a refreshed row keeps no stale values.
        lvw.SubItems.Clear()
        lvw.Text = objComponentIn.Name
        lvw.SubItems.Add(objComponentIn.PartNumber)
        lvw.SubItems.Add(objComponentIn.DeviceClass)

        tmpHeight = objComponentIn.Height

        lvw.SubItems.Add(tmpHeight)

        ' Height (Display Units)
        tmpHeight /= ScaleFactor
        ' Column 4 shows the raw height divided by ScaleFactor; with factor 1.0 it equals column
        ' 3.
        lvw.SubItems.Add(tmpHeight)

        ' in case "Options" dialog changed following code handles it
        With ComponentList.Columns
          ' When the list has more columns than the row has subitems, each missing value is looked
          ' up by that column's header text and the component ID. Two extra columns add two values
          ' in column order.
          Dim subItemsNeedUpdate As Integer = lvw.SubItems.Count
          Dim subItemsCount = .Count
          If subItemsCount > subItemsNeedUpdate Then
            For counter = subItemsNeedUpdate To subItemsCount - 1
              Dim strValue As String = GetUpdatedValueForSubitem(.Item(counter).Text, lvw.Tag)
              lvw.SubItems.Add(strValue)
            Next
          End If
        End With

      End If

    Catch ex As Exception
      MessageBox.Show(ex.ToString, AppName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Try

  End Sub

  Private Sub ComponentList_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComponentList.DoubleClick

    Call OpenComponent()

  End Sub

  Private Sub ComponentList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComponentList.SelectedIndexChanged

    Dim compID As Integer
    Dim success As Boolean

    Call clsSWFunc.Instance().GetSW3DExperienceState()
    Call clsSWFunc.Instance().GetComponentTableName()

    If ComponentList.SelectedItems.Count = 1 Then

      ' save before changing the component
      If EditMode = True Then
        ' Pending edits are offered for saving before objEditedComponent is replaced by the new
        ' selection.
        Call SaveChangesToCurrentSelectedItem()
      End If
      ' find the component in the arrlist
      compID = ComponentList.SelectedItems(0).Tag
      firstSelectedListViewItem = ComponentList.SelectedItems(0)
      objEditedComponent = objDatabase.GetComponent(compID, success, "")

      ' Only a positive ID shows details and updates the count; for example, the third of ten rows
      ' reads "3/10".
      If compID > 0 Then

        Call ShowDetails()
        lblCount.Text = ComponentList.SelectedItems(0).Index + 1 & "/" & ComponentList.Items.Count

      End If

      ctlComponent.EnableEditPropertyButton(True)

    ElseIf ComponentList.SelectedItems.Count = 0 Then
      ctlComponent.EnableEditPropertyButton(False)
    End If

  End Sub

  ''' <summary>
  ''' Prompts only when the properties control is dirty, with a different question when the name is
  ''' empty. Yes copies the control's values into objEditedComponent and writes it to the database;
  ''' No sets EditMode to False and writes nothing.
  ''' </summary>
  Private Sub SaveChangesToCurrentSelectedItem()

    Dim result As System.Windows.Forms.DialogResult

    If ctlComponent.IsDirty = True Then

      If ctlComponent.ComponentName = "" Then
        result = MessageBox.Show(clsLanguage.langStr(1289), AppName, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
      Else
        result = MessageBox.Show(clsLanguage.langStr(362, ctlComponent.ComponentName), AppName, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
      End If

      If result = System.Windows.Forms.DialogResult.Yes Then
        AddMode = False
        ctlComponent.UpdateComponentObject()
        Call UpdateDatabase(objEditedComponent)
      Else
        EditMode = False
      End If
    End If

  End Sub

  Private Sub ComponentList_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComponentList.KeyDown

    ' Delete removes the selected rows after the confirmation dialog.
    If e.KeyCode = Keys.Delete Then
      Call DeleteSelectedComponents()
    End If

  End Sub

#End Region

#Region "Sort"

  Private Sub ComponentList_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ComponentList.ColumnClick

    Call SortColumns(e.Column)

  End Sub

  ''' <summary>
  ''' SortAscending holds the order for the next click on the same column: True sorts ascending and
  ''' flips to False, and False sorts descending and flips back. The first sort, or a click on a
  ''' different column, sorts ascending and leaves the flag unchanged.
  ''' </summary>
  Private Sub SortColumns(ByVal ColumnToSort As Integer)

    Dim newColumn As ColumnHeader = ComponentList.Columns(ColumnToSort)

    Try

      Dim lvwOrder As SortOrder

      ' Determine what the last sort order was and change it. 
      If SortingColumn Is Nothing Then

        lvwOrder = SortOrder.Ascending

      ElseIf newColumn.Equals(SortingColumn) Then

        If SortAscending Then
          lvwOrder = SortOrder.Ascending
          SortAscending = False
        Else
          lvwOrder = SortOrder.Descending
          SortAscending = True
        End If

      Else

        lvwOrder = SortOrder.Ascending

      End If

      ' Get the new sorting column. 
      SortingColumn = newColumn

      ' Create a comparer.
      ComponentList.ListViewItemSorter = New ListViewCompare _
          (ColumnToSort, lvwOrder)

      ' Sort.
      ComponentList.Sort()

    Catch ex As Exception
      MessageBox.Show("Error sorting list: " & ex.ToString, AppName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Try

  End Sub

#End Region

  ''' <summary>
  ''' Leaves add and edit mode, shows objEditedComponent in the title and control, and sets the
  ''' feedback in priority order. NOTPUBLISHED comes first, then a missing CAD file (checked only
  ''' when IsSwXDotWorks is False), then height 0; otherwise the feedback is cleared. Any exception
  ''' returns False.
  ''' </summary>
  Private Function ShowDetails() As Boolean

    Try

      AddMode = False
      EditMode = False
      EnableEditWindow(False)

      Me.Text = AppName & " " & clsLanguage.langStr(333) & " - [" & objEditedComponent.Name & "]"

      ctlComponent.ShowComponent(objEditedComponent, False)

      If objEditedComponent.Buildstatus = clsBaseComponent.enmBuildStatus.NOTPUBLISHED Then

        lblFeedback.Text = clsLanguage.langStr(1236)

      ElseIf clsOptions.Instance.IsSwXDotWorks = False And File.Exists(objEditedComponent.CADPath) = False Then

        lblFeedback.Text = clsLanguage.langStr(1237)

      Else

        If objEditedComponent.Height = 0 Then
          lblFeedback.Text = clsLanguage.langStr(1238)
        Else
          lblFeedback.Text = ""
        End If

      End If

      Return True

    Catch ex As Exception
      Return False
    End Try

  End Function

  ''' <summary>
  ''' Every listed menu entry is enabled exactly when edit mode is off, and the properties control
  ''' the other way round.
  ''' </summary>
  Private Sub EnableEditWindow(ByVal eMode As Boolean)

    EditMode = eMode

    ctlComponent.EnableControl(eMode)
    mnuOpen.Enabled = Not eMode
    mnuNew.Enabled = Not eMode
    mnuAddExisting.Enabled = Not eMode
    mnuEdit.Enabled = Not eMode
    mnuDelete.Enabled = Not eMode
    mnuFind.Enabled = Not eMode
    mnuImportData.Enabled = Not eMode
    mnuExport.Enabled = Not eMode
    mnuRemove.Enabled = Not eMode

  End Sub

  ''' <summary>
  ''' Opens the first selected row unless its icon is 2. With IsSwXDotWorks it always downloads by
  ''' swDocID. With Is3DEXPConnector it uses the local file when present and otherwise downloads
  ''' only when SW3DExperienceState is 1. Any other setting opens CADPath directly.
  ''' </summary>
  Private Sub OpenComponent()

    Dim comp As cwUDTDEF.clsComponent
    Dim success As Boolean

    Try

      If ComponentList.SelectedItems.Count > 0 AndAlso ComponentList.SelectedItems(0).ImageIndex <> 2 Then

        comp = objDatabase.GetComponent(ComponentList.SelectedItems(0).Tag, success, "")

        If success Then

          If clsOptions.Instance.IsSwXDotWorks Then

            Dim partFilePath As String = ""

            success = swCADFunc.clsSWFunc.Instance().DownloadFileFromPlatform(comp.swDocID, partFilePath)

            If success = True And String.IsNullOrEmpty(partFilePath.Trim) = False Then
              success = swCADFunc.clsSWFunc.Instance().OpenCADPart(partFilePath, comp.CADConfig)
            End If

          ElseIf clsOptions.Instance.Is3DEXPConnector Then

            If My.Computer.FileSystem.FileExists(comp.CADPath) Then
              success = swCADFunc.clsSWFunc.Instance().OpenCADPart(comp.CADPath, comp.CADConfig)
            Else
              If clsOptions.Instance.SW3DExperienceState = 1 Then
                Dim filePath As String = ""
                success = swCADFunc.clsSWFunc.Instance().DownloadFileFromPlatform(comp.swDocID, filePath)
                ' A downloaded path is saved for the document so that later opens can use the
                ' local file.
                If filePath <> "" Then
                  comp.CADPath = filePath
                  objDatabase.UpdatePathForDocument(comp.swDocID, filePath, False)
                End If
                If success = True And String.IsNullOrEmpty(filePath.Trim) = False Then
                  success = swCADFunc.clsSWFunc.Instance().OpenCADPart(filePath, comp.CADConfig)
                End If
              End If
            End If

          Else
            success = swCADFunc.clsSWFunc.Instance().OpenCADPart(comp.CADPath, comp.CADConfig)
          End If

          ' If Is3DEXPConnector finds no local file and the state is not 1, success keeps its True
          ' value from GetComponent and no message appears.
          If success = False Then

            MessageBox.Show(clsLanguage.langStr(357, AppName, comp.CADPath), AppName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

          End If

        End If

      End If

    Catch ex As Exception
      MessageBox.Show(ex.ToString, AppName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Try

  End Sub

  ''' <summary>
  ''' Shows the confirmation dialog, and only DeleteStatus 2 deletes. Each selected row may lose its
  ''' CAD file first, then its component, properties and custom properties, each step only if the
  ''' one before succeeded, and a failure names the component. The list is rebuilt from the filters
  ''' even when nothing was deleted.
  ''' </summary>
  Private Sub DeleteSelectedComponents()

    Dim comp As cwUDTDEF.clsComponent
    Dim dlg As frmDelete = New frmDelete
    Dim lsvItem As ListViewItem
    Dim success As Boolean
    Dim filePath As String = ""

    Try

      If ComponentList.SelectedItems.Count > 0 Then

        If dlg.DeleteStatus = 0 Then
          dlg.SetCaption(ComponentList.SelectedItems.Count)
          If clsOptions.Instance.IsSwXDotWorks Then
            ' The option to delete part files is hidden when IsSwXDotWorks is set.
            dlg.chkDeleteParts2.Visible = False
          End If
          dlg.ShowDialog()
        End If

        Cursor = System.Windows.Forms.Cursors.WaitCursor

        Me.Refresh()

        If dlg.DeleteStatus = 2 Then

          For Each lsvItem In ComponentList.SelectedItems

            comp = objDatabase.GetComponent(lsvItem.Tag, success, "")
            filePath = comp.CADPath

            If dlg.DeleteParts Then
              If File.Exists(filePath) Then
                File.Delete(filePath)
              End If
            End If

            success = objDatabase.DeleteComponent(lsvItem.Tag)

            If success = True Then
              success = objDatabase.DeleteComponentProperties(lsvItem.Tag)
              If success = True Then
                success = objDatabase.DeleteCustomComponentProperties(lsvItem.Tag)
              End If
            End If

            If success = False Then
              MessageBox.Show(clsLanguage.langStr(341, comp.Name), AppName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

          Next lsvItem

        End If

        RebuildComponentListBasedOnFilters()

        ' now select the top item from the current sort
        If ComponentList.Items.Count > 0 Then
          ' Selecting the top row loads it through SelectedIndexChanged.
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

        ' Listeners learn that the library may have changed after every confirmed or cancelled
        ' run.
        RaiseEvent LibraryInfoChanged()

      End If

    Catch ex As Exception

      ' filePath holds the CAD path of the last row read before the exception.
      MessageBox.Show(clsLanguage.langStr(341, filePath) & " " & clsLanguage.langStr(342), AppName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

    Finally

      Cursor = System.Windows.Forms.Cursors.Default
      ' The dialog is disposed on every path, including after an exception.
      dlg.Dispose()

    End Try

  End Sub

End Class
