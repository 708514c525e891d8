' Keeps the per-column filter controls of the component list in step with the list, and turns the
' chosen filter values into a filtered component query. Each column can own a combo box, a clear
' button and a filter button. These are found in the split container's left panel by a name prefix
' plus the column header text; when that name lookup fails, the cbBoxControls,
' clearFilterBtnControls and filterBtnControls lists are used by column index instead. Column
' resizes decide which of these controls are visible and have
' SetFilterControlPositionsAfterHScroll re-place them at the list's current horizontal scroll
' position. Combo selections record the single active filter, rebuild the list and select its
' first row, while BuildFilteredComponentList maps localized header text to database field names,
' builds a WHERE clause and refills the list.
Imports cwLanguage.clsLanguage

Partial Public Class frmMain
    Inherits DevComponents.DotNetBar.Office2007Form

    ''' <summary>
    ''' Runs after any column of the component list is resized. It shows or hides the resized
    ''' column's filter controls by width, then re-places the filter controls of the columns to its
    ''' right. For a resized column other than the first, it also re-applies the same width rule to
    ''' each column to its right.
    ''' </summary>
    Private Sub ComponentList_ColumnWidthChanged(sender As Object, e As ColumnWidthChangedEventArgs) Handles ComponentList.ColumnWidthChanged

        Dim nColumnCount As Integer = 0
        Dim nColumnNewWidth As Integer = 0
        Dim i As Integer = 0
        Dim nHorzScrollPos As Integer = 0
        Dim nFirstColWidth As Integer = ComponentList.Columns(i).Width

        Try

            nColumnCount = ComponentList.Columns.Count

            If nColumnCount <> 0 Then
                ' The loop exits with i equal to e.ColumnIndex. If the list has no columns, i
                ' stays 0, so the first-column branch below is taken.
                For i = 0 To nColumnCount - 1 Step 1
                    If i = e.ColumnIndex Then
                        nColumnNewWidth = ComponentList.Columns(e.ColumnIndex).Width
                        Exit For 'we have everything we need
                    End If
                Next i
            End If

            ' The first column and every other column use the same show/hide rule. They differ
            ' only in what is done for the columns to the right.
            If i = 0 Then                                                       'we are resizing the very first column header
                ' The width threshold scales with DPI. At a scale factor of 1.25, CInt(50) gives
                ' 50, so a first column 45 pixels wide hides all three of its filter controls.
                If ComponentList.Columns(i).Width < CInt(40 * dpiScaleFactor) Then
                    'hide cb, clear filter button, and filter button because we don't have enough real estate for the dropdown containers
                    If SplitContainerMain.Panel1.Controls.ContainsKey("cbFilter_" & ComponentList.Columns(i).Text) Then 'this is the filtering cb with combobox dropdown
                        ' The combo is kept 25 scaled pixels narrower than its column. At scale
                        ' 1.25 that is CInt(31.25) = 31, so a 100 pixel column gets a 69 pixel
                        ' combo. It is still resized before being hidden, so it has the right
                        ' width if a later resize shows it again.
                        SplitContainerMain.Panel1.Controls("cbFilter_" & ComponentList.Columns(i).Text).Width = nColumnNewWidth - CInt(25 * dpiScaleFactor)
                        SplitContainerMain.Panel1.Controls("cbFilter_" & ComponentList.Columns(i).Text).Refresh()
                        SplitContainerMain.Panel1.Controls("cbFilter_" & ComponentList.Columns(i).Text).Hide()
                    ElseIf cbBoxControls.Count <> 0 Then
                        CType(cbBoxControls(i), ComboBox).Hide()
                    End If

                    If SplitContainerMain.Panel1.Controls.ContainsKey("btnClearFilter_" & ComponentList.Columns(i).Text) Then
                        nHorzScrollPos = ComponentList.HScrollPos
                        ' Filter controls are re-placed for the current horizontal scroll offset
                        ' before this button's visibility changes. The same pair of calls precedes
                        ' each named clear or filter button below.
                        SetFilterControlPositionsAfterHScroll(nHorzScrollPos)
                        SplitContainerMain.Panel1.Controls("btnClearFilter_" & ComponentList.Columns(i).Text).Hide()
                    ElseIf clearFilterBtnControls.Count <> 0 Then
                        CType(clearFilterBtnControls(i), Button).Hide()
                    End If

                    If SplitContainerMain.Panel1.Controls.ContainsKey("btnFilter_" & ComponentList.Columns(i).Text) Then
                        nHorzScrollPos = ComponentList.HScrollPos
                        SetFilterControlPositionsAfterHScroll(nHorzScrollPos)
                        SplitContainerMain.Panel1.Controls("btnFilter_" & ComponentList.Columns(i).Text).Hide()
                    ElseIf filterBtnControls.Count <> 0 Then
                        CType(filterBtnControls(i), Button).Hide()
                    End If
                Else                                                                'sufficient real estate for filter button
                    ' With enough width, the outcome depends on the named filter button. If it is
                    ' enabled, only the button is shown; if it is disabled, the combo and clear
                    ' button are shown instead. If the column has no named filter button, nothing
                    ' in this branch runs and visibility is left unchanged.
                    If SplitContainerMain.Panel1.Controls.ContainsKey("btnFilter_" & ComponentList.Columns(i).Text) Then
                        ' An enabled filter button means this column shows just the button. Its
                        ' combo and clear button are hidden even though they fit.
                        If SplitContainerMain.Panel1.Controls("btnFilter_" & ComponentList.Columns(i).Text).Enabled Then
                            If SplitContainerMain.Panel1.Controls.ContainsKey("cbFilter_" & ComponentList.Columns(i).Text) Then 'this is the filtering cb with combobox dropdown
                                SplitContainerMain.Panel1.Controls("cbFilter_" & ComponentList.Columns(i).Text).Width = nColumnNewWidth - CInt(25 * dpiScaleFactor)
                                SplitContainerMain.Panel1.Controls("cbFilter_" & ComponentList.Columns(i).Text).Refresh()
                                SplitContainerMain.Panel1.Controls("cbFilter_" & ComponentList.Columns(i).Text).Hide()
                            ElseIf cbBoxControls.Count <> 0 Then
                                CType(cbBoxControls(i), ComboBox).Hide()
                            End If

                            If SplitContainerMain.Panel1.Controls.ContainsKey("btnClearFilter_" & ComponentList.Columns(i).Text) Then
                                nHorzScrollPos = ComponentList.HScrollPos
                                SetFilterControlPositionsAfterHScroll(nHorzScrollPos)
                                SplitContainerMain.Panel1.Controls("btnClearFilter_" & ComponentList.Columns(i).Text).Hide()
                            ElseIf clearFilterBtnControls.Count <> 0 Then
                                CType(clearFilterBtnControls(i), Button).Hide()
                            End If

                            If SplitContainerMain.Panel1.Controls.ContainsKey("btnFilter_" & ComponentList.Columns(i).Text) Then
                                nHorzScrollPos = ComponentList.HScrollPos
                                SetFilterControlPositionsAfterHScroll(nHorzScrollPos)
                                SplitContainerMain.Panel1.Controls("btnFilter_" & ComponentList.Columns(i).Text).Show()
                            ElseIf filterBtnControls.Count <> 0 Then
                                CType(filterBtnControls(i), Button).Show()
                            End If
                        Else
                            ' A disabled filter button means the combo and clear button take the
                            ' column's header space. The combo is resized to the new width before
                            ' being shown, and the button is hidden.
                            If SplitContainerMain.Panel1.Controls.ContainsKey("cbFilter_" & ComponentList.Columns(i).Text) Then 'this is the filtering cb with combobox dropdown
                                SplitContainerMain.Panel1.Controls("cbFilter_" & ComponentList.Columns(i).Text).Width = nColumnNewWidth - CInt(25 * dpiScaleFactor)
                                SplitContainerMain.Panel1.Controls("cbFilter_" & ComponentList.Columns(i).Text).Refresh()
                                SplitContainerMain.Panel1.Controls("cbFilter_" & ComponentList.Columns(i).Text).Show()
                            ElseIf cbBoxControls.Count <> 0 Then
                                CType(cbBoxControls(i), ComboBox).Show()
                            End If

                            If SplitContainerMain.Panel1.Controls.ContainsKey("btnClearFilter_" & ComponentList.Columns(i).Text) Then
                                nHorzScrollPos = ComponentList.HScrollPos
                                SetFilterControlPositionsAfterHScroll(nHorzScrollPos)
                                SplitContainerMain.Panel1.Controls("btnClearFilter_" & ComponentList.Columns(i).Text).Show()
                            ElseIf clearFilterBtnControls.Count <> 0 Then
                                CType(clearFilterBtnControls(i), Button).Show()
                            End If

                            If SplitContainerMain.Panel1.Controls.ContainsKey("btnFilter_" & ComponentList.Columns(i).Text) Then
                                nHorzScrollPos = ComponentList.HScrollPos
                                SetFilterControlPositionsAfterHScroll(nHorzScrollPos)
                                SplitContainerMain.Panel1.Controls("btnFilter_" & ComponentList.Columns(i).Text).Hide()
                            ElseIf filterBtnControls.Count <> 0 Then
                                CType(filterBtnControls(i), Button).Hide()
                            End If
                        End If
                    End If
                End If

                'we are going to reposition the rest of the filter button form the second column over
                Dim nSumOfWidthOfPreviousColumns As Integer = 0
                Dim nTotalWidthOfColumns As Integer = ComponentList.Columns(i).Width

                ' After a first-column resize, the columns to the right only have their filter
                ' controls re-placed for the current scroll position. Their visibility is not
                ' re-evaluated here.
                For j = i + 1 To nColumnCount - 1 Step 1
                    nSumOfWidthOfPreviousColumns += ComponentList.Columns(j - 1).Width
                    nTotalWidthOfColumns += ComponentList.Columns(j).Width

                    'check if the filter buttons are enabled so that we can reposition them.
                    If SplitContainerMain.Panel1.Controls.ContainsKey("cbFilter_" & ComponentList.Columns(j).Text) Then 'this is the filtering cb with combobox dropdown
                        nHorzScrollPos = ComponentList.HScrollPos
                        SetFilterControlPositionsAfterHScroll(nHorzScrollPos)
                    End If

                    If SplitContainerMain.Panel1.Controls.ContainsKey("btnClearFilter_" & ComponentList.Columns(j).Text) Then
                        nHorzScrollPos = ComponentList.HScrollPos
                        SetFilterControlPositionsAfterHScroll(nHorzScrollPos)
                    End If

                    If SplitContainerMain.Panel1.Controls.ContainsKey("btnFilter_" & ComponentList.Columns(j).Text) Then
                        nHorzScrollPos = ComponentList.HScrollPos
                        SetFilterControlPositionsAfterHScroll(nHorzScrollPos)
                    End If
                Next

            Else
                ' The width of every column up to and including the resized one is summed. For
                ' example, columns of 120, 80 and 60 pixels with column 1 resized give 200.
                Dim nSumOfWidthOfPreviousColumnsAndSelf As Integer = 0
                For k = 0 To e.ColumnIndex Step 1
                    nSumOfWidthOfPreviousColumnsAndSelf += ComponentList.Columns(k).Width
                Next
                Dim nSumOfWidthOfPreviousColumns As Integer = nSumOfWidthOfPreviousColumnsAndSelf
                Dim nTotalWidthOfColumns As Integer = nSumOfWidthOfPreviousColumnsAndSelf

                'since we are resizing a column that is not the first, check if we should show the cb/clear button/filter button for this specific column
                If ComponentList.Columns(e.ColumnIndex).Width < CInt(40 * dpiScaleFactor) Then 'we don't have real estate to display the other dropdowns and filter button for this column
                    ' Same hide rule as for the first column, applied to e.ColumnIndex. The combo
                    ' is still resized to the column width less 25 scaled pixels before it is
                    ' hidden.
                    If SplitContainerMain.Panel1.Controls.ContainsKey("cbFilter_" & ComponentList.Columns(e.ColumnIndex).Text) Then 'this is the filtering cb with combobox dropdown
                        SplitContainerMain.Panel1.Controls("cbFilter_" & ComponentList.Columns(e.ColumnIndex).Text).Width = nColumnNewWidth - CInt(25 * dpiScaleFactor)
                        SplitContainerMain.Panel1.Controls("cbFilter_" & ComponentList.Columns(e.ColumnIndex).Text).Refresh()
                        SplitContainerMain.Panel1.Controls("cbFilter_" & ComponentList.Columns(e.ColumnIndex).Text).Hide()
                    ElseIf cbBoxControls.Count <> 0 Then
                        CType(cbBoxControls(e.ColumnIndex), ComboBox).Hide()
                    End If

                    If SplitContainerMain.Panel1.Controls.ContainsKey("btnClearFilter_" & ComponentList.Columns(e.ColumnIndex).Text) Then
                        nHorzScrollPos = ComponentList.HScrollPos
                        SetFilterControlPositionsAfterHScroll(nHorzScrollPos)
                        SplitContainerMain.Panel1.Controls("btnClearFilter_" & ComponentList.Columns(e.ColumnIndex).Text).Hide()
                    ElseIf clearFilterBtnControls.Count <> 0 Then
                        CType(clearFilterBtnControls(e.ColumnIndex), Button).Hide()
                    End If

                    If SplitContainerMain.Panel1.Controls.ContainsKey("btnFilter_" & ComponentList.Columns(e.ColumnIndex).Text) Then
                        nHorzScrollPos = ComponentList.HScrollPos
                        SetFilterControlPositionsAfterHScroll(nHorzScrollPos)
                        SplitContainerMain.Panel1.Controls("btnFilter_" & ComponentList.Columns(e.ColumnIndex).Text).Hide()
                    ElseIf filterBtnControls.Count <> 0 Then
                        CType(filterBtnControls(e.ColumnIndex), Button).Hide()
                    End If
                Else
                    ' Same enabled/disabled rule as for the first column. An enabled filter button
                    ' shows alone; a disabled one gives way to the combo and clear button.
                    If SplitContainerMain.Panel1.Controls.ContainsKey("btnFilter_" & ComponentList.Columns(e.ColumnIndex).Text) Then
                        If SplitContainerMain.Panel1.Controls("btnFilter_" & ComponentList.Columns(e.ColumnIndex).Text).Enabled Then
                            If SplitContainerMain.Panel1.Controls.ContainsKey("cbFilter_" & ComponentList.Columns(e.ColumnIndex).Text) Then 'this is the filtering cb with combobox dropdown
                                SplitContainerMain.Panel1.Controls("cbFilter_" & ComponentList.Columns(e.ColumnIndex).Text).Width = nColumnNewWidth - CInt(25 * dpiScaleFactor)
                                SplitContainerMain.Panel1.Controls("cbFilter_" & ComponentList.Columns(e.ColumnIndex).Text).Refresh()
                                SplitContainerMain.Panel1.Controls("cbFilter_" & ComponentList.Columns(e.ColumnIndex).Text).Hide()
                            ElseIf cbBoxControls.Count <> 0 Then
                                CType(cbBoxControls(e.ColumnIndex), ComboBox).Hide()
                            End If

                            If SplitContainerMain.Panel1.Controls.ContainsKey("btnClearFilter_" & ComponentList.Columns(e.ColumnIndex).Text) Then
                                nHorzScrollPos = ComponentList.HScrollPos
                                SetFilterControlPositionsAfterHScroll(nHorzScrollPos)
                                SplitContainerMain.Panel1.Controls("btnClearFilter_" & ComponentList.Columns(e.ColumnIndex).Text).Hide()
                            ElseIf clearFilterBtnControls.Count <> 0 Then
                                CType(clearFilterBtnControls(e.ColumnIndex), Button).Hide()
                            End If

                            If SplitContainerMain.Panel1.Controls.ContainsKey("btnFilter_" & ComponentList.Columns(e.ColumnIndex).Text) Then
                                nHorzScrollPos = ComponentList.HScrollPos
                                SetFilterControlPositionsAfterHScroll(nHorzScrollPos)
                                SplitContainerMain.Panel1.Controls("btnFilter_" & ComponentList.Columns(e.ColumnIndex).Text).Show()
                            ElseIf filterBtnControls.Count <> 0 Then
                                CType(filterBtnControls(e.ColumnIndex), Button).Show()
                            End If
                        Else
                            If SplitContainerMain.Panel1.Controls.ContainsKey("cbFilter_" & ComponentList.Columns(e.ColumnIndex).Text) Then 'this is the filtering cb with combobox dropdown
                                SplitContainerMain.Panel1.Controls("cbFilter_" & ComponentList.Columns(e.ColumnIndex).Text).Width = nColumnNewWidth - CInt(25 * dpiScaleFactor)
                                SplitContainerMain.Panel1.Controls("cbFilter_" & ComponentList.Columns(e.ColumnIndex).Text).Refresh()
                                SplitContainerMain.Panel1.Controls("cbFilter_" & ComponentList.Columns(e.ColumnIndex).Text).Show()
                            ElseIf cbBoxControls.Count <> 0 Then
                                CType(cbBoxControls(e.ColumnIndex), ComboBox).Show()
                            End If

                            If SplitContainerMain.Panel1.Controls.ContainsKey("btnClearFilter_" & ComponentList.Columns(e.ColumnIndex).Text) Then
                                nHorzScrollPos = ComponentList.HScrollPos
                                SetFilterControlPositionsAfterHScroll(nHorzScrollPos)
                                SplitContainerMain.Panel1.Controls("btnClearFilter_" & ComponentList.Columns(e.ColumnIndex).Text).Show()
                            ElseIf clearFilterBtnControls.Count <> 0 Then
                                CType(clearFilterBtnControls(e.ColumnIndex), Button).Show()
                            End If

                            If SplitContainerMain.Panel1.Controls.ContainsKey("btnFilter_" & ComponentList.Columns(e.ColumnIndex).Text) Then
                                nHorzScrollPos = ComponentList.HScrollPos
                                SetFilterControlPositionsAfterHScroll(nHorzScrollPos)
                                SplitContainerMain.Panel1.Controls("btnFilter_" & ComponentList.Columns(e.ColumnIndex).Text).Hide()
                            ElseIf filterBtnControls.Count <> 0 Then
                                CType(filterBtnControls(e.ColumnIndex), Button).Hide()
                            End If
                        End If
                    End If
                End If

                ' Resizing the last column leaves nothing to its right, so the loop is skipped.
                ' Otherwise, each column to the right gets its visibility re-evaluated, because
                ' its controls move when an earlier column changes width.
                If e.ColumnIndex <> nColumnCount - 1 Then
                    For l = e.ColumnIndex + 1 To nColumnCount - 1 Step 1
                        nTotalWidthOfColumns += ComponentList.Columns(l).Width

                        ' Each later column is tested against its own width, not the resized
                        ' column's width. For example, at scale 1, a 30 pixel column to the right
                        ' loses its controls, while a 90 pixel one keeps them.
                        If ComponentList.Columns(l).Width < CInt(40 * dpiScaleFactor) Then 'we don't have real estate to display the other dropdowns and filter button for this column
                            If SplitContainerMain.Panel1.Controls.ContainsKey("cbFilter_" & ComponentList.Columns(l).Text) Then 'this is the filtering cb with combobox dropdown
                                nHorzScrollPos = ComponentList.HScrollPos
                                SetFilterControlPositionsAfterHScroll(nHorzScrollPos)
                                SplitContainerMain.Panel1.Controls("cbFilter_" & ComponentList.Columns(l).Text).Hide()
                            ElseIf cbBoxControls.Count <> 0 Then
                                CType(cbBoxControls(l), ComboBox).Hide()
                            End If

                            If SplitContainerMain.Panel1.Controls.ContainsKey("btnClearFilter_" & ComponentList.Columns(l).Text) Then
                                nHorzScrollPos = ComponentList.HScrollPos
                                SetFilterControlPositionsAfterHScroll(nHorzScrollPos)
                                SplitContainerMain.Panel1.Controls("btnClearFilter_" & ComponentList.Columns(l).Text).Hide()
                            ElseIf clearFilterBtnControls.Count <> 0 Then
                                CType(clearFilterBtnControls(l), Button).Hide()
                            End If

                            If SplitContainerMain.Panel1.Controls.ContainsKey("btnFilter_" & ComponentList.Columns(l).Text) Then
                                nHorzScrollPos = ComponentList.HScrollPos
                                SetFilterControlPositionsAfterHScroll(nHorzScrollPos)
                                SplitContainerMain.Panel1.Controls("btnFilter_" & ComponentList.Columns(l).Text).Hide()
                            ElseIf filterBtnControls.Count <> 0 Then
                                CType(filterBtnControls(l), Button).Hide()
                            End If
                        Else                    'sufficient real estate for filter button
                            If SplitContainerMain.Panel1.Controls.ContainsKey("btnFilter_" & ComponentList.Columns(l).Text) Then
                                If SplitContainerMain.Panel1.Controls("btnFilter_" & ComponentList.Columns(l).Text).Enabled Then
                                    ' For later columns the combo is only re-placed and then shown
                                    ' or hidden. Its width is not recalculated, because those
                                    ' columns did not change width.
                                    If SplitContainerMain.Panel1.Controls.ContainsKey("cbFilter_" & ComponentList.Columns(l).Text) Then
                                        nHorzScrollPos = ComponentList.HScrollPos
                                        SetFilterControlPositionsAfterHScroll(nHorzScrollPos)
                                        SplitContainerMain.Panel1.Controls("cbFilter_" & ComponentList.Columns(l).Text).Hide()
                                    ElseIf cbBoxControls.Count <> 0 Then
                                        CType(cbBoxControls(l), ComboBox).Hide()
                                    End If

                                    If SplitContainerMain.Panel1.Controls.ContainsKey("btnClearFilter_" & ComponentList.Columns(l).Text) Then
                                        nHorzScrollPos = ComponentList.HScrollPos
                                        SetFilterControlPositionsAfterHScroll(nHorzScrollPos)
                                        SplitContainerMain.Panel1.Controls("btnClearFilter_" & ComponentList.Columns(l).Text).Hide()
                                    ElseIf clearFilterBtnControls.Count <> 0 Then
                                        CType(clearFilterBtnControls(l), Button).Hide()
                                    End If

                                    If SplitContainerMain.Panel1.Controls.ContainsKey("btnFilter_" & ComponentList.Columns(l).Text) Then
                                        nHorzScrollPos = ComponentList.HScrollPos
                                        SetFilterControlPositionsAfterHScroll(nHorzScrollPos)
                                        SplitContainerMain.Panel1.Controls("btnFilter_" & ComponentList.Columns(l).Text).Show()
                                    ElseIf filterBtnControls.Count <> 0 Then
                                        CType(filterBtnControls(l), Button).Show()
                                    End If
                                Else
                                    If SplitContainerMain.Panel1.Controls.ContainsKey("cbFilter_" & ComponentList.Columns(l).Text) Then
                                        nHorzScrollPos = ComponentList.HScrollPos
                                        SetFilterControlPositionsAfterHScroll(nHorzScrollPos)
                                        SplitContainerMain.Panel1.Controls("cbFilter_" & ComponentList.Columns(l).Text).Show()
                                    ElseIf cbBoxControls.Count <> 0 Then
                                        CType(cbBoxControls(l), ComboBox).Show()
                                    End If

                                    If SplitContainerMain.Panel1.Controls.ContainsKey("btnClearFilter_" & ComponentList.Columns(l).Text) Then
                                        nHorzScrollPos = ComponentList.HScrollPos
                                        SetFilterControlPositionsAfterHScroll(nHorzScrollPos)
                                        SplitContainerMain.Panel1.Controls("btnClearFilter_" & ComponentList.Columns(l).Text).Show()
                                    ElseIf clearFilterBtnControls.Count <> 0 Then
                                        CType(clearFilterBtnControls(l), Button).Show()
                                    End If

                                    If SplitContainerMain.Panel1.Controls.ContainsKey("btnFilter_" & ComponentList.Columns(l).Text) Then
                                        nHorzScrollPos = ComponentList.HScrollPos
                                        SetFilterControlPositionsAfterHScroll(nHorzScrollPos)
                                        SplitContainerMain.Panel1.Controls("btnFilter_" & ComponentList.Columns(l).Text).Hide()
                                    ElseIf filterBtnControls.Count <> 0 Then
                                        CType(filterBtnControls(l), Button).Hide()
                                    End If
                                End If
                            End If
                        End If
                        nSumOfWidthOfPreviousColumns += ComponentList.Columns(l).Width
                    Next
                End If
            End If

            'once all the controls are in place, position the + button
            btnAddNewPropertyColumn.BringToFront()

        Catch ex As Exception
            ' Any failure during repositioning is shown as the full exception text, and the column
            ' keeps its new width.
            MessageBox.Show(ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Refills the component list from the database using the given pairs of localized column
    ''' header text and filter value. Pairs whose header matches none of the five known columns are
    ''' ignored. If none match, no query is made and the list ends up empty.
    ''' </summary>
    Private Sub BuildFilteredComponentList(ByVal colNameAndFilterStrList As List(Of KeyValuePair(Of String, String)))
        Dim arrComponents() As cwUDTDEF.clsComponent = Nothing
        Dim bComponentsFound As Boolean
        Dim newColNameAndFilterStrList As New List(Of KeyValuePair(Of String, String))

        Try
            ' The wait cursor and the cleared list are set before any mapping or query. This means
            ' a failed query leaves the list empty, and the Finally block restores the cursor.
            Me.Cursor = Cursors.WaitCursor

            'clear the component and edrawing view info
            ComponentList.Items.Clear()

            'create a new list with the proper column names to use for the filter button results
            For Each kvPair As KeyValuePair(Of String, String) In colNameAndFilterStrList
                ' Header texts come from langStr, so comparison is against the current language's
                ' captions. Each match is replaced with the fixed field name used in the query.
                If kvPair.Key.Equals(langStr(383)) Then 'Name
                    newColNameAndFilterStrList.Add(New KeyValuePair(Of String, String)("Name", kvPair.Value))
                ElseIf kvPair.Key.Equals(langStr(382)) Then 'Part Number
                    newColNameAndFilterStrList.Add(New KeyValuePair(Of String, String)("PartNumber", kvPair.Value))

                ElseIf kvPair.Key.Equals(langStr(2125)) Then 'Device Class
                    newColNameAndFilterStrList.Add(New KeyValuePair(Of String, String)("DeviceClass", kvPair.Value))
                ElseIf kvPair.Key.Equals(langStr(812)) Then 'RefDesSeed
                    newColNameAndFilterStrList.Add(New KeyValuePair(Of String, String)("RefDesSeed", kvPair.Value))
                ElseIf kvPair.Key.Equals(langStr(337)) Then 'Height
                    ' Height is parsed as a number and divided by 1000 before the query. For
                    ' example, "2" becomes 0.002. A value that cannot be parsed throws, which is
                    ' caught below and reported.
                    newColNameAndFilterStrList.Add(New KeyValuePair(Of String, String)("Height", (CDbl(kvPair.Value) / 1000).ToString))
                End If
            Next

            ' Only recognized columns reach here, so an unmatched filter set skips the query and
            ' leaves bComponentsFound False.
            If newColNameAndFilterStrList IsNot Nothing AndAlso newColNameAndFilterStrList.Count <> 0 Then
                Dim whereStr As String = "WHERE"
                For Each kvPair As KeyValuePair(Of String, String) In newColNameAndFilterStrList
                    ' Single quotes in a value are doubled so the value stays inside its quoted
                    ' literal. For example, O'Neil becomes 'O''Neil'. Every pair adds a trailing "
                    ' AND".
                    whereStr += " " & kvPair.Key & "='" & Replace(kvPair.Value, "'", "''") & "' AND"
                Next
                ' Dropping the last four characters removes the final " AND". For example, two
                ' pairs give "WHERE Name='R1' AND Height='0.002'".
                whereStr = whereStr.Remove(whereStr.Length - 4)

                ' GetFilteredComponents returns the matching components and reports through the
                ' ByRef flag whether any were found.
                arrComponents = objDatabase.GetFilteredComponents(whereStr, bComponentsFound)
            End If

            ' Rows are added only when the flag is set and an array came back. In every other case
            ' the list stays empty.
            If bComponentsFound And arrComponents IsNot Nothing Then
                Dim itemX As ListViewItem

                'for each arrComponents, create a listview item
                For i = 0 To UBound(arrComponents) Step 1
                    itemX = New ListViewItem()
                    ' Each component is written into a fresh list item before being added to the
                    ' list.
                    RefreshComponentListItem(itemX, arrComponents(i), False)

                    'add the item to the list view
                    ComponentList.Items.Add(itemX)
                Next i
            End If

            'if we have items in the list
            If ComponentList.Items.Count > 0 Then
                'enable the open/edit/save/delete menu options
                mnuOpen.Enabled = True
                ' When at least one component is listed, the context and main menu actions that
                ' act on components are enabled.
                mnuRHOpen.Enabled = True
                mnuRHEdit.Enabled = True
                mnuEdit.Enabled = True
                mnuRHDelete.Enabled = True
                mnuDelete.Enabled = True
                mnuRHFind.Enabled = True
                mnuSelectAll.Enabled = True
                mnuExport.Enabled = True
                mnuRemove.Enabled = True
                ' The counter always starts at the first item. For example, 12 matches show
                ' "1/12".
                lblCount.Text = "1/" & ComponentList.Items.Count 'show that we are viewing component 1 of whatever was found

                'sort the component list
                SortAscending = True
                ' Results are sorted ascending on the first column after every rebuild, whatever
                ' order the query returned.
                SortColumns(0)
            Else
                ' An empty result is handed to ShowNoComponents instead of enabling the menus.
                ShowNoComponents()
            End If
        Catch ex As Exception
            ' The localized error caption is shown ahead of the exception text, with the
            ' application name as the title.
            MessageBox.Show(langStr(339) & " " & ex.ToString(), AppName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Finally
            ' Feedback text and cursor are reset in Finally, so they recover even when mapping or
            ' querying throws.
            lblFeedback.Text = ""
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it runs only for combo boxes it is attached to at runtime. It
    ''' records the base filter, rebuilds the list from the current filters, and then syncs the
    ''' component detail control with the result.
    ''' </summary>
    Private Sub FilterComboBox_SelectedIndexChanged(sender As Object, e As EventArgs)

        ' Called before the rebuild so that baseFilterName already reflects which filter combos
        ' are enabled.
        SetBaseFilterName()

        RebuildComponentListBasedOnFilters()

        'position at first item in list. If user changes this selection then they will be in serious need of more coffee ;)
        If ComponentList.Items.Count > 0 Then
            ' Selecting the first row gives the detail control a component to show. This is why
            ' its property buttons are enabled alongside it.
            ComponentList.Items(0).Selected = True
            ctlComponent.EnableAddNewCustomPropertyButton(True)
            ctlComponent.EnableDeleteCustomPropertyButton(True)
            ctlComponent.EnableEditPropertyButton(True)
        Else
            ' With no rows left after filtering, the detail control is cleared, and its add,
            ' delete and edit property buttons are disabled.
            ctlComponent.ClearControl()
            ctlComponent.EnableAddNewCustomPropertyButton(False)
            ctlComponent.EnableDeleteCustomPropertyButton(False)
            ctlComponent.EnableEditPropertyButton(False)
        End If

    End Sub

    ''' <summary>
    ''' Widens a combo box's drop-down so that its longest item fits. It starts from the current
    ''' DropDownWidth, so the drop-down is never made narrower.
    ''' </summary>
    Private Sub FilterComboBox_AdjustComboBoxWidth(sender As Object, e As EventArgs)
        Dim senderComboBox As ComboBox = DirectCast(sender, ComboBox)
        ' Starting at the existing DropDownWidth means short item lists keep at least that width.
        Dim nMaxWidth As Integer = senderComboBox.DropDownWidth
        Dim g As Graphics = senderComboBox.CreateGraphics()
        ' Room for a vertical scroll bar is reserved only when there are more items than the
        ' drop-down shows at once.
        Dim vertScrollBarWidth As Integer = If(senderComboBox.Items.Count > senderComboBox.MaxDropDownItems, SystemInformation.VerticalScrollBarWidth, 0)
        Dim newWidth As Integer = 0

        For Each s As Object In senderComboBox.Items
            Dim strItem As String = CStr(s)
            ' Each item's text is measured in the form's font, plus the scroll bar allowance and 4
            ' scaled pixels. For example, a 130 pixel string with a 17 pixel scroll bar at scale 1
            ' needs 151.
            newWidth = CInt(g.MeasureString(strItem, Me.Font).Width) + vertScrollBarWidth + CInt(4 * dpiScaleFactor)

            If nMaxWidth < newWidth Then
                nMaxWidth = newWidth
            End If
        Next
        g.Dispose()
        ' The widest measured value is applied once, after the Graphics object is released.
        senderComboBox.DropDownWidth = nMaxWidth
    End Sub

    ''' <summary>
    ''' Records the name of the only enabled filter combo as baseFilterName. With zero or several
    ''' enabled combos it leaves baseFilterName unchanged.
    ''' </summary>
    Private Sub SetBaseFilterName()

        'Check that we have a single filter and set filtername variable
        Dim nFilterCount As Integer = 0

        ' The first pass only counts enabled combos that are found by column header text. Columns
        ' without a named combo are skipped.
        For Each col As ColumnHeader In ComponentList.Columns
            If SplitContainerMain.Panel1.Controls.ContainsKey("cbFilter_" & col.Text) Then
                If SplitContainerMain.Panel1.Controls("cbFilter_" & col.Text).Enabled Then
                    nFilterCount += 1
                End If
            End If
        Next

        ' A second pass runs only when exactly one combo is enabled. For example, if the "Name"
        ' combo alone is enabled, baseFilterName becomes "cbFilter_" followed by that header text.
        If nFilterCount = 1 Then
            For Each col As ColumnHeader In ComponentList.Columns
                If SplitContainerMain.Panel1.Controls.ContainsKey("cbFilter_" & col.Text) Then
                    If SplitContainerMain.Panel1.Controls("cbFilter_" & col.Text).Enabled Then
                        ' The stored value is the control's key, built from the same prefix and
                        ' header text used to look the combo up in the panel.
                        baseFilterName = "cbFilter_" & col.Text
                    End If
                End If
            Next
        End If

    End Sub

End Class
