Imports cwOPTDEF

Partial Class frmMain
    Inherits DevComponents.DotNetBar.Office2007Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        MenuStrip1 = New System.Windows.Forms.MenuStrip()
        mnuFile = New System.Windows.Forms.ToolStripMenuItem()
        mnuOpen = New System.Windows.Forms.ToolStripMenuItem()
        ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        mnuNew = New System.Windows.Forms.ToolStripMenuItem()
        mnuAddExisting = New System.Windows.Forms.ToolStripMenuItem()
        ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        mnuEdit = New System.Windows.Forms.ToolStripMenuItem()
        mnuDelete = New System.Windows.Forms.ToolStripMenuItem()
        ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        mnuUpload = New System.Windows.Forms.ToolStripMenuItem()
        mnuUploadComp = New System.Windows.Forms.ToolStripMenuItem()
        mnuTools = New System.Windows.Forms.ToolStripMenuItem()
        mnuFind = New System.Windows.Forms.ToolStripMenuItem()
        ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        mnuImportData = New System.Windows.Forms.ToolStripMenuItem()
        mnuFromText = New System.Windows.Forms.ToolStripMenuItem()
        mnuFromDB = New System.Windows.Forms.ToolStripMenuItem()
        mnuImportDataFromDesktop = New System.Windows.Forms.ToolStripMenuItem()
        mnuExport = New System.Windows.Forms.ToolStripMenuItem()
        mnuToText = New System.Windows.Forms.ToolStripMenuItem()
        mnuToDB = New System.Windows.Forms.ToolStripMenuItem()
        mnuExportDataFrom3DExperience = New System.Windows.Forms.ToolStripMenuItem()
        ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        mnuRemove = New System.Windows.Forms.ToolStripMenuItem()
        mnuHelp = New System.Windows.Forms.ToolStripMenuItem()
        mnuContents = New System.Windows.Forms.ToolStripMenuItem()
        mnuRHContext = New System.Windows.Forms.ContextMenuStrip(components)
        mnuRHOpen = New System.Windows.Forms.ToolStripMenuItem()
        ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        mnuRHNew = New System.Windows.Forms.ToolStripMenuItem()
        mnuRHEdit = New System.Windows.Forms.ToolStripMenuItem()
        mnuRHDelete = New System.Windows.Forms.ToolStripMenuItem()
        ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        mnuSelectAll = New System.Windows.Forms.ToolStripMenuItem()
        ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        mnuRHFind = New System.Windows.Forms.ToolStripMenuItem()
        TabItem1 = New DevComponents.DotNetBar.TabItem(components)
        TabItem2 = New DevComponents.DotNetBar.TabItem(components)
        ComponentList = New xListView()
        ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        ImageList1 = New System.Windows.Forms.ImageList(components)
        FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        barStatus = New DevComponents.DotNetBar.Bar()
        lblCount = New DevComponents.DotNetBar.LabelItem()
        lblFeedback = New DevComponents.DotNetBar.LabelItem()
        ToolTip1 = New System.Windows.Forms.ToolTip(components)
        SplitContainerMain = New System.Windows.Forms.SplitContainer()
        ctlComponent = New cwPropertiesCtl.ctlComponent()
        btnAddNewPropertyColumn = New System.Windows.Forms.Button()
        componentsSearchBox = New DelayTextBox()
        mnuRMBSearchBox = New System.Windows.Forms.ContextMenuStrip(components)
        mnuUndoText = New System.Windows.Forms.ToolStripMenuItem()
        ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        mnuCutText = New System.Windows.Forms.ToolStripMenuItem()
        mnuCopyText = New System.Windows.Forms.ToolStripMenuItem()
        mnuPasteText = New System.Windows.Forms.ToolStripMenuItem()
        mnuDeleteText = New System.Windows.Forms.ToolStripMenuItem()
        ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        mnuSelectAllText = New System.Windows.Forms.ToolStripMenuItem()
        btnClearComponentSearch = New System.Windows.Forms.Button()
        PictureSearch = New System.Windows.Forms.PictureBox()
        mnuColHeaderContext = New System.Windows.Forms.ContextMenuStrip(components)
        mnuColHeaderRemove = New System.Windows.Forms.ToolStripMenuItem()
        mnuColHeaderChange = New System.Windows.Forms.ToolStripMenuItem()
        MenuStrip1.SuspendLayout()
        mnuRHContext.SuspendLayout()
        CType(barStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(SplitContainerMain, System.ComponentModel.ISupportInitialize).BeginInit()
        SplitContainerMain.Panel1.SuspendLayout()
        SplitContainerMain.Panel2.SuspendLayout()
        SplitContainerMain.SuspendLayout()
        mnuRMBSearchBox.SuspendLayout()
        CType(PictureSearch, System.ComponentModel.ISupportInitialize).BeginInit()
        mnuColHeaderContext.SuspendLayout()
        SuspendLayout()
        ' 
        ' MenuStrip1
        ' 
        MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {mnuFile, mnuTools, mnuHelp})
        MenuStrip1.Location = New System.Drawing.Point(0, 0)
        MenuStrip1.Name = "MenuStrip1"
        MenuStrip1.Size = New System.Drawing.Size(769, 24)
        MenuStrip1.TabIndex = 0
        MenuStrip1.Text = "MenuStrip"
        ' 
        ' mnuFile
        ' 
        mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {mnuOpen, ToolStripSeparator1, mnuNew, mnuAddExisting, ToolStripSeparator8, mnuEdit, mnuDelete, ToolStripSeparator2, mnuExit, mnuUploadComp})
        mnuFile.Name = "mnuFile"
        mnuFile.Size = New System.Drawing.Size(37, 20)
        mnuFile.Text = "&File"
        ' 
        ' mnuOpen
        ' 
        mnuOpen.Name = "mnuOpen"
        mnuOpen.Size = New System.Drawing.Size(240, 22)
        mnuOpen.Text = "Open component..."
        ' 
        ' ToolStripSeparator1
        ' 
        ToolStripSeparator1.Name = "ToolStripSeparator1"
        ToolStripSeparator1.Size = New System.Drawing.Size(237, 6)
        ' 
        ' mnuNew
        ' 
        mnuNew.Name = "mnuNew"
        mnuNew.Size = New System.Drawing.Size(240, 22)
        mnuNew.Text = "Add component..."
        mnuNew.Visible = False
        ' 
        ' mnuAddExisting
        ' 
        mnuAddExisting.Name = "mnuAddExisting"
        mnuAddExisting.Size = New System.Drawing.Size(240, 22)
        mnuAddExisting.Text = "Add multiple components..."
        ' 
        ' ToolStripSeparator8
        ' 
        ToolStripSeparator8.Name = "ToolStripSeparator8"
        ToolStripSeparator8.Size = New System.Drawing.Size(237, 6)
        ' 
        ' mnuEdit
        ' 
        mnuEdit.Name = "mnuEdit"
        mnuEdit.Size = New System.Drawing.Size(240, 22)
        mnuEdit.Text = "Edit component..."
        ' 
        ' mnuDelete
        ' 
        mnuDelete.Name = "mnuDelete"
        mnuDelete.Size = New System.Drawing.Size(240, 22)
        mnuDelete.Text = "Delete selected component(s)..."
        ' 
        ' ToolStripSeparator2
        ' 
        ToolStripSeparator2.Name = "ToolStripSeparator2"
        ToolStripSeparator2.Size = New System.Drawing.Size(237, 6)
        ' 
        ' mnuExit
        ' 
        mnuExit.Name = "mnuExit"
        mnuExit.Size = New System.Drawing.Size(240, 22)
        mnuExit.Text = "E&xit"
        ' 
        ' mnuUploadComp
        ' 
        mnuUploadComp.Name = "mnuUploadComp"
        mnuUploadComp.Size = New System.Drawing.Size(240, 22)
        mnuUploadComp.Text = "U&ploadComp"
        ' 
        ' mnuUpload
        ' 
        mnuUpload.Name = "mnuUpload"
        mnuUpload.Size = New System.Drawing.Size(240, 22)
        mnuUpload.Text = "U&pload"
        ' 
        ' mnuTools
        ' 
        mnuTools.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {mnuFind, ToolStripSeparator3, mnuImportData, mnuExport, ToolStripSeparator5, mnuRemove})
        mnuTools.Name = "mnuTools"
        mnuTools.Size = New System.Drawing.Size(48, 20)
        mnuTools.Text = "&Tools"
        ' 
        ' mnuFind
        ' 
        mnuFind.Name = "mnuFind"
        mnuFind.Size = New System.Drawing.Size(263, 22)
        mnuFind.Text = "Find..."
        ' 
        ' ToolStripSeparator3
        ' 
        ToolStripSeparator3.Name = "ToolStripSeparator3"
        ToolStripSeparator3.Size = New System.Drawing.Size(260, 6)
        ' 
        ' mnuImportData
        ' 
        If clsOptions.Instance.IsSwXDotWorks Or clsOptions.Instance.Is3DEXPConnector = True Then
            mnuImportData.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {mnuFromText, mnuFromDB, mnuImportDataFromDesktop})
        Else
            mnuImportData.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {mnuFromText, mnuFromDB})
        End If
        mnuImportData.Name = "mnuImportData"
        mnuImportData.Size = New System.Drawing.Size(263, 22)
        mnuImportData.Text = "Import Data..."
        ' 
        ' mnuFromText
        ' 
        mnuFromText.Name = "mnuFromText"
        mnuFromText.Size = New System.Drawing.Size(162, 22)
        mnuFromText.Text = "From Text File..."
        ' 
        ' mnuFromDB
        ' 
        mnuFromDB.Name = "mnuFromDB"
        mnuFromDB.Size = New System.Drawing.Size(162, 22)
        mnuFromDB.Text = "From Database..."
        ' 
        ' mnuImportDataFromDesktop
        ' 
        mnuImportDataFromDesktop.Name = "mnuImportDataFromDesktop"
        mnuImportDataFromDesktop.Size = New System.Drawing.Size(280, 22)
        mnuImportDataFromDesktop.Text = "From Desktop to 3DEXPERIENCE"
        ' 
        ' mnuExport
        ' 
        If clsOptions.Instance.IsSwXDotWorks Or clsOptions.Instance.Is3DEXPConnector = True Then
            mnuExport.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {mnuToText, mnuToDB, mnuExportDataFrom3DExperience})
        Else
            mnuExport.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {mnuToText, mnuToDB})
        End If
        mnuExport.Name = "mnuExport"
        mnuExport.Size = New System.Drawing.Size(263, 22)
        mnuExport.Text = "Export Data..."
        ' 
        ' mnuToText
        ' 
        mnuToText.Name = "mnuToText"
        mnuToText.Size = New System.Drawing.Size(148, 22)
        mnuToText.Text = "To Text File..."
        ' 
        ' mnuToDB
        ' 
        mnuToDB.Name = "mnuToDB"
        mnuToDB.Size = New System.Drawing.Size(148, 22)
        mnuToDB.Text = "To Database..."
        ' 
        ' mnuExportDataFrom3DExperience
        ' 
        mnuExportDataFrom3DExperience.Name = "mnuExportDataFrom3DExperience"
        mnuExportDataFrom3DExperience.Size = New System.Drawing.Size(280, 22)
        mnuExportDataFrom3DExperience.Text = "From 3DEXPERIENCE to Desktop"
        ' 
        ' ToolStripSeparator5
        ' 
        ToolStripSeparator5.Name = "ToolStripSeparator5"
        ToolStripSeparator5.Size = New System.Drawing.Size(260, 6)
        ' 
        ' mnuRemove
        ' 
        mnuRemove.Name = "mnuRemove"
        mnuRemove.Size = New System.Drawing.Size(263, 22)
        mnuRemove.Text = "Remove Unreferenced Components"
        ' 
        ' mnuHelp
        ' 
        mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {mnuContents})
        mnuHelp.Name = "mnuHelp"
        mnuHelp.Size = New System.Drawing.Size(44, 20)
        mnuHelp.Text = "&Help"
        ' 
        ' mnuContents
        ' 
        mnuContents.Name = "mnuContents"
        mnuContents.Size = New System.Drawing.Size(131, 22)
        mnuContents.Text = "Contents..."
        ' 
        ' mnuRHContext
        ' 
        mnuRHContext.Items.AddRange(New System.Windows.Forms.ToolStripItem() {mnuRHOpen, ToolStripMenuItem1, mnuRHNew, mnuRHEdit, mnuRHDelete, ToolStripSeparator6, mnuSelectAll, ToolStripSeparator7, mnuRHFind, mnuUpload})
        mnuRHContext.Name = "ContextMenuStrip1"
        mnuRHContext.Size = New System.Drawing.Size(244, 154)
        ' 
        ' mnuRHOpen
        ' 
        mnuRHOpen.Name = "mnuRHOpen"
        mnuRHOpen.Size = New System.Drawing.Size(243, 22)
        mnuRHOpen.Text = "Open Component..."
        ' 
        ' ToolStripMenuItem1
        ' 
        ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        ToolStripMenuItem1.Size = New System.Drawing.Size(240, 6)
        ' 
        ' mnuRHNew
        ' 
        mnuRHNew.Name = "mnuRHNew"
        mnuRHNew.Size = New System.Drawing.Size(243, 22)
        mnuRHNew.Text = "New Component..."
        mnuRHNew.Visible = False
        ' 
        ' mnuRHEdit
        ' 
        mnuRHEdit.Name = "mnuRHEdit"
        mnuRHEdit.Size = New System.Drawing.Size(243, 22)
        mnuRHEdit.Text = "Edit Component..."
        ' 
        ' mnuRHDelete
        ' 
        mnuRHDelete.Name = "mnuRHDelete"
        mnuRHDelete.Size = New System.Drawing.Size(243, 22)
        mnuRHDelete.Text = "Delete Selected Component(s)..."
        ' 
        ' ToolStripSeparator6
        ' 
        ToolStripSeparator6.Name = "ToolStripSeparator6"
        ToolStripSeparator6.Size = New System.Drawing.Size(240, 6)
        ' 
        ' mnuSelectAll
        ' 
        mnuSelectAll.Name = "mnuSelectAll"
        mnuSelectAll.Size = New System.Drawing.Size(243, 22)
        mnuSelectAll.Text = "Select All Components"
        ' 
        ' ToolStripSeparator7
        ' 
        ToolStripSeparator7.Name = "ToolStripSeparator7"
        ToolStripSeparator7.Size = New System.Drawing.Size(240, 6)
        ' 
        ' mnuRHFind
        ' 
        mnuRHFind.Name = "mnuRHFind"
        mnuRHFind.Size = New System.Drawing.Size(243, 22)
        mnuRHFind.Text = "Find..."
        ' 
        ' TabItem1
        ' 
        TabItem1.Name = "TabItem1"
        TabItem1.Text = "Basic"
        ' 
        ' TabItem2
        ' 
        TabItem2.Name = "TabItem2"
        TabItem2.Text = "Advanced"
        ' 
        ' ComponentList
        ' 
        ComponentList.Activation = System.Windows.Forms.ItemActivation.OneClick
        ComponentList.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        ComponentList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {ColumnHeader1, ColumnHeader2, ColumnHeader3, ColumnHeader4, ColumnHeader5})
        ComponentList.ContextMenuStrip = mnuRHContext
        ComponentList.FullRowSelect = True
        ComponentList.HideSelection = False
        ComponentList.Location = New System.Drawing.Point(0, 25)
        ComponentList.Name = "ComponentList"
        ComponentList.Size = New System.Drawing.Size(321, 438)
        ComponentList.SmallImageList = ImageList1
        ComponentList.TabIndex = 12
        ComponentList.UseCompatibleStateImageBehavior = False
        ComponentList.View = System.Windows.Forms.View.Details
        ComponentList.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        ' 
        ' ColumnHeader1
        ' 
        ColumnHeader1.Text = "ID"
        ColumnHeader1.Width = 0
        ' 
        ' ColumnHeader2
        ' 
        ColumnHeader2.Text = "Part Number"
        ColumnHeader2.Width = 300
        ' 
        ' ColumnHeader3
        ' 
        ColumnHeader3.Text = "Device Type"
        ColumnHeader3.Width = 50
        ' 
        ' ColumnHeader4
        ' 
        ColumnHeader4.Text = "Height"
        ColumnHeader4.Width = 50
        ' 
        ' ColumnHeader5
        ' 
        ColumnHeader5.Text = "Height (M)"
        ColumnHeader5.Width = 50
        ' 
        ' ImageList1
        ' 
        ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        ImageList1.TransparentColor = System.Drawing.Color.Transparent
        ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        ImageList1.ImageSize = New System.Drawing.Size(objDPIHelper.GetImageSize(), objDPIHelper.GetImageSize())
        ' 
        ' barStatus
        ' 
        barStatus.AccessibleDescription = "DotNetBar Bar (barStatus)"
        barStatus.AccessibleName = "DotNetBar Bar"
        barStatus.AccessibleRole = System.Windows.Forms.AccessibleRole.StatusBar
        barStatus.AntiAlias = True
        barStatus.BarType = DevComponents.DotNetBar.eBarType.StatusBar
        barStatus.Dock = System.Windows.Forms.DockStyle.Bottom
        barStatus.GrabHandleStyle = DevComponents.DotNetBar.eGrabHandleStyle.ResizeHandle
        barStatus.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {lblCount, lblFeedback})
        barStatus.ItemSpacing = 2
        barStatus.Location = New System.Drawing.Point(0, 494)
        barStatus.Name = "barStatus"
        barStatus.Size = New System.Drawing.Size(769, 23)
        barStatus.Stretch = True
        barStatus.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        barStatus.TabIndex = 3
        barStatus.TabStop = False
        ' 
        ' lblCount
        ' 
        lblCount.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        lblCount.Name = "lblCount"
        lblCount.PaddingLeft = 2
        lblCount.PaddingRight = 2
        lblCount.SingleLineColor = System.Drawing.Color.FromArgb(CByte(59), CByte(97), CByte(156))
        lblCount.Text = "0/0"
        ' 
        ' lblFeedback
        ' 
        lblFeedback.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        lblFeedback.Name = "lblFeedback"
        lblFeedback.Stretch = True
        ' 
        ' SplitContainerMain
        ' 
        SplitContainerMain.Dock = System.Windows.Forms.DockStyle.Fill
        SplitContainerMain.Location = New System.Drawing.Point(0, 24)
        SplitContainerMain.Name = "SplitContainerMain"
        ' 
        ' SplitContainerMain.Panel1
        ' 
        SplitContainerMain.Panel1.Controls.Add(btnAddNewPropertyColumn)
        SplitContainerMain.Panel1.Controls.Add(ComponentList)
        ' 
        ' SplitContainerMain.Panel2
        ' 
        SplitContainerMain.Panel2.BackColor = System.Drawing.Color.Transparent
        SplitContainerMain.Panel2.Controls.Add(ctlComponent)
        SplitContainerMain.Size = New System.Drawing.Size(769, 470)
        SplitContainerMain.SplitterDistance = 321
        SplitContainerMain.TabIndex = 92
        ' 
        ' ctlComponent
        ' 
        ctlComponent.AutoScaleDimensions = New System.Drawing.SizeF(96F, 96F)
        ctlComponent.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        ctlComponent.BackColor = System.Drawing.Color.Transparent
        ctlComponent.Dock = System.Windows.Forms.DockStyle.Fill
        ctlComponent.Location = New System.Drawing.Point(0, 0)
        ctlComponent.Margin = New System.Windows.Forms.Padding(4)
        ctlComponent.Name = "ctlComponent"
        ctlComponent.Size = New System.Drawing.Size(444, 470)
        ctlComponent.TabIndex = 0
        ' 
        ' btnAddNewPropertyColumn
        ' 
        btnAddNewPropertyColumn.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        btnAddNewPropertyColumn.BackColor = System.Drawing.Color.White
        btnAddNewPropertyColumn.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        btnAddNewPropertyColumn.Location = New System.Drawing.Point(300, 26)
        btnAddNewPropertyColumn.Name = "btnAddNewPropertyColumn"
        btnAddNewPropertyColumn.Size = New System.Drawing.Size(20, 20)
        btnAddNewPropertyColumn.TabIndex = 14
        btnAddNewPropertyColumn.UseVisualStyleBackColor = True
        ' 
        ' componentsSearchBox
        ' 
        componentsSearchBox.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        componentsSearchBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        componentsSearchBox.ContextMenuStrip = mnuRMBSearchBox
        componentsSearchBox.Location = New System.Drawing.Point(586, 2)
        componentsSearchBox.Name = "componentsSearchBox"
        componentsSearchBox.Margin = New System.Windows.Forms.Padding(3, 3, 3, 3)
        componentsSearchBox.Size = New System.Drawing.Size(182, 26)
        componentsSearchBox.TabIndex = 93
        ' 
        ' mnuRMBSearchBox
        ' 
        mnuRMBSearchBox.Items.AddRange(New System.Windows.Forms.ToolStripItem() {mnuUndoText, ToolStripSeparator4, mnuCutText, mnuCopyText, mnuPasteText, mnuDeleteText, ToolStripSeparator9, mnuSelectAllText})
        mnuRMBSearchBox.Name = "mnuRMBSearchBox"
        mnuRMBSearchBox.Size = New System.Drawing.Size(153, 170)
        ' 
        ' mnuUndoText
        ' 
        mnuUndoText.Name = "mnuUndoText"
        mnuUndoText.Size = New System.Drawing.Size(152, 22)
        mnuUndoText.Text = "Undo"
        ' 
        ' ToolStripSeparator4
        ' 
        ToolStripSeparator4.Name = "ToolStripSeparator4"
        ToolStripSeparator4.Size = New System.Drawing.Size(149, 6)
        ' 
        ' mnuCutText
        ' 
        mnuCutText.Name = "mnuCutText"
        mnuCutText.Size = New System.Drawing.Size(152, 22)
        mnuCutText.Text = "Cut"
        ' 
        ' mnuCopyText
        ' 
        mnuCopyText.Name = "mnuCopyText"
        mnuCopyText.Size = New System.Drawing.Size(152, 22)
        mnuCopyText.Text = "Copy"
        ' 
        ' mnuPasteText
        ' 
        mnuPasteText.Name = "mnuPasteText"
        mnuPasteText.Size = New System.Drawing.Size(152, 22)
        mnuPasteText.Text = "Paste"
        ' 
        ' mnuDeleteText
        ' 
        mnuDeleteText.Name = "mnuDeleteText"
        mnuDeleteText.Size = New System.Drawing.Size(152, 22)
        mnuDeleteText.Text = "Delete"
        ' 
        ' ToolStripSeparator9
        ' 
        ToolStripSeparator9.Name = "ToolStripSeparator9"
        ToolStripSeparator9.Size = New System.Drawing.Size(149, 6)
        ' 
        ' mnuSelectAllText
        ' 
        mnuSelectAllText.Name = "mnuSelectAllText"
        mnuSelectAllText.Size = New System.Drawing.Size(152, 22)
        mnuSelectAllText.Text = "Select All"
        ' 
        ' btnClearComponentSearch
        ' 
        btnClearComponentSearch.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        btnClearComponentSearch.BackColor = System.Drawing.Color.White
        btnClearComponentSearch.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        btnClearComponentSearch.FlatAppearance.BorderSize = 0
        btnClearComponentSearch.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CByte(224), CByte(224), CByte(224))
        btnClearComponentSearch.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        btnClearComponentSearch.Font = New System.Drawing.Font("Segoe UI", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        btnClearComponentSearch.Location = New System.Drawing.Point(745, 3)
        btnClearComponentSearch.Name = "btnClearComponentSearch"
        btnClearComponentSearch.Size = New System.Drawing.Size(20, 20)
        btnClearComponentSearch.TabIndex = 95
        btnClearComponentSearch.UseVisualStyleBackColor = False
        ' 
        ' PictureSearch
        ' 
        PictureSearch.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        PictureSearch.BackColor = System.Drawing.Color.White
        PictureSearch.Location = New System.Drawing.Point(727, 2)
        PictureSearch.Name = "PictureSearch"
        PictureSearch.Size = New System.Drawing.Size(20, 20)
        PictureSearch.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        PictureSearch.TabIndex = 96
        PictureSearch.TabStop = False
        ' 
        ' mnuColHeaderContext
        ' 
        mnuColHeaderContext.Items.AddRange(New System.Windows.Forms.ToolStripItem() {mnuColHeaderRemove, mnuColHeaderChange})
        mnuColHeaderContext.Name = "mnuRMBColHeader"
        mnuColHeaderContext.Size = New System.Drawing.Size(164, 70)
        ' 
        ' mnuColHeaderRemove
        ' 
        mnuColHeaderRemove.Name = "mnuColHeaderRemove"
        mnuColHeaderRemove.Size = New System.Drawing.Size(163, 22)
        mnuColHeaderRemove.Text = "Remove Column"
        ' 
        ' mnuColHeaderChange
        ' 
        mnuColHeaderChange.Name = "mnuColHeaderChange"
        mnuColHeaderChange.Size = New System.Drawing.Size(163, 22)
        mnuColHeaderChange.Text = "Change Column"
        ' 
        ' frmMain
        ' 
        AutoScaleDimensions = New System.Drawing.SizeF(96F, 96F)
        AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        ClientSize = New System.Drawing.Size(769, 517)
        Controls.Add(PictureSearch)
        Controls.Add(btnClearComponentSearch)
        Controls.Add(componentsSearchBox)
        Controls.Add(SplitContainerMain)
        Controls.Add(barStatus)
        Controls.Add(MenuStrip1)
        DoubleBuffered = True
        HelpButton = True
        ShowIcon = False
        KeyPreview = True
        MainMenuStrip = MenuStrip1
        Name = "frmMain"
        Text = "CircuitWorks Component Library"
        MenuStrip1.ResumeLayout(False)
        MenuStrip1.PerformLayout()
        mnuRHContext.ResumeLayout(False)
        CType(barStatus, System.ComponentModel.ISupportInitialize).EndInit()
        SplitContainerMain.Panel1.ResumeLayout(False)
        SplitContainerMain.Panel2.ResumeLayout(False)
        CType(SplitContainerMain, System.ComponentModel.ISupportInitialize).EndInit()
        SplitContainerMain.ResumeLayout(False)
        mnuRMBSearchBox.ResumeLayout(False)
        CType(PictureSearch, System.ComponentModel.ISupportInitialize).EndInit()
        mnuColHeaderContext.ResumeLayout(False)
        ResumeLayout(False)
        PerformLayout()
    End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTools As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOpen As System.Windows.Forms.ToolStripMenuItem
End Class
