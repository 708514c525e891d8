Imports System.Windows.Forms
Partial Class frmOptions
    Inherits DevComponents.DotNetBar.Office2007Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart3()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOptions))
        Me.cboExtrudes.Location = New System.Drawing.Point(301, 419)
        Me.cboExtrudes.Name = "cboExtrudes"
        Me.cboExtrudes.Size = New System.Drawing.Size(229, 21)
        Me.cboExtrudes.TabIndex = 38
        '
        'lblExtrudes
        '
        Me.lblExtrudes.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblExtrudes.AutoEllipsis = True
        Me.lblExtrudes.BackColor = System.Drawing.Color.Transparent
        Me.lblExtrudes.Location = New System.Drawing.Point(12, 418)
        Me.lblExtrudes.Name = "lblExtrudes"
        Me.lblExtrudes.Size = New System.Drawing.Size(290, 21)
        Me.lblExtrudes.TabIndex = 34
        Me.lblExtrudes.Text = "Model traces, pads, vias and filled areas as:"
        Me.lblExtrudes.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkAddCWX
        '
        Me.chkAddCWX.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkAddCWX.AutoEllipsis = True
        Me.chkAddCWX.BackColor = System.Drawing.Color.Transparent
        Me.chkAddCWX.Location = New System.Drawing.Point(15, 134)
        Me.chkAddCWX.Name = "chkAddCWX"
        Me.chkAddCWX.Size = New System.Drawing.Size(522, 21)
        Me.chkAddCWX.TabIndex = 17
        Me.chkAddCWX.Text = "Add CircuitWorks coordinate system to each new component"
        Me.chkAddCWX.UseVisualStyleBackColor = False
        '
        'chkSaveProperties
        '
        Me.chkSaveProperties.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkSaveProperties.AutoEllipsis = True
        Me.chkSaveProperties.BackColor = System.Drawing.Color.Transparent
        Me.chkSaveProperties.Location = New System.Drawing.Point(15, 157)
        Me.chkSaveProperties.Name = "chkSaveProperties"
        Me.chkSaveProperties.Size = New System.Drawing.Size(518, 21)
        Me.chkSaveProperties.TabIndex = 18
        Me.chkSaveProperties.Text = "Save these custom properties into each new model:"
        Me.chkSaveProperties.UseVisualStyleBackColor = False
        '
        'lblPropCptHeight
        '
        Me.lblPropCptHeight.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPropCptHeight.AutoEllipsis = True
        Me.lblPropCptHeight.BackColor = System.Drawing.Color.Transparent
        Me.lblPropCptHeight.Location = New System.Drawing.Point(41, 234)
        Me.lblPropCptHeight.Name = "lblPropCptHeight"
        Me.lblPropCptHeight.Size = New System.Drawing.Size(254, 21)
        Me.lblPropCptHeight.TabIndex = 24
        Me.lblPropCptHeight.Text = "Component height:"
        Me.lblPropCptHeight.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblPropPartNumber
        '
        Me.lblPropPartNumber.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPropPartNumber.AutoEllipsis = True
        Me.lblPropPartNumber.BackColor = System.Drawing.Color.Transparent
        Me.lblPropPartNumber.Location = New System.Drawing.Point(41, 208)
        Me.lblPropPartNumber.Name = "lblPropPartNumber"
        Me.lblPropPartNumber.Size = New System.Drawing.Size(255, 21)
        Me.lblPropPartNumber.TabIndex = 23
        Me.lblPropPartNumber.Text = "Part number:"
        Me.lblPropPartNumber.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblPropPackageName
        '
        Me.lblPropPackageName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPropPackageName.AutoEllipsis = True
        Me.lblPropPackageName.BackColor = System.Drawing.Color.Transparent
        Me.lblPropPackageName.Location = New System.Drawing.Point(41, 182)
        Me.lblPropPackageName.Name = "lblPropPackageName"
        Me.lblPropPackageName.Size = New System.Drawing.Size(254, 21)
        Me.lblPropPackageName.TabIndex = 22
        Me.lblPropPackageName.Text = "Package name:"
        Me.lblPropPackageName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtPropCptHeight
        '
        Me.txtPropCptHeight.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPropCptHeight.Location = New System.Drawing.Point(301, 235)
        Me.txtPropCptHeight.Name = "txtPropCptHeight"
        Me.txtPropCptHeight.Size = New System.Drawing.Size(228, 20)
        Me.txtPropCptHeight.TabIndex = 21
        '
        'txtPropPartNumber
        '
        Me.txtPropPartNumber.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPropPartNumber.Location = New System.Drawing.Point(301, 209)
        Me.txtPropPartNumber.Name = "txtPropPartNumber"
        Me.txtPropPartNumber.Size = New System.Drawing.Size(228, 20)
        Me.txtPropPartNumber.TabIndex = 20
        '
        'txtPropPackageName
        '
        Me.txtPropPackageName.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPropPackageName.Location = New System.Drawing.Point(301, 185)
        Me.txtPropPackageName.Name = "txtPropPackageName"
        Me.txtPropPackageName.Size = New System.Drawing.Size(228, 20)
        Me.txtPropPackageName.TabIndex = 19
        '
        'lblAssemblyTemplate
        '
        Me.lblAssemblyTemplate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblAssemblyTemplate.AutoEllipsis = True
        Me.lblAssemblyTemplate.BackColor = System.Drawing.Color.Transparent
        Me.lblAssemblyTemplate.Location = New System.Drawing.Point(41, 329)
        Me.lblAssemblyTemplate.Name = "lblAssemblyTemplate"
        Me.lblAssemblyTemplate.Size = New System.Drawing.Size(254, 21)
        Me.lblAssemblyTemplate.TabIndex = 29
        Me.lblAssemblyTemplate.Text = "Assembly template:"
        Me.lblAssemblyTemplate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblPartTemplate
        '
        Me.lblPartTemplate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPartTemplate.AutoEllipsis = True
        Me.lblPartTemplate.BackColor = System.Drawing.Color.Transparent
        Me.lblPartTemplate.Location = New System.Drawing.Point(41, 296)
        Me.lblPartTemplate.Name = "lblPartTemplate"
        Me.lblPartTemplate.Size = New System.Drawing.Size(255, 21)
        Me.lblPartTemplate.TabIndex = 26
        Me.lblPartTemplate.Text = "Part template:"
        Me.lblPartTemplate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkUseTemplates
        '
        Me.chkUseTemplates.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkUseTemplates.AutoEllipsis = True
        Me.chkUseTemplates.BackColor = System.Drawing.Color.Transparent
        Me.chkUseTemplates.Location = New System.Drawing.Point(15, 272)
        Me.chkUseTemplates.Name = "chkUseTemplates"
        Me.chkUseTemplates.Size = New System.Drawing.Size(521, 21)
        Me.chkUseTemplates.TabIndex = 25
        Me.chkUseTemplates.Text = "Use SolidWorks templates when creating new documents:"
        Me.chkUseTemplates.UseVisualStyleBackColor = False
        '
        'txtAssemblyTemplate
        '
        Me.txtAssemblyTemplate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtAssemblyTemplate.Location = New System.Drawing.Point(301, 330)
        Me.txtAssemblyTemplate.Name = "txtAssemblyTemplate"
        Me.txtAssemblyTemplate.Size = New System.Drawing.Size(203, 20)
        Me.txtAssemblyTemplate.TabIndex = 30
        '
        'cboZeroHeight
        '
        Me.cboZeroHeight.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboZeroHeight.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboZeroHeight.FormattingEnabled = True
        Me.cboZeroHeight.Location = New System.Drawing.Point(301, 447)
        Me.cboZeroHeight.Name = "cboZeroHeight"
        Me.cboZeroHeight.Size = New System.Drawing.Size(229, 21)
        Me.cboZeroHeight.TabIndex = 39
        '
        'txtPartTemplate
        '
        Me.txtPartTemplate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPartTemplate.Location = New System.Drawing.Point(301, 298)
        Me.txtPartTemplate.Name = "txtPartTemplate"
        Me.txtPartTemplate.Size = New System.Drawing.Size(203, 20)
        Me.txtPartTemplate.TabIndex = 27
        '
        'cboKeepouts
        '
        Me.cboKeepouts.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboKeepouts.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboKeepouts.FormattingEnabled = True
        Me.cboKeepouts.Location = New System.Drawing.Point(301, 392)
        Me.cboKeepouts.Name = "cboKeepouts"
        Me.cboKeepouts.Size = New System.Drawing.Size(229, 21)
        Me.cboKeepouts.TabIndex = 37
        '
        'cboTreeDisplay
        '
        Me.cboTreeDisplay.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboTreeDisplay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTreeDisplay.FormattingEnabled = True
        Me.cboTreeDisplay.Location = New System.Drawing.Point(301, 365)
        Me.cboTreeDisplay.Name = "cboTreeDisplay"
        Me.cboTreeDisplay.Size = New System.Drawing.Size(229, 21)
        Me.cboTreeDisplay.TabIndex = 36
        '
        'lblZeroHeight
        '
        Me.lblZeroHeight.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblZeroHeight.AutoEllipsis = True
        Me.lblZeroHeight.BackColor = System.Drawing.Color.Transparent
        Me.lblZeroHeight.Location = New System.Drawing.Point(12, 446)
        Me.lblZeroHeight.Name = "lblZeroHeight"
        Me.lblZeroHeight.Size = New System.Drawing.Size(290, 21)
        Me.lblZeroHeight.TabIndex = 35
        Me.lblZeroHeight.Text = "Zero-height components:"
        Me.lblZeroHeight.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblKeepIn
        '
        Me.lblKeepIn.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblKeepIn.AutoEllipsis = True
        Me.lblKeepIn.BackColor = System.Drawing.Color.Transparent
        Me.lblKeepIn.Location = New System.Drawing.Point(12, 391)
        Me.lblKeepIn.Name = "lblKeepIn"
        Me.lblKeepIn.Size = New System.Drawing.Size(290, 21)
        Me.lblKeepIn.TabIndex = 33
        Me.lblKeepIn.Text = "Model Keep-out && Keep-in areas as:"
        Me.lblKeepIn.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblTree
        '
        Me.lblTree.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTree.AutoEllipsis = True
        Me.lblTree.BackColor = System.Drawing.Color.Transparent
        Me.lblTree.Location = New System.Drawing.Point(12, 364)
        Me.lblTree.Name = "lblTree"
        Me.lblTree.Size = New System.Drawing.Size(290, 21)
        Me.lblTree.TabIndex = 32
        Me.lblTree.Text = "Set the Feature Tree to show:"
        Me.lblTree.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkSetConfigurationToPart
        '
        Me.chkSetConfigurationToPart.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkSetConfigurationToPart.AutoEllipsis = True
        Me.chkSetConfigurationToPart.BackColor = System.Drawing.Color.Transparent
        Me.chkSetConfigurationToPart.Location = New System.Drawing.Point(15, 88)
        Me.chkSetConfigurationToPart.Name = "chkSetConfigurationToPart"
        Me.chkSetConfigurationToPart.Size = New System.Drawing.Size(522, 21)
        Me.chkSetConfigurationToPart.TabIndex = 15
        Me.chkSetConfigurationToPart.Text = "Set component's configuration to part number"
        Me.chkSetConfigurationToPart.UseVisualStyleBackColor = False
        '
        'chkSetInstanceSpecificConfiguration
        '
        Me.chkSetInstanceSpecificConfiguration.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkSetInstanceSpecificConfiguration.AutoEllipsis = True
        Me.chkSetInstanceSpecificConfiguration.BackColor = System.Drawing.Color.Transparent
        Me.chkSetInstanceSpecificConfiguration.Location = New System.Drawing.Point(15, 111)
        Me.chkSetInstanceSpecificConfiguration.Name = "chkSetInstanceSpecificConfiguration"
        Me.chkSetInstanceSpecificConfiguration.Size = New System.Drawing.Size(522, 21)
        Me.chkSetInstanceSpecificConfiguration.TabIndex = 16
        Me.chkSetInstanceSpecificConfiguration.Text = "Use Instance specific configuration"
        Me.chkSetInstanceSpecificConfiguration.UseVisualStyleBackColor = False
        '
        'chkShowCreation
        '
        Me.chkShowCreation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkShowCreation.AutoEllipsis = True
        Me.chkShowCreation.BackColor = System.Drawing.Color.Transparent
        Me.chkShowCreation.Location = New System.Drawing.Point(15, 19)
        Me.chkShowCreation.Name = "chkShowCreation"
        Me.chkShowCreation.Size = New System.Drawing.Size(516, 21)
        Me.chkShowCreation.TabIndex = 12
        Me.chkShowCreation.Text = "Show part creation in SolidWorks"
        Me.chkShowCreation.UseVisualStyleBackColor = False
        '
        'chkConstrainGeometry
        '
        Me.chkConstrainGeometry.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkConstrainGeometry.AutoEllipsis = True
        Me.chkConstrainGeometry.BackColor = System.Drawing.Color.Transparent
        Me.chkConstrainGeometry.Location = New System.Drawing.Point(15, 42)
        Me.chkConstrainGeometry.Name = "chkConstrainGeometry"
        Me.chkConstrainGeometry.Size = New System.Drawing.Size(522, 21)
        Me.chkConstrainGeometry.TabIndex = 13
        Me.chkConstrainGeometry.Text = "Constrain sketch geometry in SolidWorks"
        Me.chkConstrainGeometry.UseVisualStyleBackColor = False
        '
        'chkFixComponents
        '
        Me.chkFixComponents.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkFixComponents.AutoEllipsis = True
        Me.chkFixComponents.BackColor = System.Drawing.Color.Transparent
        Me.chkFixComponents.Location = New System.Drawing.Point(15, 65)
        Me.chkFixComponents.Name = "chkFixComponents"
        Me.chkFixComponents.Size = New System.Drawing.Size(521, 21)
        Me.chkFixComponents.TabIndex = 14
        Me.chkFixComponents.Text = "Fix components in place in SolidWorks"
        Me.chkFixComponents.UseVisualStyleBackColor = False
        '
        'tabSolidWorks
        '
        Me.tabSolidWorks.AttachedControl = Me.TabControlPanel2
        Me.tabSolidWorks.Name = "tabSolidWorks"
        Me.tabSolidWorks.Text = "SolidWorks"
        '
        'TabControlPanel6
        '
        Me.TabControlPanel6.Controls.Add(Me.gbOrientation)
        Me.TabControlPanel6.Controls.Add(Me.gbFolders)
        Me.TabControlPanel6.Controls.Add(Me.gbNameNewParts)
        Me.TabControlPanel6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlPanel6.Location = New System.Drawing.Point(0, 0)
        Me.TabControlPanel6.Name = "TabControlPanel6"
        Me.TabControlPanel6.Padding = New System.Windows.Forms.Padding(1)
        Me.TabControlPanel6.Size = New System.Drawing.Size(542, 570)
        Me.TabControlPanel6.Style.BackColor1.Color = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(253, Byte), Integer), CType(CType(254, Byte), Integer))
        Me.TabControlPanel6.Style.BackColor2.Color = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(188, Byte), Integer), CType(CType(227, Byte), Integer))
        Me.TabControlPanel6.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.TabControlPanel6.Style.BorderColor.Color = System.Drawing.Color.FromArgb(CType(CType(146, Byte), Integer), CType(CType(165, Byte), Integer), CType(CType(199, Byte), Integer))
        Me.TabControlPanel6.Style.BorderSide = CType(((DevComponents.DotNetBar.eBorderSide.Left Or DevComponents.DotNetBar.eBorderSide.Top) _
            Or DevComponents.DotNetBar.eBorderSide.Right), DevComponents.DotNetBar.eBorderSide)
        Me.TabControlPanel6.Style.GradientAngle = -90
        Me.TabControlPanel6.TabIndex = 13
        Me.TabControlPanel6.TabItem = Me.tabModels
        '
        'gbOrientation
        '
        Me.gbOrientation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbOrientation.BackColor = System.Drawing.Color.Transparent
        Me.gbOrientation.Controls.Add(Me.cboOrientation)
        Me.gbOrientation.Controls.Add(Me.pbOrientation)
        Me.gbOrientation.Controls.Add(Me.lblOrientation)
        Me.gbOrientation.Location = New System.Drawing.Point(5, 166)
        Me.gbOrientation.Name = "gbOrientation"
        Me.gbOrientation.Size = New System.Drawing.Size(531, 58)
        Me.gbOrientation.TabIndex = 49
        Me.gbOrientation.TabStop = False
        Me.gbOrientation.Text = "Build new models in this orientation:"
        '
        'cboOrientation
        '
        Me.cboOrientation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboOrientation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOrientation.FormattingEnabled = True
        Me.cboOrientation.Items.AddRange(New Object() {"Modelled off Front (XY) Plane", "Modelled off Top (XZ) Plane", "Modelled off Right (YZ) Plane"})
        Me.cboOrientation.Location = New System.Drawing.Point(142, 25)
        Me.cboOrientation.Name = "cboOrientation"
        Me.cboOrientation.Size = New System.Drawing.Size(339, 21)
        Me.cboOrientation.TabIndex = 32
        '
        'pbOrientation
        '
        Me.pbOrientation.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbOrientation.Location = New System.Drawing.Point(487, 25)
        Me.pbOrientation.Name = "pbOrientation"
        Me.pbOrientation.Size = New System.Drawing.Size(20, 20)
        Me.pbOrientation.TabIndex = 48
        Me.pbOrientation.TabStop = False
        Me.pbOrientation.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        '
        'lblOrientation
        '
        Me.lblOrientation.AutoSize = True
        Me.lblOrientation.Location = New System.Drawing.Point(12, 28)
        Me.lblOrientation.Name = "lblOrientation"
        Me.lblOrientation.Size = New System.Drawing.Size(61, 13)
        Me.lblOrientation.TabIndex = 47
        Me.lblOrientation.Text = "Orientation:"
        '
        'gbFolders
        '
        Me.gbFolders.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbFolders.BackColor = System.Drawing.Color.Transparent
        Me.gbFolders.Controls.Add(Me.btnOpenOutlines)
        Me.gbFolders.Controls.Add(Me.btnOpenBoardPart)
        Me.gbFolders.Controls.Add(Me.btnOpenComponents)
        Me.gbFolders.Controls.Add(Me.btnOpenDatabase)
        Me.gbFolders.Controls.Add(Me.btnOpenDecals)
        Me.gbFolders.Controls.Add(Me.btnOpenAssyModels)
        Me.gbFolders.Controls.Add(Me.btnDelete)
        Me.gbFolders.Controls.Add(Me.btnAdd)
        Me.gbFolders.Controls.Add(Me.lblScheme)
        Me.gbFolders.Controls.Add(Me.cboFolderScheme)
        Me.gbFolders.Controls.Add(Me.lblDatabase)
        Me.gbFolders.Controls.Add(Me.txtDatabasePath)
        Me.gbFolders.Controls.Add(Me.lblOutlines)
        Me.gbFolders.Controls.Add(Me.txtOutlinesPath)
        Me.gbFolders.Controls.Add(Me.lblBoards)
        Me.gbFolders.Controls.Add(Me.lblComponents)
        Me.gbFolders.Controls.Add(Me.txtBoardPath)
        Me.gbFolders.Controls.Add(Me.lblDecals)
        Me.gbFolders.Controls.Add(Me.txtDecalsPath)
        Me.gbFolders.Controls.Add(Me.lblAssymodels)
        Me.gbFolders.Controls.Add(Me.txtAssymodels)
        Me.gbFolders.Controls.Add(Me.lblFilters)
        Me.gbFolders.Controls.Add(Me.txtFiltersFolderPath)
        Me.gbFolders.Controls.Add(Me.btnBrowseFiltersFolder)
        Me.gbFolders.Controls.Add(Me.txtComponentPath)
        Me.gbFolders.Location = New System.Drawing.Point(5, 236)
        Me.gbFolders.Name = "gbFolders"
        Me.gbFolders.Size = New System.Drawing.Size(531, 295)
        Me.gbFolders.TabIndex = 20
        Me.gbFolders.TabStop = False
        Me.gbFolders.Text = "Save the models CircuitWorks creates to these folders: "
        '
        'gbAdminFileName
        '
        Me.gbAdminFileName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbAdminFileName.BackColor = System.Drawing.Color.Transparent
        Me.gbAdminFileName.Controls.Add(Me.lblAdminlocation)
        Me.gbAdminFileName.Controls.Add(Me.txtAdminlocation)
        Me.gbAdminFileName.Controls.Add(Me.btnAdminLocation)
        Me.gbAdminFileName.Location = New System.Drawing.Point(4, 564)
        Me.gbAdminFileName.Name = "gbAdminFileName"
        Me.gbAdminFileName.Size = New System.Drawing.Size(531, 55)
        Me.gbAdminFileName.TabIndex = 21
        Me.gbAdminFileName.TabStop = False
        Me.gbAdminFileName.Text = "Specify Admin file to set CircuitWorks options: "
        '
        'lblScheme
        '
        Me.lblScheme.AutoSize = True
        Me.lblScheme.Location = New System.Drawing.Point(12, 20)
        Me.lblScheme.Name = "lblScheme"
        Me.lblScheme.Size = New System.Drawing.Size(113, 13)
        Me.lblScheme.TabIndex = 9
        Me.lblScheme.Text = "Current folder scheme:"
        '
        'cboFolderScheme
        '
        Me.cboFolderScheme.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboFolderScheme.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFolderScheme.FormattingEnabled = True
        Me.cboFolderScheme.Location = New System.Drawing.Point(190, 18)
        Me.cboFolderScheme.Name = "cboFolderScheme"
        Me.cboFolderScheme.Size = New System.Drawing.Size(271, 21)
        Me.cboFolderScheme.TabIndex = 33
        '
        'lblDatabase
        '
        Me.lblDatabase.AutoSize = True
        Me.lblDatabase.Location = New System.Drawing.Point(12, 62)
        Me.lblDatabase.Name = "lblDatabase"
        Me.lblDatabase.Size = New System.Drawing.Size(56, 13)
        Me.lblDatabase.TabIndex = 7
        Me.lblDatabase.Text = "Database:"
        '
        'txtDatabasePath
        '
        Me.txtDatabasePath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDatabasePath.Location = New System.Drawing.Point(110, 58)
        Me.txtDatabasePath.Name = "txtDatabasePath"
        Me.txtDatabasePath.Size = New System.Drawing.Size(388, 20)
        Me.txtDatabasePath.TabIndex = 36
        '
        'lblOutlines
        '
        Me.lblOutlines.AutoSize = True
        Me.lblOutlines.Location = New System.Drawing.Point(12, 163)
        Me.lblOutlines.Name = "lblOutlines"
        Me.lblOutlines.Size = New System.Drawing.Size(48, 13)
        Me.lblOutlines.TabIndex = 5
        Me.lblOutlines.Text = "Outlines:"
        '
        'txtOutlinesPath
        '
        Me.txtOutlinesPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtOutlinesPath.Location = New System.Drawing.Point(110, 160)
        Me.txtOutlinesPath.Name = "txtOutlinesPath"
        Me.txtOutlinesPath.Size = New System.Drawing.Size(388, 20)
        Me.txtOutlinesPath.TabIndex = 42
        '
        'lblBoards
        '
        Me.lblBoards.AutoSize = True
        Me.lblBoards.Location = New System.Drawing.Point(12, 129)
        Me.lblBoards.Name = "lblBoards"
        Me.lblBoards.Size = New System.Drawing.Size(43, 13)
        Me.lblBoards.TabIndex = 3
        Me.lblBoards.Text = "Boards:"
        '
        'lblComponents
        '
        Me.lblComponents.AutoSize = True
        Me.lblComponents.Location = New System.Drawing.Point(12, 95)
        Me.lblComponents.Name = "lblComponents"
        Me.lblComponents.Size = New System.Drawing.Size(69, 13)
        Me.lblComponents.TabIndex = 2
        Me.lblComponents.Text = "Components:"
        '
        'txtBoardPath
        '
        Me.txtBoardPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBoardPath.Location = New System.Drawing.Point(110, 126)
        Me.txtBoardPath.Name = "txtBoardPath"
        Me.txtBoardPath.Size = New System.Drawing.Size(388, 20)
        Me.txtBoardPath.TabIndex = 40
        '
        'txtComponentPath
        '
        Me.txtComponentPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtComponentPath.Location = New System.Drawing.Point(110, 92)
        Me.txtComponentPath.Name = "txtComponentPath"
        Me.txtComponentPath.Size = New System.Drawing.Size(388, 20)
        Me.txtComponentPath.TabIndex = 38
        '
        'lblDecals
        '
        Me.lblDecals.AutoSize = True
        Me.lblDecals.Location = New System.Drawing.Point(12, 199)
        Me.lblDecals.Name = "lblDecals"
        Me.lblDecals.Size = New System.Drawing.Size(48, 13)
        Me.lblDecals.TabIndex = 5
        Me.lblDecals.Text = "Decals:"
        '
        'txtDecalsPath
        '
        Me.txtDecalsPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDecalsPath.Location = New System.Drawing.Point(110, 196)
        Me.txtDecalsPath.Name = "txtDecalsPath"
        Me.txtDecalsPath.Size = New System.Drawing.Size(388, 20)
        Me.txtDecalsPath.TabIndex = 42
        '
        'lblAssymodels
        '
        Me.lblAssymodels.AutoSize = False
        Me.lblAssymodels.Location = New System.Drawing.Point(12, 265)
        Me.lblAssymodels.Name = "lblAssymodels"
        Me.lblAssymodels.Size = New System.Drawing.Size(96, 27)
        Me.lblAssymodels.TabIndex = 7
        Me.lblAssymodels.Text = "Assembly Models:"
        '
        'txtAssymodels
        '
        Me.txtAssymodels.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtAssymodels.Location = New System.Drawing.Point(110, 262)
        Me.txtAssymodels.Name = "txtAssymodels"
        Me.txtAssymodels.Size = New System.Drawing.Size(388, 20)
        Me.txtAssymodels.TabIndex = 44
        '
        'lblAdminlocation
        '
        Me.lblAdminlocation.Location = New System.Drawing.Point(12, 21)
        Me.lblAdminlocation.Name = "lblAdminlocation"
        Me.lblAdminlocation.Size = New System.Drawing.Size(110, 28)
        Me.lblAdminlocation.TabIndex = 8
        Me.lblAdminlocation.Text = "Admin XML File:"
        '
        'txtAdminlocation
        '
        Me.txtAdminlocation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtAdminlocation.Location = New System.Drawing.Point(122, 21)
        Me.txtAdminlocation.Name = "txtAdminlocation"
        Me.txtAdminlocation.Size = New System.Drawing.Size(375, 20)
        Me.txtAdminlocation.TabIndex = 45
        '
        'lblFilters
        '
        Me.lblFilters.AutoSize = True
        Me.lblFilters.Location = New System.Drawing.Point(12, 231)
        Me.lblFilters.Name = "lblFilters"
        Me.lblFilters.Size = New System.Drawing.Size(48, 13)
        Me.lblFilters.TabIndex = 6
        Me.lblFilters.Text = "Filters:"
        '
        'txtFiltersFolderPath
        '
        Me.txtFiltersFolderPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFiltersFolderPath.Location = New System.Drawing.Point(110, 228)
        Me.txtFiltersFolderPath.Name = "txtFiltersFolderPath"
        Me.txtFiltersFolderPath.Size = New System.Drawing.Size(388, 20)
        Me.txtFiltersFolderPath.TabIndex = 43
        '
        'btnBrowseFiltersFolder
        '
        Me.btnBrowseFiltersFolder.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBrowseFiltersFolder.Location = New System.Drawing.Point(504, 227)
        Me.btnBrowseFiltersFolder.TabIndex = 44
        Me.btnBrowseFiltersFolder.UseVisualStyleBackColor = True
        '
        'gbNameNewParts
        '
        Me.gbNameNewParts.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbNameNewParts.BackColor = System.Drawing.Color.Transparent
        Me.gbNameNewParts.Controls.Add(Me.cboPrimaryName)
        Me.gbNameNewParts.Controls.Add(Me.cboNameDelimiter)
        Me.gbNameNewParts.Controls.Add(Me.cboSecondaryName)
        Me.gbNameNewParts.Controls.Add(Me.Label6)
        Me.gbNameNewParts.Controls.Add(Me.txtUserInvalidChars)
        Me.gbNameNewParts.Controls.Add(Me.lblRemove)
        Me.gbNameNewParts.Controls.Add(Me.lblDelimiter)
        Me.gbNameNewParts.Controls.Add(Me.lblSecondPart)
        Me.gbNameNewParts.Controls.Add(Me.lblFirstPart)
        Me.gbNameNewParts.Location = New System.Drawing.Point(5, 11)
        Me.gbNameNewParts.Name = "gbNameNewParts"
        Me.gbNameNewParts.Size = New System.Drawing.Size(531, 147)
        Me.gbNameNewParts.TabIndex = 19
        Me.gbNameNewParts.TabStop = False
        Me.gbNameNewParts.Text = "Use this naming convention for the models CircuitWorks creates: "
        '
        'cboPrimaryName
        '
        Me.cboPrimaryName.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboPrimaryName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPrimaryName.FormattingEnabled = True
        Me.cboPrimaryName.Location = New System.Drawing.Point(349, 23)
        Me.cboPrimaryName.Name = "cboPrimaryName"
        Me.cboPrimaryName.Size = New System.Drawing.Size(176, 21)
        Me.cboPrimaryName.TabIndex = 28
        '
        'cboNameDelimiter
        '
        Me.cboNameDelimiter.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboNameDelimiter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboNameDelimiter.FormattingEnabled = True
        Me.cboNameDelimiter.Location = New System.Drawing.Point(349, 50)
        Me.cboNameDelimiter.Name = "cboNameDelimiter"
        Me.cboNameDelimiter.Size = New System.Drawing.Size(176, 21)
        Me.cboNameDelimiter.TabIndex = 29
        '
        'cboSecondaryName
        '
        Me.cboSecondaryName.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboSecondaryName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSecondaryName.FormattingEnabled = True
        Me.cboSecondaryName.Location = New System.Drawing.Point(349, 77)
        Me.cboSecondaryName.Name = "cboSecondaryName"
        Me.cboSecondaryName.Size = New System.Drawing.Size(176, 21)
        Me.cboSecondaryName.TabIndex = 30
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(349, 115)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(75, 13)
        Me.Label6.TabIndex = 52
        Me.Label6.Text = "\/:*?""<>|"
        '
        'txtUserInvalidChars
        '
        Me.txtUserInvalidChars.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtUserInvalidChars.Location = New System.Drawing.Point(467, 112)
        Me.txtUserInvalidChars.Name = "txtUserInvalidChars"
        Me.txtUserInvalidChars.Size = New System.Drawing.Size(58, 20)
        Me.txtUserInvalidChars.TabIndex = 31
        '
        'lblRemove
        '
        Me.lblRemove.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblRemove.AutoEllipsis = True
        Me.lblRemove.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblRemove.Location = New System.Drawing.Point(12, 101)
        Me.lblRemove.Name = "lblRemove"
        Me.lblRemove.Size = New System.Drawing.Size(333, 40)
        Me.lblRemove.TabIndex = 50
        Me.lblRemove.Text = "Remove these characters from filenames: "
        Me.lblRemove.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblDelimiter
        '
        Me.lblDelimiter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDelimiter.AutoEllipsis = True
        Me.lblDelimiter.Location = New System.Drawing.Point(12, 54)
        Me.lblDelimiter.Name = "lblDelimiter"
        Me.lblDelimiter.Size = New System.Drawing.Size(331, 21)
        Me.lblDelimiter.TabIndex = 13
        Me.lblDelimiter.Text = "Delimiter (Optional):"
        '
        'lblSecondPart
        '
        Me.lblSecondPart.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSecondPart.AutoEllipsis = True
        Me.lblSecondPart.Location = New System.Drawing.Point(12, 80)
        Me.lblSecondPart.Name = "lblSecondPart"
        Me.lblSecondPart.Size = New System.Drawing.Size(331, 21)
        Me.lblSecondPart.TabIndex = 12
        Me.lblSecondPart.Text = "Second part of filename (Optional):"
        '
        'lblFirstPart
        '
        Me.lblFirstPart.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblFirstPart.AutoEllipsis = True
        Me.lblFirstPart.Location = New System.Drawing.Point(12, 28)
        Me.lblFirstPart.Name = "lblFirstPart"
        Me.lblFirstPart.Size = New System.Drawing.Size(331, 21)
        Me.lblFirstPart.TabIndex = 9
        Me.lblFirstPart.Text = "First part of filename:"
        '
        'tabModels
        '
        Me.tabModels.AttachedControl = Me.TabControlPanel6
        Me.tabModels.Name = "tabModels"
        Me.SuperTooltip1.SetSuperTooltip(Me.tabModels, New DevComponents.DotNetBar.SuperTooltipInfo("Models Options", "", "View and change Options affecting how models are named and saved.", CType(resources.GetObject("tabModels.SuperTooltip"), System.Drawing.Image), Nothing, DevComponents.DotNetBar.eTooltipColor.Office2003))
        Me.tabModels.Text = "Models"
        '
        'TabControlPanel5
        '
        Me.TabControlPanel5.Controls.Add(Me.PanelColour)
        Me.TabControlPanel5.Controls.Add(Me.lvColours)
        Me.TabControlPanel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlPanel5.Location = New System.Drawing.Point(0, 0)
        Me.TabControlPanel5.Name = "TabControlPanel5"
        Me.TabControlPanel5.Padding = New System.Windows.Forms.Padding(1)
        Me.TabControlPanel5.Size = New System.Drawing.Size(542, 570)
        Me.TabControlPanel5.Style.BackColor1.Color = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(253, Byte), Integer), CType(CType(254, Byte), Integer))
        Me.TabControlPanel5.Style.BackColor2.Color = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(188, Byte), Integer), CType(CType(227, Byte), Integer))
        Me.TabControlPanel5.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.TabControlPanel5.Style.BorderColor.Color = System.Drawing.Color.FromArgb(CType(CType(146, Byte), Integer), CType(CType(165, Byte), Integer), CType(CType(199, Byte), Integer))
        Me.TabControlPanel5.Style.BorderSide = CType(((DevComponents.DotNetBar.eBorderSide.Left Or DevComponents.DotNetBar.eBorderSide.Top) _
            Or DevComponents.DotNetBar.eBorderSide.Right), DevComponents.DotNetBar.eBorderSide)
        Me.TabControlPanel5.Style.GradientAngle = -90
        Me.TabControlPanel5.TabIndex = 4
        Me.TabControlPanel5.TabItem = Me.TabFeatures
        '
        'PanelColour
        '
        Me.PanelColour.BackColor = System.Drawing.Color.Transparent
        Me.PanelColour.Controls.Add(Me.gpPreview)
        Me.PanelColour.Controls.Add(Me.gpColour)
        Me.PanelColour.Controls.Add(Me.gpModel)
        Me.PanelColour.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelColour.Location = New System.Drawing.Point(1, 170)
        Me.PanelColour.Name = "PanelColour"
        Me.PanelColour.Size = New System.Drawing.Size(540, 399)
        Me.PanelColour.TabIndex = 66
        '
        'gpPreview
        '
        Me.gpPreview.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gpPreview.BackColor = System.Drawing.Color.Transparent
        Me.gpPreview.Controls.Add(Me.pbPreviewColour)
        Me.gpPreview.Controls.Add(Me.tbPTransparency)
        Me.gpPreview.Controls.Add(Me.lblPreviewTrans)
        Me.gpPreview.Controls.Add(Me.lblPreviewColour)
        Me.gpPreview.Location = New System.Drawing.Point(5, 6)
        Me.gpPreview.Name = "gpPreview"
        Me.gpPreview.Size = New System.Drawing.Size(530, 77)
        Me.gpPreview.TabIndex = 64
        Me.gpPreview.TabStop = False
        Me.gpPreview.Text = "Preview Image"
        '
        'pbPreviewColour
        '
        Me.pbPreviewColour.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbPreviewColour.BackColor = System.Drawing.Color.Transparent
        Me.pbPreviewColour.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pbPreviewColour.Location = New System.Drawing.Point(356, 21)
        Me.pbPreviewColour.Name = "pbPreviewColour"
        Me.pbPreviewColour.Size = New System.Drawing.Size(135, 22)
        Me.pbPreviewColour.TabIndex = 55
        Me.pbPreviewColour.TabStop = False
        '
        'tbPTransparency
        '
        Me.tbPTransparency.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbPTransparency.BackColor = System.Drawing.Color.Transparent
        Me.tbPTransparency.BackgroundStyle.Class = ""
        Me.tbPTransparency.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.tbPTransparency.CallBasePaintBackground = True
        Me.tbPTransparency.LabelPosition = DevComponents.DotNetBar.eSliderLabelPosition.Right
        Me.tbPTransparency.Location = New System.Drawing.Point(356, 45)
        Me.tbPTransparency.Name = "tbPTransparency"
        Me.tbPTransparency.Size = New System.Drawing.Size(168, 25)
        Me.tbPTransparency.TabIndex = 45
        Me.tbPTransparency.Text = "100%"
        Me.tbPTransparency.Value = 0
        '
        'lblPreviewTrans
        '
        Me.lblPreviewTrans.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPreviewTrans.AutoEllipsis = True
        Me.lblPreviewTrans.BackColor = System.Drawing.Color.Transparent
        Me.lblPreviewTrans.Location = New System.Drawing.Point(12, 50)
        Me.lblPreviewTrans.Name = "lblPreviewTrans"
        Me.lblPreviewTrans.Size = New System.Drawing.Size(338, 21)
        Me.lblPreviewTrans.TabIndex = 59
        Me.lblPreviewTrans.Text = "Preview Image transparency:"
        '
        'lblPreviewColour
        '
        Me.lblPreviewColour.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPreviewColour.AutoEllipsis = True
        Me.lblPreviewColour.BackColor = System.Drawing.Color.Transparent
        Me.lblPreviewColour.Location = New System.Drawing.Point(12, 25)
        Me.lblPreviewColour.Name = "lblPreviewColour"
        Me.lblPreviewColour.Size = New System.Drawing.Size(338, 21)
        Me.lblPreviewColour.TabIndex = 56
        Me.lblPreviewColour.Text = "Preview Image color:"
        '
        'gpColour
        '
        Me.gpColour.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gpColour.BackColor = System.Drawing.Color.Transparent
        Me.gpColour.Controls.Add(Me.rdColourByNumber)
        Me.gpColour.Controls.Add(Me.rdColourByName)
        Me.gpColour.Location = New System.Drawing.Point(5, 195)
        Me.gpColour.Name = "gpColour"
        Me.gpColour.Size = New System.Drawing.Size(531, 67)
        Me.gpColour.TabIndex = 65
        Me.gpColour.TabStop = False
        Me.gpColour.Text = "Color Electrical Components using:"
        '
        'rdColourByNumber
        '
        Me.rdColourByNumber.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rdColourByNumber.AutoEllipsis = True
        Me.rdColourByNumber.Location = New System.Drawing.Point(15, 41)
        Me.rdColourByNumber.Name = "rdColourByNumber"
        Me.rdColourByNumber.Size = New System.Drawing.Size(512, 21)
        Me.rdColourByNumber.TabIndex = 49
        Me.rdColourByNumber.TabStop = True
        Me.rdColourByNumber.Text = "The first character of the Component's Part Number"
        Me.rdColourByNumber.UseVisualStyleBackColor = True
        '
        'rdColourByName
        '
        Me.rdColourByName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rdColourByName.AutoEllipsis = True
        Me.rdColourByName.Checked = True
        Me.rdColourByName.Location = New System.Drawing.Point(15, 19)
        Me.rdColourByName.Name = "rdColourByName"
        Me.rdColourByName.Size = New System.Drawing.Size(510, 21)
        Me.rdColourByName.TabIndex = 48
        Me.rdColourByName.TabStop = True
        Me.rdColourByName.Text = "The first character of the Component's Name"
        Me.rdColourByName.UseVisualStyleBackColor = True
        '
        'gpModel
        '
        Me.gpModel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gpModel.BackColor = System.Drawing.Color.Transparent
        Me.gpModel.Controls.Add(Me.txtFeatureName)
        Me.gpModel.Controls.Add(Me.lblModelColour)
        Me.gpModel.Controls.Add(Me.lblModelTrans)
        Me.gpModel.Controls.Add(Me.pbModelColour)
        Me.gpModel.Controls.Add(Me.lblCADFeature)
        Me.gpModel.Controls.Add(Me.tbMTransparency)
        Me.gpModel.Location = New System.Drawing.Point(5, 89)
        Me.gpModel.Name = "gpModel"
        Me.gpModel.Size = New System.Drawing.Size(531, 100)
        Me.gpModel.TabIndex = 63
        Me.gpModel.TabStop = False
        Me.gpModel.Text = "CAD Model"
        '
        'txtFeatureName
        '
        Me.txtFeatureName.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFeatureName.Location = New System.Drawing.Point(302, 72)
        Me.txtFeatureName.Name = "txtFeatureName"
        Me.txtFeatureName.Size = New System.Drawing.Size(193, 20)
        Me.txtFeatureName.TabIndex = 47
        '
        'lblModelColour
        '
        Me.lblModelColour.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblModelColour.AutoEllipsis = True
        Me.lblModelColour.BackColor = System.Drawing.Color.Transparent
        Me.lblModelColour.Location = New System.Drawing.Point(12, 25)
        Me.lblModelColour.Name = "lblModelColour"
        Me.lblModelColour.Size = New System.Drawing.Size(338, 21)
        Me.lblModelColour.TabIndex = 58
        Me.lblModelColour.Text = "Model Color:"
        '
        'lblModelTrans
        '
        Me.lblModelTrans.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblModelTrans.AutoEllipsis = True
        Me.lblModelTrans.BackColor = System.Drawing.Color.Transparent
        Me.lblModelTrans.Location = New System.Drawing.Point(12, 50)
        Me.lblModelTrans.Name = "lblModelTrans"
        Me.lblModelTrans.Size = New System.Drawing.Size(338, 21)
        Me.lblModelTrans.TabIndex = 60
        Me.lblModelTrans.Text = "Model Transparency:"
        '
        'pbModelColour
        '
        Me.pbModelColour.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbModelColour.BackColor = System.Drawing.Color.Transparent
        Me.pbModelColour.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pbModelColour.Location = New System.Drawing.Point(356, 21)
        Me.pbModelColour.Name = "pbModelColour"
        Me.pbModelColour.Size = New System.Drawing.Size(135, 21)
        Me.pbModelColour.TabIndex = 57
        Me.pbModelColour.TabStop = False
        '
        'lblCADFeature
        '
        Me.lblCADFeature.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCADFeature.AutoEllipsis = True
        Me.lblCADFeature.BackColor = System.Drawing.Color.Transparent
        Me.lblCADFeature.Location = New System.Drawing.Point(12, 75)
        Me.lblCADFeature.Name = "lblCADFeature"
        Me.lblCADFeature.Size = New System.Drawing.Size(284, 21)
        Me.lblCADFeature.TabIndex = 54
        Me.lblCADFeature.Text = "CAD Feature Name:"
        '
        'tbMTransparency
        '
        Me.tbMTransparency.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbMTransparency.BackColor = System.Drawing.Color.Transparent
        Me.tbMTransparency.BackgroundStyle.Class = ""
        Me.tbMTransparency.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.tbMTransparency.CallBasePaintBackground = True
        Me.tbMTransparency.LabelPosition = DevComponents.DotNetBar.eSliderLabelPosition.Right
        Me.tbMTransparency.Location = New System.Drawing.Point(356, 45)
        Me.tbMTransparency.Name = "tbMTransparency"
        Me.tbMTransparency.Size = New System.Drawing.Size(169, 25)
        Me.tbMTransparency.TabIndex = 46
        Me.tbMTransparency.Text = "100%"
        Me.tbMTransparency.Value = 0
        '
        'lvColours
        '
        Me.lvColours.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colFeature, Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3})
        Me.lvColours.Dock = System.Windows.Forms.DockStyle.Top
        Me.lvColours.FullRowSelect = True
        Me.lvColours.Location = New System.Drawing.Point(1, 1)
        Me.lvColours.Name = "lvColours"
        Me.lvColours.Size = New System.Drawing.Size(540, 169)
        Me.lvColours.TabIndex = 44
        Me.lvColours.UseCompatibleStateImageBehavior = False
        Me.lvColours.View = System.Windows.Forms.View.Details
        '
        'colFeature
        '
        Me.colFeature.Text = "Feature"
        Me.colFeature.Width = 135
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "CAD Name"
        Me.ColumnHeader1.Width = 135
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Preview"
        Me.ColumnHeader2.Width = 95
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Model"
        Me.ColumnHeader3.Width = 95
        '
        'TabFeatures
        '
        Me.TabFeatures.AttachedControl = Me.TabControlPanel5
        Me.TabFeatures.Name = "TabFeatures"
        Me.TabFeatures.Text = "Features"
        '
        'TabControlPanel9
        '
        Me.TabControlPanel9.Controls.Add(Me.rdExcluded)
        Me.TabControlPanel9.Controls.Add(Me.rdIncluded)
        Me.TabControlPanel9.Controls.Add(Me.lblCompare)
        Me.TabControlPanel9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlPanel9.Location = New System.Drawing.Point(0, 0)
        Me.TabControlPanel9.Name = "TabControlPanel9"
        Me.TabControlPanel9.Padding = New System.Windows.Forms.Padding(1)
        Me.TabControlPanel9.Size = New System.Drawing.Size(542, 570)
        Me.TabControlPanel9.Style.BackColor1.Color = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(253, Byte), Integer), CType(CType(254, Byte), Integer))
        Me.TabControlPanel9.Style.BackColor2.Color = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(188, Byte), Integer), CType(CType(227, Byte), Integer))
        Me.TabControlPanel9.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.TabControlPanel9.Style.BorderColor.Color = System.Drawing.Color.FromArgb(CType(CType(146, Byte), Integer), CType(CType(165, Byte), Integer), CType(CType(199, Byte), Integer))
        Me.TabControlPanel9.Style.BorderSide = CType(((DevComponents.DotNetBar.eBorderSide.Left Or DevComponents.DotNetBar.eBorderSide.Top) _
            Or DevComponents.DotNetBar.eBorderSide.Right), DevComponents.DotNetBar.eBorderSide)
        Me.TabControlPanel9.Style.GradientAngle = -90
        Me.TabControlPanel9.TabIndex = 16
        Me.TabControlPanel9.TabItem = Me.tabCompare
        '
        'rdExcluded
        '
        Me.rdExcluded.AutoSize = True
        Me.rdExcluded.BackColor = System.Drawing.Color.Transparent
        Me.rdExcluded.Checked = True
        Me.rdExcluded.Location = New System.Drawing.Point(21, 64)
        Me.rdExcluded.Name = "rdExcluded"
        Me.rdExcluded.Size = New System.Drawing.Size(126, 17)
        Me.rdExcluded.TabIndex = 19
        Me.rdExcluded.TabStop = True
        Me.rdExcluded.Text = "Excluded from the file"
        Me.rdExcluded.UseVisualStyleBackColor = False
        '
        'rdIncluded
        '
        Me.rdIncluded.AutoSize = True
        Me.rdIncluded.BackColor = System.Drawing.Color.Transparent
        Me.rdIncluded.Location = New System.Drawing.Point(21, 42)
        Me.rdIncluded.Name = "rdIncluded"
        Me.rdIncluded.Size = New System.Drawing.Size(111, 17)
        Me.rdIncluded.TabIndex = 18
        Me.rdIncluded.Text = "Included in the file"
        Me.rdIncluded.UseVisualStyleBackColor = False
        '
        'lblCompare
        '
        Me.lblCompare.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCompare.AutoEllipsis = True
        Me.lblCompare.BackColor = System.Drawing.Color.Transparent
        Me.lblCompare.Location = New System.Drawing.Point(15, 16)
        Me.lblCompare.Name = "lblCompare"
        Me.lblCompare.Size = New System.Drawing.Size(516, 20)
        Me.lblCompare.TabIndex = 17
        Me.lblCompare.Text = "When Comparing or Updating files, treat Filtered components as:"
        '
        'tabCompare
        '
        Me.tabCompare.AttachedControl = Me.TabControlPanel9
        Me.tabCompare.Name = "tabCompare"
        Me.tabCompare.Text = "Compare"
        '
        'TabControlPanel3
        '
        Me.TabControlPanel3.Controls.Add(Me.gpHoleExport)
        Me.TabControlPanel3.Controls.Add(Me.gpGeneral)
        Me.TabControlPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlPanel3.Location = New System.Drawing.Point(0, 0)
        Me.TabControlPanel3.Name = "TabControlPanel3"
        Me.TabControlPanel3.Padding = New System.Windows.Forms.Padding(1)
        Me.TabControlPanel3.Size = New System.Drawing.Size(542, 570)
        Me.TabControlPanel3.Style.BackColor1.Color = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(253, Byte), Integer), CType(CType(254, Byte), Integer))
        Me.TabControlPanel3.Style.BackColor2.Color = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(188, Byte), Integer), CType(CType(227, Byte), Integer))
        Me.TabControlPanel3.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.TabControlPanel3.Style.BorderColor.Color = System.Drawing.Color.FromArgb(CType(CType(146, Byte), Integer), CType(CType(165, Byte), Integer), CType(CType(199, Byte), Integer))
        Me.TabControlPanel3.Style.BorderSide = CType(((DevComponents.DotNetBar.eBorderSide.Left Or DevComponents.DotNetBar.eBorderSide.Top) _
            Or DevComponents.DotNetBar.eBorderSide.Right), DevComponents.DotNetBar.eBorderSide)
        Me.TabControlPanel3.Style.GradientAngle = -90
        Me.TabControlPanel3.TabIndex = 2
        Me.TabControlPanel3.TabItem = Me.tabIDFExport
        '
        'gpHoleExport
        '
        Me.gpHoleExport.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gpHoleExport.BackColor = System.Drawing.Color.Transparent
        Me.gpHoleExport.Controls.Add(Me.cboHoleType)
        Me.gpHoleExport.Controls.Add(Me.lblHoleType)
        Me.gpHoleExport.Controls.Add(Me.cboHoleOwner)
        Me.gpHoleExport.Controls.Add(Me.lblHoleOwner)
        Me.gpHoleExport.Location = New System.Drawing.Point(4, 159)
        Me.gpHoleExport.Name = "gpHoleExport"
        Me.gpHoleExport.Size = New System.Drawing.Size(532, 84)
        Me.gpHoleExport.TabIndex = 16
        Me.gpHoleExport.TabStop = False
        Me.gpHoleExport.Text = "Hole Export Options:"
        '
        'cboHoleType
        '
        Me.cboHoleType.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboHoleType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboHoleType.FormattingEnabled = True
        Me.cboHoleType.Location = New System.Drawing.Point(317, 22)
        Me.cboHoleType.Name = "cboHoleType"
        Me.cboHoleType.Size = New System.Drawing.Size(207, 21)
        Me.cboHoleType.TabIndex = 13
        '
        'lblHoleType
        '
        Me.lblHoleType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblHoleType.AutoEllipsis = True
        Me.lblHoleType.BackColor = System.Drawing.Color.Transparent
        Me.lblHoleType.Location = New System.Drawing.Point(9, 21)
        Me.lblHoleType.Name = "lblHoleType"
        Me.lblHoleType.Size = New System.Drawing.Size(307, 21)
        Me.lblHoleType.TabIndex = 11
        Me.lblHoleType.Text = "Set default hole type to:"
        Me.lblHoleType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboHoleOwner
        '
        Me.cboHoleOwner.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboHoleOwner.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboHoleOwner.FormattingEnabled = True
        Me.cboHoleOwner.Location = New System.Drawing.Point(317, 49)
        Me.cboHoleOwner.Name = "cboHoleOwner"
        Me.cboHoleOwner.Size = New System.Drawing.Size(207, 21)
        Me.cboHoleOwner.TabIndex = 14
        '
        'lblHoleOwner
        '
        Me.lblHoleOwner.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblHoleOwner.AutoEllipsis = True
        Me.lblHoleOwner.BackColor = System.Drawing.Color.Transparent
        Me.lblHoleOwner.Location = New System.Drawing.Point(9, 48)
        Me.lblHoleOwner.Name = "lblHoleOwner"
        Me.lblHoleOwner.Size = New System.Drawing.Size(307, 21)
        Me.lblHoleOwner.TabIndex = 12
        Me.lblHoleOwner.Text = "Set default hole owner to:"
        Me.lblHoleOwner.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'gpGeneral
        '
        Me.gpGeneral.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gpGeneral.BackColor = System.Drawing.Color.Transparent
        Me.gpGeneral.Controls.Add(Me.lblBlankFilename)
        Me.gpGeneral.Controls.Add(Me.cboExportBlankFilename)
        Me.gpGeneral.Controls.Add(Me.lblExportDelimiter)
        Me.gpGeneral.Controls.Add(Me.cboExportPrec)
        Me.gpGeneral.Controls.Add(Me.cboExportUnits)
        Me.gpGeneral.Controls.Add(Me.cboExportDelimiter)
        Me.gpGeneral.Controls.Add(Me.lblDecimalPlaces)
        Me.gpGeneral.Controls.Add(Me.lblExportUnits)
        Me.gpGeneral.Location = New System.Drawing.Point(5, 6)
        Me.gpGeneral.Name = "gpGeneral"
        Me.gpGeneral.Size = New System.Drawing.Size(532, 139)
        Me.gpGeneral.TabIndex = 15
        Me.gpGeneral.TabStop = False
        Me.gpGeneral.Text = "General IDF Export Options:"
        '
        'lblBlankFilename
        '
        Me.lblBlankFilename.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblBlankFilename.AutoEllipsis = True
        Me.lblBlankFilename.BackColor = System.Drawing.Color.Transparent
        Me.lblBlankFilename.Location = New System.Drawing.Point(9, 106)
        Me.lblBlankFilename.Name = "lblBlankFilename"
        Me.lblBlankFilename.Size = New System.Drawing.Size(307, 21)
        Me.lblBlankFilename.TabIndex = 14
        Me.lblBlankFilename.Text = "Blank filename characters:"
        Me.lblBlankFilename.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboExportBlankFilename
        '
        Me.cboExportBlankFilename.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboExportBlankFilename.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboExportBlankFilename.FormattingEnabled = True
        Me.cboExportBlankFilename.Items.AddRange(New Object() {"MM", "THOU"})
        Me.cboExportBlankFilename.Location = New System.Drawing.Point(317, 107)
        Me.cboExportBlankFilename.Name = "cboExportBlankFilename"
        Me.cboExportBlankFilename.Size = New System.Drawing.Size(207, 21)
        Me.cboExportBlankFilename.TabIndex = 18
        '
        'lblExportDelimiter
        '
        Me.lblExportDelimiter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblExportDelimiter.AutoEllipsis = True
        Me.lblExportDelimiter.BackColor = System.Drawing.Color.Transparent
        Me.lblExportDelimiter.Location = New System.Drawing.Point(9, 78)
        Me.lblExportDelimiter.Name = "lblExportDelimiter"
        Me.lblExportDelimiter.Size = New System.Drawing.Size(307, 21)
        Me.lblExportDelimiter.TabIndex = 13
        Me.lblExportDelimiter.Text = "Using this decimal delimiter:"
        Me.lblExportDelimiter.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboExportPrec
        '
        Me.cboExportPrec.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboExportPrec.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboExportPrec.FormattingEnabled = True
        Me.cboExportPrec.Items.AddRange(New Object() {"MM", "THOU"})
        Me.cboExportPrec.Location = New System.Drawing.Point(317, 52)
        Me.cboExportPrec.Name = "cboExportPrec"
        Me.cboExportPrec.Size = New System.Drawing.Size(207, 21)
        Me.cboExportPrec.TabIndex = 16
        '
        'cboExportUnits
        '
        Me.cboExportUnits.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboExportUnits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboExportUnits.FormattingEnabled = True
        Me.cboExportUnits.Items.AddRange(New Object() {"MM", "THOU"})
        Me.cboExportUnits.Location = New System.Drawing.Point(317, 25)
        Me.cboExportUnits.Name = "cboExportUnits"
        Me.cboExportUnits.Size = New System.Drawing.Size(207, 21)
        Me.cboExportUnits.TabIndex = 15
        '
        'cboExportDelimiter
        '
        Me.cboExportDelimiter.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    End Sub

End Class
