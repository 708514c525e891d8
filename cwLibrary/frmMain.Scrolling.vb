' Keeps a row of filter controls lined up above the columns of the component list: each column has
' a combo box, a filter button and a clear-filter button. The three lists cbBoxControls,
' filterBtnControls and clearFilterBtnControls are read in parallel by index, one entry per
' column. Horizontal scrolling and resizing of the form or the split container all call one method
' that places every control from the column widths and the list's horizontal scroll position. The
' ListView subclass raises those scroll events from its window messages, and a separate comparer
' sorts items by the text of one column.
Option Strict Off
Option Explicit On

Partial Public Class frmMain
    Inherits DevComponents.DotNetBar.Office2007Form

    Public Delegate Sub LibraryInfoChangedEventHandler()

    'DPI scaling properties to new GUI

    Private Sub DeleteColumnAndCreateFilterControls(ByVal oldHeader As ColumnHeader, ByVal newHeader As ColumnHeader)

        ' Replaces the filter controls tied to oldHeader with fresh, unplaced ones named for
        ' newHeader. The new ones hold the same list index, so the lists stay aligned with the
        ' columns when the next positioning pass places them.
        Try
            ' The panel controls and list entries are found by the header text alone, in the forms
            ' "cbFilter_", "btnFilter_" and "btnClearFilter_" plus the text. Two columns with the
            ' same text would therefore match each other's controls.
            ComponentList.Columns.Remove(oldHeader)
            'remove the controls of the column to delete, so the new columns can be arranged without the deleted column
            If Me.SplitContainerMain.Panel1.Controls.ContainsKey("cbFilter_" & oldHeader.Text) Then
                Dim oldCbFilter As Control = Me.SplitContainerMain.Panel1.Controls("cbFilter_" & oldHeader.Text)
                Me.SplitContainerMain.Panel1.Controls.Remove(oldCbFilter)
                ' Once removed from the panel, the old control is disposed. Only its list entry is
                ' replaced below, never reused.
                oldCbFilter.Dispose()
            End If

            If Me.SplitContainerMain.Panel1.Controls.ContainsKey("btnFilter_" & oldHeader.Text) Then
                Dim oldBtnFilter As Control = Me.SplitContainerMain.Panel1.Controls("btnFilter_" & oldHeader.Text)
                Me.SplitContainerMain.Panel1.Controls.Remove(oldBtnFilter)
                oldBtnFilter.Dispose()
            End If

            If Me.SplitContainerMain.Panel1.Controls.ContainsKey("btnClearFilter_" & oldHeader.Text) Then
                Dim oldBtnClearFilter As Control = Me.SplitContainerMain.Panel1.Controls("btnClearFilter_" & oldHeader.Text)
                Me.SplitContainerMain.Panel1.Controls.Remove(oldBtnClearFilter)
                oldBtnClearFilter.Dispose()
            End If

            ' cnt ends as the index of the matching combo box. The button loops below reuse it, so
            ' all three new controls are inserted at that same index.
            Dim cnt As Integer = -1
            For Each cBBox As ComboBox In Me.cbBoxControls
                cnt += 1

                If cBBox.Tag.Equals("cbFilter_" & oldHeader.Text) Then
                    Me.cbBoxControls.Remove(cBBox)
                    Dim newCbBox As New ComboBox
                    newCbBox.Name = "cbFilter_" & newHeader.Text
                    newCbBox.Tag = "cbFilter_" & newHeader.Text
                    ' The new combo box starts disabled and hidden. Positioning later adds it to
                    ' the panel but does not show or enable it.
                    newCbBox.Enabled = False
                    newCbBox.DropDownStyle = ComboBoxStyle.DropDownList
                    newCbBox.Hide()
                    AddHandler newCbBox.SelectedIndexChanged, AddressOf FilterComboBox_SelectedIndexChanged
                    Me.cbBoxControls.Insert(cnt, newCbBox)
                    ' Leaving the loop right after Remove and Insert keeps the For Each from
                    ' reading the list it has just changed.
                    Exit For
                End If
            Next

            For Each filterBtn As Button In Me.filterBtnControls
                If filterBtn.Tag.Equals("btnFilter_" & oldHeader.Text) Then
                    Me.filterBtnControls.Remove(filterBtn)
                    Dim newFilterBtn As New Button
                    newFilterBtn.Name = "btnFilter_" & newHeader.Text
                    newFilterBtn.Tag = "btnFilter_" & newHeader.Text
                    newFilterBtn.Width = imgSize
                    newFilterBtn.Height = imgSize
                    newFilterBtn.FlatStyle = FlatStyle.Flat
                    newFilterBtn.FlatAppearance.BorderSize = 0
                    newFilterBtn.BackColor = Color.Transparent
                    newFilterBtn.BackgroundImage = objDPIHelper.GetImageResource(rm, "Filter")
                    newFilterBtn.BackgroundImageLayout = ImageLayout.None
                    newFilterBtn.ImageAlign = ContentAlignment.MiddleCenter
                    newFilterBtn.BringToFront()
                    AddHandler newFilterBtn.Click, AddressOf FilterButton_Click
                    Me.filterBtnControls.Insert(cnt, newFilterBtn)
                    Exit For
                End If
            Next

            For Each clearFilterBtn As Button In Me.clearFilterBtnControls
                If clearFilterBtn.Tag.Equals("btnClearFilter_" & oldHeader.Text) Then
                    Me.clearFilterBtnControls.Remove(clearFilterBtn)
                    Dim newClearFilterBtn As New Button
                    newClearFilterBtn.Name = "btnClearFilter_" & newHeader.Text
                    newClearFilterBtn.Tag = "btnClearFilter_" & newHeader.Text
                    newClearFilterBtn.Width = imgSize
                    newClearFilterBtn.Height = imgSize
                    newClearFilterBtn.FlatStyle = FlatStyle.Flat
                    newClearFilterBtn.FlatAppearance.BorderSize = 0
                    newClearFilterBtn.BackColor = Color.Transparent
                    newClearFilterBtn.BackgroundImage = objDPIHelper.GetImageResource(rm, "I_CWSearchClose")
                    newClearFilterBtn.BackgroundImageLayout = ImageLayout.None
                    newClearFilterBtn.ImageAlign = ContentAlignment.MiddleCenter
                    newClearFilterBtn.Hide()
                    AddHandler newClearFilterBtn.Click, AddressOf ClearFilterButton_Click
                    Me.clearFilterBtnControls.Insert(cnt, newClearFilterBtn)
                    Exit For
                End If
            Next

        Catch ex As Exception

            MessageBox.Show(ex.ToString)

        End Try

    End Sub
    ''' <summary>
    ''' Places each column's controls at that column's left edge, offset by the scroll position.
    ''' Example: columns 100 and 150 wide, panel X 0, dpiScaleFactor 1, imgSize 16, scrollPos 0.
    ''' Column 1's combo box goes to x=108 and is 150-16-8=126 wide. Its buttons go to
    ''' x=(100+150)-16=234.
    ''' </summary>
    Private Sub SetFilterControlPositionsAfterHScroll(ByVal scrollPos As Integer)
        Dim colHeaders As ListView.ColumnHeaderCollection = Me.ComponentList.Columns
        Dim firstColWidth As Integer = colHeaders.Item(0).Width
        Dim panel1BorderRect As Rectangle = Me.SplitContainerMain.Panel1.Bounds

        Try
            ' Each index i is read from all three lists, so the button lists must be at least as
            ' long as cbBoxControls.
            For i = 0 To Me.cbBoxControls.Count - 1
                Dim objCBBox As ComboBox = Me.cbBoxControls(i)
                Dim objFilterButton As Button = Me.filterBtnControls(i)
                Dim objClearFilterButton As Button = Me.clearFilterBtnControls(i)

                If i = 0 Then
                    ' The combo box sits above the list, its bottom 4 scaled pixels over
                    ' ComponentList.Top. Subtracting scrollPos moves it left as the list scrolls
                    ' right.
                    objCBBox.Location = New Point(panel1BorderRect.X + CInt(8 * dpiScaleFactor) - scrollPos, (Me.ComponentList.Top - objCBBox.Height) - CInt(4 * dpiScaleFactor))
                    objCBBox.Width = colHeaders.Item(i).Width - imgSize - CInt(8 * dpiScaleFactor)
                    Me.SplitContainerMain.Panel1.Controls.Add(objCBBox)

                    ' The filter button sits just inside the list's top edge, right-aligned to the
                    ' end of its column. BringToFront keeps it drawn over the list header.
                    objFilterButton.Location = New Point((colHeaders.Item(i).Width - imgSize) - scrollPos, Me.ComponentList.Top + 1)
                    Me.SplitContainerMain.Panel1.Controls.Add(objFilterButton)
                    objFilterButton.BringToFront()

                    ' The clear-filter button shares the filter button's x but lines up with the
                    ' combo box's top edge.
                    objClearFilterButton.Location = New Point((colHeaders.Item(i).Width - imgSize) - scrollPos, objCBBox.Top)
                    Me.SplitContainerMain.Panel1.Controls.Add(objClearFilterButton)
                Else
                    Dim j = 0
                    Dim locX As Integer = 0
                    Dim locXend As Integer = 0
                    ' locX sums the widths of all columns before i, giving column i's left edge.
                    While j < i
                        locX = locX + colHeaders.Item(j).Width
                        j = j + 1
                    End While
                    objCBBox.Location = New Point(panel1BorderRect.X + locX + CInt(8 * dpiScaleFactor) - scrollPos, (Me.ComponentList.Top - objCBBox.Height) - CInt(4 * dpiScaleFactor))
                    objCBBox.Width = colHeaders.Item(i).Width - imgSize - CInt(8 * dpiScaleFactor)

                    objCBBox.Width = colHeaders.Item(i).Width - imgSize - CInt(8 * dpiScaleFactor)
                    Me.SplitContainerMain.Panel1.Controls.Add(objCBBox)

                    j = 0
                    ' locXend also counts column i, giving its right edge, which the right-aligned
                    ' buttons need.
                    While j <= i
                        locXend = locXend + colHeaders.Item(j).Width
                        j = j + 1
                    End While
                    objFilterButton.Location = New Point(panel1BorderRect.X + locXend - imgSize - scrollPos, Me.ComponentList.Top + 1)
                    Me.SplitContainerMain.Panel1.Controls.Add(objFilterButton)
                    objFilterButton.BringToFront()

                    objClearFilterButton.Location = New Point(panel1BorderRect.X + locXend - imgSize - scrollPos, objCBBox.Top)
                    Me.SplitContainerMain.Panel1.Controls.Add(objClearFilterButton)
                End If
            Next
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' iYPos holds the horizontal scroll position, which is read fresh on each event.
    ''' </summary>
    Private Sub ComponentList_HScroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComponentList.HScroll
        Dim iYPos As Integer = 0
        iYPos = Me.ComponentList.HScrollPos

        SetFilterControlPositionsAfterHScroll(iYPos)
        ' The filter buttons were just brought to front, so this button is raised again to stay
        ' above them.
        Me.btnAddNewPropertyColumn.BringToFront()
    End Sub
    ''' <summary>
    ''' Resizing can change the panel bounds used for placement, so the same positioning pass runs
    ''' here.
    ''' </summary>
    Private Sub SplitContainerMain_Panel1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles SplitContainerMain.Resize

        Dim iYPos As Integer = 0
        iYPos = Me.ComponentList.HScrollPos

        SetFilterControlPositionsAfterHScroll(iYPos)
        Me.btnAddNewPropertyColumn.BringToFront()
    End Sub
    Private Sub frmMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        Dim iYPos As Integer = 0
        iYPos = Me.ComponentList.HScrollPos

        SetFilterControlPositionsAfterHScroll(iYPos)
        Me.btnAddNewPropertyColumn.BringToFront()
    End Sub


End Class
''' <summary>
''' Adds horizontal and vertical scroll events to a ListView and exposes both scroll bar positions
''' through user32.
''' </summary>
Public Class xListView
    Inherits ListView

    ''' <summary>
    ''' SB_HORZ and SB_VERT are the Win32 scroll bar selectors. The WM_ constants are the Win32
    ''' message numbers for horizontal scroll (0x114), vertical scroll (0x115), mouse wheel (0x20A)
    ''' and key down (0x100).
    ''' </summary>
    Private Const SB_HORZ As Integer = 0
    Private Const SB_VERT As Integer = 1
    Private Const WM_HSCROLL As Integer = 276
    Private Const WM_VSCROLL As Integer = 277
    Private Const WM_MOUSEWHEEL As Integer = 522
    Private Const WM_KEYDOWN As Integer = 256

    'DLL Libraries used for getting the scroll bar current position values for a ListView.
    Private Declare Function GetScrollPos Lib "user32.dll" (ByVal hwnd As IntPtr, ByVal nBar As Integer) As Integer
    ''' <summary>
    ''' SetScrollPos only moves the scroll box and redraws it when bRedraw is True. It does not
    ''' scroll the list's items.
    ''' </summary>
    Private Declare Function SetScrollPos Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal nBar As Integer, ByVal nPos As Integer, ByVal bRedraw As Boolean) As Integer

    Public Delegate Sub HScrollEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Delegate Sub VScrollEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)

    'Events to pass out as event changes.
    Public Event HScroll As HScrollEventHandler
    Public Event VScroll As VScrollEventHandler

    Protected Sub OnHScroll()
        RaiseEvent HScroll(Me, EventArgs.Empty)
    End Sub
    Protected Sub OnVScroll()
        RaiseEvent VScroll(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Get\Set the HorizontalScroll bar position for this ListView.
    ''' </summary>
    Public Property HScrollPos() As Integer
        Get
            ' The bar is read through user32, which only Windows has: elsewhere (Mono on Linux) no
            ' offset is known.
            If Environment.OSVersion.Platform <> PlatformID.Win32NT Then Return 0
            ' Reading Handle creates the window handle if it does not exist yet.
            Return GetScrollPos(Me.Handle, SB_HORZ)
        End Get
        Set(ByVal value As Integer)
            SetScrollPos(Me.Handle, SB_HORZ, value, True)
        End Set
    End Property
    ''' <summary>
    ''' Get\Set the Vertical scroll bar position for this ListView.
    ''' </summary>
    Public Property VScrollPos() As Integer
        Get
            Return GetScrollPos(Me.Handle, SB_VERT)
        End Get
        Set(ByVal value As Integer)
            SetScrollPos(Me.Handle, SB_VERT, value, True)
        End Set
    End Property
    ''' <summary>
    ''' The base window handles the message first, so the scroll position is already updated when
    ''' the event handlers read HScrollPos.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        MyBase.WndProc(m)
        'If the scroll bar was updated, then raise the event to handle it.
        If m.Msg = WM_HSCROLL Or m.Msg = WM_MOUSEWHEEL Then
            OnHScroll()
        End If
        If m.Msg = WM_KEYDOWN Then 'Cursor keys
            ' For WM_KEYDOWN, WParam carries the virtual-key code. Only Left and Right can move
            ' the view horizontally, so only they raise HScroll.
            Select Case m.WParam.ToInt32
                Case Keys.Left
                    OnHScroll()
                Case Keys.Right
                    OnHScroll()
            End Select
        End If
        If m.Msg = WM_VSCROLL Then
            OnVScroll()
        End If
    End Sub
End Class
''' <summary>
''' Implements the manual sorting of items by columns.
''' </summary>
Public Class ListViewCompare
    Implements IComparer

    Private m_ColumnNumber As Integer
    Private m_SortOrder As SortOrder

    ''' <summary>
    ''' column_number is a zero-based index into SubItems, where index 0 is the item's own text.
    ''' </summary>
    Public Sub New(ByVal column_number As Integer, ByVal sort_order As SortOrder)
        m_ColumnNumber = column_number
        m_SortOrder = sort_order
    End Sub

    ' Compare the items in the appropriate column
    ' for objects x and y.
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim item_x As ListViewItem = DirectCast(x, ListViewItem)
        Dim item_y As ListViewItem = DirectCast(y, ListViewItem)

        ' Which is less (-1), equal (0), or greater (+1).

        ' Get the sub-item values.
        Dim string_x As String
        ' If an item has too few sub-items, that column counts as an empty string. Such items sort
        ' first in ascending order, since "" compares below any non-empty text.
        If item_x.SubItems.Count <= m_ColumnNumber Then
            string_x = ""
        Else
            string_x = item_x.SubItems(m_ColumnNumber).Text
        End If

        Dim string_y As String
        If item_y.SubItems.Count <= m_ColumnNumber Then
            string_y = ""
        Else
            string_y = item_y.SubItems(m_ColumnNumber).Text
        End If

        ' Compare them.
        Dim result As Integer
        ' String.Compare here is culture-aware and case-sensitive. Descending order swaps the
        ' arguments rather than negating the result. Example: "Resistor" against "Capacitor" is
        ' positive ascending, so Capacitor comes first, and negative descending.
        If m_SortOrder = SortOrder.Ascending Then
            result = String.Compare(string_x, string_y)
        Else
            result = String.Compare(string_y, string_x)
        End If

        Return result
    End Function
End Class
