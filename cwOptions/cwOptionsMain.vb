' Handles the events of an options dialog and adds a button subclass. The handlers do several
' jobs: they limit the warning fields to digits, enable or disable groups of controls from
' checkboxes, test SQL Server settings and run a create script, and check the vault root. They
' also keep the shared-folder path and let the user reorder a list of collaborative spaces. The
' SQL and vault code reads saved settings from the shared Instance object, while the connection
' test uses the values still on the form. For the shared folder, the text box may show a shortened
' path while its Tag holds the full path with a trailing separator. The two checks on
' cboProStepVersion and rbAddtoFile run from either control, so the disallowed pairing is undone
' whichever control changes last.
Imports System.IO
Imports Microsoft.Win32

Imports cwOPTDEF.clsOptions
Imports cwLanguage.clsLanguage
Imports DevComponents.DotNetBar
Imports System.Security
Imports cwDPIHelper


Imports cwUDTDEF
Imports cwEDMDUDT

Partial Public Class frmOptions
    Inherits DevComponents.DotNetBar.Office2007Form


    Private Sub txtOutlineWarning_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtOutlineWarning.KeyPress

        ' Rejects every printable ASCII character except digits, so only 0-9, space, control keys
        ' such as Backspace, and characters above '~' get through. For example '7' lies between
        ' '/' and ':' and is kept, while '.', '-' and 'a' are dropped, so decimals and negative
        ' numbers can't be typed.
        If (e.KeyChar >= "!" And e.KeyChar <= "/") Or (e.KeyChar >= ":" And e.KeyChar <= "~") Then e.Handled = True

    End Sub

    Private Sub txtTraceWarning_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtTraceWarning.KeyPress

        ' Uses the same digit-only filter as the outline warning field.
        If (e.KeyChar >= "!" And e.KeyChar <= "/") Or (e.KeyChar >= ":" And e.KeyChar <= "~") Then e.Handled = True

    End Sub

    Private Sub txtPadWarning_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtPadWarning.KeyPress

        ' Uses the same digit-only filter as the outline warning field.
        If (e.KeyChar >= "!" And e.KeyChar <= "/") Or (e.KeyChar >= ":" And e.KeyChar <= "~") Then e.Handled = True

    End Sub

    Private Sub txtAreaWarning_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtAreaWarning.KeyPress

        ' Uses the same digit-only filter as the outline warning field.
        If (e.KeyChar >= "!" And e.KeyChar <= "/") Or (e.KeyChar >= ":" And e.KeyChar <= "~") Then e.Handled = True

    End Sub

    Private Sub txtNoteWarning_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtNoteWarning.KeyPress

        ' Uses the same digit-only filter as the outline warning field.
        If (e.KeyChar >= "!" And e.KeyChar <= "/") Or (e.KeyChar >= ":" And e.KeyChar <= "~") Then e.Handled = True

    End Sub

    Private Sub txtComponentWarning_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtComponentWarning.KeyPress

        ' Uses the same digit-only filter as the outline warning field.
        If (e.KeyChar >= "!" And e.KeyChar <= "/") Or (e.KeyChar >= ":" And e.KeyChar <= "~") Then e.Handled = True

    End Sub

    Private Sub txtHoleWarning_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtHoleWarning.KeyPress

        ' Uses the same digit-only filter as the outline warning field.
        If (e.KeyChar >= "!" And e.KeyChar <= "/") Or (e.KeyChar >= ":" And e.KeyChar <= "~") Then e.Handled = True

    End Sub

    Private Sub chkShowOffsets_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkShowOffsets.CheckedChanged
        ' The notice appears only when the box is turned on, not when it is cleared.
        If chkShowOffsets.Checked = True Then
            MessageBox.Show(langStr(1392, Instance.UCSName), AppName, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private Sub chkUseEnterprise_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkUseEnterprise.CheckedChanged
        txtEnterpriseVault.Enabled = chkUseEnterprise.Checked
        lblEnterpriseVault.Enabled = chkUseEnterprise.Checked
        ' Checks the vault root right after the fields are enabled, so ticking the box gives
        ' immediate feedback.
        CheckVaultPath()
    End Sub

    Private Sub CheckVaultPath()
        ' Runs only while the tab at index 13 is selected, so changing the checkbox while the form
        ' loads on another tab does not connect.
        If chkUseEnterprise.Checked = True And TabControl.SelectedTabIndex = 13 Then
            Dim VaultFolder As String

            Dim ln_EDMPDM As belbeLor.IPdm

            Dim bCatch As Boolean = True
            Try
                Cursor = Cursors.WaitCursor

                ln_EDMPDM = New belbeLor.clsEnterprisePDMAPI()
                ' If the connection fails here, bCatch is still True, so the outer Catch shows the
                ' exception text as a warning.
                ln_EDMPDM.Connect("", "", Instance.ENTVaultViewName)

                Try
                    VaultFolder = ln_EDMPDM.GetVaultRoot()
                Catch ex As Exception
                    ' A failure to read the root is silent: bCatch stops the outer warning, and
                    ' VaultFolder stays Nothing, which VB treats as equal to "" in the next test.
                    bCatch = False
                End Try

                Cursor = Cursors.Default

                ' Warns when the vault root is not part of the component path, because the
                ' case-sensitive Contains finds no match; an empty root skips the check.
                If VaultFolder <> "" And Not Instance.ComponentPath.Contains(VaultFolder) Then
                    MessageBox.Show(langStr(1280, VaultFolder, VaultFolder), "CircuitWorks", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

            Catch ex As Exception
                If bCatch = True Then
                    MessageBox.Show(langStr(280, AppName, ex.ToString), AppName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            Finally
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub chkSQLWinAuth_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkSQLWinAuth.CheckedChanged
        ' With Windows authentication on, the username and password are not used, so their fields
        ' are disabled.
        txtSQLPW.Enabled = Not chkSQLWinAuth.Checked
        lblSQLUsername.Enabled = Not chkSQLWinAuth.Checked
        txtSQLUserName.Enabled = Not chkSQLWinAuth.Checked
        lblSQLPassword.Enabled = Not chkSQLWinAuth.Checked
    End Sub

    Private Sub btnSQLTest_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSQLTest.Click
        ' Tests the values currently typed on the form rather than the saved settings, so a
        ' connection can be tried before saving.
        TestSQLConnection(txtSQLServerName.Text, txtSQLUserName.Text, txtSQLPW.Text, chkSQLWinAuth.Checked)
    End Sub


    Private Sub rdUseSQLServer_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rdUseSQLServer.CheckedChanged
        lblServerName.Enabled = rdUseSQLServer.Checked
        txtSQLServerName.Enabled = rdUseSQLServer.Checked
        chkSQLWinAuth.Enabled = rdUseSQLServer.Checked
        lblSQLUsername.Enabled = rdUseSQLServer.Checked
        txtSQLUserName.Enabled = rdUseSQLServer.Checked
        lblSQLPassword.Enabled = rdUseSQLServer.Checked
        txtSQLPW.Enabled = rdUseSQLServer.Checked
        btnSQLTest.Enabled = rdUseSQLServer.Checked


        ' The local database path and the SQL Server fields are mutually exclusive; only one group
        ' is enabled at a time.
        txtDatabasePath.Enabled = Not rdUseSQLServer.Checked
        btnOpenDatabase.Enabled = Not rdUseSQLServer.Checked

    End Sub

    Private Sub lblEULA_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles lblEULA.LinkClicked

        Dim OEMEULA As String
        OEMEULA = Instance.GetOEMEula

        Try
            lblEULA.LinkVisited = True
            ' Shows the OEM licence text when one is supplied, otherwise falls back to message
            ' 2106.
            If OEMEULA <> "" Then
                MessageBox.Show(OEMEULA, langStr(1024), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show(langStr(2106), langStr(1024), MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(langStr(405), ShortAppName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub chkUseEDMD_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkUseEDMD.CheckedChanged
        DisableEnableProStepOptions()
    End Sub

    Private Sub DisableEnableProStepOptions()
        lblEDMDUnits.Enabled = chkUseEDMD.Checked
        cboEDMDUnits.Enabled = chkUseEDMD.Checked
        lblProStepVersion.Enabled = chkUseEDMD.Checked
        cboProStepVersion.Enabled = chkUseEDMD.Checked
        lblEDMDDelimiter.Enabled = chkUseEDMD.Checked
        cboEDMDDelimiter.Enabled = chkUseEDMD.Checked
        chkOpenProStepAutomatically.Enabled = chkUseEDMD.Checked
        chkSync.Enabled = chkUseEDMD.Checked
        chkEmailBased.Enabled = chkUseEDMD.Checked
        chkAnimate.Enabled = chkUseEDMD.Checked
        gpFileFormat.Enabled = chkUseEDMD.Checked
        gpChangeFiles.Enabled = chkUseEDMD.Checked
        chkNewDateFormat.Enabled = chkUseEDMD.Checked
        chkParentChildAssociation.Enabled = chkUseEDMD.Checked
        ' The collaboration page checkbox follows chkUseEDMD only for the two Instance modes;
        ' otherwise it keeps its current state.
        If Instance.IsSwXDotWorks Or Instance.Is3DEXPConnector Then chkCollaborationOptionUIPage.Enabled = chkUseEDMD.Checked

        txtSharedfolder.Enabled = chkUseEDMD.Checked
        lblSharedfolder.Enabled = chkUseEDMD.Checked
        btnBrowse.Enabled = chkUseEDMD.Checked

        btnBrowse.Image = objDPIHelper.GetImageResource(rm, "I_Folder")

        ' The email receiver fields depend on chkEmailBased alone, so they stay disabled whenever
        ' it is cleared.
        If chkEmailBased.Checked = True Then
            lblReceiverEmail.Enabled = chkEmailBased.Checked
            txtReceiverEmail.Enabled = chkEmailBased.Checked
        Else
            lblReceiverEmail.Enabled = False
            txtReceiverEmail.Enabled = False
        End If

        chkEDMDRotation.Enabled = chkUseEDMD.Checked
        chkChangeInSW.Enabled = chkUseEDMD.Checked
        Dim revPresent As Boolean = False
        RaiseEvent ProstepEDMDTabSelected(revPresent)
        If revPresent Then chkParentChildAssociation.Enabled = False
    End Sub

    Private Sub chkEmailbased_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkEmailBased.CheckedChanged
        lblReceiverEmail.Enabled = chkEmailBased.Checked
        txtReceiverEmail.Enabled = chkEmailBased.Checked
    End Sub

    Private Sub btnBrowse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBrowse.Click
        Dim strPath As String = ""
        Dim FolderName As String = ""
        ' A return of -1 from the folder dialog leaves the field unchanged, and so does an empty
        ' folder name.
        If (swCADFunc.clsSWFunc.Instance().OpenFolderBrowserDialog(txtSharedfolder.Text, FolderName) <> -1) Then

            If FolderName <> "" Then
                strPath = AddBackSlash(FolderName)

                ' The case-sensitive Contains matches only these two exact spellings, and only the
                ' first one found is rewritten in upper case; other casings pass unchanged.
                If strPath.Contains("SolidWorks") Then
                    strPath = strPath.Replace("SolidWorks", "SOLIDWORKS")
                ElseIf strPath.Contains("solidworks") Then
                    strPath = strPath.Replace("solidworks", "SOLIDWORKS")
                End If

                txtSharedfolder.Text = CompactString(strPath, txtSharedfolder.Width, txtSharedfolder.Font, TextFormatFlags.PathEllipsis)
                ' This must come after the Text assignment. Setting Text raises TextChanged, which
                ' stores the shortened text plus a separator in Tag, and this line then puts the
                ' full path back.
                txtSharedfolder.Tag = strPath
                ' The tooltip shows the full path because the text box may show only the shortened
                ' copy.
                ToolTip1.SetToolTip(txtSharedfolder, strPath)

            End If
        End If
    End Sub

    Private Sub txtSharedfolder_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txtSharedfolder.LostFocus
        Dim strPath As String

        ' Text that was set in code may be a shortened display copy; Tag already holds the full path.
        If Not txtSharedfolder.Modified Then Exit Sub

        ' Example: a user who types D:\share ends up with Tag and tooltip set to D:\share\.
        strPath = txtSharedfolder.Text
        ' Empty text becomes the separator alone.
        If strPath.EndsWith(IO.Path.DirectorySeparatorChar) <> True Then strPath = strPath & IO.Path.DirectorySeparatorChar
        txtSharedfolder.Tag = strPath
        ToolTip1.SetToolTip(txtSharedfolder, strPath)

    End Sub

    Private Sub txtSharedfolder_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtSharedfolder.TextChanged
        Dim strPath As String

        ' Runs for both typed and code-set text, so after a programmatic shortening Tag briefly
        ' holds the ellipsis text until btnBrowse_Click overwrites it.
        strPath = txtSharedfolder.Text
        If strPath.EndsWith(IO.Path.DirectorySeparatorChar) <> True Then strPath = strPath & IO.Path.DirectorySeparatorChar
        txtSharedfolder.Tag = strPath
        ToolTip1.SetToolTip(txtSharedfolder, strPath)
    End Sub

    Private Sub cboProStepVersion_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboProStepVersion.SelectedIndexChanged
        ' Version index 0 can't be combined with adding to an existing file; the choice is forced
        ' to creating a new one.
        If rbAddtoFile.Checked AndAlso cboProStepVersion.SelectedIndex = 0 Then
            MessageBox.Show(langStr(1712), ShortAppName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            rbCreateNew.Checked = True
        End If
    End Sub

    Private Sub rbAddtoFile_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rbAddtoFile.CheckedChanged
        ' Repeats the version check from the radio side, so the order of the user's changes does
        ' not matter.
        If rbAddtoFile.Checked AndAlso cboProStepVersion.SelectedIndex = 0 Then
            MessageBox.Show(langStr(1712), ShortAppName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            rbCreateNew.Checked = True
        End If
    End Sub

    Private Sub DisableEnableCollaborationOptions()
        ' Only ever disables the group; nothing here enables it again.
        If Not (Instance.IsSwXDotWorks Or Instance.Is3DEXPConnector) Then gbCollaborativeSpaces.Enabled = False
    End Sub

    Private Sub btnResetThermalProperties_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnResetThermalProperties.Click
        ' Only Yes reloads the defaults; both No and Cancel leave the thermal data as it is.
        If MessageBox.Show(langStr(1710), ShortAppName, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question) = DialogResult.Yes Then
            LoadThermalData(True)
        End If

    End Sub

    Public Function CreateSQLDatabase(ByVal DefaultAppPath As String) As Boolean

        Dim ln_cwDB As belbeLor.clsDatabase

        ' Uses the saved Instance settings, not the form fields, so unsaved edits on the form are
        ' not used.
        ln_cwDB = New belbeLor.clsDatabase(belbeLor.clsDatabase.DatabaseTypeEnum.SQLServer, "CircuitWorks", Instance.SQLServerName, Instance.SQLUser, Instance.SQLPassword, Instance.UseWindowsAuthentication)

        'Check the SQL connection
        If ln_cwDB.CheckDatabaseConnectionAsBoolean = True And File.Exists(DefaultAppPath & "\createdb.sql") = True Then
            ' The script runs only when the connection check passes and createdb.sql exists in
            ' DefaultAppPath; a separator is always added before the file name.
            ln_cwDB.CreateSQLDatabase(DefaultAppPath & "\createdb.sql")
        End If

    End Function

    Public Function TestSQLConnection(ByVal SQLServerName As String, ByVal SQLUserName As String, ByVal SQLPassword As String, ByVal SQLWinAuth As Boolean) As Boolean

        Dim ln_cwDB As belbeLor.clsDatabase

        ' Builds a throwaway database object from the arguments, and the message box shows
        ' whatever text the connection check returns.
        ln_cwDB = New belbeLor.clsDatabase(belbeLor.clsDatabase.DatabaseTypeEnum.SQLServer, "CircuitWorks", SQLServerName, SQLUserName, SQLPassword, SQLWinAuth)

        'Check the SQL connection
        MessageBox.Show(ln_cwDB.CheckDatabaseConnection, ShortAppName, MessageBoxButtons.OK, MessageBoxIcon.Information)

    End Function

    Private Sub DisplaySecondaryName(ByVal Mode As Boolean)
        cboNameDelimiter.Enabled = Mode
        lblDelimiter.Enabled = Mode
    End Sub

    Private Function AddBackSlash(ByVal str As String) As String

        'add a separator if not already added

        If str.EndsWith(IO.Path.DirectorySeparatorChar) = False Then
            ' Example: "C:\a" becomes "C:\a\", "C:\a\" is returned unchanged, and "" becomes just
            ' the separator.
            Return str & IO.Path.DirectorySeparatorChar
        Else
            Return str
        End If

    End Function

    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
        Dim elem As cwCustomControls.ctlCustomProperties = Nothing
        ' Whichever custom-properties grid holds focus receives Tab navigation; the first grid
        ' wins if both report an active control.
        If Me.CtlCustomProperties1.ActiveControl IsNot Nothing Then
            elem = Me.CtlCustomProperties1
        ElseIf Me.CtlCustomProperties2.ActiveControl IsNot Nothing Then
            elem = Me.CtlCustomProperties2
        End If

        If elem IsNot Nothing Then
            If keyData = Keys.Tab Or keyData = (Keys.Tab Or Keys.Shift) Then
                ' Shift is read from Control.ModifierKeys rather than keyData, so Shift+Tab moves
                ' back and plain Tab moves forward.
                If Control.ModifierKeys = Keys.Shift Then
                    elem.SelectPreviousCell()
                Else
                    elem.SelectNextCell()
                End If

                ' Returning True consumes the key, so the form does not move focus out of the
                ' grid.
                Return True

            ElseIf elem.IsEditing Then
                Return MyBase.ProcessCmdKey(msg, keyData)
            End If
        End If

        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    Private Sub UpButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles UpButton.Click
        MoveCollaborativeSpaceUp()
    End Sub

    Private Sub DownButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DownButton.Click
        MoveCollaborativeSpaceDown()
    End Sub

    Private Sub listCollabSpaces_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles listCollabSpaces.SelectedIndexChanged
        UpdateButtonStates()
    End Sub

    Private Sub MoveCollaborativeSpaceUp()
        If listCollabSpaces.SelectedItems.Count > 0 Then
            ' Only the first selected item moves, even when several are selected.
            Dim selectedItem As ListViewItem = listCollabSpaces.SelectedItems(0)
            Dim index As Integer = listCollabSpaces.Items.IndexOf(selectedItem)
            If index > 0 Then
                ' The item is removed and then inserted one place up; index 0 is already at the
                ' top and is left alone.
                listCollabSpaces.Items.RemoveAt(index)
                listCollabSpaces.Items.Insert(index - 1, selectedItem)
                ' Selecting the item again keeps it highlighted after the move and raises
                ' SelectedIndexChanged, which refreshes the Up and Down buttons.
                selectedItem.Selected = True
            End If
        End If
    End Sub

    'Move selected item down
    Private Sub MoveCollaborativeSpaceDown()
        If listCollabSpaces.SelectedItems.Count > 0 Then
            Dim selectedItem As ListViewItem = listCollabSpaces.SelectedItems(0)
            Dim index As Integer = listCollabSpaces.Items.IndexOf(selectedItem)
            ' The last item can't move down, so the index must be below Count - 1.
            If index < listCollabSpaces.Items.Count - 1 Then
                listCollabSpaces.Items.RemoveAt(index)
                listCollabSpaces.Items.Insert(index + 1, selectedItem)
                selectedItem.Selected = True
            End If
        End If
    End Sub

    'Make sure that the buttons disable/enable appropriately
    Private Sub UpdateButtonStates()
        If listCollabSpaces.SelectedItems.Count > 0 Then
            Dim selectedItem As ListViewItem = listCollabSpaces.SelectedItems(0)
            Dim index As Integer = listCollabSpaces.Items.IndexOf(selectedItem)
            ' With three items, index 0 disables Up and enables Down; index 2 enables Up and
            ' disables Down. With no selection both are disabled.
            UpButton.Enabled = (index > 0)
            DownButton.Enabled = (index < listCollabSpaces.Items.Count - 1)
        Else
            UpButton.Enabled = False
            DownButton.Enabled = False
        End If
    End Sub

    Private Sub TabControlPanel18_Resize(sender As Object, e As EventArgs)
        ' Recomputes the column widths whenever the panel resizes, so the columns keep their share
        ' of the list width.
        ResizeColumnsProportionally()
    End Sub

    Private Sub ResizeColumnsProportionally()
        If listCollabSpaces IsNot Nothing Then
            ' Only as many columns as both the ratio array and the list provide are sized; any
            ' extra columns keep their width.
            Dim colCount = Math.Min(_columnRatios.Length, listCollabSpaces.Columns.Count)
            If colCount = 0 Then Return

            Dim lsWidth = listCollabSpaces.ClientSize.Width

            For ci = 0 To colCount - 1
                ' calculate new column width
                Dim w As Integer = CInt((_columnRatios(ci) * lsWidth))
                listCollabSpaces.Columns(ci).Width = w
            Next
        End If
    End Sub

    ''' <summary>
    ''' revPresent is ByRef so that event handlers can report a result back to the code that raised
    ''' the event.
    ''' </summary>
    Public Delegate Sub ProstepEDMDTabSelectedEventHandler(ByRef revPresent As Boolean)

End Class

''' <summary>
''' A button that, above 96 DPI, paints a filled arrow scaled to the DPI over its drop-down area
''' after the base painting.
''' </summary>
Public Class DropDownBtn
    Inherits DevComponents.DotNetBar.ButtonX

    Protected Overrides Sub OnPaint(ByVal p As PaintEventArgs)
        MyBase.OnPaint(p)
        Dim scale As Single = 1
        ' At 96 DPI or below, scale stays 1 and only the base painting appears.
        If p.Graphics.DpiX > 96 Then
            scale = p.Graphics.DpiX / 96
        End If
        If scale > 1 Then
            ' The arrow area is the rightmost SubItemsExpandWidth pixels of the display rectangle,
            ' at full height.
            Dim displayRect As Rectangle = New Rectangle(Me.DisplayRectangle.X + Me.DisplayRectangle.Width - SubItemsExpandWidth, Me.DisplayRectangle.Y, SubItemsExpandWidth, Me.DisplayRectangle.Height)
            Dim bp(2) As Point

            ' bp(0) is the bottom tip of a downward arrow. At 144 DPI (scale 1.5), with left 80,
            ' width 20, top 0 and height 30, bp(0) = (89, 20), bp(1) = (86, 16) and bp(2) = (94,
            ' 16).
            bp(0) = New Point(CInt(displayRect.Left + displayRect.Width / 2 - 1), CInt(displayRect.Top + displayRect.Height \ 2 + 3 * scale))
            bp(1) = New Point(CInt(bp(0).X - 2 * scale), CInt(bp(0).Y - 3 * scale))
            bp(2) = New Point(CInt(bp(0).X + 3 * scale), bp(1).Y)
            Dim _textColor As Color = Color.Black
            Dim cs As ColorScheme = Me.GetColorScheme()
            If cs IsNot Nothing Then
                ' The arrow uses the color scheme's caption text color when a scheme exists,
                ' otherwise black.
                _textColor = cs.BarCaptionText
            End If
            Using brush As Brush = New SolidBrush(_textColor)
                p.Graphics.FillPolygon(brush, bp)
            End Using
        End If
    End Sub
End Class
