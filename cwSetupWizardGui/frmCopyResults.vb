' Shows the outcome of a component copy as a sortable four-column list, lets the user retry failed
' rows by double-clicking them, and can save the list as delimited text. The parameterised
' constructor fills the list from a component-to-status Hashtable and keeps that same table, so
' retries done in the double-click handler write their new status back into it and bump
' componentsAdded. Column clicks put a ListViewComparer on the list and mark the sorted header
' with a two-character prefix, which the next click reads to flip the order. Saving goes through
' GetResultsAsString and QuoteField.
Imports System.IO

Public Class frmCopyResults

    ''' <summary>
    ''' Built-in defaults; TranslateForm replaces every one of these, so they only remain when the
    ''' parameterless constructor is used.
    ''' </summary>
    Dim sHeader1 As String = "Package Name"
    Dim sHeader2 As String = "Part Number"
    Dim sHeader3 As String = "Destination Path"
    Dim sHeader4 As String = "Copy Status"
    Dim sCaption As String = "The following is a summary of the component wizard results. Double-click a failed component in the list below to retry."
    Dim sClose As String = "&Close"
    Dim sSave As String = "&Save"
    Dim sFilter As String = "Comma-seperated files (*.csv)|*.csv|Text files (*.txt)|*.txt|All files (*.*)|*.*"
    Dim sTitle As String = "Please browse to location to save the results to. The file will be a comma delimited text file."
    Dim sSaveError As String = "Save of results to '%1' failed."
    Dim sSaveSuccess As String = "Results saved to '%1'."

    ''' <summary>
    ''' Library, destination folder, mode flag and status table saved by the main constructor for
    ''' reuse by the retry handler.
    ''' </summary>
    Dim mCWLib As belbeLor.clsLibrary = Nothing
    Dim mComponentPath As String = ""
    Dim mForComponentWizard As Boolean
    Dim mCompsAndStatus As Hashtable

    ''' <summary>
    ''' Header that currently carries the "&gt; " or "&lt; " sort prefix; Nothing until the first
    ''' column click.
    ''' </summary>
    Private mSortingColumn As ColumnHeader = Nothing

    ''' <summary>
    ''' Sorts rows by the text of one column, treating the values as numbers or dates when both
    ''' sides parse as such.
    ''' </summary>
    Public Class ListViewComparer
        Implements IComparer

        Private m_ColumnNumber As Integer
        Private m_SortOrder As SortOrder

        Public Sub New(column_number As Integer, sort_order As SortOrder)
            m_ColumnNumber = column_number
            m_SortOrder = sort_order
        End Sub

        ''' <summary>
        ''' Descending order is produced by swapping the operands rather than negating the result.
        ''' </summary>
        Public Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare
            Dim item_x As ListViewItem = x
            Dim item_y As ListViewItem = y

            ' Get the sub-item values.
            Dim string_x As String
            ' A row with too few sub-items compares as an empty string instead of throwing.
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
            If m_SortOrder = SortOrder.Ascending Then
                ' Numeric check comes before the date check, so "10" and "9" sort as 9 < 10 rather
                ' than as text.
                If IsNumeric(string_x) And IsNumeric(string_y) Then
                    result = Val(string_x).CompareTo(Val(string_y))
                ElseIf IsDate(string_x) And IsDate(string_y) Then
                    result = DateTime.Parse(string_x).CompareTo(DateTime.Parse(string_y))
                Else
                    result = String.Compare(string_x, string_y)
                End If
            Else
                If IsNumeric(string_x) And IsNumeric(string_y) Then
                    result = Val(string_y).CompareTo(Val(string_x))
                ElseIf IsDate(string_x) And IsDate(string_y) Then
                    result = DateTime.Parse(string_y).CompareTo(DateTime.Parse(string_x))
                Else
                    result = String.Compare(string_y, string_x)
                End If
            End If

            Return result
        End Function
    End Class

    ''' <summary>
    ''' Loads localized text and applies it to the label, the four column headers and both buttons,
    ''' so it must run after InitializeComponent has created those controls.
    ''' </summary>
    Private Sub TranslateForm()
        ' Header texts are converted to title case under the current thread culture.
        sHeader1 = Threading.Thread.CurrentThread.CurrentCulture.TextInfo.ToTitleCase(cwLanguage.clsLanguage.LangStr(1869))
        sHeader2 = Threading.Thread.CurrentThread.CurrentCulture.TextInfo.ToTitleCase(cwLanguage.clsLanguage.LangStr(1870))
        sHeader3 = Threading.Thread.CurrentThread.CurrentCulture.TextInfo.ToTitleCase(cwLanguage.clsLanguage.LangStr(1875))
        sHeader4 = Threading.Thread.CurrentThread.CurrentCulture.TextInfo.ToTitleCase(cwLanguage.clsLanguage.LangStr(1876))
        sCaption = cwLanguage.clsLanguage.LangStr(1877)
        sClose = cwLanguage.clsLanguage.LangStr(928)
        sSave = cwLanguage.clsLanguage.LangStr(1027)
        sFilter = cwLanguage.clsLanguage.LangStr(1878)
        sTitle = cwLanguage.clsLanguage.LangStr(1879)
        sSaveError = cwLanguage.clsLanguage.LangStr(1880)
        sSaveSuccess = cwLanguage.clsLanguage.LangStr(1881)

        lblCaption.Text = sCaption
        lvResults.Columns(0).Text = sHeader1
        lvResults.Columns(1).Text = sHeader2
        lvResults.Columns(2).Text = sHeader3
        lvResults.Columns(3).Text = sHeader4
        btnOK.Text = sClose
        btnSave.Text = sSave
    End Sub

    ''' <summary>
    ''' Creates the form without translation or data; the list stays empty and the status table
    ''' stays Nothing.
    ''' </summary>
    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Builds the results list: each Hashtable key is a component and its value a copy status,
    ''' shown as image 0 when Success and image 1 otherwise; TranslateForm runs straight after
    ''' InitializeComponent.
    ''' </summary>
    Sub New(ByVal componentsAndStatus As Hashtable, ByVal cwLib As belbeLor.clsLibrary, ByVal oldCompPath As String,
            ByVal newCompPath As String, Optional ByVal forCompWizard As Boolean = False, Optional ByVal copyFile As Boolean = False)
        Dim status As wizForm.ComponentCopyStatus = wizForm.ComponentCopyStatus.Success
        Dim myItem As ListViewItem
        ' An empty old path means each component's own folder is treated as the prefix to replace.
        Dim isDirectPath As Boolean = oldCompPath = ""

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        TranslateForm()
        mCWLib = cwLib
        mComponentPath = newCompPath
        mForComponentWizard = forCompWizard
        mCompsAndStatus = componentsAndStatus

        ' Trailing backslashes are removed from both paths so the prefix swap does not leave a
        ' doubled or missing separator.
        oldCompPath = oldCompPath.TrimEnd(CChar("\"))
        newCompPath = newCompPath.TrimEnd(CChar("\"))

        If componentsAndStatus IsNot Nothing Then
            For Each component As cwUDTDEF.clsComponent In componentsAndStatus.Keys
                ' The stored value is converted to Integer before being used as a status.
                status = CInt(componentsAndStatus(component))
                If status = wizForm.ComponentCopyStatus.Success Then
                    myItem = lvResults.Items.Add(component.Name, 0)
                Else
                    myItem = lvResults.Items.Add(component.Name, 1)
                End If

                ' Example: CADPath "C:\Lib\x.prt" gives old prefix "C:\Lib", so with new path
                ' "D:\New" the row shows "D:\New\x.prt".
                If isDirectPath Then
                    oldCompPath = Path.GetDirectoryName(component.CADPath)
                End If

                myItem.SubItems.Add(component.PartNumber)
                ' Case-insensitive replace: old "C:\Old" and CADPath "c:\old\p\a.prt" give
                ' "D:\New\p\a.prt" for new path "D:\New".
                myItem.SubItems.Add(Replace(component.CADPath, oldCompPath, newCompPath, , , CompareMethod.Text))
                myItem.SubItems.Add(status.ToString)
                ' The component object is kept on the row so the retry handler can find its entry
                ' in the status table.
                myItem.Tag = component
            Next
        End If
    End Sub

    ''' <summary>
    ''' Number of rows that a retry turned into Success; readable by the caller after the form
    ''' closes.
    ''' </summary>
    Public componentsAdded As Integer = 0

    ''' <summary>
    ''' Retries every selected row whose stored status is not Success; rows already marked Success
    ''' are skipped.
    ''' </summary>
    Private Sub lvResults_DoubleClick(sender As Object, e As EventArgs) Handles lvResults.DoubleClick
        Dim component As cwUDTDEF.clsComponent = Nothing
        Dim status As wizForm.ComponentCopyStatus = wizForm.ComponentCopyStatus.Success
        Dim bDoToAll As Boolean = False
        Dim bCopyAdhocReference As Boolean = False
        Dim bCopyCostingReference As Boolean = False
        Dim bCopyVarCfgData As Boolean = False
        Dim bMapMateToMaterial As Boolean = False

        If lvResults.SelectedItems IsNot Nothing Then
            For Each myItem As ListViewItem In lvResults.SelectedItems
                component = myItem.Tag

                If Not CInt(mCompsAndStatus(component)) = wizForm.ComponentCopyStatus.Success Then
                    ' In component-wizard mode a row showing image 0 is retried with UpdateLibrary
                    ' and any other row with AddToLibrary; otherwise only rows showing image 1 are
                    ' retried, through wizForm.AddToLibrary.
                    If mForComponentWizard Then
                        If myItem.ImageIndex = 0 Then
                            status = compWizForm.UpdateLibrary(component, mCWLib)
                        Else
                            status = compWizForm.AddToLibrary(component, mCWLib, mComponentPath, bDoToAll, bCopyAdhocReference, bCopyCostingReference, bCopyVarCfgData, bMapMateToMaterial)
                        End If
                    Else
                        If myItem.ImageIndex = 1 Then
                            status = wizForm.AddToLibrary(component, mCWLib, mComponentPath, bDoToAll, bCopyAdhocReference, bCopyCostingReference, bCopyVarCfgData, bMapMateToMaterial)
                        End If
                    End If

                    ' Only a Success result changes the icon; a failed retry leaves the row as it
                    ' was.
                    If status = wizForm.ComponentCopyStatus.Success Then
                        myItem.ImageIndex = 0
                    End If

                    myItem.SubItems(0).Text = component.Name
                    myItem.SubItems(1).Text = component.PartNumber

                    ' An Ignored result leaves the status column, the shared table and the counter
                    ' untouched, so the row can be retried again.
                    If status <> wizForm.ComponentCopyStatus.Ignored Then
                        myItem.SubItems(3).Text = status.ToString
                        mCompsAndStatus(component) = status

                        If status = wizForm.ComponentCopyStatus.Success Then
                            componentsAdded += 1
                        End If
                    End If
                End If
            Next
        End If
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Close()
    End Sub

    ''' <summary>
    ''' Clicking the sorted column again toggles its order; clicking a different column sorts it
    ''' ascending. Example: first click gives "&gt; Copy Status", second gives "&lt; Copy Status",
    ''' third returns to "&gt; Copy Status".
    ''' </summary>
    Private Sub lvResults_ColumnClick(sender As Object, e As ColumnClickEventArgs) Handles lvResults.ColumnClick
        ' Get the new sorting column.
        Dim new_sorting_column As ColumnHeader = lvResults.Columns(e.Column)

        ' Figure out the new sorting order.
        Dim sort_order As System.Windows.Forms.SortOrder
        ' The old header's two-character prefix is stripped before the new one is added, so at
        ' most one header carries a marker.
        If mSortingColumn Is Nothing Then
            ' New column. Sort ascending.
            sort_order = SortOrder.Ascending
        Else
            ' See if this is the same column.
            If new_sorting_column.Equals(mSortingColumn) Then
                ' Same column. Switch the sort order.
                If mSortingColumn.Text.StartsWith("> ") Then
                    ' "> " marks the current ascending sort, so a repeat click on that column
                    ' switches to descending.
                    sort_order = SortOrder.Descending
                Else
                    sort_order = SortOrder.Ascending
                End If
            Else
                ' New column. Sort ascending.
                sort_order = SortOrder.Ascending
            End If

            ' Remove the old sort indicator.
            mSortingColumn.Text = _
                mSortingColumn.Text.Substring(2)
        End If

        ' Display the new sort order.
        mSortingColumn = new_sorting_column
        If sort_order = SortOrder.Ascending Then
            mSortingColumn.Text = "> " & mSortingColumn.Text
        Else
            mSortingColumn.Text = "< " & mSortingColumn.Text
        End If

        ' Create a comparer.
        lvResults.ListViewItemSorter = New ListViewComparer(e.Column, sort_order)

        ' Sort.
        lvResults.Sort()
    End Sub

    ''' <summary>
    ''' Builds a header line from the column texts, including any sort prefix, then one line per row
    ''' of four quoted fields, each line ending in CRLF.
    ''' </summary>
    Private Function GetResultsAsString(ByVal delimiter As String) As String
        Dim returnValue As String = ""

        If lvResults.Items IsNot Nothing Then
            For Each column As ColumnHeader In lvResults.Columns
                returnValue &= column.Text & delimiter
            Next
            ' Removes the delimiter left after the last header.
            returnValue = returnValue.TrimEnd(CChar(delimiter))
            returnValue &= vbCrLf

            For Each item As ListViewItem In lvResults.Items
                returnValue &= QuoteField(item.SubItems(0).Text, delimiter) & delimiter
                returnValue &= QuoteField(item.SubItems(1).Text, delimiter) & delimiter
                returnValue &= QuoteField(item.SubItems(2).Text, delimiter) & delimiter
                returnValue &= QuoteField(item.SubItems(3).Text, delimiter)
                returnValue &= vbCrLf
            Next
        End If

        Return returnValue
    End Function

    ''' <summary>
    ''' Wraps a field in quotes when it contains the delimiter, a quote or a line break, doubling
    ''' inner quotes: a"b becomes "a""b".
    ''' </summary>
    Private Function QuoteField(ByVal value As String, ByVal delimiter As String) As String
        If value.Contains(delimiter) OrElse value.Contains("""") OrElse value.Contains(vbCr) OrElse value.Contains(vbLf) Then
            Return """" & value.Replace("""", """""") & """"
        End If
        Return value
    End Function

    ''' <summary>
    ''' Asks for a file name, then writes the comma-delimited results as UTF-8, reporting success or
    ''' failure by message box.
    ''' </summary>
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Dim dlg As New SaveFileDialog
        dlg.Filter = sFilter
        dlg.Title = sTitle
        dlg.FileName = "CW_Import_Results.csv"

        If dlg.ShowDialog() = DialogResult.OK Then
            If dlg.FileName <> "" Then
                Try
                    ' The comma passed here is also the character QuoteField checks for when
                    ' deciding to quote.
                    File.WriteAllText(dlg.FileName, GetResultsAsString(","), System.Text.Encoding.UTF8)
                Catch ex As Exception
                    ' %1 in the localized message is replaced by the chosen path, and the success
                    ' message is skipped.
                    MsgBox(sSaveError.Replace("%1", dlg.FileName), MsgBoxStyle.Exclamation, Me.Text)
                    Exit Sub
                End Try

                MsgBox(sSaveSuccess.Replace("%1", dlg.FileName), MsgBoxStyle.Information, Me.Text)
            End If
        End If
    End Sub
End Class
