' Dialog that lists key/value pairs (key in the first column, value in the second) for a searched
' name and lets the user pick one. The caller builds it with the name, fills it through
' SetUsersList, then shows it. The table is filled once during Load, so pairs passed in after the
' form has loaded never appear. Load selects the first row, which enables OK through the selection
' handler. Cancel closes without setting DialogResult here.
Imports cwLanguage.clsLanguage

Public Class frmECADUsersOnPlatform
    Private searchedName As String
    Private userNameList As List(Of KeyValuePair(Of String, String))

    Public Sub New(ByRef name As Object)
        InitializeComponent()

        Me.Text = langStr(2918)
        searchedName = CStr(name)
        userNameList = New List(Of KeyValuePair(Of String, String))
    End Sub

    Private Sub frmECADUsersOnPlatform_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Translateform()
        InitEcadUsersTable()
        If ecadUsersLstView.Items.Count > 0 Then
            ' Selecting a row raises ItemSelectionChanged, which enables OK; with no rows, OK
            ' keeps its initial state.
            ecadUsersLstView.Items(0).Selected = True
        End If
    End Sub

    Private Sub Translateform()
        ColumnHeaderID.Text = langStr(2929)
        ColumnHeaderName.Text = langStr(435)
        lblFoundUsers.Text = langStr(2919, searchedName)
        lblSelectAddress.Text = langStr(2920) & " : "
    End Sub

    Public Sub SetUsersList(ByRef userList As List(Of KeyValuePair(Of String, String)))
        ' Copies the pairs into the form's own list, so later changes to the caller's list don't
        ' alter it.
        userNameList.Clear()
        For Each item As KeyValuePair(Of String, String) In userList
            userNameList.Add(item)
        Next
    End Sub

    Public Sub InitEcadUsersTable()
        ' The control font is made bold while each row below is set back to regular.
        ecadUsersLstView.Font = New Font(ecadUsersLstView.Font, FontStyle.Bold)
        If userNameList.Count > 0 Then
            For Each item As KeyValuePair(Of String, String) In userNameList
                Dim listItem As New System.Windows.Forms.ListViewItem(item.Key)
                listItem.SubItems.Add(item.Value)
                listItem.Font = New Font(listItem.Font, FontStyle.Regular)
                ecadUsersLstView.Items.Add(listItem)
            Next
        End If
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub ecadUsersLstView_ItemSelectionChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles ecadUsersLstView.ItemSelectionChanged
        ' Keeps OK enabled only while a row is selected, so OK always has a choice behind it.
        If ecadUsersLstView.SelectedItems.Count > 0 Then
            btnOk.Enabled = True
        Else
            btnOk.Enabled = False
        End If
    End Sub
End Class
