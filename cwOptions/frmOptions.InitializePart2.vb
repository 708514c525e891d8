Partial Public Class frmOptions
    Inherits DevComponents.DotNetBar.Office2007Form

#Region " Windows Form Designer generated code "

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart2()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOptions))
        Me.Panel1.Controls.Add(Me.txtSQLPW)
        Me.Panel1.Controls.Add(Me.lblServerName)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(1, 71)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(540, 215)
        Me.Panel1.TabIndex = 13
        '
        'btnSQLTest
        '
        Me.btnSQLTest.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSQLTest.Enabled = False
        Me.btnSQLTest.Location = New System.Drawing.Point(356, 172)
        Me.btnSQLTest.Name = "btnSQLTest"
        Me.btnSQLTest.Size = New System.Drawing.Size(164, 23)
        Me.btnSQLTest.TabIndex = 73
        Me.btnSQLTest.Text = "Test Connection"
        Me.btnSQLTest.UseVisualStyleBackColor = True
        '
        'rdUseSQLServer
        '
        Me.rdUseSQLServer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rdUseSQLServer.AutoEllipsis = True
        Me.rdUseSQLServer.BackColor = System.Drawing.Color.Transparent
        Me.rdUseSQLServer.Location = New System.Drawing.Point(14, 40)
        Me.rdUseSQLServer.Name = "rdUseSQLServer"
        Me.rdUseSQLServer.Size = New System.Drawing.Size(516, 21)
        Me.rdUseSQLServer.TabIndex = 68
        Me.rdUseSQLServer.TabStop = True
        Me.rdUseSQLServer.Text = "Use SQL Server Database"
        Me.rdUseSQLServer.UseVisualStyleBackColor = False
        '
        'chkSQLWinAuth
        '
        Me.chkSQLWinAuth.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkSQLWinAuth.AutoEllipsis = True
        Me.chkSQLWinAuth.Checked = True
        Me.chkSQLWinAuth.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSQLWinAuth.Enabled = False
        Me.chkSQLWinAuth.Location = New System.Drawing.Point(146, 97)
        Me.chkSQLWinAuth.Name = "chkSQLWinAuth"
        Me.chkSQLWinAuth.Size = New System.Drawing.Size(375, 17)
        Me.chkSQLWinAuth.TabIndex = 70
        Me.chkSQLWinAuth.Text = "Use Windows Authentication"
        Me.chkSQLWinAuth.UseVisualStyleBackColor = True
        '
        'rdUseAccess
        '
        Me.rdUseAccess.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rdUseAccess.AutoEllipsis = True
        Me.rdUseAccess.BackColor = System.Drawing.Color.Transparent
        Me.rdUseAccess.Location = New System.Drawing.Point(14, 14)
        Me.rdUseAccess.Name = "rdUseAccess"
        Me.rdUseAccess.Size = New System.Drawing.Size(515, 21)
        Me.rdUseAccess.TabIndex = 67
        Me.rdUseAccess.TabStop = True
        Me.rdUseAccess.Text = "Use SQL Lite Database (Recommended)"
        Me.rdUseAccess.UseVisualStyleBackColor = False
        '
        'lblSQLUsername
        '
        Me.lblSQLUsername.AutoEllipsis = True
        Me.lblSQLUsername.Enabled = False
        Me.lblSQLUsername.Location = New System.Drawing.Point(9, 125)
        Me.lblSQLUsername.Name = "lblSQLUsername"
        Me.lblSQLUsername.Size = New System.Drawing.Size(132, 21)
        Me.lblSQLUsername.TabIndex = 7
        Me.lblSQLUsername.Text = " User Name:"
        Me.lblSQLUsername.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtSQLUserName
        '
        Me.txtSQLUserName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSQLUserName.Enabled = False
        Me.txtSQLUserName.Location = New System.Drawing.Point(145, 122)
        Me.txtSQLUserName.Name = "txtSQLUserName"
        Me.txtSQLUserName.Size = New System.Drawing.Size(375, 20)
        Me.txtSQLUserName.TabIndex = 71
        '
        'lblSQLPassword
        '
        Me.lblSQLPassword.AutoEllipsis = True
        Me.lblSQLPassword.Enabled = False
        Me.lblSQLPassword.Location = New System.Drawing.Point(9, 151)
        Me.lblSQLPassword.Name = "lblSQLPassword"
        Me.lblSQLPassword.Size = New System.Drawing.Size(132, 21)
        Me.lblSQLPassword.TabIndex = 5
        Me.lblSQLPassword.Text = "Password:"
        Me.lblSQLPassword.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtSQLServerName
        '
        Me.txtSQLServerName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSQLServerName.Enabled = False
        Me.txtSQLServerName.Location = New System.Drawing.Point(145, 70)
        Me.txtSQLServerName.Name = "txtSQLServerName"
        Me.txtSQLServerName.Size = New System.Drawing.Size(375, 20)
        Me.txtSQLServerName.TabIndex = 69
        '
        'txtSQLPW
        '
        Me.txtSQLPW.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSQLPW.Enabled = False
        Me.txtSQLPW.Location = New System.Drawing.Point(145, 148)
        Me.txtSQLPW.Name = "txtSQLPW"
        Me.txtSQLPW.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtSQLPW.Size = New System.Drawing.Size(375, 20)
        Me.txtSQLPW.TabIndex = 72
        '
        'lblServerName
        '
        Me.lblServerName.AutoEllipsis = True
        Me.lblServerName.Enabled = False
        Me.lblServerName.Location = New System.Drawing.Point(9, 73)
        Me.lblServerName.Name = "lblServerName"
        Me.lblServerName.Size = New System.Drawing.Size(132, 21)
        Me.lblServerName.TabIndex = 2
        Me.lblServerName.Text = "Server Name:"
        Me.lblServerName.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'pnlSQLInstructions
        '
        Me.pnlSQLInstructions.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.pnlSQLInstructions.Controls.Add(Me.lblSeeHelp)
        Me.pnlSQLInstructions.Controls.Add(Me.picInfo)
        Me.pnlSQLInstructions.Controls.Add(Me.Label1)
        Me.pnlSQLInstructions.Controls.Add(Me.lblSQLInstructions)
        Me.pnlSQLInstructions.Controls.Add(Me.TextBox1)
        Me.pnlSQLInstructions.Controls.Add(Me.Label2)
        Me.pnlSQLInstructions.Controls.Add(Me.Label3)
        Me.pnlSQLInstructions.Controls.Add(Me.TextBox2)
        Me.pnlSQLInstructions.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlSQLInstructions.Location = New System.Drawing.Point(1, 1)
        Me.pnlSQLInstructions.Name = "pnlSQLInstructions"
        Me.pnlSQLInstructions.Size = New System.Drawing.Size(540, 70)
        Me.pnlSQLInstructions.TabIndex = 12
        Me.pnlSQLInstructions.Visible = False
        '
        'lblSeeHelp
        '
        Me.lblSeeHelp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSeeHelp.Location = New System.Drawing.Point(36, 43)
        Me.lblSeeHelp.Name = "lblSeeHelp"
        Me.lblSeeHelp.Size = New System.Drawing.Size(496, 18)
        Me.lblSeeHelp.TabIndex = 4
        Me.lblSeeHelp.Text = "Please see the CircuitWorks Help Documentation for more information."
        '
        'picInfo
        '
        Me.picInfo.Image = CType(resources.GetObject("picInfo.Image"), System.Drawing.Image)
        Me.picInfo.Location = New System.Drawing.Point(7, 10)
        Me.picInfo.Name = "picInfo"
        Me.picInfo.Size = New System.Drawing.Size(24, 24)
        Me.picInfo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picInfo.TabIndex = 3
        Me.picInfo.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoEllipsis = True
        Me.Label1.Enabled = False
        Me.Label1.Location = New System.Drawing.Point(13, 95)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(132, 14)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = " User Name:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblSQLInstructions
        '
        Me.lblSQLInstructions.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSQLInstructions.Location = New System.Drawing.Point(36, 11)
        Me.lblSQLInstructions.Name = "lblSQLInstructions"
        Me.lblSQLInstructions.Size = New System.Drawing.Size(496, 27)
        Me.lblSQLInstructions.TabIndex = 2
        Me.lblSQLInstructions.Text = "A valid SQL Database must be installed and running for CircuitWorks to operate c" & _
    "orrectly.  Please enter the details of the current SQL server below."
        '
        'TextBox1
        '
        Me.TextBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox1.Enabled = False
        Me.TextBox1.Location = New System.Drawing.Point(149, 92)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(386, 20)
        Me.TextBox1.TabIndex = 71
        '
        'Label2
        '
        Me.Label2.AutoEllipsis = True
        Me.Label2.Enabled = False
        Me.Label2.Location = New System.Drawing.Point(13, 121)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(132, 14)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Password:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label3
        '
        Me.Label3.AutoEllipsis = True
        Me.Label3.Location = New System.Drawing.Point(13, 43)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(132, 14)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Server Name:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'TextBox2
        '
        Me.TextBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox2.Enabled = False
        Me.TextBox2.Location = New System.Drawing.Point(149, 118)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TextBox2.Size = New System.Drawing.Size(386, 20)
        Me.TextBox2.TabIndex = 72
        '
        'TabDatabase
        '
        Me.TabDatabase.AttachedControl = Me.TabControlPanel4
        Me.TabDatabase.Name = "TabDatabase"
        Me.TabDatabase.Text = "Database"
        '
        'TabControlPanel1
        '
        Me.TabControlPanel1.Controls.Add(Me.gpSetup)
        Me.TabControlPanel1.Controls.Add(Me.gbGeneral)
        Me.TabControlPanel1.Controls.Add(Me.gbFilters)
        Me.TabControlPanel1.Controls.Add(Me.gbPreview)
        Me.TabControlPanel1.Controls.Add(Me.gpTree)
        Me.TabControlPanel1.Controls.Add(Me.gbAdminFileName)
        Me.TabControlPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TabControlPanel1.Name = "TabControlPanel1"
        Me.TabControlPanel1.Padding = New System.Windows.Forms.Padding(1)
        Me.TabControlPanel1.Size = New System.Drawing.Size(542, 570)
        Me.TabControlPanel1.Style.BackColor1.Color = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(253, Byte), Integer), CType(CType(254, Byte), Integer))
        Me.TabControlPanel1.Style.BackColor2.Color = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(188, Byte), Integer), CType(CType(227, Byte), Integer))
        Me.TabControlPanel1.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.TabControlPanel1.Style.BorderColor.Color = System.Drawing.Color.FromArgb(CType(CType(146, Byte), Integer), CType(CType(165, Byte), Integer), CType(CType(199, Byte), Integer))
        Me.TabControlPanel1.Style.BorderSide = CType(((DevComponents.DotNetBar.eBorderSide.Left Or DevComponents.DotNetBar.eBorderSide.Right) _
                    Or DevComponents.DotNetBar.eBorderSide.Top), DevComponents.DotNetBar.eBorderSide)
        Me.TabControlPanel1.Style.GradientAngle = -90
        Me.TabControlPanel1.TabIndex = 0
        Me.TabControlPanel1.TabItem = Me.TabGeneral
        Me.TabControlPanel1.AutoScroll = True
        '
        'gpSetup
        '
        Me.gpSetup.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gpSetup.BackColor = System.Drawing.Color.Transparent
        Me.gpSetup.Controls.Add(Me.lblWizard2)
        Me.gpSetup.Controls.Add(Me.lblWizard)
        Me.gpSetup.Controls.Add(Me.btnShowWizard)
        Me.gpSetup.Location = New System.Drawing.Point(5, 6)
        Me.gpSetup.Name = "gpSetup"
        Me.gpSetup.Size = New System.Drawing.Size(531, 111)
        Me.gpSetup.TabIndex = 71
        Me.gpSetup.TabStop = False
        Me.gpSetup.Text = "CircuitWorks Setup Wizard: "
        '
        'lblWizard2
        '
        Me.lblWizard2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblWizard2.AutoEllipsis = True
        Me.lblWizard2.Location = New System.Drawing.Point(16, 74)
        Me.lblWizard2.Name = "lblWizard2"
        Me.lblWizard2.Size = New System.Drawing.Size(369, 38)
        Me.lblWizard2.TabIndex = 2
        Me.lblWizard2.Text = "Click 'Show Wizard' to start the setup wizard."
        Me.lblWizard2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblWizard
        '
        Me.lblWizard.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblWizard.Location = New System.Drawing.Point(16, 20)
        Me.lblWizard.Name = "lblWizard"
        Me.lblWizard.Size = New System.Drawing.Size(509, 53)
        Me.lblWizard.TabIndex = 1
        Me.lblWizard.Text = "The CircuitWorks setup wizard guides the user through the process of setting up t" & _
    "he location of the component library and how components are matched."
        '
        'btnShowWizard
        '
        Me.btnShowWizard.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnShowWizard.Location = New System.Drawing.Point(391, 83)
        Me.btnShowWizard.Name = "btnShowWizard"
        Me.btnShowWizard.Size = New System.Drawing.Size(133, 23)
        Me.btnShowWizard.TabIndex = 0
        Me.btnShowWizard.Text = "Show Wizard..."
        Me.btnShowWizard.UseVisualStyleBackColor = True
        '
        'gbGeneral
        '
        Me.gbGeneral.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbGeneral.BackColor = System.Drawing.Color.Transparent
        Me.gbGeneral.Controls.Add(Me.OpenFile_CW_lite)
        Me.gbGeneral.Controls.Add(Me.lblDisplayUnits)
        Me.gbGeneral.Controls.Add(Me.cboUnits)
        Me.gbGeneral.Location = New System.Drawing.Point(4, 124)
        Me.gbGeneral.Name = "gbGeneral"
        Me.gbGeneral.Size = New System.Drawing.Size(531, 95)
        Me.gbGeneral.TabIndex = 70
        Me.gbGeneral.TabStop = False
        Me.gbGeneral.Text = "General Options: "
        '
        'gbFilters
        '
        Me.gbFilters.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbFilters.BackColor = System.Drawing.Color.Transparent
        Me.gbFilters.Location = New System.Drawing.Point(4, 192)
        Me.gbFilters.Name = "gbFilters"
        Me.gbFilters.Size = New System.Drawing.Size(531, 101)
        Me.gbFilters.TabStop = False
        Me.gbFilters.Text = "CircuitWorks Filters: "
        '
        'lblDisplayUnits
        '
        Me.lblDisplayUnits.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDisplayUnits.AutoEllipsis = True
        Me.lblDisplayUnits.BackColor = System.Drawing.Color.Transparent
        Me.lblDisplayUnits.Location = New System.Drawing.Point(13, 17)
        Me.lblDisplayUnits.Name = "lblDisplayUnits"
        Me.lblDisplayUnits.Size = New System.Drawing.Size(278, 21)
        Me.lblDisplayUnits.TabIndex = 1
        Me.lblDisplayUnits.Text = "Display units:"
        Me.lblDisplayUnits.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboUnits
        '
        Me.cboUnits.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboUnits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboUnits.FormattingEnabled = True
        Me.cboUnits.Items.AddRange(New Object() {"MM", "THOU"})
        Me.cboUnits.Location = New System.Drawing.Point(297, 18)
        Me.cboUnits.Name = "cboUnits"
        Me.cboUnits.Size = New System.Drawing.Size(228, 21)
        Me.cboUnits.TabIndex = 2
        '
        'gbFilters
        '
        Me.gbFilters.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbFilters.BackColor = System.Drawing.Color.Transparent
        Me.gbFilters.Controls.Add(Me.btnBrowseFiltersFile)
        Me.gbFilters.Controls.Add(Me.txtFiltersFileLocation)
        Me.gbFilters.Controls.Add(Me.lblFiltersFile)
        Me.gbFilters.Controls.Add(Me.chkApplyFilters)
        Me.gbFilters.Location = New System.Drawing.Point(4, 223)
        Me.gbFilters.Name = "gbFilters"
        Me.gbFilters.Size = New System.Drawing.Size(531, 85)
        Me.gbFilters.TabIndex = 72
        Me.gbFilters.TabStop = False
        Me.gbFilters.Text = "CircuitWorks Filters: "
        '
        'gbPreview
        '
        Me.gbPreview.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbPreview.BackColor = System.Drawing.Color.Transparent
        Me.gbPreview.Controls.Add(Me.chkZoomRotation)
        Me.gbPreview.Controls.Add(Me.chkMoveHoles)
        Me.gbPreview.Location = New System.Drawing.Point(4, 475)
        Me.gbPreview.Name = "gbPreview"
        Me.gbPreview.Size = New System.Drawing.Size(531, 86)
        Me.gbPreview.TabIndex = 69
        Me.gbPreview.TabStop = False
        Me.gbPreview.Text = "CircuitWorks Preview Image: "
        '
        'chkZoomRotation
        '
        Me.chkZoomRotation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkZoomRotation.AutoEllipsis = True
        Me.chkZoomRotation.BackColor = System.Drawing.Color.Transparent
        Me.chkZoomRotation.Location = New System.Drawing.Point(15, 27)
        Me.chkZoomRotation.Name = "chkZoomRotation"
        Me.chkZoomRotation.Size = New System.Drawing.Size(502, 21)
        Me.chkZoomRotation.TabIndex = 14
        Me.chkZoomRotation.Text = "Reverse mouse wheel zoom direction"
        Me.chkZoomRotation.UseVisualStyleBackColor = False
        '
        'chkMoveHoles
        '
        Me.chkMoveHoles.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkMoveHoles.AutoEllipsis = True
        Me.chkMoveHoles.BackColor = System.Drawing.Color.Transparent
        Me.chkMoveHoles.Location = New System.Drawing.Point(15, 50)
        Me.chkMoveHoles.Name = "chkMoveHoles"
        Me.chkMoveHoles.Size = New System.Drawing.Size(502, 21)
        Me.chkMoveHoles.TabIndex = 13
        Me.chkMoveHoles.Text = "Move components' associated holes when component is moved in preview"
        Me.chkMoveHoles.UseVisualStyleBackColor = False
        '
        'gpTree
        '
        Me.gpTree.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gpTree.BackColor = System.Drawing.Color.Transparent
        Me.gpTree.Controls.Add(Me.cboPrimary)
        Me.gpTree.Controls.Add(Me.lblShowComponents)
        Me.gpTree.Controls.Add(Me.cboDelimiter)
        Me.gpTree.Controls.Add(Me.lblTreeSortOrder)
        Me.gpTree.Controls.Add(Me.cboSecondary)
        Me.gpTree.Controls.Add(Me.lblNameDelimiter)
        Me.gpTree.Controls.Add(Me.lblNameSecondPart)
        Me.gpTree.Controls.Add(Me.lblNameFirstPart)
        Me.gpTree.Controls.Add(Me.cboTreeSortOrder)
        Me.gpTree.Location = New System.Drawing.Point(4, 314)
        Me.gpTree.Name = "gpTree"
        Me.gpTree.Size = New System.Drawing.Size(529, 156)
        Me.gpTree.TabIndex = 68
        Me.gpTree.TabStop = False
        Me.gpTree.Text = "CircuitWorks Tree: "
        '
        'cboTreeSortOrder
        '
        Me.cboTreeSortOrder.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboTreeSortOrder.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTreeSortOrder.FormattingEnabled = True
        Me.cboTreeSortOrder.Location = New System.Drawing.Point(297, 19)
        Me.cboTreeSortOrder.Name = "cboTreeSortOrder"
        Me.cboTreeSortOrder.Size = New System.Drawing.Size(227, 21)
        Me.cboTreeSortOrder.TabIndex = 53
        '
        'cboPrimary
        '
        Me.cboPrimary.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboPrimary.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPrimary.FormattingEnabled = True
        Me.cboPrimary.Location = New System.Drawing.Point(297, 69)
        Me.cboPrimary.Name = "cboPrimary"
        Me.cboPrimary.Size = New System.Drawing.Size(227, 21)
        Me.cboPrimary.TabIndex = 28
        '
        'lblShowComponents
        '
        Me.lblShowComponents.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblShowComponents.AutoEllipsis = True
        Me.lblShowComponents.Location = New System.Drawing.Point(12, 49)
        Me.lblShowComponents.Name = "lblShowComponents"
        Me.lblShowComponents.Size = New System.Drawing.Size(329, 21)
        Me.lblShowComponents.TabIndex = 52
        Me.lblShowComponents.Text = "Show components in the tree using: "
        '
        'cboDelimiter
        '
        Me.cboDelimiter.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboDelimiter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDelimiter.FormattingEnabled = True
        Me.cboDelimiter.Location = New System.Drawing.Point(297, 96)
        Me.cboDelimiter.Name = "cboDelimiter"
        Me.cboDelimiter.Size = New System.Drawing.Size(227, 21)
        Me.cboDelimiter.TabIndex = 29
        '
        'lblTreeSortOrder
        '
        Me.lblTreeSortOrder.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTreeSortOrder.AutoEllipsis = True
        Me.lblTreeSortOrder.Location = New System.Drawing.Point(13, 25)
        Me.lblTreeSortOrder.Name = "lblTreeSortOrder"
        Me.lblTreeSortOrder.Size = New System.Drawing.Size(264, 21)
        Me.lblTreeSortOrder.TabIndex = 51
        Me.lblTreeSortOrder.Text = "Default tree sort order:"
        '
        'cboSecondary
        '
        Me.cboSecondary.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboSecondary.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSecondary.FormattingEnabled = True
        Me.cboSecondary.Location = New System.Drawing.Point(297, 123)
        Me.cboSecondary.Name = "cboSecondary"
        Me.cboSecondary.Size = New System.Drawing.Size(227, 21)
        Me.cboSecondary.TabIndex = 30
        '
        'lblNameDelimiter
        '
        Me.lblNameDelimiter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblNameDelimiter.AutoEllipsis = True
        Me.lblNameDelimiter.Location = New System.Drawing.Point(27, 99)
        Me.lblNameDelimiter.Name = "lblNameDelimiter"
        Me.lblNameDelimiter.Size = New System.Drawing.Size(264, 21)
        Me.lblNameDelimiter.TabIndex = 13
        Me.lblNameDelimiter.Text = "Delimiter (Optional):"
        '
        'lblNameSecondPart
        '
        Me.lblNameSecondPart.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblNameSecondPart.AutoEllipsis = True
        Me.lblNameSecondPart.Location = New System.Drawing.Point(27, 126)
        Me.lblNameSecondPart.Name = "lblNameSecondPart"
        Me.lblNameSecondPart.Size = New System.Drawing.Size(264, 21)
        Me.lblNameSecondPart.TabIndex = 12
        Me.lblNameSecondPart.Text = "Second part (Optional):"
        '
        'lblNameFirstPart
        '
        Me.lblNameFirstPart.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblNameFirstPart.AutoEllipsis = True
        Me.lblNameFirstPart.Location = New System.Drawing.Point(27, 72)
        Me.lblNameFirstPart.Name = "lblNameFirstPart"
        Me.lblNameFirstPart.Size = New System.Drawing.Size(264, 21)
        Me.lblNameFirstPart.TabIndex = 9
        Me.lblNameFirstPart.Text = "First part:"
        '
        'TabGeneral
        '
        Me.TabGeneral.AttachedControl = Me.TabControlPanel1
        Me.TabGeneral.Name = "TabGeneral"
        Me.TabGeneral.Text = "General"
        '
        'TabControlPanel10
        '
        Me.TabControlPanel10.Controls.Add(Me.chkAddOnExport)
        Me.TabControlPanel10.Controls.Add(Me.chkVerifyComponents)
        Me.TabControlPanel10.Controls.Add(Me.rdPromptOverwrite)
        Me.TabControlPanel10.Controls.Add(Me.lblLibOverwrite)
        Me.TabControlPanel10.Controls.Add(Me.rdNeverOverwrite)
        Me.TabControlPanel10.Controls.Add(Me.rdAlwaysOverwrite)
        Me.TabControlPanel10.Controls.Add(Me.chkShowOffsets)
        Me.TabControlPanel10.Controls.Add(Me.txtLibDelimiter)
        Me.TabControlPanel10.Controls.Add(Me.lblLibDelimiter)
        Me.TabControlPanel10.Controls.Add(Me.cboMatchLibrary)
        Me.TabControlPanel10.Controls.Add(Me.lblLibraryMatch)
        Me.TabControlPanel10.Controls.Add(Me.chkDBIntegrity)
        Me.TabControlPanel10.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlPanel10.Location = New System.Drawing.Point(0, 0)
        Me.TabControlPanel10.Name = "TabControlPanel10"
        Me.TabControlPanel10.Padding = New System.Windows.Forms.Padding(1)
        Me.TabControlPanel10.Size = New System.Drawing.Size(542, 570)
        Me.TabControlPanel10.Style.BackColor1.Color = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(253, Byte), Integer), CType(CType(254, Byte), Integer))
        Me.TabControlPanel10.Style.BackColor2.Color = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(188, Byte), Integer), CType(CType(227, Byte), Integer))
        Me.TabControlPanel10.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.TabControlPanel10.Style.BorderColor.Color = System.Drawing.Color.FromArgb(CType(CType(146, Byte), Integer), CType(CType(165, Byte), Integer), CType(CType(199, Byte), Integer))
        Me.TabControlPanel10.Style.BorderSide = CType(((DevComponents.DotNetBar.eBorderSide.Left Or DevComponents.DotNetBar.eBorderSide.Right) _
                    Or DevComponents.DotNetBar.eBorderSide.Top), DevComponents.DotNetBar.eBorderSide)
        Me.TabControlPanel10.Style.GradientAngle = -90
        Me.TabControlPanel10.TabIndex = 9
        Me.TabControlPanel10.TabItem = Me.tabLibrary
        '
        'chkAddOnExport
        '
        Me.chkAddOnExport.AutoEllipsis = True
        Me.chkAddOnExport.BackColor = System.Drawing.Color.Transparent
        Me.chkAddOnExport.Location = New System.Drawing.Point(15, 118)
        Me.chkAddOnExport.Name = "chkAddOnExport"
        Me.chkAddOnExport.Size = New System.Drawing.Size(466, 21)
        Me.chkAddOnExport.TabIndex = 75
        Me.chkAddOnExport.Text = "Add components to the library when exporting from SolidWorks"
        Me.chkAddOnExport.UseVisualStyleBackColor = False
        '
        'chkVerifyComponents
        '
        Me.chkVerifyComponents.AutoEllipsis = True
        Me.chkVerifyComponents.BackColor = System.Drawing.Color.Transparent
        Me.chkVerifyComponents.Location = New System.Drawing.Point(15, 140)
        Me.chkVerifyComponents.Name = "chkVerifyComponents"
        Me.chkVerifyComponents.Size = New System.Drawing.Size(466, 21)
        Me.chkVerifyComponents.TabIndex = 76
        Me.chkVerifyComponents.Text = "Verify components exist in vault on library startup"
        Me.chkVerifyComponents.UseVisualStyleBackColor = False
        '
        'rdPromptOverwrite
        '
        Me.rdPromptOverwrite.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rdPromptOverwrite.AutoEllipsis = True
        Me.rdPromptOverwrite.BackColor = System.Drawing.Color.Transparent
        Me.rdPromptOverwrite.Checked = True
        Me.rdPromptOverwrite.Location = New System.Drawing.Point(20, 239)
        Me.rdPromptOverwrite.Name = "rdPromptOverwrite"
        Me.rdPromptOverwrite.Size = New System.Drawing.Size(508, 21)
        Me.rdPromptOverwrite.TabIndex = 74
        Me.rdPromptOverwrite.TabStop = True
        Me.rdPromptOverwrite.Text = "Prompt each time"
        Me.rdPromptOverwrite.UseVisualStyleBackColor = False
        '
        'lblLibOverwrite
        '
        Me.lblLibOverwrite.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblLibOverwrite.AutoEllipsis = True
        Me.lblLibOverwrite.BackColor = System.Drawing.Color.Transparent
        Me.lblLibOverwrite.Location = New System.Drawing.Point(11, 171)
        Me.lblLibOverwrite.Name = "lblLibOverwrite"
        Me.lblLibOverwrite.Size = New System.Drawing.Size(520, 21)
        Me.lblLibOverwrite.TabIndex = 73
        Me.lblLibOverwrite.Text = "Overwrite any existing 2D models in the Library with new 3D models:"
        Me.lblLibOverwrite.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'rdNeverOverwrite
        '
        Me.rdNeverOverwrite.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rdNeverOverwrite.AutoEllipsis = True
        Me.rdNeverOverwrite.BackColor = System.Drawing.Color.Transparent
        Me.rdNeverOverwrite.Location = New System.Drawing.Point(20, 216)
        Me.rdNeverOverwrite.Name = "rdNeverOverwrite"
        Me.rdNeverOverwrite.Size = New System.Drawing.Size(508, 21)
        Me.rdNeverOverwrite.TabIndex = 72
        Me.rdNeverOverwrite.Text = "Never overwrite"
        Me.rdNeverOverwrite.UseVisualStyleBackColor = False
        '
        'rdAlwaysOverwrite
        '
        Me.rdAlwaysOverwrite.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rdAlwaysOverwrite.AutoEllipsis = True
        Me.rdAlwaysOverwrite.BackColor = System.Drawing.Color.Transparent
        Me.rdAlwaysOverwrite.Location = New System.Drawing.Point(20, 193)
        Me.rdAlwaysOverwrite.Name = "rdAlwaysOverwrite"
        Me.rdAlwaysOverwrite.Size = New System.Drawing.Size(508, 21)
        Me.rdAlwaysOverwrite.TabIndex = 71
        Me.rdAlwaysOverwrite.Text = "Always overwrite"
        Me.rdAlwaysOverwrite.UseVisualStyleBackColor = False
        '
        'chkShowOffsets
        '
        Me.chkShowOffsets.AutoEllipsis = True
        Me.chkShowOffsets.BackColor = System.Drawing.Color.Transparent
        Me.chkShowOffsets.Location = New System.Drawing.Point(15, 96)
        Me.chkShowOffsets.Name = "chkShowOffsets"
        Me.chkShowOffsets.Size = New System.Drawing.Size(466, 21)
        Me.chkShowOffsets.TabIndex = 70
        Me.chkShowOffsets.Text = "Show component offset information in library"
        Me.chkShowOffsets.UseVisualStyleBackColor = False
        '
        'txtLibDelimiter
        '
        Me.txtLibDelimiter.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLibDelimiter.Location = New System.Drawing.Point(428, 40)
        Me.txtLibDelimiter.MaxLength = 1
        Me.txtLibDelimiter.Name = "txtLibDelimiter"
        Me.txtLibDelimiter.Size = New System.Drawing.Size(102, 20)
        Me.txtLibDelimiter.TabIndex = 62
        '
        'lblLibDelimiter
        '
        Me.lblLibDelimiter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblLibDelimiter.AutoEllipsis = True
        Me.lblLibDelimiter.BackColor = System.Drawing.Color.Transparent
        Me.lblLibDelimiter.Location = New System.Drawing.Point(15, 43)
        Me.lblLibDelimiter.Name = "lblLibDelimiter"
        Me.lblLibDelimiter.Size = New System.Drawing.Size(407, 21)
        Me.lblLibDelimiter.TabIndex = 61
        Me.lblLibDelimiter.Text = "Library export custom delimiter:"
        '
        'cboMatchLibrary
        '
        Me.cboMatchLibrary.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboMatchLibrary.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboMatchLibrary.FormattingEnabled = True
        Me.cboMatchLibrary.Items.AddRange(New Object() {"1 - Front +ve", "2 - Top +ve", "3 - Right +ve", "4 - Front -ve", "5 - Top -ve", "6 - Right -ve"})
        Me.cboMatchLibrary.Location = New System.Drawing.Point(347, 13)
        Me.cboMatchLibrary.Name = "cboMatchLibrary"
        Me.cboMatchLibrary.Size = New System.Drawing.Size(183, 21)
        Me.cboMatchLibrary.TabIndex = 59
        '
        'lblLibraryMatch
        '
        Me.lblLibraryMatch.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblLibraryMatch.AutoEllipsis = True
        Me.lblLibraryMatch.BackColor = System.Drawing.Color.Transparent
        Me.lblLibraryMatch.Location = New System.Drawing.Point(15, 16)
        Me.lblLibraryMatch.Name = "lblLibraryMatch"
        Me.lblLibraryMatch.Size = New System.Drawing.Size(333, 21)
        Me.lblLibraryMatch.TabIndex = 12
        Me.lblLibraryMatch.Text = "Match components in library by:"
        '
        'chkDBIntegrity
        '
        Me.chkDBIntegrity.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkDBIntegrity.AutoEllipsis = True
        Me.chkDBIntegrity.BackColor = System.Drawing.Color.Transparent
        Me.chkDBIntegrity.Location = New System.Drawing.Point(15, 74)
        Me.chkDBIntegrity.Name = "chkDBIntegrity"
        Me.chkDBIntegrity.Size = New System.Drawing.Size(518, 21)
        Me.chkDBIntegrity.TabIndex = 60
        Me.chkDBIntegrity.Text = "Check component library data for errors when opened"
        Me.chkDBIntegrity.UseVisualStyleBackColor = False
        '
        'tabLibrary
        '
        Me.tabLibrary.AttachedControl = Me.TabControlPanel10
        Me.tabLibrary.Name = "tabLibrary"
        Me.tabLibrary.Text = "Library"
        '
        'TabControlPanel8
        '
        Me.TabControlPanel8.Controls.Add(Me.gpAbout)
        Me.TabControlPanel8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlPanel8.Location = New System.Drawing.Point(0, 0)
        Me.TabControlPanel8.Name = "TabControlPanel8"
        Me.TabControlPanel8.Padding = New System.Windows.Forms.Padding(1)
        Me.TabControlPanel8.Size = New System.Drawing.Size(542, 570)
        Me.TabControlPanel8.Style.BackColor1.Color = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(253, Byte), Integer), CType(CType(254, Byte), Integer))
        Me.TabControlPanel8.Style.BackColor2.Color = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(188, Byte), Integer), CType(CType(227, Byte), Integer))
        Me.TabControlPanel8.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.TabControlPanel8.Style.BorderColor.Color = System.Drawing.Color.FromArgb(CType(CType(146, Byte), Integer), CType(CType(165, Byte), Integer), CType(CType(199, Byte), Integer))
        Me.TabControlPanel8.Style.BorderSide = CType(((DevComponents.DotNetBar.eBorderSide.Left Or DevComponents.DotNetBar.eBorderSide.Right) _
                    Or DevComponents.DotNetBar.eBorderSide.Top), DevComponents.DotNetBar.eBorderSide)
        Me.TabControlPanel8.Style.GradientAngle = -90
        Me.TabControlPanel8.TabIndex = 15
        Me.TabControlPanel8.TabItem = Me.tabResources
        '
        'gpAbout
        '
        Me.gpAbout.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gpAbout.BackColor = System.Drawing.Color.Transparent
        Me.gpAbout.Controls.Add(Me.lblEULA)
        Me.gpAbout.Controls.Add(Me.lblCopyrightWarn)
        Me.gpAbout.Controls.Add(Me.lblVersion)
        Me.gpAbout.Controls.Add(Me.lblDescription)
        Me.gpAbout.Controls.Add(Me.lblCopyRight)
        Me.gpAbout.Location = New System.Drawing.Point(5, 6)
        Me.gpAbout.Name = "gpAbout"
        Me.gpAbout.Size = New System.Drawing.Size(531, 558)
        Me.gpAbout.TabIndex = 16
        Me.gpAbout.TabStop = False
        Me.gpAbout.Text = "About CircuitWorks"
        '
        'lblEULA
        '
        Me.lblEULA.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblEULA.AutoEllipsis = True
        Me.lblEULA.LinkArea = New System.Windows.Forms.LinkArea(48, 26)
        Me.lblEULA.Location = New System.Drawing.Point(11, 165)
        Me.lblEULA.Name = "lblEULA"
        Me.lblEULA.Size = New System.Drawing.Size(511, 62)
        Me.lblEULA.TabIndex = 20
        Me.lblEULA.TabStop = True
        Me.lblEULA.Text = "This product is licensed under the terms of the End User License Agreement"
        Me.lblEULA.UseCompatibleTextRendering = True
        '
        'lblCopyrightWarn
        '
        Me.lblCopyrightWarn.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCopyrightWarn.AutoEllipsis = True
        Me.lblCopyrightWarn.Location = New System.Drawing.Point(11, 99)
        Me.lblCopyrightWarn.Name = "lblCopyrightWarn"
        Me.lblCopyrightWarn.Size = New System.Drawing.Size(511, 68)
        Me.lblCopyrightWarn.TabIndex = 19
        Me.lblCopyrightWarn.Text = resources.GetString("lblCopyrightWarn.Text")
        '
        'lblVersion
        '
        Me.lblVersion.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblVersion.AutoEllipsis = True
        Me.lblVersion.Location = New System.Drawing.Point(12, 71)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(519, 21)
        Me.lblVersion.TabIndex = 16
        Me.lblVersion.Text = "Version: XXX"
        '
        'lblDescription
        '
        Me.lblDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDescription.AutoEllipsis = True
        Me.lblDescription.Location = New System.Drawing.Point(12, 26)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(514, 21)
        Me.lblDescription.TabIndex = 15
        Me.lblDescription.Text = "CircuitWorks - IDF and PADS file translator for SolidWorks."
        '
        'lblCopyRight
        '
        Me.lblCopyRight.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCopyRight.AutoEllipsis = True
        Me.lblCopyRight.Location = New System.Drawing.Point(12, 49)
        Me.lblCopyRight.Name = "lblCopyRight"
        Me.lblCopyRight.Size = New System.Drawing.Size(514, 21)
        Me.lblCopyRight.TabIndex = 7
        Me.lblCopyRight.Text = "Copyright 2013 Contoso Ltd. All rights reserved."
        '
        'tabResources
        '
        Me.tabResources.AttachedControl = Me.TabControlPanel8
        Me.tabResources.Name = "tabResources"
        Me.tabResources.Text = "Resources"
        '
        'TabControlPanel11
        '
        Me.TabControlPanel11.Controls.Add(Me.chkIgnoreBelowBoard)
        Me.TabControlPanel11.Controls.Add(Me.chkIgnoreWithoutRefDes)
        Me.TabControlPanel11.Controls.Add(Me.gbExportWizard)
        Me.TabControlPanel11.Controls.Add(Me.gbExport)
        Me.TabControlPanel11.Controls.Add(Me.chkUseConfigNames)
        Me.TabControlPanel11.Controls.Add(Me.gbFacePrompt)
        Me.TabControlPanel11.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlPanel11.Location = New System.Drawing.Point(0, 0)
        Me.TabControlPanel11.Name = "TabControlPanel11"
        Me.TabControlPanel11.Padding = New System.Windows.Forms.Padding(1)
        Me.TabControlPanel11.Size = New System.Drawing.Size(542, 570)
        Me.TabControlPanel11.Style.BackColor1.Color = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(253, Byte), Integer), CType(CType(254, Byte), Integer))
        Me.TabControlPanel11.Style.BackColor2.Color = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(188, Byte), Integer), CType(CType(227, Byte), Integer))
        Me.TabControlPanel11.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.TabControlPanel11.Style.BorderColor.Color = System.Drawing.Color.FromArgb(CType(CType(146, Byte), Integer), CType(CType(165, Byte), Integer), CType(CType(199, Byte), Integer))
        Me.TabControlPanel11.Style.BorderSide = CType(((DevComponents.DotNetBar.eBorderSide.Left Or DevComponents.DotNetBar.eBorderSide.Right) _
                    Or DevComponents.DotNetBar.eBorderSide.Top), DevComponents.DotNetBar.eBorderSide)
        Me.TabControlPanel11.Style.GradientAngle = -90
        Me.TabControlPanel11.TabIndex = 17
        Me.TabControlPanel11.TabItem = Me.tabSWExport
        '
        'chkIgnoreBelowBoard
        '
        Me.chkIgnoreBelowBoard.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkIgnoreBelowBoard.AutoEllipsis = True
        Me.chkIgnoreBelowBoard.BackColor = System.Drawing.Color.Transparent
        Me.chkIgnoreBelowBoard.Location = New System.Drawing.Point(15, 306)
        Me.chkIgnoreBelowBoard.Name = "chkIgnoreBelowBoard"
        Me.chkIgnoreBelowBoard.Size = New System.Drawing.Size(517, 21)
        Me.chkIgnoreBelowBoard.TabIndex = 71
        Me.chkIgnoreBelowBoard.Text = "Ignore any part of component below board surface"
        Me.chkIgnoreBelowBoard.UseVisualStyleBackColor = False
        '
        'chkIgnoreWithoutRefDes
        '
        Me.chkIgnoreWithoutRefDes.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkIgnoreWithoutRefDes.AutoEllipsis = True
        Me.chkIgnoreWithoutRefDes.BackColor = System.Drawing.Color.Transparent
        Me.chkIgnoreWithoutRefDes.Location = New System.Drawing.Point(15, 329)
        Me.chkIgnoreWithoutRefDes.Name = "chkIgnoreWithoutRefDes"
        Me.chkIgnoreWithoutRefDes.Size = New System.Drawing.Size(517, 21)
        Me.chkIgnoreWithoutRefDes.TabIndex = 72
        Me.chkIgnoreWithoutRefDes.Text = "Ignore components without reference designator"
        Me.chkIgnoreWithoutRefDes.UseVisualStyleBackColor = False
        '
        'gbExportWizard
        '
        Me.gbExportWizard.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbExportWizard.BackColor = System.Drawing.Color.Transparent
        Me.gbExportWizard.Controls.Add(Me.chkFeatureNameWarn)
        Me.gbExportWizard.Controls.Add(Me.txtUCSName)
        Me.gbExportWizard.Controls.Add(Me.lblUCSName)
        Me.gbExportWizard.Location = New System.Drawing.Point(5, 193)
        Me.gbExportWizard.Name = "gbExportWizard"
        Me.gbExportWizard.Size = New System.Drawing.Size(531, 78)
        Me.gbExportWizard.TabIndex = 70
        Me.gbExportWizard.TabStop = False
        Me.gbExportWizard.Text = "Export Wizard: "
        '
        'chkFeatureNameWarn
        '
        Me.chkFeatureNameWarn.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkFeatureNameWarn.AutoEllipsis = True
        Me.chkFeatureNameWarn.BackColor = System.Drawing.Color.Transparent
        Me.chkFeatureNameWarn.Location = New System.Drawing.Point(20, 21)
        Me.chkFeatureNameWarn.Name = "chkFeatureNameWarn"
        Me.chkFeatureNameWarn.Size = New System.Drawing.Size(505, 21)
        Me.chkFeatureNameWarn.TabIndex = 67
        Me.chkFeatureNameWarn.Text = "Warn if feaure names don't contain CircuitWorks identifiers"
        Me.chkFeatureNameWarn.UseVisualStyleBackColor = False
        '
        'txtUCSName
        '
        Me.txtUCSName.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtUCSName.Location = New System.Drawing.Point(419, 41)
        Me.txtUCSName.MaxLength = 255
        Me.txtUCSName.Name = "txtUCSName"
        Me.txtUCSName.Size = New System.Drawing.Size(104, 20)
        Me.txtUCSName.TabIndex = 69
        '
        'lblUCSName
        '
        Me.lblUCSName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblUCSName.BackColor = System.Drawing.Color.Transparent
        Me.lblUCSName.Location = New System.Drawing.Point(17, 47)
        Me.lblUCSName.Name = "lblUCSName"
        Me.lblUCSName.Size = New System.Drawing.Size(407, 37)
        Me.lblUCSName.TabIndex = 68
        Me.lblUCSName.Text = "Import and export components relative to this coordinate system:"
        '
        'gbExport
        '
        Me.gbExport.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbExport.BackColor = System.Drawing.Color.Transparent
        Me.gbExport.Controls.Add(Me.rbPrompt)
        Me.gbExport.Controls.Add(Me.rbUseEdges)
        Me.gbExport.Controls.Add(Me.rbIgnore)
        Me.gbExport.Location = New System.Drawing.Point(5, 92)
        Me.gbExport.Name = "gbExport"
        Me.gbExport.Size = New System.Drawing.Size(531, 91)
        Me.gbExport.TabIndex = 67
        Me.gbExport.TabStop = False
        Me.gbExport.Text = "If no correctly named sketches are found: "
        '
        'rbPrompt
        '
        Me.rbPrompt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rbPrompt.AutoEllipsis = True
        Me.rbPrompt.Checked = True
        Me.rbPrompt.Location = New System.Drawing.Point(20, 63)
        Me.rbPrompt.Name = "rbPrompt"
        Me.rbPrompt.Size = New System.Drawing.Size(507, 24)
        Me.rbPrompt.TabIndex = 61
        Me.rbPrompt.TabStop = True
        Me.rbPrompt.Text = "Prompt each time"
        Me.rbPrompt.UseVisualStyleBackColor = True
        '
        'rbUseEdges
        '
        Me.rbUseEdges.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rbUseEdges.AutoEllipsis = True
        Me.rbUseEdges.Location = New System.Drawing.Point(20, 41)
        Me.rbUseEdges.Name = "rbUseEdges"
        Me.rbUseEdges.Size = New System.Drawing.Size(507, 24)
        Me.rbUseEdges.TabIndex = 60
        Me.rbUseEdges.Text = "Use the component’s silhouette edges to determine its shape"
        Me.rbUseEdges.UseVisualStyleBackColor = True
        '
        'rbIgnore
        '
        Me.rbIgnore.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rbIgnore.AutoEllipsis = True
        Me.rbIgnore.Location = New System.Drawing.Point(20, 19)
        Me.rbIgnore.Name = "rbIgnore"
        Me.rbIgnore.Size = New System.Drawing.Size(507, 24)
        Me.rbIgnore.TabIndex = 59
        Me.rbIgnore.Text = "Ignore the component"
        Me.rbIgnore.UseVisualStyleBackColor = True
        '
        'chkUseConfigNames
        '
        Me.chkUseConfigNames.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkUseConfigNames.AutoEllipsis = True
        Me.chkUseConfigNames.BackColor = System.Drawing.Color.Transparent
        Me.chkUseConfigNames.Location = New System.Drawing.Point(15, 283)
        Me.chkUseConfigNames.Name = "chkUseConfigNames"
        Me.chkUseConfigNames.Size = New System.Drawing.Size(517, 21)
        Me.chkUseConfigNames.TabIndex = 66
        Me.chkUseConfigNames.Text = "Set part number to component's active configuration name"
        Me.chkUseConfigNames.UseVisualStyleBackColor = False
        '
        'gbFacePrompt
        '
        Me.gbFacePrompt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbFacePrompt.BackColor = System.Drawing.Color.Transparent
        Me.gbFacePrompt.Controls.Add(Me.rbPromptFace)
        Me.gbFacePrompt.Controls.Add(Me.rbDontPrompt)
        Me.gbFacePrompt.Location = New System.Drawing.Point(5, 11)
        Me.gbFacePrompt.Name = "gbFacePrompt"
        Me.gbFacePrompt.Size = New System.Drawing.Size(531, 71)
        Me.gbFacePrompt.TabIndex = 58
        Me.gbFacePrompt.TabStop = False
        Me.gbFacePrompt.Text = "Selection of top face of board:"
        '
        'rbPromptFace
        '
        Me.rbPromptFace.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rbPromptFace.AutoEllipsis = True
        Me.rbPromptFace.Checked = True
        Me.rbPromptFace.Location = New System.Drawing.Point(20, 41)
        Me.rbPromptFace.Name = "rbPromptFace"
        Me.rbPromptFace.Size = New System.Drawing.Size(507, 24)
        Me.rbPromptFace.TabIndex = 61
        Me.rbPromptFace.TabStop = True
        Me.rbPromptFace.Text = "Prompt each time"
        Me.rbPromptFace.UseVisualStyleBackColor = True
        '
        'rbDontPrompt
        '
        Me.rbDontPrompt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rbDontPrompt.AutoEllipsis = True
        Me.rbDontPrompt.Location = New System.Drawing.Point(20, 19)
        Me.rbDontPrompt.Name = "rbDontPrompt"
        Me.rbDontPrompt.Size = New System.Drawing.Size(507, 24)
        Me.rbDontPrompt.TabIndex = 60
        Me.rbDontPrompt.Text = "Prompt once"
        Me.rbDontPrompt.UseVisualStyleBackColor = True
        '
        'tabSWExport
        '
        Me.tabSWExport.AttachedControl = Me.TabControlPanel11
        Me.tabSWExport.Name = "tabSWExport"
        Me.tabSWExport.Text = "SW Export"
        '
        'TabControlPanel2
        '
        Me.TabControlPanel2.Controls.Add(Me.gpConductiveLayers)
        Me.TabControlPanel2.Controls.Add(Me.cboExtrudes)
        Me.TabControlPanel2.Controls.Add(Me.lblExtrudes)
        Me.TabControlPanel2.Controls.Add(Me.chkAddCWX)
        Me.TabControlPanel2.Controls.Add(Me.chkSaveProperties)
        Me.TabControlPanel2.Controls.Add(Me.lblPropCptHeight)
        Me.TabControlPanel2.Controls.Add(Me.lblPropPartNumber)
        Me.TabControlPanel2.Controls.Add(Me.lblPropPackageName)
        Me.TabControlPanel2.Controls.Add(Me.txtPropCptHeight)
        Me.TabControlPanel2.Controls.Add(Me.txtPropPartNumber)
        Me.TabControlPanel2.Controls.Add(Me.txtPropPackageName)
        Me.TabControlPanel2.Controls.Add(Me.btnAssemTempBrowse)
        Me.TabControlPanel2.Controls.Add(Me.btnPartTempBrowse)
        Me.gpTree.Controls.Add(Me.cboTreeSortOrder)
        Me.TabControlPanel2.Controls.Add(Me.lblAssemblyTemplate)
        Me.TabControlPanel2.Controls.Add(Me.lblPartTemplate)
        Me.TabControlPanel2.Controls.Add(Me.chkUseTemplates)
        Me.TabControlPanel2.Controls.Add(Me.chkSaveTo3dexperience)
        Me.TabControlPanel2.Controls.Add(Me.txtAssemblyTemplate)
        Me.TabControlPanel2.Controls.Add(Me.cboZeroHeight)
        Me.TabControlPanel2.Controls.Add(Me.txtPartTemplate)
        Me.TabControlPanel2.Controls.Add(Me.cboKeepouts)
        Me.TabControlPanel2.Controls.Add(Me.cboTreeDisplay)
        Me.TabControlPanel2.Controls.Add(Me.lblZeroHeight)
        Me.TabControlPanel2.Controls.Add(Me.lblKeepIn)
        Me.TabControlPanel2.Controls.Add(Me.lblTree)
        Me.TabControlPanel2.Controls.Add(Me.chkSetConfigurationToPart)
        Me.TabControlPanel2.Controls.Add(Me.chkSetInstanceSpecificConfiguration)
        Me.TabControlPanel2.Controls.Add(Me.chkShowCreation)
        Me.TabControlPanel2.Controls.Add(Me.chkConstrainGeometry)
        Me.TabControlPanel2.Controls.Add(Me.chkFixComponents)
        Me.TabControlPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlPanel2.Location = New System.Drawing.Point(0, 0)
        Me.TabControlPanel2.Name = "TabControlPanel2"
        Me.TabControlPanel2.Padding = New System.Windows.Forms.Padding(1)
        Me.TabControlPanel2.Size = New System.Drawing.Size(542, 570)
        Me.TabControlPanel2.Style.BackColor1.Color = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(253, Byte), Integer), CType(CType(254, Byte), Integer))
        Me.TabControlPanel2.Style.BackColor2.Color = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(188, Byte), Integer), CType(CType(227, Byte), Integer))
        Me.TabControlPanel2.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.TabControlPanel2.Style.BorderColor.Color = System.Drawing.Color.FromArgb(CType(CType(146, Byte), Integer), CType(CType(165, Byte), Integer), CType(CType(199, Byte), Integer))
        Me.TabControlPanel2.Style.BorderSide = CType(((DevComponents.DotNetBar.eBorderSide.Left Or DevComponents.DotNetBar.eBorderSide.Right) _
                    Or DevComponents.DotNetBar.eBorderSide.Top), DevComponents.DotNetBar.eBorderSide)
        Me.TabControlPanel2.Style.GradientAngle = -90
        Me.TabControlPanel2.TabIndex = 1
        Me.TabControlPanel2.TabItem = Me.tabSolidWorks
        '
        'gpConductiveLayers
        '
        Me.gpConductiveLayers.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gpConductiveLayers.BackColor = System.Drawing.Color.Transparent
        Me.gpConductiveLayers.Controls.Add(Me.chkViaHoles)
        Me.gpConductiveLayers.Controls.Add(Me.chkCreateTeardrops)
        Me.gpConductiveLayers.Controls.Add(Me.rdoTopBottom)
        Me.gpConductiveLayers.Controls.Add(Me.rdoFull)
        Me.gpConductiveLayers.Location = New System.Drawing.Point(5, 476)
        Me.gpConductiveLayers.Name = "gpConductiveLayers"
        Me.gpConductiveLayers.Size = New System.Drawing.Size(531, 127)
        Me.gpConductiveLayers.TabIndex = 77
        Me.gpConductiveLayers.TabStop = False
        Me.gpConductiveLayers.Text = "Conductive layer modelling:"
        '
        'chkViaHoles
        '
        Me.chkViaHoles.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkViaHoles.AutoEllipsis = True
        Me.chkViaHoles.BackColor = System.Drawing.Color.Transparent
        Me.chkViaHoles.Location = New System.Drawing.Point(15, 97)
        Me.chkViaHoles.Name = "chkViaHoles"
        Me.chkViaHoles.Size = New System.Drawing.Size(518, 21)
        Me.chkViaHoles.TabIndex = 52
        Me.chkViaHoles.Text = "Create via holes"
        Me.chkViaHoles.UseVisualStyleBackColor = False
        '
        'chkCreateTeardrops
        '
        Me.chkCreateTeardrops.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkCreateTeardrops.AutoEllipsis = True
        Me.chkCreateTeardrops.BackColor = System.Drawing.Color.Transparent
        Me.chkCreateTeardrops.Location = New System.Drawing.Point(15, 74)
        Me.chkCreateTeardrops.Name = "chkCreateTeardrops"
        Me.chkCreateTeardrops.Size = New System.Drawing.Size(518, 21)
        Me.chkCreateTeardrops.TabIndex = 51
        Me.chkCreateTeardrops.Text = "Create teardrops"
        Me.chkCreateTeardrops.UseVisualStyleBackColor = False
        '
        'chkSaveTo3dexperience
        '
        Me.chkSaveTo3dexperience.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkSaveTo3dexperience.AutoEllipsis = True
        Me.chkSaveTo3dexperience.BackColor = System.Drawing.Color.Transparent
        Me.chkSaveTo3dexperience.Location = New System.Drawing.Point(5, 606)
        Me.chkSaveTo3dexperience.Name = "chkSaveTo3dexperience"
        Me.chkSaveTo3dexperience.Size = New System.Drawing.Size(518, 21)
        Me.chkSaveTo3dexperience.TabIndex = 53
        Me.chkSaveTo3dexperience.Text = "Automatically Save to 3DEXPERIENCE after Build Model is complete"
        Me.chkSaveTo3dexperience.UseVisualStyleBackColor = False
        '
        'rdoTopBottom
        '
        Me.rdoTopBottom.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rdoTopBottom.AutoEllipsis = True
        Me.rdoTopBottom.Checked = True
        Me.rdoTopBottom.Location = New System.Drawing.Point(15, 20)
        Me.rdoTopBottom.Name = "rdoTopBottom"
        Me.rdoTopBottom.Size = New System.Drawing.Size(512, 21)
        Me.rdoTopBottom.TabIndex = 48
        Me.rdoTopBottom.TabStop = True
        Me.rdoTopBottom.Text = "Only top and bottom layers (faster)"
        Me.rdoTopBottom.UseVisualStyleBackColor = True
        '
        'rdoFull
        '
        Me.rdoFull.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rdoFull.AutoEllipsis = True
        Me.rdoFull.Location = New System.Drawing.Point(15, 41)
        Me.rdoFull.Name = "rdoFull"
        Me.rdoFull.Size = New System.Drawing.Size(510, 21)
        Me.rdoFull.TabIndex = 50
        Me.rdoFull.Text = "Complete (slower)"
        Me.rdoFull.UseVisualStyleBackColor = True
        '
        'cboExtrudes
        '
        Me.cboExtrudes.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboExtrudes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboExtrudes.FormattingEnabled = True
    End Sub

#End Region

End Class
