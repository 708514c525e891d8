Partial Class compWizForm
    Inherits System.Windows.Forms.Form


    'NOTE: The following procedure is required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.pnlSide = New System.Windows.Forms.Panel()
        Me.lvSubHeadings = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.lblHeading = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.btnPrevious = New System.Windows.Forms.Button()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.tabDefineComponents2 = New DevComponents.DotNetBar.TabControl()
        Me.TabControlPanel8 = New DevComponents.DotNetBar.TabControlPanel()
        Me.tabWelcome = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.lblWelcome = New System.Windows.Forms.Label()
        Me.lblHeading1 = New System.Windows.Forms.Label()
        Me.lblDescription1 = New System.Windows.Forms.Label()
        Me.lblHeading2 = New System.Windows.Forms.Label()
        Me.lblDescription2 = New System.Windows.Forms.Label()
        Me.lblHeading3 = New System.Windows.Forms.Label()
        Me.lblDescription3 = New System.Windows.Forms.Label()
        Me.lblHeading4 = New System.Windows.Forms.Label()
        Me.lblDescription4 = New System.Windows.Forms.Label()
        Me.lblHeading5 = New System.Windows.Forms.Label()
        Me.lblDescription5 = New System.Windows.Forms.Label()
        Me.TabControlPanel1 = New DevComponents.DotNetBar.TabControlPanel()
        Me.tabSelectComponents = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.pnPage1 = New System.Windows.Forms.Panel()
        Me.lblBrowse = New System.Windows.Forms.Label()
        Me.cbFolder = New cwCustomControls.ctlCWCrumbBar()
        Me.btnBrowse = New System.Windows.Forms.Button()
        Me.chkSubfolders = New System.Windows.Forms.CheckBox()
        Me.lvSWFiles = New System.Windows.Forms.ListView()
        Me.colSWFiles = New System.Windows.Forms.ColumnHeader()
        Me.btnAddSingle = New System.Windows.Forms.Button()
        Me.btnAddAll = New System.Windows.Forms.Button()
        Me.btnremoveSingle = New System.Windows.Forms.Button()
        Me.btnRemoveAll = New System.Windows.Forms.Button()
        Me.lvToAdd = New System.Windows.Forms.ListView()
        Me.colToAdd = New System.Windows.Forms.ColumnHeader()
        Me.TabControlPanel7 = New DevComponents.DotNetBar.TabControlPanel()
        Me.tabOrientation = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.lblCaption = New System.Windows.Forms.Label()
        Me.lblCaption2 = New System.Windows.Forms.Label()
        Me.treeFiles = New DevComponents.AdvTree.AdvTree()
        Me.gpOrientation = New System.Windows.Forms.GroupBox()
        Me.rbFrontZpos = New System.Windows.Forms.RadioButton()
        Me.rbTopZpos = New System.Windows.Forms.RadioButton()
        Me.rbRightZpos = New System.Windows.Forms.RadioButton()
        Me.rbFrontZneg = New System.Windows.Forms.RadioButton()
        Me.rbTopZneg = New System.Windows.Forms.RadioButton()
        Me.rbRightZneg = New System.Windows.Forms.RadioButton()
        Me.TabControlPanel3 = New DevComponents.DotNetBar.TabControlPanel()
        Me.tabDefineSingle = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.TabControlPanel2 = New DevComponents.DotNetBar.TabControlPanel()
        Me.tabDefine2 = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.lblImportCaption = New System.Windows.Forms.Label()
        Me.chkFileParse = New System.Windows.Forms.CheckBox()
        Me.gbParseFilename = New System.Windows.Forms.GroupBox()
        Me.lblPropsFromFilename = New System.Windows.Forms.Label()
        Me.txtPattern = New System.Windows.Forms.TextBox()
        Me.btnResult = New System.Windows.Forms.Button()
        Me.lblExample = New System.Windows.Forms.Label()
        Me.lblFilenameResult = New System.Windows.Forms.Label()
        Me.chkUseMappings = New System.Windows.Forms.CheckBox()
        Me.gbProps = New System.Windows.Forms.GroupBox()
        Me.CtlCustomProperties1 = New cwCustomControls.ctlCustomProperties()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.PackageNameToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PartNumberToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TabControlPanel6 = New DevComponents.DotNetBar.TabControlPanel()
        Me.tabFileoptions = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.gbCopyFiles = New System.Windows.Forms.GroupBox()
        Me.lblMoveFiles = New System.Windows.Forms.Label()
        Me.rdCopyLibrary = New System.Windows.Forms.RadioButton()
        Me.rdLeave = New System.Windows.Forms.RadioButton()
        Me.gbNoPackageName = New System.Windows.Forms.GroupBox()
        Me.lblPkgNameOptions = New System.Windows.Forms.Label()
        Me.rdoPrompt = New System.Windows.Forms.RadioButton()
        Me.rdoIgnore = New System.Windows.Forms.RadioButton()
        Me.TabControlPanel5 = New DevComponents.DotNetBar.TabControlPanel()
        Me.tabSummary = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.btnClickToStart = New System.Windows.Forms.Button()
        Me.lblCopyingFiles = New System.Windows.Forms.Label()
        Me.pbCopy = New System.Windows.Forms.ProgressBar()
        Me.lblProgress1 = New System.Windows.Forms.Label()
        Me.lblProgress2 = New System.Windows.Forms.Label()
        Me.lblAdded = New System.Windows.Forms.Label()
        Me.lblADdedCount = New System.Windows.Forms.Label()
        Me.lblFailed = New System.Windows.Forms.Label()
        Me.lblFailedCount = New System.Windows.Forms.Label()
        Me.lblDuplicates = New System.Windows.Forms.Label()
        Me.lblDupCount = New System.Windows.Forms.Label()
        Me.btnDetails = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'pnlSide: the steps of the wizard, headings on the odd rows
        '
        Me.pnlSide.BackColor = System.Drawing.Color.White
        Me.pnlSide.Controls.Add(Me.lvSubHeadings)
        Me.pnlSide.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlSide.Name = "pnlSide"
        Me.pnlSide.Width = 160
        Me.lvSubHeadings.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lvSubHeadings.Columns.Add(Me.ColumnHeader1)
        Me.ColumnHeader1.Width = 150
        Me.lvSubHeadings.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvSubHeadings.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lvSubHeadings.View = System.Windows.Forms.View.Details
        Me.lvSubHeadings.Name = "lvSubHeadings"
        For i As Integer = 0 To 11
            Me.lvSubHeadings.Items.Add(New System.Windows.Forms.ListViewItem(""))
        Next
        Me.lvSubHeadings.Items(1).Font = New System.Drawing.Font(Me.lvSubHeadings.Font, System.Drawing.FontStyle.Bold)
        '
        'Panel4: heading
        '
        Me.Panel4.BackColor = System.Drawing.Color.White
        Me.Panel4.Controls.Add(Me.lblHeading)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Height = 40
        Me.Panel4.Name = "Panel4"
        Me.lblHeading.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblHeading.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblHeading.Name = "lblHeading"
        Me.lblHeading.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel2: buttons
        '
        Me.Panel2.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnPrevious, Me.btnNext, Me.btnCancel, Me.btnHelp})
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Height = 40
        Me.Panel2.Name = "Panel2"
        Dim x As Integer = 300
        For Each btn As System.Windows.Forms.Button In New System.Windows.Forms.Button() {Me.btnPrevious, Me.btnNext, Me.btnCancel, Me.btnHelp}
            btn.Location = New System.Drawing.Point(x, 8)
            btn.Size = New System.Drawing.Size(80, 24)
            x += 86
        Next
        '
        'tabDefineComponents2: one page a step; index 3 is passed over
        '
        Me.tabDefineComponents2.BeginInit()
        Me.tabDefineComponents2.Controls.AddRange(New System.Windows.Forms.Control() {Me.TabControlPanel8, Me.TabControlPanel1, Me.TabControlPanel7, Me.TabControlPanel3, Me.TabControlPanel2, Me.TabControlPanel6, Me.TabControlPanel5})
        Me.tabDefineComponents2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabDefineComponents2.Name = "tabDefineComponents2"
        Me.tabDefineComponents2.TabsVisible = False
        Dim pages As DevComponents.DotNetBar.TabControlPanel() = {Me.TabControlPanel8, Me.TabControlPanel1, Me.TabControlPanel7, Me.TabControlPanel3, Me.TabControlPanel2, Me.TabControlPanel6, Me.TabControlPanel5}
        Dim tabs As DevComponents.DotNetBar.TabItem() = {Me.tabWelcome, Me.tabSelectComponents, Me.tabOrientation, Me.tabDefineSingle, Me.tabDefine2, Me.tabFileoptions, Me.tabSummary}
        For i As Integer = 0 To tabs.Length - 1
            Me.tabDefineComponents2.Tabs.Add(tabs(i))
            pages(i).TabItem = tabs(i)
            pages(i).Dock = System.Windows.Forms.DockStyle.Fill
            tabs(i).AttachedControl = pages(i)
        Next
        Me.tabDefineSingle.Visible = False
        '
        'Welcome page
        '
        Me.TabControlPanel8.Controls.Add(Me.FlowLayoutPanel1)
        Me.FlowLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlowLayoutPanel1.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.FlowLayoutPanel1.WrapContents = False
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        For Each lbl As System.Windows.Forms.Label In New System.Windows.Forms.Label() {Me.lblWelcome, Me.lblHeading1, Me.lblDescription1, Me.lblHeading2, Me.lblDescription2, Me.lblHeading3, Me.lblDescription3, Me.lblHeading4, Me.lblDescription4, Me.lblHeading5, Me.lblDescription5}
            lbl.AutoSize = True
            lbl.MaximumSize = New System.Drawing.Size(440, 0)
            Me.FlowLayoutPanel1.Controls.Add(lbl)
        Next
        '
        'Select components page
        '
        Me.TabControlPanel1.Controls.Add(Me.pnPage1)
        Me.pnPage1.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblBrowse, Me.cbFolder, Me.btnBrowse, Me.chkSubfolders, Me.lvSWFiles, Me.btnAddSingle, Me.btnAddAll, Me.btnremoveSingle, Me.btnRemoveAll, Me.lvToAdd})
        Me.pnPage1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnPage1.Name = "pnPage1"
        Me.lblBrowse.AutoSize = True
        Me.lblBrowse.Location = New System.Drawing.Point(8, 8)
        Me.cbFolder.Location = New System.Drawing.Point(8, 28)
        Me.cbFolder.Name = "cbFolder"
        Me.cbFolder.Size = New System.Drawing.Size(370, 24)
        Me.btnBrowse.Location = New System.Drawing.Point(384, 28)
        Me.btnBrowse.Size = New System.Drawing.Size(30, 24)
        Me.btnBrowse.Text = "..."
        Me.chkSubfolders.AutoSize = True
        Me.chkSubfolders.Location = New System.Drawing.Point(8, 58)
        Me.lvSWFiles.Columns.Add(Me.colSWFiles)
        Me.lvSWFiles.Location = New System.Drawing.Point(8, 82)
        Me.lvSWFiles.Size = New System.Drawing.Size(180, 220)
        Me.lvSWFiles.View = System.Windows.Forms.View.Details
        Dim y As Integer = 110
        For Each btn As System.Windows.Forms.Button In New System.Windows.Forms.Button() {Me.btnAddSingle, Me.btnAddAll, Me.btnremoveSingle, Me.btnRemoveAll}
            btn.Location = New System.Drawing.Point(196, y)
            btn.Size = New System.Drawing.Size(40, 24)
            y += 30
        Next
        Me.btnAddSingle.Text = ">"
        Me.btnAddAll.Text = ">>"
        Me.btnremoveSingle.Text = "<"
        Me.btnRemoveAll.Text = "<<"
        Me.lvToAdd.Columns.Add(Me.colToAdd)
        Me.colToAdd.Width = 170
        Me.lvToAdd.Location = New System.Drawing.Point(244, 82)
        Me.lvToAdd.Size = New System.Drawing.Size(180, 220)
        Me.lvToAdd.View = System.Windows.Forms.View.Details
        AddHandler Me.cbFolder.SelectionChanged, AddressOf Me.CrumbBar2_SelectedItemChanging
        AddHandler Me.cbFolder.KeyUp, AddressOf Me.txtFolder_KeyUp
        '
        'Orientation page
        '
        Me.TabControlPanel7.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblCaption, Me.lblCaption2, Me.treeFiles, Me.gpOrientation})
        Me.lblCaption.Location = New System.Drawing.Point(8, 8)
        Me.lblCaption.Size = New System.Drawing.Size(420, 30)
        Me.lblCaption2.AutoSize = True
        Me.lblCaption2.Location = New System.Drawing.Point(8, 42)
        Me.treeFiles.Location = New System.Drawing.Point(8, 62)
        Me.treeFiles.Name = "treeFiles"
        Me.treeFiles.Size = New System.Drawing.Size(260, 240)
        Me.gpOrientation.Controls.AddRange(New System.Windows.Forms.Control() {Me.rbFrontZpos, Me.rbTopZpos, Me.rbRightZpos, Me.rbFrontZneg, Me.rbTopZneg, Me.rbRightZneg})
        Me.gpOrientation.Location = New System.Drawing.Point(276, 62)
        Me.gpOrientation.Size = New System.Drawing.Size(160, 170)
        y = 20
        For Each rb As System.Windows.Forms.RadioButton In New System.Windows.Forms.RadioButton() {Me.rbFrontZpos, Me.rbTopZpos, Me.rbRightZpos, Me.rbFrontZneg, Me.rbTopZneg, Me.rbRightZneg}
            rb.AutoSize = True
            rb.Location = New System.Drawing.Point(8, y)
            y += 24
        Next
        '
        'Component properties page
        '
        Me.TabControlPanel2.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblImportCaption, Me.chkFileParse, Me.gbParseFilename, Me.chkUseMappings, Me.gbProps})
        Me.lblImportCaption.Location = New System.Drawing.Point(8, 8)
        Me.lblImportCaption.Size = New System.Drawing.Size(420, 30)
        Me.chkFileParse.AutoSize = True
        Me.chkFileParse.Location = New System.Drawing.Point(8, 40)
        Me.gbParseFilename.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblPropsFromFilename, Me.txtPattern, Me.btnResult, Me.lblExample, Me.lblFilenameResult})
        Me.gbParseFilename.Enabled = False
        Me.gbParseFilename.Location = New System.Drawing.Point(8, 62)
        Me.gbParseFilename.Size = New System.Drawing.Size(420, 100)
        Me.lblPropsFromFilename.AutoSize = True
        Me.lblPropsFromFilename.Location = New System.Drawing.Point(8, 18)
        Me.txtPattern.Location = New System.Drawing.Point(8, 38)
        Me.txtPattern.Size = New System.Drawing.Size(360, 20)
        Me.btnResult.Location = New System.Drawing.Point(374, 36)
        Me.btnResult.Size = New System.Drawing.Size(30, 24)
        Me.btnResult.Text = ">"
        Me.lblExample.AutoSize = True
        Me.lblExample.Location = New System.Drawing.Point(8, 64)
        Me.lblFilenameResult.AutoSize = True
        Me.lblFilenameResult.Location = New System.Drawing.Point(8, 80)
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PackageNameToolStripMenuItem, Me.PartNumberToolStripMenuItem})
        Me.PackageNameToolStripMenuItem.Text = "[Package Name]"
        Me.PartNumberToolStripMenuItem.Text = "[Part Number]"
        Me.chkUseMappings.AutoSize = True
        Me.chkUseMappings.Location = New System.Drawing.Point(8, 170)
        Me.gbProps.Controls.Add(Me.CtlCustomProperties1)
        Me.gbProps.Enabled = False
        Me.gbProps.Location = New System.Drawing.Point(8, 192)
        Me.gbProps.Size = New System.Drawing.Size(420, 110)
        Me.CtlCustomProperties1.Dock = System.Windows.Forms.DockStyle.Fill
        '
        'File options page
        '
        Me.TabControlPanel6.Controls.AddRange(New System.Windows.Forms.Control() {Me.gbCopyFiles, Me.gbNoPackageName})
        Me.gbCopyFiles.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblMoveFiles, Me.rdCopyLibrary, Me.rdLeave})
        Me.gbCopyFiles.Location = New System.Drawing.Point(8, 8)
        Me.gbCopyFiles.Size = New System.Drawing.Size(420, 110)
        Me.lblMoveFiles.Location = New System.Drawing.Point(8, 18)
        Me.lblMoveFiles.Size = New System.Drawing.Size(400, 36)
        Me.rdCopyLibrary.AutoSize = True
        Me.rdCopyLibrary.Checked = True
        Me.rdCopyLibrary.Location = New System.Drawing.Point(8, 58)
        Me.rdLeave.AutoSize = True
        Me.rdLeave.Location = New System.Drawing.Point(8, 82)
        Me.gbNoPackageName.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblPkgNameOptions, Me.rdoPrompt, Me.rdoIgnore})
        Me.gbNoPackageName.Location = New System.Drawing.Point(8, 126)
        Me.gbNoPackageName.Size = New System.Drawing.Size(420, 100)
        Me.lblPkgNameOptions.Location = New System.Drawing.Point(8, 18)
        Me.lblPkgNameOptions.Size = New System.Drawing.Size(400, 30)
        Me.rdoPrompt.AutoSize = True
        Me.rdoPrompt.Checked = True
        Me.rdoPrompt.Location = New System.Drawing.Point(8, 50)
        Me.rdoIgnore.AutoSize = True
        Me.rdoIgnore.Location = New System.Drawing.Point(8, 74)
        '
        'Summary page
        '
        Me.TabControlPanel5.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnClickToStart, Me.lblCopyingFiles, Me.pbCopy, Me.lblProgress1, Me.lblProgress2, Me.lblAdded, Me.lblADdedCount, Me.lblFailed, Me.lblFailedCount, Me.lblDuplicates, Me.lblDupCount, Me.btnDetails})
        Me.btnClickToStart.Location = New System.Drawing.Point(8, 8)
        Me.btnClickToStart.Size = New System.Drawing.Size(140, 26)
        Me.lblCopyingFiles.AutoSize = True
        Me.lblCopyingFiles.Location = New System.Drawing.Point(8, 44)
        Me.pbCopy.Location = New System.Drawing.Point(8, 66)
        Me.pbCopy.Size = New System.Drawing.Size(420, 20)
        Me.lblProgress1.AutoSize = True
        Me.lblProgress1.Location = New System.Drawing.Point(8, 92)
        Me.lblProgress1.Visible = False
        Me.lblProgress2.AutoSize = True
        Me.lblProgress2.Location = New System.Drawing.Point(8, 110)
        Me.lblProgress2.Visible = False
        y = 140
        For Each pair As System.Windows.Forms.Label() In New System.Windows.Forms.Label()() {New System.Windows.Forms.Label() {Me.lblAdded, Me.lblADdedCount}, New System.Windows.Forms.Label() {Me.lblFailed, Me.lblFailedCount}, New System.Windows.Forms.Label() {Me.lblDuplicates, Me.lblDupCount}}
            pair(0).AutoSize = True
            pair(0).Location = New System.Drawing.Point(8, y)
            pair(1).AutoSize = True
            pair(1).Location = New System.Drawing.Point(200, y)
            pair(1).Text = "0"
            y += 22
        Next
        Me.btnDetails.Enabled = False
        Me.btnDetails.Location = New System.Drawing.Point(8, 212)
        Me.btnDetails.Size = New System.Drawing.Size(100, 26)
        Me.tabDefineComponents2.EndInit()
        '
        'compWizForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(660, 420)
        Me.Controls.Add(Me.tabDefineComponents2)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.pnlSide)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "compWizForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents pnlSide As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents lvSubHeadings As System.Windows.Forms.ListView
    Friend WithEvents lblHeading As System.Windows.Forms.Label
    Friend WithEvents btnPrevious As System.Windows.Forms.Button
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents tabDefineComponents2 As DevComponents.DotNetBar.TabControl
    Friend WithEvents TabControlPanel1 As DevComponents.DotNetBar.TabControlPanel
    Friend WithEvents pnPage1 As System.Windows.Forms.Panel
    Friend WithEvents btnRemoveAll As System.Windows.Forms.Button
    Friend WithEvents btnremoveSingle As System.Windows.Forms.Button
    Friend WithEvents chkSubfolders As System.Windows.Forms.CheckBox
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents btnAddAll As System.Windows.Forms.Button
    Friend WithEvents btnAddSingle As System.Windows.Forms.Button
    Friend WithEvents lvSWFiles As System.Windows.Forms.ListView
    Friend WithEvents colSWFiles As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblBrowse As System.Windows.Forms.Label
    Friend WithEvents lvToAdd As System.Windows.Forms.ListView
    Friend WithEvents colToAdd As System.Windows.Forms.ColumnHeader
    Friend WithEvents tabSelectComponents As DevComponents.DotNetBar.TabItem
    Friend WithEvents TabControlPanel5 As DevComponents.DotNetBar.TabControlPanel
    Friend WithEvents tabSummary As DevComponents.DotNetBar.TabItem
    Friend WithEvents TabControlPanel6 As DevComponents.DotNetBar.TabControlPanel
    Friend WithEvents tabFileoptions As DevComponents.DotNetBar.TabItem
    Friend WithEvents TabControlPanel3 As DevComponents.DotNetBar.TabControlPanel
    Friend WithEvents SplitContainerProps As System.Windows.Forms.SplitContainer
    Friend WithEvents lblOrientation As System.Windows.Forms.Label
    Friend WithEvents lblHeight As System.Windows.Forms.Label
    Friend WithEvents lblRefDes As System.Windows.Forms.Label
    Friend WithEvents lblRotation As System.Windows.Forms.Label
    Friend WithEvents lblOffsets As System.Windows.Forms.Label
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents lblConfigName As System.Windows.Forms.Label
    Friend WithEvents lblNumber As System.Windows.Forms.Label
    Friend WithEvents lblPath As System.Windows.Forms.Label
    Friend WithEvents lblFilename As System.Windows.Forms.Label
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents pbOrientation As System.Windows.Forms.PictureBox
    Friend WithEvents cbOrientation As System.Windows.Forms.ComboBox
    Friend WithEvents txtOrientation As System.Windows.Forms.TextBox
    Friend WithEvents txtRDSeed As System.Windows.Forms.TextBox
    Friend WithEvents lblRot As System.Windows.Forms.Label
    Friend WithEvents txtXOffset As System.Windows.Forms.TextBox
    Friend WithEvents lblXUnits As System.Windows.Forms.Label
    Friend WithEvents txtRotation As System.Windows.Forms.TextBox
    Friend WithEvents txtHeight As System.Windows.Forms.TextBox
    Friend WithEvents txtZOffset As System.Windows.Forms.TextBox
    Friend WithEvents cbConfigs As System.Windows.Forms.ComboBox
    Friend WithEvents lblUnits As System.Windows.Forms.Label
    Friend WithEvents txtConfigs As System.Windows.Forms.TextBox
    Friend WithEvents txtYOffset As System.Windows.Forms.TextBox
    Friend WithEvents btnOpenPart As System.Windows.Forms.Button
    Friend WithEvents pbConfig As System.Windows.Forms.PictureBox
    Friend WithEvents txtNumber As System.Windows.Forms.TextBox
    Friend WithEvents txtPath As System.Windows.Forms.TextBox
    Friend WithEvents txtFilename As System.Windows.Forms.TextBox
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents pbPreview As System.Windows.Forms.PictureBox
    Friend WithEvents tabDefineSingle As DevComponents.DotNetBar.TabItem
    Friend WithEvents TabControlPanel4 As DevComponents.DotNetBar.TabControlPanel
    Friend WithEvents chkFileParse As System.Windows.Forms.CheckBox
    Friend WithEvents chkUseMappings As System.Windows.Forms.CheckBox
    Friend WithEvents gbParseFilename As System.Windows.Forms.GroupBox
End Class
