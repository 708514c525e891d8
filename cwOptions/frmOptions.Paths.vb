' Lets the options form show and edit the folder paths of the selected folder scheme, plus the
' location of the admin XML file. When the scheme combo changes, its handler makes that scheme
' current and fixes the vendor folder's casing in each of seven paths, or fills in a default. It
' then shows each path shortened in its text box, with the full value in Tag and the tooltip, and
' finally loads the admin file location. The folder LostFocus handlers write into the Schemes
' entry at CurrentSchemeNo, so they depend on the combo handler having set that index first.
Imports cwLanguage.clsLanguage
Imports swCADFunc.clsSWFunc

Partial Public Class frmOptions
    Inherits DevComponents.DotNetBar.Office2007Form

    ''' <summary>
    ''' Runs whenever the user picks a scheme. It handles all seven folder paths in the same two
    ''' stages: normalize or default each path, then show it.
    ''' </summary>
    Private Sub cboFolderScheme_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboFolderScheme.SelectedIndexChanged

        ' Vendor folder name used only when building default paths; the casing fixes below spell
        ' the same text out as literals.
        Const cFolderScheme As String = "SOLIDWORKS"
        ' Taken from the runtime, so the default paths use the platform separator; on Windows this
        ' is a backslash.
        Dim cSep As Char = IO.Path.DirectorySeparatorChar

        ' Set before this handler reads SchemeAllowDelete or any path property, so any of them
        ' that depend on the current scheme see the one just chosen.
        cwOPTDEF.clsLocalOptions.Instance.CurrentSchemeNo = cboFolderScheme.SelectedIndex
        btnDelete.Enabled = cwOPTDEF.clsLocalOptions.Instance.SchemeAllowDelete

        If cwOPTDEF.clsLocalOptions.Instance.DatabasePath IsNot Nothing Then
            ' Contains and Replace here compare case-sensitively, and "SolidWorks" is checked
            ' first. So "C:\ProgramData\SolidWorks\CircuitWorks\Database\" becomes
            ' "C:\ProgramData\SOLIDWORKS\CircuitWorks\Database\". A path already in upper case, or
            ' in another mix such as "SOLIDworks", matches neither branch and is kept as is. If
            ' both spellings appear, only the first is replaced.
            If (cwOPTDEF.clsLocalOptions.Instance.DatabasePath.Contains("SolidWorks")) Then
                cwOPTDEF.clsLocalOptions.Instance.DatabasePath = cwOPTDEF.clsLocalOptions.Instance.DatabasePath.Replace("SolidWorks", "SOLIDWORKS")
            ElseIf (cwOPTDEF.clsLocalOptions.Instance.DatabasePath.Contains("solidworks")) Then
                cwOPTDEF.clsLocalOptions.Instance.DatabasePath = cwOPTDEF.clsLocalOptions.Instance.DatabasePath.Replace("solidworks", "SOLIDWORKS")
            End If
        Else
            ' A path that is Nothing gets the default under CommonApplicationData, such as
            ' "C:\ProgramData\SOLIDWORKS\CircuitWorks\Database\". Its trailing separator matches
            ' what the LostFocus handlers store. The six folders below follow the same rule.
            cwOPTDEF.clsLocalOptions.Instance.DatabasePath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & cSep & cFolderScheme & cSep & "CircuitWorks" & cSep & "Database" & cSep
        End If
        ' Same casing fix and default as the database folder, applied to the component folder with
        ' the folder name "Components".
        If cwOPTDEF.clsLocalOptions.Instance.ComponentPath IsNot Nothing Then
            If (cwOPTDEF.clsLocalOptions.Instance.ComponentPath.Contains("SolidWorks")) Then
                cwOPTDEF.clsLocalOptions.Instance.ComponentPath = cwOPTDEF.clsLocalOptions.Instance.ComponentPath.Replace("SolidWorks", "SOLIDWORKS")
            ElseIf (cwOPTDEF.clsLocalOptions.Instance.ComponentPath.Contains("solidworks")) Then
                cwOPTDEF.clsLocalOptions.Instance.ComponentPath = cwOPTDEF.clsLocalOptions.Instance.ComponentPath.Replace("solidworks", "SOLIDWORKS")
            End If
        Else
            cwOPTDEF.clsLocalOptions.Instance.ComponentPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & cSep & cFolderScheme & cSep & "CircuitWorks" & cSep & "Components" & cSep
        End If
        If cwOPTDEF.clsLocalOptions.Instance.BoardPath IsNot Nothing Then
            If (cwOPTDEF.clsLocalOptions.Instance.BoardPath.Contains("SolidWorks")) Then
                cwOPTDEF.clsLocalOptions.Instance.BoardPath = cwOPTDEF.clsLocalOptions.Instance.BoardPath.Replace("SolidWorks", "SOLIDWORKS")
            ElseIf (cwOPTDEF.clsLocalOptions.Instance.BoardPath.Contains("solidworks")) Then
                cwOPTDEF.clsLocalOptions.Instance.BoardPath = cwOPTDEF.clsLocalOptions.Instance.BoardPath.Replace("solidworks", "SOLIDWORKS")
            End If
        Else
            cwOPTDEF.clsLocalOptions.Instance.BoardPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & cSep & cFolderScheme & cSep & "CircuitWorks" & cSep & "Boards" & cSep
        End If
        If cwOPTDEF.clsLocalOptions.Instance.OutlinePath IsNot Nothing Then
            If (cwOPTDEF.clsLocalOptions.Instance.OutlinePath.Contains("SolidWorks")) Then
                cwOPTDEF.clsLocalOptions.Instance.OutlinePath = cwOPTDEF.clsLocalOptions.Instance.OutlinePath.Replace("SolidWorks", "SOLIDWORKS")
            ElseIf (cwOPTDEF.clsLocalOptions.Instance.OutlinePath.Contains("solidworks")) Then
                cwOPTDEF.clsLocalOptions.Instance.OutlinePath = cwOPTDEF.clsLocalOptions.Instance.OutlinePath.Replace("solidworks", "SOLIDWORKS")
            End If
        Else
            cwOPTDEF.clsLocalOptions.Instance.OutlinePath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & cSep & cFolderScheme & cSep & "CircuitWorks" & cSep & "Outlines" & cSep
        End If
        If cwOPTDEF.clsLocalOptions.Instance.DecalsPath IsNot Nothing Then
            If (cwOPTDEF.clsLocalOptions.Instance.DecalsPath.Contains("SolidWorks")) Then
                cwOPTDEF.clsLocalOptions.Instance.DecalsPath = cwOPTDEF.clsLocalOptions.Instance.DecalsPath.Replace("SolidWorks", "SOLIDWORKS")
            ElseIf (cwOPTDEF.clsLocalOptions.Instance.DecalsPath.Contains("solidworks")) Then
                cwOPTDEF.clsLocalOptions.Instance.DecalsPath = cwOPTDEF.clsLocalOptions.Instance.DecalsPath.Replace("solidworks", "SOLIDWORKS")
            End If
        Else
            cwOPTDEF.clsLocalOptions.Instance.DecalsPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & cSep & cFolderScheme & cSep & "CircuitWorks" & cSep & "Decals" & cSep
        End If
        If cwOPTDEF.clsLocalOptions.Instance.AssyModelsPath IsNot Nothing Then
            If (cwOPTDEF.clsLocalOptions.Instance.AssyModelsPath.Contains("SolidWorks")) Then
                cwOPTDEF.clsLocalOptions.Instance.AssyModelsPath = cwOPTDEF.clsLocalOptions.Instance.AssyModelsPath.Replace("SolidWorks", "SOLIDWORKS")
            ElseIf (cwOPTDEF.clsLocalOptions.Instance.AssyModelsPath.Contains("solidworks")) Then
                cwOPTDEF.clsLocalOptions.Instance.AssyModelsPath = cwOPTDEF.clsLocalOptions.Instance.AssyModelsPath.Replace("solidworks", "SOLIDWORKS")
            End If
        Else
            cwOPTDEF.clsLocalOptions.Instance.AssyModelsPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & cSep & cFolderScheme & cSep & "CircuitWorks" & cSep & "AssemblyModels" & cSep
        End If
        If cwOPTDEF.clsLocalOptions.Instance.FiltersPath IsNot Nothing Then
            If (cwOPTDEF.clsLocalOptions.Instance.FiltersPath.Contains("SolidWorks")) Then
                cwOPTDEF.clsLocalOptions.Instance.FiltersPath = cwOPTDEF.clsLocalOptions.Instance.FiltersPath.Replace("SolidWorks", "SOLIDWORKS")
            ElseIf (cwOPTDEF.clsLocalOptions.Instance.FiltersPath.Contains("solidworks")) Then
                cwOPTDEF.clsLocalOptions.Instance.FiltersPath = cwOPTDEF.clsLocalOptions.Instance.FiltersPath.Replace("solidworks", "SOLIDWORKS")
            End If
        Else
            cwOPTDEF.clsLocalOptions.Instance.FiltersPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & cSep & cFolderScheme & cSep & "CircuitWorks" & cSep & "Filters" & cSep
        End If
        ' Each box shows a width-fitted copy of the path with an ellipsis in the middle. Tag and
        ' the tooltip keep the full string, so anything needing the real path should read Tag, not
        ' Text.
        txtDatabasePath.Text = CompactString(cwOPTDEF.clsLocalOptions.Instance.DatabasePath, txtDatabasePath.Width, txtDatabasePath.Font, TextFormatFlags.PathEllipsis)
        txtDatabasePath.Tag = cwOPTDEF.clsLocalOptions.Instance.DatabasePath
        ToolTip1.SetToolTip(txtDatabasePath, cwOPTDEF.clsLocalOptions.Instance.DatabasePath)

        txtComponentPath.Text = CompactString(cwOPTDEF.clsLocalOptions.Instance.ComponentPath, txtComponentPath.Width, txtComponentPath.Font, TextFormatFlags.PathEllipsis)
        txtComponentPath.Tag = cwOPTDEF.clsLocalOptions.Instance.ComponentPath
        ToolTip1.SetToolTip(txtComponentPath, cwOPTDEF.clsLocalOptions.Instance.ComponentPath)

        txtBoardPath.Text = CompactString(cwOPTDEF.clsLocalOptions.Instance.BoardPath, txtBoardPath.Width, txtBoardPath.Font, TextFormatFlags.PathEllipsis)
        txtBoardPath.Tag = cwOPTDEF.clsLocalOptions.Instance.BoardPath
        ToolTip1.SetToolTip(txtBoardPath, cwOPTDEF.clsLocalOptions.Instance.BoardPath)

        txtOutlinesPath.Text = CompactString(cwOPTDEF.clsLocalOptions.Instance.OutlinePath, txtOutlinesPath.Width, txtOutlinesPath.Font, TextFormatFlags.PathEllipsis)
        txtOutlinesPath.Tag = cwOPTDEF.clsLocalOptions.Instance.OutlinePath
        ToolTip1.SetToolTip(txtOutlinesPath, cwOPTDEF.clsLocalOptions.Instance.OutlinePath)

        txtDecalsPath.Text = CompactString(cwOPTDEF.clsLocalOptions.Instance.DecalsPath, txtDecalsPath.Width, txtDecalsPath.Font, TextFormatFlags.PathEllipsis)
        txtDecalsPath.Tag = cwOPTDEF.clsLocalOptions.Instance.DecalsPath
        ToolTip1.SetToolTip(txtDecalsPath, cwOPTDEF.clsLocalOptions.Instance.DecalsPath)

        txtAssymodels.Text = CompactString(cwOPTDEF.clsLocalOptions.Instance.AssyModelsPath, txtAssymodels.Width, txtAssymodels.Font, TextFormatFlags.PathEllipsis)
        txtAssymodels.Tag = cwOPTDEF.clsLocalOptions.Instance.AssyModelsPath
        ToolTip1.SetToolTip(txtAssymodels, cwOPTDEF.clsLocalOptions.Instance.AssyModelsPath)

        txtFiltersFolderPath.Text = CompactString(cwOPTDEF.clsLocalOptions.Instance.FiltersPath, txtFiltersFolderPath.Width, txtFiltersFolderPath.Font, TextFormatFlags.PathEllipsis)
        txtFiltersFolderPath.Tag = cwOPTDEF.clsLocalOptions.Instance.FiltersPath
        ToolTip1.SetToolTip(txtFiltersFolderPath, cwOPTDEF.clsLocalOptions.Instance.FiltersPath)

        ' Called last, so the admin location on the models page is refreshed on every scheme
        ' change, even though it does not depend on the scheme.
        SetAdminlocationTextOnModelsPage()
    End Sub

    ''' <summary>
    ''' Fills the admin file box from the stored registry value, first creating and storing a
    ''' default when none exists.
    ''' </summary>
    Private Sub SetAdminlocationTextOnModelsPage()
        Dim AdminFileName As String = ""

        ' Instance here resolves through the imported classes, not through
        ' cwOPTDEF.clsLocalOptions.
        AdminFileName = Instance.GetRegistryKey("AdminFileName")

        ' Both a missing value and an empty one fall back to the default.
        If String.IsNullOrEmpty(AdminFileName) Then
            ' The default sits under the per-user roaming ApplicationData folder, not the
            ' machine-wide CommonApplicationData used for the scheme folders.
            AdminFileName = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & IO.Path.DirectorySeparatorChar & "CircuitWorks" & IO.Path.DirectorySeparatorChar & "ecadoptAdmin.xml"
            ' Writing the default back means later calls read it from the registry instead of
            ' rebuilding it.
            Instance.SetRegistryKey("AdminFileName", AdminFileName)
        End If

        ' Unlike the folder boxes, this path is shown in full, without CompactString.
        txtAdminlocation.Text = AdminFileName
        txtAdminlocation.Tag = AdminFileName
        ToolTip1.SetToolTip(txtAdminlocation, AdminFileName)
    End Sub

    'Sub to compact string that contains path with elipsis in the middle for long paths.
    'txtBox.Text and Control width combined with the Font are required for calculation
    'of the string.
    'Function is also dependent on the format flags given. In this case, PathEllipsis.
    Private Function CompactString(ByVal StringIn As String, ByVal Width As Integer, _
                                   ByVal Font As Font, ByVal FormatFlags As TextFormatFlags) As String

        ' The copy is what gets shortened, so the caller's string, which may be shared, keeps its
        ' full value.
        Dim cs As String = String.Copy(StringIn)

        ' The measured size is not used; ModifyString makes MeasureText write the ellipsis form
        ' into cs. Height 0 leaves only the control width to limit the text.
        TextRenderer.MeasureText(cs, Font, New Size(Width, 0), FormatFlags Or TextFormatFlags.ModifyString)

        ' Returns the shortened copy; a path that already fits comes back unchanged.
        Return cs

    End Function

    Private Sub txtDatabasePath_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDatabasePath.LostFocus
        ' The path is taken from the box's Text, the value the user typed or edited.
        Dim path As String = txtDatabasePath.Text

        ' A trailing separator is added so typed folders end the same way as the defaults.
        ' Directory.Exists accepts either form.
        If Not path.EndsWith(IO.Path.DirectorySeparatorChar) Then
            path = path & IO.Path.DirectorySeparatorChar
        End If

        ' Only a folder that exists is accepted. Otherwise Tag, the tooltip and the scheme keep
        ' their old values and no message is shown.
        If IO.Directory.Exists(path) Then
            txtDatabasePath.Tag = path
            ToolTip1.SetToolTip(txtDatabasePath, path)
            ' Stores the path in the Schemes entry chosen by the last scheme selection, not in the
            ' DatabasePath property that the combo handler normalizes.
            cwOPTDEF.clsLocalOptions.Instance.Schemes(cwOPTDEF.clsLocalOptions.Instance.CurrentSchemeNo).DatabasePath = path
        End If
    End Sub

    ''' <summary>
    ''' Same check-and-store steps as the database folder. For example, "D:\Decals" becomes
    ''' "D:\Decals\" and is saved only if that folder exists.
    ''' </summary>
    Private Sub txtDecalsPath_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDecalsPath.LostFocus
        Dim path As String = txtDecalsPath.Text

        If Not path.EndsWith(IO.Path.DirectorySeparatorChar) Then
            path = path & IO.Path.DirectorySeparatorChar
        End If

        If IO.Directory.Exists(path) Then
            txtDecalsPath.Tag = path
            ToolTip1.SetToolTip(txtDecalsPath, path)
            cwOPTDEF.clsLocalOptions.Instance.Schemes(cwOPTDEF.clsLocalOptions.Instance.CurrentSchemeNo).DecalsPath = path
        End If
    End Sub

    ''' <summary>
    ''' Same steps, storing to AssyModelsPath of the current scheme.
    ''' </summary>
    Private Sub txtAssymodels_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAssymodels.LostFocus
        Dim path As String = txtAssymodels.Text

        If Not path.EndsWith(IO.Path.DirectorySeparatorChar) Then
            path = path & IO.Path.DirectorySeparatorChar
        End If

        If IO.Directory.Exists(path) Then
            txtAssymodels.Tag = path
            ToolTip1.SetToolTip(txtAssymodels, path)
            cwOPTDEF.clsLocalOptions.Instance.Schemes(cwOPTDEF.clsLocalOptions.Instance.CurrentSchemeNo).AssyModelsPath = path
        End If
    End Sub

    ''' <summary>
    ''' Same steps, storing to FiltersPath of the current scheme.
    ''' </summary>
    Private Sub txtFiltersFolderPath_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFiltersFolderPath.LostFocus
        Dim path As String = txtFiltersFolderPath.Text

        If Not path.EndsWith(IO.Path.DirectorySeparatorChar) Then
            path = path & IO.Path.DirectorySeparatorChar
        End If

        If IO.Directory.Exists(path) Then
            txtFiltersFolderPath.Tag = path
            ToolTip1.SetToolTip(txtFiltersFolderPath, path)
            cwOPTDEF.clsLocalOptions.Instance.Schemes(cwOPTDEF.clsLocalOptions.Instance.CurrentSchemeNo).FiltersPath = path
        End If
    End Sub

    ''' <summary>
    ''' Same steps, storing to ComponentPath of the current scheme.
    ''' </summary>
    Private Sub txtComponentPath_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtComponentPath.LostFocus

        Dim path As String = txtComponentPath.Text

        If Not path.EndsWith(IO.Path.DirectorySeparatorChar) Then
            path = path & IO.Path.DirectorySeparatorChar
        End If

        If IO.Directory.Exists(path) Then
            txtComponentPath.Tag = path
            ToolTip1.SetToolTip(txtComponentPath, path)
            cwOPTDEF.clsLocalOptions.Instance.Schemes(cwOPTDEF.clsLocalOptions.Instance.CurrentSchemeNo).ComponentPath = path
        End If
    End Sub

    ''' <summary>
    ''' Same steps, storing to BoardPath of the current scheme.
    ''' </summary>
    Private Sub txtBoardPath_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBoardPath.LostFocus
        Dim path As String = txtBoardPath.Text

        If Not path.EndsWith(IO.Path.DirectorySeparatorChar) Then
            path = path & IO.Path.DirectorySeparatorChar
        End If

        If IO.Directory.Exists(path) Then
            txtBoardPath.Tag = path
            ToolTip1.SetToolTip(txtBoardPath, path)
            cwOPTDEF.clsLocalOptions.Instance.Schemes(cwOPTDEF.clsLocalOptions.Instance.CurrentSchemeNo).BoardPath = path
        End If
    End Sub

    ''' <summary>
    ''' Same steps, storing to OutlinePath of the current scheme.
    ''' </summary>
    Private Sub txtOutlinesPath_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtOutlinesPath.LostFocus
        Dim path As String = txtOutlinesPath.Text

        If Not path.EndsWith(IO.Path.DirectorySeparatorChar) Then
            path = path & IO.Path.DirectorySeparatorChar
        End If

        If IO.Directory.Exists(path) Then
            txtOutlinesPath.Tag = path
            ToolTip1.SetToolTip(txtOutlinesPath, path)
            cwOPTDEF.clsLocalOptions.Instance.Schemes(cwOPTDEF.clsLocalOptions.Instance.CurrentSchemeNo).OutlinePath = path
        End If
    End Sub

    ''' <summary>
    ''' Accepts the typed admin location if that file exists. Otherwise it asks whether to fall back
    ''' to the default file. In both accepted cases UpdateAdminXML receives the final path.
    ''' </summary>
    Private Sub txtAdminlocation_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAdminlocation.LostFocus
        Dim lastSlashPos As Integer
        Dim path As String
        Dim endLen As Integer
        ' Built the same way as the default in SetAdminlocationTextOnModelsPage, so both places
        ' fall back to the same file.
        Dim defaultPath As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & IO.Path.DirectorySeparatorChar & "CircuitWorks" & IO.Path.DirectorySeparatorChar & "ecadoptAdmin.xml"

        ' check for ecadoptAdmin.xml file, if not there then display msg.

        lastSlashPos = txtAdminlocation.Text.LastIndexOf("\")

        If lastSlashPos <> -1 Then ' make sure there is a slash to find 
            path = txtAdminlocation.Text.Substring(0, lastSlashPos + 1)
            endLen = txtAdminlocation.Text.Length - path.Length
            path = txtAdminlocation.Text.Substring(lastSlashPos + 1, endLen)
        End If

        ' File.Exists needs the full file name; a folder path alone fails this check and leads to
        ' the prompt.
        If IO.File.Exists(txtAdminlocation.Text) Then
            txtAdminlocation.Tag = txtAdminlocation.Text
            ToolTip1.SetToolTip(txtAdminlocation, txtAdminlocation.Text)

            ' Called only after the file is known to exist.
            UpdateAdminXML(txtAdminlocation.Text)

        Else
            ' The prompt text and caption come from language string tables by number, so the
            ' wording follows the UI language.
            Dim msg As String = langStr(2310)

            ' No keeps the typed text and moves focus back to the box so the user can correct it.
            ' Tag still holds the last accepted path.
            If MsgBoxResult.No = MsgBox(msg, MsgBoxStyle.YesNo, langStr(1908)) Then
                txtAdminlocation.Focus()
            Else
                ' Yes replaces the text with the default even if that file does not exist, and
                ' then passes it to UpdateAdminXML.
                txtAdminlocation.Text = defaultPath
                txtAdminlocation.Tag = defaultPath
                ToolTip1.SetToolTip(txtAdminlocation, txtAdminlocation.Text)

                UpdateAdminXML(txtAdminlocation.Text)
            End If
        End If

    End Sub

End Class
