<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImportPart
    Inherits DevComponents.DotNetBar.Office2007Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmImportPart))
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.lblCaption = New System.Windows.Forms.Label()
        Me.pnPage3 = New System.Windows.Forms.Panel()
        Me.lblCaption2 = New System.Windows.Forms.Label()
        Me.gpOrientation = New System.Windows.Forms.GroupBox()
        Me.rbRightZneg = New System.Windows.Forms.RadioButton()
        Me.rbTopZneg = New System.Windows.Forms.RadioButton()
        Me.rbFrontZneg = New System.Windows.Forms.RadioButton()
        Me.rbRightZpos = New System.Windows.Forms.RadioButton()
        Me.rbTopZpos = New System.Windows.Forms.RadioButton()
        Me.rbFrontZpos = New System.Windows.Forms.RadioButton()
        Me.pnPage1 = New System.Windows.Forms.Panel()
        Me.btnBrowse = New System.Windows.Forms.Button()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.CrumbBar2 = New DevComponents.DotNetBar.CrumbBar()
        Me.CrumbBarItem1 = New DevComponents.DotNetBar.CrumbBarItem()
        Me.btnAddAll = New System.Windows.Forms.Button()
        Me.btnAddSingle = New System.Windows.Forms.Button()
        Me.lvSWFiles = New System.Windows.Forms.ListView()
        Me.colSWFiles = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.lblBrowse = New System.Windows.Forms.Label()
        Me.lvToAdd = New System.Windows.Forms.ListView()
        Me.colToAdd = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.btnBack = New System.Windows.Forms.Button()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.pnPage2 = New System.Windows.Forms.Panel()
        Me.lblMoveFiles = New System.Windows.Forms.Label()
        Me.rdLeave = New System.Windows.Forms.RadioButton()
        Me.rdCopyLibrary = New System.Windows.Forms.RadioButton()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.pnPage4 = New System.Windows.Forms.Panel()
        Me.lblSummary2 = New System.Windows.Forms.Label()
        Me.lvSummary = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader()
        Me.lblSummaryCaption = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.chkSubfolders = New System.Windows.Forms.CheckBox()
        Me.pnPage3.SuspendLayout()
        Me.gpOrientation.SuspendLayout()
        Me.pnPage1.SuspendLayout()
        Me.pnPage2.SuspendLayout()
        Me.pnPage4.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(435, 340)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 6
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(434, 339)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 8
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblCaption
        '
        Me.lblCaption.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCaption.Location = New System.Drawing.Point(12, 19)
        Me.lblCaption.Name = "lblCaption"
        Me.lblCaption.Size = New System.Drawing.Size(494, 37)
        Me.lblCaption.TabIndex = 10
        Me.lblCaption.Text = "CircuitWorks orients each component in an assembly using its 'CWX' user-defined c" & _
            "oordinate system."
        '
        'pnPage3
        '
        Me.pnPage3.Controls.Add(Me.lblCaption2)
        Me.pnPage3.Controls.Add(Me.gpOrientation)
        Me.pnPage3.Controls.Add(Me.lblCaption)
        Me.pnPage3.Location = New System.Drawing.Point(589, 3)
        Me.pnPage3.Name = "pnPage3"
        Me.pnPage3.Size = New System.Drawing.Size(520, 320)
        Me.pnPage3.TabIndex = 11
        Me.pnPage3.Visible = False
        '
        'lblCaption2
        '
        Me.lblCaption2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCaption2.Location = New System.Drawing.Point(12, 60)
        Me.lblCaption2.Name = "lblCaption2"
        Me.lblCaption2.Size = New System.Drawing.Size(494, 47)
        Me.lblCaption2.TabIndex = 15
        Me.lblCaption2.Text = resources.GetString("lblCaption2.Text")
        '
        'gpOrientation
        '
        Me.gpOrientation.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gpOrientation.Controls.Add(Me.rbRightZneg)
        Me.gpOrientation.Controls.Add(Me.rbTopZneg)
        Me.gpOrientation.Controls.Add(Me.rbFrontZneg)
        Me.gpOrientation.Controls.Add(Me.rbRightZpos)
        Me.gpOrientation.Controls.Add(Me.rbTopZpos)
        Me.gpOrientation.Controls.Add(Me.rbFrontZpos)
        Me.gpOrientation.Location = New System.Drawing.Point(8, 113)
        Me.gpOrientation.Name = "gpOrientation"
        Me.gpOrientation.Size = New System.Drawing.Size(498, 170)
        Me.gpOrientation.TabIndex = 14
        Me.gpOrientation.TabStop = False
        Me.gpOrientation.Text = "Select component orientation: "
        '
        'rbRightZneg
        '
        Me.rbRightZneg.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rbRightZneg.Image = CType(resources.GetObject("rbRightZneg.Image"), System.Drawing.Image)
        Me.rbRightZneg.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.rbRightZneg.Location = New System.Drawing.Point(252, 116)
        Me.rbRightZneg.Name = "rbRightZneg"
        Me.rbRightZneg.Size = New System.Drawing.Size(230, 43)
        Me.rbRightZneg.TabIndex = 5
        Me.rbRightZneg.Text = "Off Right YZ Plane - Negative"
        Me.rbRightZneg.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.rbRightZneg.UseVisualStyleBackColor = True
        '
        'rbTopZneg
        '
        Me.rbTopZneg.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rbTopZneg.Image = CType(resources.GetObject("rbTopZneg.Image"), System.Drawing.Image)
        Me.rbTopZneg.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.rbTopZneg.Location = New System.Drawing.Point(252, 66)
        Me.rbTopZneg.Name = "rbTopZneg"
        Me.rbTopZneg.Size = New System.Drawing.Size(230, 43)
        Me.rbTopZneg.TabIndex = 4
        Me.rbTopZneg.Text = "Off Top XZ Plane - Negative"
        Me.rbTopZneg.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.rbTopZneg.UseVisualStyleBackColor = True
        '
        'rbFrontZneg
        '
        Me.rbFrontZneg.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rbFrontZneg.Image = CType(resources.GetObject("rbFrontZneg.Image"), System.Drawing.Image)
        Me.rbFrontZneg.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.rbFrontZneg.Location = New System.Drawing.Point(252, 17)
        Me.rbFrontZneg.Name = "rbFrontZneg"
        Me.rbFrontZneg.Size = New System.Drawing.Size(207, 43)
        Me.rbFrontZneg.TabIndex = 3
        Me.rbFrontZneg.Text = "Off Front XY Plane - Negative"
        Me.rbFrontZneg.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.rbFrontZneg.UseVisualStyleBackColor = True
        '
        'rbRightZpos
        '
        Me.rbRightZpos.Image = CType(resources.GetObject("rbRightZpos.Image"), System.Drawing.Image)
        Me.rbRightZpos.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.rbRightZpos.Location = New System.Drawing.Point(18, 116)
        Me.rbRightZpos.Name = "rbRightZpos"
        Me.rbRightZpos.Size = New System.Drawing.Size(230, 43)
        Me.rbRightZpos.TabIndex = 2
        Me.rbRightZpos.Text = "Off Right YZ Plane - Positive"
        Me.rbRightZpos.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.rbRightZpos.UseVisualStyleBackColor = True
        '
        'rbTopZpos
        '
        Me.rbTopZpos.Image = CType(resources.GetObject("rbTopZpos.Image"), System.Drawing.Image)
        Me.rbTopZpos.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.rbTopZpos.Location = New System.Drawing.Point(18, 67)
        Me.rbTopZpos.Name = "rbTopZpos"
        Me.rbTopZpos.Size = New System.Drawing.Size(207, 43)
        Me.rbTopZpos.TabIndex = 1
        Me.rbTopZpos.Text = "Off Top XZ Plane - Positive"
        Me.rbTopZpos.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.rbTopZpos.UseVisualStyleBackColor = True
        '
        'rbFrontZpos
        '
        Me.rbFrontZpos.Image = CType(resources.GetObject("rbFrontZpos.Image"), System.Drawing.Image)
        Me.rbFrontZpos.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.rbFrontZpos.Location = New System.Drawing.Point(18, 17)
        Me.rbFrontZpos.Name = "rbFrontZpos"
        Me.rbFrontZpos.Size = New System.Drawing.Size(211, 43)
        Me.rbFrontZpos.TabIndex = 0
        Me.rbFrontZpos.Text = "Off Front XY Plane - Positive"
        Me.rbFrontZpos.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.rbFrontZpos.UseVisualStyleBackColor = True
        '
        'pnPage1
        '
        Me.pnPage1.Controls.Add(Me.chkSubfolders)
        Me.pnPage1.Controls.Add(Me.btnBrowse)
        Me.pnPage1.Controls.Add(Me.btnDelete)
        Me.pnPage1.Controls.Add(Me.CrumbBar2)
        Me.pnPage1.Controls.Add(Me.btnAddAll)
        Me.pnPage1.Controls.Add(Me.btnAddSingle)
        Me.pnPage1.Controls.Add(Me.lvSWFiles)
        Me.pnPage1.Controls.Add(Me.lblBrowse)
        Me.pnPage1.Controls.Add(Me.lvToAdd)
        Me.pnPage1.Location = New System.Drawing.Point(0, 0)
        Me.pnPage1.Name = "pnPage1"
        Me.pnPage1.Size = New System.Drawing.Size(520, 320)
        Me.pnPage1.TabIndex = 12
        '
        'btnBrowse
        '
        Me.btnBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBrowse.Location = New System.Drawing.Point(485, 28)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(24, 23)
        Me.btnBrowse.TabIndex = 96
        Me.btnBrowse.Text = "..."
        Me.ToolTip1.SetToolTip(Me.btnBrowse, "Browse to folders containing the components you wish to add to the Library")
        Me.btnBrowse.UseVisualStyleBackColor = True
        '
        'btnDelete
        '
        Me.btnDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDelete.Enabled = False
        Me.btnDelete.Image = CType(resources.GetObject("btnDelete.Image"), System.Drawing.Image)
        Me.btnDelete.Location = New System.Drawing.Point(487, 291)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(22, 22)
        Me.btnDelete.TabIndex = 95
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'CrumbBar2
        '
        Me.CrumbBar2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        '
        '
        '
        Me.CrumbBar2.BackgroundStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.CrumbBar2.BackgroundStyle.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.CrumbBar2.BackgroundStyle.BorderBottomWidth = 1
        Me.CrumbBar2.BackgroundStyle.BorderColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(89, Byte), Integer), CType(CType(94, Byte), Integer))
        Me.CrumbBar2.BackgroundStyle.BorderColor2 = System.Drawing.Color.FromArgb(CType(CType(169, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.CrumbBar2.BackgroundStyle.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.CrumbBar2.BackgroundStyle.BorderLeftWidth = 1
        Me.CrumbBar2.BackgroundStyle.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.CrumbBar2.BackgroundStyle.BorderRightWidth = 1
        Me.CrumbBar2.BackgroundStyle.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.CrumbBar2.BackgroundStyle.BorderTopWidth = 1
        Me.CrumbBar2.BackgroundStyle.Class = ""
        Me.CrumbBar2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CrumbBar2.ContainerControlProcessDialogKey = True
        Me.CrumbBar2.Items.Add(Me.CrumbBarItem1)
        Me.CrumbBar2.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.CrumbBar2.Location = New System.Drawing.Point(8, 29)
        Me.CrumbBar2.Name = "CrumbBar2"
        Me.CrumbBar2.Size = New System.Drawing.Size(476, 22)
        Me.CrumbBar2.TabIndex = 22
        '
        'CrumbBarItem1
        '
        Me.CrumbBarItem1.Name = "CrumbBarItem1"
        Me.CrumbBarItem1.Text = "My Computer"
        '
        'btnAddAll
        '
        Me.btnAddAll.Location = New System.Drawing.Point(236, 173)
        Me.btnAddAll.Name = "btnAddAll"
        Me.btnAddAll.Size = New System.Drawing.Size(44, 23)
        Me.btnAddAll.TabIndex = 17
        Me.btnAddAll.Text = ">>"
        Me.btnAddAll.UseVisualStyleBackColor = True
        '
        'btnAddSingle
        '
        Me.btnAddSingle.Location = New System.Drawing.Point(235, 144)
        Me.btnAddSingle.Name = "btnAddSingle"
        Me.btnAddSingle.Size = New System.Drawing.Size(45, 23)
        Me.btnAddSingle.TabIndex = 16
        Me.btnAddSingle.Text = ">"
        Me.btnAddSingle.UseVisualStyleBackColor = True
        '
        'lvSWFiles
        '
        Me.lvSWFiles.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvSWFiles.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colSWFiles})
        Me.lvSWFiles.Location = New System.Drawing.Point(8, 57)
        Me.lvSWFiles.Name = "lvSWFiles"
        Me.lvSWFiles.Size = New System.Drawing.Size(222, 228)
        Me.lvSWFiles.SmallImageList = Me.ImageList1
        Me.lvSWFiles.TabIndex = 14
        Me.lvSWFiles.UseCompatibleStateImageBehavior = False
        Me.lvSWFiles.View = System.Windows.Forms.View.Details
        '
        'colSWFiles
        '
        Me.colSWFiles.Text = "SolidWorks files in folder:"
        Me.colSWFiles.Width = 210
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "sw-part.ico")
        Me.ImageList1.Images.SetKeyName(1, "sw-assem.ico")
        Me.ImageList1.Images.SetKeyName(2, "Delete.png")
        Me.ImageList1.Images.SetKeyName(3, "ok-green.png")
        '
        'lblBrowse
        '
        Me.lblBrowse.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblBrowse.Location = New System.Drawing.Point(6, 9)
        Me.lblBrowse.Name = "lblBrowse"
        Me.lblBrowse.Size = New System.Drawing.Size(503, 27)
        Me.lblBrowse.TabIndex = 11
        Me.lblBrowse.Text = "Browse to folders containing the components you wish to add to the Library:"
        '
        'lvToAdd
        '
        Me.lvToAdd.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvToAdd.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colToAdd})
        Me.lvToAdd.Location = New System.Drawing.Point(287, 57)
        Me.lvToAdd.Name = "lvToAdd"
        Me.lvToAdd.Size = New System.Drawing.Size(222, 228)
        Me.lvToAdd.SmallImageList = Me.ImageList1
        Me.lvToAdd.TabIndex = 15
        Me.lvToAdd.UseCompatibleStateImageBehavior = False
        Me.lvToAdd.View = System.Windows.Forms.View.Details
        '
        'colToAdd
        '
        Me.colToAdd.Text = "Files to add to library:"
        Me.colToAdd.Width = 210
        '
        'btnBack
        '
        Me.btnBack.Enabled = False
        Me.btnBack.Location = New System.Drawing.Point(265, 339)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Size = New System.Drawing.Size(75, 23)
        Me.btnBack.TabIndex = 13
        Me.btnBack.Text = "< Back"
        Me.btnBack.UseVisualStyleBackColor = True
        '
        'btnNext
        '
        Me.btnNext.Enabled = False
        Me.btnNext.Location = New System.Drawing.Point(346, 339)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(75, 23)
        Me.btnNext.TabIndex = 14
        Me.btnNext.Text = "Next >"
        Me.btnNext.UseVisualStyleBackColor = True
        '
        'pnPage2
        '
        Me.pnPage2.Controls.Add(Me.lblMoveFiles)
        Me.pnPage2.Controls.Add(Me.rdLeave)
        Me.pnPage2.Controls.Add(Me.rdCopyLibrary)
        Me.pnPage2.Location = New System.Drawing.Point(565, 316)
        Me.pnPage2.Name = "pnPage2"
        Me.pnPage2.Size = New System.Drawing.Size(520, 320)
        Me.pnPage2.TabIndex = 15
        Me.pnPage2.Visible = False
        '
        'lblMoveFiles
        '
        Me.lblMoveFiles.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblMoveFiles.Location = New System.Drawing.Point(15, 26)
        Me.lblMoveFiles.Name = "lblMoveFiles"
        Me.lblMoveFiles.Size = New System.Drawing.Size(483, 41)
        Me.lblMoveFiles.TabIndex = 2
        Me.lblMoveFiles.Text = "Would you like CircuitWorks to copy the files to the default library folder at 'xx" & _
            "x', or reference them from their current locations?"
        '
        'rdLeave
        '
        Me.rdLeave.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rdLeave.AutoEllipsis = True
        Me.rdLeave.Location = New System.Drawing.Point(29, 96)
        Me.rdLeave.Name = "rdLeave"
        Me.rdLeave.Size = New System.Drawing.Size(469, 20)
        Me.rdLeave.TabIndex = 1
        Me.rdLeave.Text = "Leave the files where they are"
        Me.rdLeave.UseVisualStyleBackColor = True
        '
        'rdCopyLibrary
        '
        Me.rdCopyLibrary.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rdCopyLibrary.AutoEllipsis = True
        Me.rdCopyLibrary.Checked = True
        Me.rdCopyLibrary.Location = New System.Drawing.Point(29, 73)
        Me.rdCopyLibrary.Name = "rdCopyLibrary"
        Me.rdCopyLibrary.Size = New System.Drawing.Size(469, 20)
        Me.rdCopyLibrary.TabIndex = 0
        Me.rdCopyLibrary.TabStop = True
        Me.rdCopyLibrary.Text = "Copy the files to default Library folder"
        Me.rdCopyLibrary.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Location = New System.Drawing.Point(0, 322)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(520, 1)
        Me.Panel1.TabIndex = 16
        '
        'pnPage4
        '
        Me.pnPage4.Controls.Add(Me.lblSummary2)
        Me.pnPage4.Controls.Add(Me.lvSummary)
        Me.pnPage4.Controls.Add(Me.lblSummaryCaption)
        Me.pnPage4.Location = New System.Drawing.Point(39, 326)
        Me.pnPage4.Name = "pnPage4"
        Me.pnPage4.Size = New System.Drawing.Size(520, 320)
        Me.pnPage4.TabIndex = 17
        Me.pnPage4.Visible = False
        '
        'lblSummary2
        '
        Me.lblSummary2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSummary2.AutoSize = True
        Me.lblSummary2.Location = New System.Drawing.Point(10, 301)
        Me.lblSummary2.Name = "lblSummary2"
        Me.lblSummary2.Size = New System.Drawing.Size(320, 13)
        Me.lblSummary2.TabIndex = 19
        Me.lblSummary2.Text = "Click '< Back' to make changes, or 'Finish' to add the components."
        '
        'lvSummary
        '
        Me.lvSummary.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvSummary.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3})
        Me.lvSummary.Location = New System.Drawing.Point(5, 34)
        Me.lvSummary.Name = "lvSummary"
        Me.lvSummary.Size = New System.Drawing.Size(504, 260)
        Me.lvSummary.SmallImageList = Me.ImageList1
        Me.lvSummary.TabIndex = 16
        Me.lvSummary.UseCompatibleStateImageBehavior = False
        Me.lvSummary.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Files to add to library:"
        Me.ColumnHeader1.Width = 260
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Copy File?"
        Me.ColumnHeader2.Width = 70
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Orientation"
        Me.ColumnHeader3.Width = 170
        '
        'lblSummaryCaption
        '
        Me.lblSummaryCaption.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSummaryCaption.Location = New System.Drawing.Point(6, 10)
        Me.lblSummaryCaption.Name = "lblSummaryCaption"
        Me.lblSummaryCaption.Size = New System.Drawing.Size(503, 27)
        Me.lblSummaryCaption.TabIndex = 17
        Me.lblSummaryCaption.Text = "CircuitWorks will add the following components to the Library:"
        '
        'chkSubfolders
        '
        Me.chkSubfolders.AutoSize = True
        Me.chkSubfolders.Location = New System.Drawing.Point(8, 295)
        Me.chkSubfolders.Name = "chkSubfolders"
        Me.chkSubfolders.Size = New System.Drawing.Size(136, 17)
        Me.chkSubfolders.TabIndex = 97
        Me.chkSubfolders.Text = "Show files in subfolders"
        Me.chkSubfolders.UseVisualStyleBackColor = True
        '
        'frmImportPart
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(858, 657)
        Me.Controls.Add(Me.pnPage4)
        Me.Controls.Add(Me.pnPage3)
        Me.Controls.Add(Me.pnPage2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.btnBack)
        Me.Controls.Add(Me.pnPage1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.ShowIcon = False
        Me.MaximizeBox = False
        Me.MinimumSize = New System.Drawing.Size(520, 400)
        Me.Name = "frmImportPart"
        Me.Text = "Add multiple components - step 1 of 4"
        Me.pnPage3.ResumeLayout(False)
        Me.gpOrientation.ResumeLayout(False)
        Me.pnPage1.ResumeLayout(False)
        Me.pnPage1.PerformLayout()
        Me.pnPage2.ResumeLayout(False)
        Me.pnPage4.ResumeLayout(False)
        Me.pnPage4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblCaption As System.Windows.Forms.Label
    Friend WithEvents pnPage3 As System.Windows.Forms.Panel
    Friend WithEvents gpOrientation As System.Windows.Forms.GroupBox
    Friend WithEvents rbRightZneg As System.Windows.Forms.RadioButton
    Friend WithEvents rbTopZneg As System.Windows.Forms.RadioButton
    Friend WithEvents rbFrontZneg As System.Windows.Forms.RadioButton
    Friend WithEvents rbRightZpos As System.Windows.Forms.RadioButton
    Friend WithEvents rbTopZpos As System.Windows.Forms.RadioButton
    Friend WithEvents rbFrontZpos As System.Windows.Forms.RadioButton
    Friend WithEvents pnPage1 As System.Windows.Forms.Panel
    Friend WithEvents lblBrowse As System.Windows.Forms.Label
    Friend WithEvents btnAddAll As System.Windows.Forms.Button
    Friend WithEvents btnAddSingle As System.Windows.Forms.Button
    Friend WithEvents lvToAdd As System.Windows.Forms.ListView
    Friend WithEvents lvSWFiles As System.Windows.Forms.ListView
    Friend WithEvents CrumbBar2 As DevComponents.DotNetBar.CrumbBar
    Friend WithEvents CrumbBarItem1 As DevComponents.DotNetBar.CrumbBarItem
    Friend WithEvents colToAdd As System.Windows.Forms.ColumnHeader
    Friend WithEvents colSWFiles As System.Windows.Forms.ColumnHeader
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnBack As System.Windows.Forms.Button
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents pnPage2 As System.Windows.Forms.Panel
    Friend WithEvents lblMoveFiles As System.Windows.Forms.Label
    Friend WithEvents rdLeave As System.Windows.Forms.RadioButton
    Friend WithEvents rdCopyLibrary As System.Windows.Forms.RadioButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblCaption2 As System.Windows.Forms.Label
    Friend WithEvents pnPage4 As System.Windows.Forms.Panel
    Friend WithEvents lvSummary As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblSummaryCaption As System.Windows.Forms.Label
    Friend WithEvents lblSummary2 As System.Windows.Forms.Label
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents chkSubfolders As System.Windows.Forms.CheckBox
End Class
