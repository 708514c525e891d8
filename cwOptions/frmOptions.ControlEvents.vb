' Handles the options form's control events: saving settings to an XML file, enabling or disabling
' dependent controls, browsing for template, filter and admin files, and editing the folder
' schemes. Global settings live in cwOPTDEF.clsOptions.Instance and machine-local ones in
' cwOPTDEF.clsLocalOptions.Instance; saving merges both into one hybrid clsOptions object before
' writing it. The folder-browse handlers keep the full path in each textbox's Tag, a shortened
' copy in its Text and the full path in its tooltip, and write the path straight into the current
' scheme. btnAdd builds a new scheme from those Tags, so they must hold full paths. Closing asks
' HandleFormCloseEvent first, which can keep the form open.
Imports cwDPIHelper
Imports cwLanguage.clsLanguage
Imports cwSetupWizardGui
Imports swCADFunc
Partial Public Class frmOptions
    Inherits DevComponents.DotNetBar.Office2007Form

#Region " Private Member Variables "

    'DPI Helper: Scaling the User interface according to System screen DPI setting

#End Region

#Region " Private Methods / Functions "

    ''' <summary>
    ''' Fills hybridObj with the global options and then applies the local options to it. The global
    ''' copy runs first, so the local values are written last.
    ''' </summary>
    Private Sub CopyToHybridObject(ByRef hybridObj As cwOPTDEF.clsOptions)

        ' Get global settings.
        cwOPTDEF.clsOptions.Instance.CopySrcObjectToDest(cwOPTDEF.clsOptions.Instance, hybridObj)

        ' Get local settings.
        cwOPTDEF.clsLocalOptions.Instance.CopyLocalToHybridOptions(hybridObj)

    End Sub

    ''' <summary>
    ''' Reverse of CopyToHybridObject: pushes the hybrid object's global part back into the global
    ''' singleton, then its local part into the local options.
    ''' </summary>
    Private Sub CopyFromHybridObject(ByRef hybridObj As cwOPTDEF.clsOptions)

        ' Put global settings to the options objects.
        cwOPTDEF.clsOptions.Instance.CopySrcObjectToDest(hybridObj, cwOPTDEF.clsOptions.Instance)

        ' Put local settings to the options objects.
        cwOPTDEF.clsLocalOptions.Instance.CopyHybridToLocalOptions(hybridObj)

    End Sub

    ''' <summary>
    ''' Saves the combined global and local settings to an XML file the user picks. Nothing is
    ''' written if the form data is rejected or the dialog is cancelled.
    ''' </summary>
    Private Sub btnSaveSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveSettings.Click

        Dim canSave As Boolean = False
        Dim hybridObj As New cwOPTDEF.clsOptions

        Try
            ' UpdateObjectWithFormData moves the form's values into the options objects; its
            ' result decides whether the save continues.
            canSave = UpdateObjectWithFormData()

            ' The hybrid copy is made before the canSave check, so it runs even when the save is
            ' then abandoned.
            CopyToHybridObject(hybridObj)
            If Not canSave Then Return

            Dim dlg As System.Windows.Forms.SaveFileDialog = New System.Windows.Forms.SaveFileDialog()
            dlg.Title = langStr(2168)
            dlg.Filter = "xml files (*.xml) |*.xml"
            dlg.FilterIndex = 2
            dlg.RestoreDirectory = True
            ' Suggested name only; with DefaultExt and AddExtension set, a name typed without an
            ' extension gets ".xml" appended.
            dlg.FileName = "ecadoptSettings"
            dlg.DefaultExt = "xml"
            dlg.AddExtension = True
            If (dlg.ShowDialog() = DialogResult.OK) Then
                Dim filename As String = dlg.FileName
                ' The chosen path goes to SaveHybridObject together with the merged object, not
                ' the global instance's own data.
                cwOPTDEF.clsOptions.Instance.SaveHybridObject(hybridObj, filename)
            End If

        Catch ex As Exception
            ' Any failure shows the full exception text and then closes the form, which still
            ' passes through FormClosing and HandleFormCloseEvent.
            MessageBox.Show(langStr(395, ex.ToString), ShortAppName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
        End Try

    End Sub

    ''' <summary>
    ''' When the form is resized on tab index 5, each folder path is shortened again to fit the new
    ''' textbox width. The paths are re-read from the local options rather than from the Tags.
    ''' PathEllipsis trims the middle of a path, so a long path keeps its drive and last folder with
    ''' "..." between them.
    ''' </summary>
    Private Sub frmOptions_ResizeEnd(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd
        'is on schemes tab
        If TabControl.SelectedTabIndex = 5 Then
            txtDatabasePath.Text = CompactString(cwOPTDEF.clsLocalOptions.Instance.DatabasePath, txtDatabasePath.Width,
                    txtDatabasePath.Font, TextFormatFlags.PathEllipsis)
            txtComponentPath.Text = CompactString(cwOPTDEF.clsLocalOptions.Instance.ComponentPath, txtComponentPath.Width,
                    txtComponentPath.Font, TextFormatFlags.PathEllipsis)
            txtBoardPath.Text = CompactString(cwOPTDEF.clsLocalOptions.Instance.BoardPath, txtBoardPath.Width,
                    txtBoardPath.Font, TextFormatFlags.PathEllipsis)
            txtOutlinesPath.Text = CompactString(cwOPTDEF.clsLocalOptions.Instance.OutlinePath, txtOutlinesPath.Width,
                    txtOutlinesPath.Font, TextFormatFlags.PathEllipsis)
            txtDecalsPath.Text = CompactString(cwOPTDEF.clsLocalOptions.Instance.DecalsPath, txtDecalsPath.Width,
                    txtDecalsPath.Font, TextFormatFlags.PathEllipsis)
            txtAssymodels.Text = CompactString(cwOPTDEF.clsLocalOptions.Instance.AssyModelsPath, txtAssymodels.Width,
                    txtAssymodels.Font, TextFormatFlags.PathEllipsis)
            txtFiltersFolderPath.Text = CompactString(cwOPTDEF.clsLocalOptions.Instance.FiltersPath, txtFiltersFolderPath.Width,
                    txtFiltersFolderPath.Font, TextFormatFlags.PathEllipsis)
        End If
    End Sub

    ''' <summary>
    ''' Lets HandleFormCloseEvent veto the close. Only when it agrees is the DotNetBar localization
    ''' handler detached.
    ''' </summary>
    Private Sub frmOptions_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Dim canExitForm As Boolean = True

        ' A False result sets e.Cancel, so the form stays open and the handler below stays
        ' attached.
        canExitForm = HandleFormCloseEvent()
        If Not canExitForm Then
            e.Cancel = True
            Return
        End If
        ' Detaching here, after the close is confirmed, keeps localized DotNetBar strings working
        ' if a close is cancelled.
        RemoveHandler DevComponents.DotNetBar.LocalizationKeys.LocalizeString, AddressOf LocalizeString


    End Sub

    Private Sub frmOptions_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' The width is saved once the form has fully closed, so a cancelled close does not store
        ' it.
        My.Settings.frmWidth = Me.Width
        My.Settings.Save()
    End Sub

    '**** Events resulting from control value change via events

    Private Sub btnShowWizard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowWizard.Click

        ' The setup wizard runs modally; the form waits here until it is dismissed.
        Dim myWizard As New cwSetupWizardGui.wizForm
        myWizard.ShowDialog()

        ' Only a finished wizard triggers a reload of the admin location text and the form data. A
        ' cancelled wizard leaves the current values on screen.
        If myWizard.isFinished Then
            SetAdminlocationTextOnModelsPage()
            LoadFormData()
        End If
        ' Control enabling is refreshed even after a cancelled wizard, using the current admin
        ' flag.
        EnableControls(cwOPTDEF.clsOptions.Instance.IsAdminUser)
    End Sub

    Private Sub cboSecondary_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSecondary.SelectedIndexChanged

        ' Index 0 means no secondary entry, so the delimiter choice is disabled; any other index
        ' enables it.
        If cboSecondary.SelectedIndex = 0 Then
            lblNameDelimiter.Enabled = False
            cboDelimiter.Enabled = False
        Else
            lblNameDelimiter.Enabled = True
            cboDelimiter.Enabled = True

        End If

    End Sub

    Private Sub btnBrowseFiltersFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowseFiltersFile.Click
        ' A cancelled dialog returns "", which clears the filters file textbox.
        txtFiltersFileLocation.Text = BrowseFiltersFolder()
    End Sub

    Private Sub chkApplyFilters_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkApplyFilters.CheckedChanged

        ' Same enabling as ApplyFiltersDisplay, written out inline.
        If chkApplyFilters.Checked Then
            txtFiltersFileLocation.Enabled = True
            lblFiltersFile.Enabled = True
            btnBrowseFiltersFile.Enabled = True
        Else
            txtFiltersFileLocation.Enabled = False
            lblFiltersFile.Enabled = False
            btnBrowseFiltersFile.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Replaces one entry in the "|"-separated SourceSystems list. Each entry is comma-separated,
    ''' and its first field is the system name, compared without regard to case. Every entry with a
    ''' matching name becomes NewSystemStr, and all others are kept in order. Example: SourceSystems
    ''' "A,1|B,2", SysName "b", NewSystemStr "B,3" builds "|A,1|B,3" and stores "A,1|B,3". Returns
    ''' False on any exception, in which case SourceSystems is not reassigned.
    ''' </summary>
    Private Function EditSystemByName(ByVal PreviewColours As Boolean, ByVal SysName As String, ByVal NewSystemStr As String) As Boolean

        Try

            Dim Systems() As String
            Systems = Split(cwOPTDEF.clsOptions.Instance.SourceSystems, "|", -1, CompareMethod.Text)

            Dim i As Integer

            Dim sysstr As String = ""
            For i = 0 To UBound(Systems)

                ' Split(...)(0) takes the name field; an entry with no comma is compared as a
                ' whole.
                If Split(Systems(i), ",", -1, CompareMethod.Text)(0).ToUpper = SysName.ToUpper Then
                    sysstr = sysstr & "|" & NewSystemStr

                Else
                    sysstr = sysstr & "|" & Systems(i)

                End If

            Next

            ' Each piece was added with a leading "|", so Mid(..., 2) drops the first one.
            cwOPTDEF.clsOptions.Instance.SourceSystems = Mid(sysstr, 2)
            EditSystemByName = True
        Catch ex As Exception
            EditSystemByName = False
        End Try
    End Function

    Private Sub chkSaveProperties_CheckedChanged(sender As Object, e As EventArgs) Handles chkSaveProperties.CheckedChanged
        ' Enabling follows the checkbox: the property name fields are only editable while
        ' properties are to be saved.
        PropertiesDisplay(chkSaveProperties.Checked)
    End Sub

    ''' <summary>
    ''' This handler and the next keep the two configuration checkboxes from both being checked
    ''' after a click. Checking the instance-specific box clears the part-configuration box.
    ''' </summary>
    Private Sub chkSetInstanceConfig_Checked(sender As Object, e As EventArgs) Handles chkSetInstanceSpecificConfiguration.Click
        If chkSetInstanceSpecificConfiguration.CheckState = CheckState.Checked Then
            chkSetConfigurationToPart.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' When the instance-specific box is checked, clicking the part-configuration box clears the
    ''' instance-specific box.
    ''' </summary>
    Private Sub chkSetConfigurationToPart_Checked(sender As Object, e As EventArgs) Handles chkSetConfigurationToPart.Click
        If chkSetInstanceSpecificConfiguration.CheckState = CheckState.Checked Then
            chkSetInstanceSpecificConfiguration.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Enables or disables the label and textbox pairs for the package name, part number and
    ''' component height property names.
    ''' </summary>
    Private Sub PropertiesDisplay(ByVal bval As Boolean)

        lblPropPackageName.Enabled = bval
        txtPropPackageName.Enabled = bval
        lblPropPartNumber.Enabled = bval
        txtPropPartNumber.Enabled = bval
        lblPropCptHeight.Enabled = bval
        txtPropCptHeight.Enabled = bval

    End Sub

    Private Sub cboSecondaryName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSecondaryName.SelectedIndexChanged

        ' Index 0 hides or disables the secondary name settings through
        ' DisplaySecondaryName(False); any other index shows them.
        If cboSecondaryName.SelectedIndex = 0 Then
            DisplaySecondaryName(False)
        Else
            DisplaySecondaryName(True)
        End If

    End Sub

    Private Sub cboOrientation_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboOrientation.SelectedIndexChanged
        ' Indexes 0 to 5 map to orientation images 1 to 6, loaded for the screen DPI through
        ' objDPIHelper. Any other index, such as -1 with nothing selected, leaves the current
        ' picture in place.
        Select Case cboOrientation.SelectedIndex
            Case 0
                pbOrientation.Image = objDPIHelper.GetImageResource(rm, "I_CWOrientation1", enumImageType.PNG)
            Case 1
                pbOrientation.Image = objDPIHelper.GetImageResource(rm, "I_CWOrientation2", enumImageType.PNG)
            Case 2
                pbOrientation.Image = objDPIHelper.GetImageResource(rm, "I_CWOrientation3", enumImageType.PNG)
            Case 3
                pbOrientation.Image = objDPIHelper.GetImageResource(rm, "I_CWOrientation4", enumImageType.PNG)
            Case 4
                pbOrientation.Image = objDPIHelper.GetImageResource(rm, "I_CWOrientation5", enumImageType.PNG)
            Case 5
                pbOrientation.Image = objDPIHelper.GetImageResource(rm, "I_CWOrientation6", enumImageType.PNG)
        End Select

    End Sub

    Private Sub chkUseTemplates_CheckedChanged(sender As Object, e As EventArgs) Handles chkUseTemplates.CheckedChanged

        ' TemplateDisplay also clears both template paths when the box is unchecked.
        TemplateDisplay(chkUseTemplates.Checked)

    End Sub

    Private Sub chkSaveTo3dexperience_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSaveTo3dexperience.CheckedChanged

        ' Written straight to the global options on each change, without waiting for the save.
        cwOPTDEF.clsOptions.Instance.AutoSaveTo3dexperience = chkSaveTo3dexperience.Checked

    End Sub

#Region " Button Actions "

    Private Sub btnPartTempBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPartTempBrowse.Click
        ' False selects the part-template filter. A cancelled dialog clears the textbox.
        txtPartTemplate.Text = BrowseTemplateFolder(False)
    End Sub

    Private Sub btnAssemTempBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAssemTempBrowse.Click
        ' True selects the assembly-template filter; cancelling clears the textbox the same way.
        txtAssemblyTemplate.Text = BrowseTemplateFolder(True)
    End Sub

#End Region

#End Region

#Region " Private Methods / Functions "

    ''' <summary>
    ''' Enables or disables the part and assembly template rows together. Disabling also empties
    ''' both paths, so turning templates off drops any previously chosen files.
    ''' </summary>
    Private Sub TemplateDisplay(ByVal bVal As Boolean)

        lblPartTemplate.Enabled = bVal
        txtPartTemplate.Enabled = bVal
        btnPartTempBrowse.Enabled = bVal

        lblAssemblyTemplate.Enabled = bVal
        txtAssemblyTemplate.Enabled = bVal
        btnAssemTempBrowse.Enabled = bVal

        If Not bVal Then
            txtPartTemplate.Text = ""
            txtAssemblyTemplate.Text = ""
        End If

    End Sub

    ''' <summary>
    ''' Enables or disables the filter-file label, textbox and browse button together.
    ''' </summary>
    Private Sub ApplyFiltersDisplay(ByVal filterStatusVal As Boolean)
        lblFiltersFile.Enabled = filterStatusVal
        txtFiltersFileLocation.Enabled = filterStatusVal
        btnBrowseFiltersFile.Enabled = filterStatusVal
    End Sub

#Region " Browse Template Folder "

    ''' <summary>
    ''' Despite its name, this picks a single template file, not a folder. Assem chooses between
    ''' .asmdot and .prtdot files. It returns "" when the dialog is cancelled and the chosen file
    ''' name for any other result.
    ''' </summary>
    Private Function BrowseTemplateFolder(ByVal Assem As Boolean) As String
        Dim mstr1 As String
        Dim dlg As New OpenFileDialog


        If Assem Then
            dlg.Title = langStr(400)
            dlg.Filter = "Assembly templates (*.asmdot)|*.asmdot"
        Else
            dlg.Title = langStr(401)
            dlg.Filter = "Part templates (*.prtdot)|*.prtdot"
        End If

        If (dlg.ShowDialog() = DialogResult.Cancel) Then
            mstr1 = ""
        Else
            mstr1 = dlg.FileName
        End If

        Return mstr1

    End Function

    ''' <summary>
    ''' Picks a single .cwf filter file; the dialog title and filter text include ShortAppName. It
    ''' returns "" on cancel.
    ''' </summary>
    Private Function BrowseFiltersFolder() As String
        Dim mstr1 As String
        Dim dlg As New OpenFileDialog

        dlg.Title = langStr(24, ShortAppName)
        dlg.Filter = ShortAppName & " filter file (*.cwf)|*.cwf"

        If (dlg.ShowDialog() = DialogResult.Cancel) Then
            mstr1 = ""
        Else
            mstr1 = dlg.FileName
        End If

        Return mstr1
    End Function

#End Region


    ''' <summary>
    ''' Adds a new folder scheme named by the user, copying the full paths held in the path
    ''' textboxes' Tags. InputBox gives "" on cancel or on an empty entry, and both skip the add.
    ''' Every Tag must be set, because each one is read with ToString. The new scheme is marked
    ''' deletable, and LoadModelsData then refreshes the scheme display.
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click

        Dim objScheme As New cwOPTDEF.clsScheme
        Dim mstr As String
        mstr = InputBox(langStr(402), langStr(403))

        If Not mstr = "" Then

            ' AddScheme supplies the scheme object that is then filled in; the instance created
            ' above is replaced here.
            objScheme = cwOPTDEF.clsLocalOptions.Instance.AddScheme
            objScheme.Name = mstr
            objScheme.BoardPath = txtBoardPath.Tag.ToString
            objScheme.DatabasePath = txtDatabasePath.Tag.ToString
            objScheme.ComponentPath = txtComponentPath.Tag.ToString
            objScheme.OutlinePath = txtOutlinesPath.Tag.ToString
            objScheme.DecalsPath = txtDecalsPath.Tag.ToString
            objScheme.AssyModelsPath = txtAssymodels.Tag.ToString
            objScheme.FiltersPath = txtFiltersFolderPath.Tag.ToString
            objScheme.AllowDelete = True

            LoadModelsData()

        End If

    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        ' Only Yes deletes; No and Cancel both leave the schemes unchanged.
        If MessageBox.Show(langStr(404), ShortAppName, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
            ' Deletes by the combo's selected index, which assumes the combo lists schemes in the
            ' same order as the local options hold them.
            cwOPTDEF.clsLocalOptions.Instance.DeleteScheme(cboFolderScheme.SelectedIndex)
            LoadModelsData()
        End If
    End Sub


    ''' <summary>
    ''' Picks the database folder and stores it in the current scheme at once. The other folder
    ''' handlers below follow the same steps for their own path and scheme field.
    ''' </summary>
    Private Sub btnOpenDatabase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenDatabase.Click
        Dim lngRetVal As Long
        Dim mstr1 As String = ""
        Dim mstr2 As String

        ' The dialog opens at the textbox's displayed text, and the selected folder comes back
        ' through mstr1.
        lngRetVal = clsSWFunc.Instance.OpenFolderBrowserDialog(txtDatabasePath.Text, mstr1)
        ' Continues only when the call did not return -1 and a folder was chosen; otherwise it
        ' exits with nothing changed.
        If Not (Not (lngRetVal = -1) And Not (mstr1 = "")) Then Exit Sub

        mstr2 = AddBackSlash(mstr1)

        ' Only the exact spellings "SolidWorks" and "solidworks" become "SOLIDWORKS", and only one
        ' branch runs. Example: "C:\SolidWorks Data\" becomes "C:\SOLIDWORKS Data\", while
        ' "Solidworks" is left as it is.
        If mstr2.Contains("SolidWorks") Then
            mstr2 = mstr2.Replace("SolidWorks", "SOLIDWORKS")
        ElseIf mstr2.Contains("solidworks") Then
            mstr2 = mstr2.Replace("solidworks", "SOLIDWORKS")
        End If

        ' Text gets the shortened display form; Tag and the tooltip keep the full path that btnAdd
        ' and the scheme use.
        Me.txtDatabasePath.Text = CompactString(mstr2, txtDatabasePath.Width,
                txtDatabasePath.Font, TextFormatFlags.PathEllipsis)
        Me.txtDatabasePath.Tag = mstr2

        Me.ToolTip1.SetToolTip(txtDatabasePath, mstr2)
        ' Writes into the scheme at CurrentSchemeNo immediately, outside the save path in
        ' btnSaveSettings_Click.
        cwOPTDEF.clsLocalOptions.Instance.Schemes.Item(cwOPTDEF.clsLocalOptions.Instance.CurrentSchemeNo).DatabasePath = mstr2

    End Sub

    ''' <summary>
    ''' Component folder: same steps as the database folder, stored as the current scheme's
    ''' ComponentPath.
    ''' </summary>
    Private Sub btnOpenComponents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenComponents.Click
        Dim lngRetVal As Long
        Dim mstr1 As String = ""
        Dim mstr2 As String

        lngRetVal = clsSWFunc.Instance.OpenFolderBrowserDialog(txtComponentPath.Text, mstr1)
        If Not (Not (lngRetVal = -1) And Not (mstr1 = "")) Then Exit Sub

        mstr2 = AddBackSlash(mstr1)

        If mstr2.Contains("SolidWorks") Then
            mstr2 = mstr2.Replace("SolidWorks", "SOLIDWORKS")
        ElseIf mstr2.Contains("solidworks") Then
            mstr2 = mstr2.Replace("solidworks", "SOLIDWORKS")
        End If

        Me.txtComponentPath.Text = CompactString(mstr2, txtComponentPath.Width,
                txtComponentPath.Font, TextFormatFlags.PathEllipsis)
        Me.txtComponentPath.Tag = mstr2

        Me.ToolTip1.SetToolTip(txtComponentPath, mstr2)
        cwOPTDEF.clsLocalOptions.Instance.Schemes.Item(cwOPTDEF.clsLocalOptions.Instance.CurrentSchemeNo).ComponentPath = mstr2
    End Sub

    ''' <summary>
    ''' Board part folder: same steps, stored as the current scheme's BoardPath.
    ''' </summary>
    Private Sub btnOpenBoardPart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenBoardPart.Click
        Dim lngRetVal As Long
        Dim mstr1 As String = ""
        Dim mstr2 As String

        lngRetVal = clsSWFunc.Instance.OpenFolderBrowserDialog(txtBoardPath.Text, mstr1)
        If Not (Not (lngRetVal = -1) And Not (mstr1 = "")) Then Exit Sub
        mstr2 = AddBackSlash(mstr1)

        If mstr2.Contains("SolidWorks") Then
            mstr2 = mstr2.Replace("SolidWorks", "SOLIDWORKS")
        ElseIf mstr2.Contains("solidworks") Then
            mstr2 = mstr2.Replace("solidworks", "SOLIDWORKS")
        End If

        Me.txtBoardPath.Text = CompactString(mstr2, txtBoardPath.Width,
                txtBoardPath.Font, TextFormatFlags.PathEllipsis)
        Me.txtBoardPath.Tag = mstr2

        Me.ToolTip1.SetToolTip(txtBoardPath, mstr2)
        cwOPTDEF.clsLocalOptions.Instance.Schemes.Item(cwOPTDEF.clsLocalOptions.Instance.CurrentSchemeNo).BoardPath = mstr2
    End Sub

    ''' <summary>
    ''' Outlines folder: same steps, stored as the current scheme's OutlinePath.
    ''' </summary>
    Private Sub btnOpenOutlines_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenOutlines.Click
        Dim lngRetVal As Long
        Dim mstr1 As String = ""
        Dim mstr2 As String

        lngRetVal = clsSWFunc.Instance.OpenFolderBrowserDialog(txtOutlinesPath.Text, mstr1)
        If Not (Not (lngRetVal = -1) And Not (mstr1 = "")) Then Exit Sub

        mstr2 = AddBackSlash(mstr1)

        If mstr2.Contains("SolidWorks") Then
            mstr2 = mstr2.Replace("SolidWorks", "SOLIDWORKS")
        ElseIf mstr2.Contains("solidworks") Then
            mstr2 = mstr2.Replace("solidworks", "SOLIDWORKS")
        End If

        Me.txtOutlinesPath.Text = CompactString(mstr2, txtOutlinesPath.Width,
                txtOutlinesPath.Font, TextFormatFlags.PathEllipsis)
        Me.txtOutlinesPath.Tag = mstr2
        Me.ToolTip1.SetToolTip(txtOutlinesPath, mstr2)
        cwOPTDEF.clsLocalOptions.Instance.Schemes.Item(cwOPTDEF.clsLocalOptions.Instance.CurrentSchemeNo).OutlinePath = mstr2
    End Sub

    ''' <summary>
    ''' Decals folder: same steps, stored as the current scheme's DecalsPath.
    ''' </summary>
    Private Sub btnOpenDecals_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenDecals.Click

        Dim lngRetVal As Long
        Dim mstr1 As String = ""
        Dim mstr2 As String

        lngRetVal = clsSWFunc.Instance.OpenFolderBrowserDialog(txtDecalsPath.Text, mstr1)
        If Not (Not (lngRetVal = -1) And Not (mstr1 = "")) Then Exit Sub
        mstr2 = AddBackSlash(mstr1)

        If mstr2.Contains("SolidWorks") Then
            mstr2 = mstr2.Replace("SolidWorks", "SOLIDWORKS")
        ElseIf mstr2.Contains("solidworks") Then
            mstr2 = mstr2.Replace("solidworks", "SOLIDWORKS")
        End If

        Me.txtDecalsPath.Text = CompactString(mstr2, txtDecalsPath.Width, txtDecalsPath.Font, TextFormatFlags.PathEllipsis)
        Me.txtDecalsPath.Tag = mstr2

        Me.ToolTip1.SetToolTip(txtDecalsPath, mstr2)
        cwOPTDEF.clsLocalOptions.Instance.Schemes.Item(cwOPTDEF.clsLocalOptions.Instance.CurrentSchemeNo).DecalsPath = mstr2
    End Sub

    ''' <summary>
    ''' Assembly models folder: same steps, stored as the current scheme's AssyModelsPath.
    ''' </summary>
    Private Sub btnOpenAssyModels_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenAssyModels.Click
        Dim lngRetVal As Long
        Dim mstr1 As String = ""
        Dim mstr2 As String

        lngRetVal = clsSWFunc.Instance.OpenFolderBrowserDialog(txtAssymodels.Text, mstr1)
        If Not (Not (lngRetVal = -1) And Not (mstr1 = "")) Then Exit Sub
        mstr2 = AddBackSlash(mstr1)

        If mstr2.Contains("SolidWorks") Then
            mstr2 = mstr2.Replace("SolidWorks", "SOLIDWORKS")
        ElseIf mstr2.Contains("solidworks") Then
            mstr2 = mstr2.Replace("solidworks", "SOLIDWORKS")
        End If

        Me.txtAssymodels.Text = CompactString(mstr2, txtAssymodels.Width,
                txtAssymodels.Font, TextFormatFlags.PathEllipsis)
        Me.txtAssymodels.Tag = mstr2

        Me.ToolTip1.SetToolTip(txtAssymodels, mstr2)
        cwOPTDEF.clsLocalOptions.Instance.Schemes.Item(cwOPTDEF.clsLocalOptions.Instance.CurrentSchemeNo).AssyModelsPath = mstr2

    End Sub

    ''' <summary>
    ''' Lets the user choose any file, since no filter is set, and passes it to UpdateAdminXML.
    ''' </summary>
    Private Sub btnAdminLocation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdminLocation.Click

        'user can browse to the xml file to update it if there is no com in registry
        Dim dlg As System.Windows.Forms.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()


        If (dlg.ShowDialog() = DialogResult.OK) Then
            ' Passes the file on only when OK returned a non-empty name.
            If dlg.FileName <> "" Then
                UpdateAdminXML(dlg.FileName)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Filters folder: same steps as the other folder handlers, stored as the current scheme's
    ''' FiltersPath.
    ''' </summary>
    Private Sub btnBrowseFiltersFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowseFiltersFolder.Click

        Dim lngRetVal As Long
        Dim mstr1 As String = ""
        Dim mstr2 As String

        lngRetVal = clsSWFunc.Instance.OpenFolderBrowserDialog(txtFiltersFolderPath.Text, mstr1)

        ' Leaves on a -1 result or when no folder was chosen, so the scheme keeps its previous
        ' FiltersPath.
        If Not (Not (lngRetVal = -1) And Not (mstr1 = "")) Then Exit Sub
        mstr2 = AddBackSlash(mstr1)

        If mstr2.Contains("SolidWorks") Then
            mstr2 = mstr2.Replace("SolidWorks", "SOLIDWORKS")
        ElseIf mstr2.Contains("solidworks") Then
            mstr2 = mstr2.Replace("solidworks", "SOLIDWORKS")
        End If

        Me.txtFiltersFolderPath.Text = CompactString(mstr2, txtFiltersFolderPath.Width, txtFiltersFolderPath.Font, TextFormatFlags.PathEllipsis)
        Me.txtFiltersFolderPath.Tag = mstr2

        Me.ToolTip1.SetToolTip(txtFiltersFolderPath, mstr2)
        ' The current scheme is changed at once, and the display refreshes from it on the next
        ' resize of the schemes tab.
        cwOPTDEF.clsLocalOptions.Instance.Schemes.Item(cwOPTDEF.clsLocalOptions.Instance.CurrentSchemeNo).FiltersPath = mstr2
    End Sub

#End Region

End Class
