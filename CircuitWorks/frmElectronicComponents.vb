' Shows a dialog that lists electronic components from a flat list of strings, nine strings per
' component. A caller passes the list to SetElectronicComponentList before the form loads. On load
' the column headers are translated, the rows are built, and the first row is selected. That
' selection raises the selection handler, which enables OK. OK returns DialogResult.OK, and Cancel
' just closes the form.
Imports Microsoft.VisualBasic
Imports System
Imports cwLanguage.clsLanguage
Public Class frmElectronicComponents
    ''' <summary>
    ''' Component k takes entries 9k to 9k+8 of this flat list, which is filled only by
    ''' SetElectronicComponentList.
    ''' </summary>
    Private electronicCompInfoList As New List(Of String)

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Me.Text = langStr(3003)
        'add any initialization after the InitializeComponent() call
    End Sub

    Private Sub frmElectronicComponents_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Translateform()
        InitElectronicComponentTable()
        If (electronicCompsLstView.Items.Count > 0) Then
            ' Selecting here raises ItemSelectionChanged, so OK starts enabled whenever at least
            ' one row exists.
            electronicCompsLstView.Items(0).Selected = True
        End If
    End Sub

    Private Sub Translateform()
        ColumnHeaderName.Text = langStr(435)
        ColumnHeaderPartNum.Text = langStr(3002)
        ColumnHeaderRevision.Text = langStr(3004)
        ColumnHeaderMaturityState.Text = langStr(3005)
        ColumnHeaderDescription.Text = langStr(2915)
        ColumnHeaderOwner.Text = langStr(3124)
        ColumnHeaderLastModified.Text = langStr(3125)
        ColumnHeaderCollabSpace.Text = langStr(3127)
    End Sub

    Private Sub InitElectronicComponentTable()
        ' The bold font on the list view carries to the headers, and each row below resets its own
        ' font to regular.
        electronicCompsLstView.Font = New Font(electronicCompsLstView.Font, FontStyle.Bold)

        'We need to display 8 piece of information in the table.
        Dim nbPieceOfInfoDisplayed As Integer = 9
        'Cycle on the total number of piece of information of each Electronic Components
        For compInfoIndex As Integer = 0 To (electronicCompInfoList.Count / nbPieceOfInfoDisplayed) - 1
            ' The row text comes from offset 1, then the subitems come from offsets 0, 6, 7, 8, 2,
            ' 3 and 4. For example, the second component has dataIndex 9, so its row text is entry
            ' 10.
            Dim dataIndex As Integer = compInfoIndex * nbPieceOfInfoDisplayed
            Dim item As New ListViewItem(electronicCompInfoList(dataIndex + 1))
            item.SubItems.Add(electronicCompInfoList(dataIndex + 0))
            item.SubItems.Add(electronicCompInfoList(dataIndex + 6))
            item.SubItems.Add(electronicCompInfoList(dataIndex + 7))
            item.SubItems.Add(electronicCompInfoList(dataIndex + 8))
            item.SubItems.Add(electronicCompInfoList(dataIndex + 2))
            item.SubItems.Add(electronicCompInfoList(dataIndex + 3))
            item.SubItems.Add(electronicCompInfoList(dataIndex + 4))
            item.Font = New Font(item.Font, FontStyle.Regular)
            electronicCompsLstView.Items.Add(item)
        Next
    End Sub

    Public Sub SetElectronicComponentList(ByRef compList As List(Of String))
        ' The entries are copied into a new list, so the caller's list can change later without
        ' affecting the table. This must happen before Load builds the rows.
        electronicCompInfoList.Clear()
        For Each info As String In compList
            electronicCompInfoList.Add(info)
        Next
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' A modal dialog closed without a DialogResult gives Cancel to the caller.
        Me.Close()
    End Sub

    Private Sub electronicCompsLstView_ItemSelectionChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles electronicCompsLstView.ItemSelectionChanged
        ' OK stays usable only while a row is selected.
        If electronicCompsLstView.SelectedItems.Count > 0 Then
            btnOk.Enabled = True
        Else
            btnOk.Enabled = False
        End If
    End Sub

End Class
