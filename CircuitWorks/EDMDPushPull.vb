' A dialog that picks a platform collaborator and takes comments before a change is sent. Search
' asks the platform client for matching names; one match is taken at once, and several open a
' picker whose choice is stored as the client's CollaboratorID. checkNameClicked records whether
' the name box holds a confirmed choice, and OK closes only when it does or the text equals the
' previous collaborator. platformClient and IsBaseline must be set before the form is shown.
Imports _cw3DXWebClient.API.Interfaces
Imports cwLanguage.clsLanguage
Imports cwOPTDEF.clsOptions
Public Class EDMDPushPull
    
    Public platformClient As IPlatformClient
    Private rm As Resources.ResourceManager = New Resources.ResourceManager("CircuitWorks.ResImages", Reflection.Assembly.GetExecutingAssembly())
    Public DescriptionText As String = ""
    Public ECADUserName As String = ""
    Public prevCollaboratorID As String = ""
    ''' <summary>
    ''' True only while the name box holds a name that search has confirmed. Any edit to the box
    ''' clears it.
    ''' </summary>
    Dim checkNameClicked As Boolean = False
    Dim baseline As Boolean = False

    Private Sub EDMDPushPull_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ''Set the language
        Translateform()
        lblBaselined.Text = "- Baselined : Yes"

        ' When the change is not baselined, the comments box shows DescriptionText and is locked.
        ' Otherwise the box is left as it is and can be edited.
        If baseline = False Then
            txtComments.Text = DescriptionText
            txtComments.Enabled = False
            lblBaselined.Text = "- Baselined : No"
        End If
        ' Setting the text fires TextChanged, which clears checkNameClicked. A reopened dialog
        ' therefore passes OK only through the prevCollaboratorID comparison.
        txtUserName.Text = prevCollaboratorID
        setButtonStates()
    End Sub

    Private Sub Translateform()
        Me.Text = langStr(2921)
        gb3dexperience.Text = langStr(2922)
        lblBaselined.Text = "- Baselined : "
        gbReadyToSendChange.Text = langStr(2933)
        lblCollaborator.Text = langStr(2812) & " : "
        lblComments.Text = langStr(2813) & " : "
    End Sub


    Private Sub btnSearchUser_Click(sender As Object, e As EventArgs) Handles btnSearchUser.Click
        Cursor.Current = Cursors.WaitCursor
        ' This keeps the raw search text, not the name that is resolved below.
        ECADUserName = txtUserName.Text
        Dim userName As String = txtUserName.Text
        Dim ecadUsers As List(Of KeyValuePair(Of String, String)) = platformClient.SearchCollaboratorName(userName)
        Cursor.Current = Cursors.Default
        If ecadUsers.Count <= 0 Then
            MessageBox.Show(langStr(2815), Instance.AppName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtUserName.Text = String.Empty
            txtUserName.Focus()
            checkNameClicked = False
            Return
        End If

        If ecadUsers.Count = 1 Then
            Dim kpEcadUser As KeyValuePair(Of String, String) = ecadUsers.ElementAt(0)
            Dim collabName As String = kpEcadUser.Value
            ' The pair's key is the collaborator ID and its value is the name that is shown.
            platformClient.CollaboratorID = ecadUsers.ElementAt(0).Key
            ' The text is set before the flag because the TextChanged event would otherwise reset
            ' the flag to False.
            txtUserName.Text = collabName
            checkNameClicked = True
            Exit Sub
        End If

        Dim frmUsers As frmECADUsersOnPlatform = New frmECADUsersOnPlatform(userName)
        frmUsers.SetUsersList(ecadUsers)
        If Windows.Forms.DialogResult.OK = frmUsers.ShowDialog Then
            If frmUsers.ecadUsersLstView.SelectedItems.Count > 0 Then
                Dim kpSelectedItem As ListViewItem = frmUsers.ecadUsersLstView.SelectedItems.Item(0)
                ' Column 0 of the picker row holds the ID and column 1 holds the display name.
                Dim selectedUserID = kpSelectedItem.SubItems.Item(0).Text
                Dim selectedUserName = kpSelectedItem.SubItems.Item(1).Text

                platformClient.CollaboratorID = selectedUserID
                txtUserName.Text = selectedUserName
                checkNameClicked = True
            End If
        Else
            frmUsers.Close()
        End If
        frmUsers.Dispose()
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        If String.IsNullOrEmpty(txtUserName.Text) Then
            MessageBox.Show(langStr(2815), Instance.AppName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtUserName.Focus()
            Exit Sub
        End If

        ' OK is blocked when the name is unconfirmed and there is no previous collaborator, or
        ' when the name is unconfirmed and differs from the previous one. Example: with prev
        ' "ann", the unsearched text "ann" passes and "bob" is refused.
        If ((Not checkNameClicked) And (String.IsNullOrEmpty(prevCollaboratorID))) Or ((Not checkNameClicked) And (txtUserName.Text <> prevCollaboratorID)) Then
            MessageBox.Show(langStr(2815), Instance.AppName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtUserName.Focus()
            Exit Sub
        End If

        Dim Comments As String = txtComments.Text
        ' This stores the displayed text. Load restores it and the check above compares against it
        ' next time.
        prevCollaboratorID = txtUserName.Text
        platformClient.GlobalTaskComments = Comments
        Me.DialogResult = Windows.Forms.DialogResult.OK
        DescriptionText = txtComments.Text
        Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub OnMouseHover(sender As Object, e As EventArgs) Handles btnSearchUser.MouseHover
        ToolTip1.Show(langStr(2814), btnSearchUser)
    End Sub

    Private Sub txtUserName_TextChanged(sender As Object, e As EventArgs) Handles txtUserName.TextChanged
        checkNameClicked = False
        setButtonStates()
    End Sub

    Private Sub setButtonStates()
        ' Text made only of whitespace counts as empty here. It disables search and hides the
        ' clear button.
        If (txtUserName.Text.Trim().Equals(String.Empty)) Then
            btnSearchUser.Enabled = False
            If btnClearText.Visible Then btnClearText.Visible = False
        Else
            btnSearchUser.Enabled = True
            If btnClearText.Visible = False Then btnClearText.Visible = True
        End If
    End Sub

    Private Sub btnClearText_Click(sender As Object, e As EventArgs) Handles btnClearText.Click
        ' Clearing fires TextChanged, which resets the confirmation flag and hides this button.
        txtUserName.Clear()
        txtUserName.Focus()
    End Sub

    ''' <summary>
    ''' This is read only in Load, so setting it after the form has loaded has no effect on the
    ''' display.
    ''' </summary>
    Public Property IsBaseline As Boolean
        Get
            Return baseline
        End Get
        Set(value As Boolean)
            baseline = value
        End Set
    End Property
End Class
