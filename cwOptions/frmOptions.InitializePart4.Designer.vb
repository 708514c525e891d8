Partial Class frmOptions
    Inherits DevComponents.DotNetBar.Office2007Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart4()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOptions))
        Me.cboExportDelimiter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboExportDelimiter.FormattingEnabled = True
        Me.cboExportDelimiter.Items.AddRange(New Object() {"MM", "THOU"})
        Me.cboExportDelimiter.Location = New System.Drawing.Point(317, 79)
        Me.cboExportDelimiter.Name = "cboExportDelimiter"
        Me.cboExportDelimiter.Size = New System.Drawing.Size(207, 21)
        Me.cboExportDelimiter.TabIndex = 17
        '
        'lblDecimalPlaces
        '
        Me.lblDecimalPlaces.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDecimalPlaces.AutoEllipsis = True
        Me.lblDecimalPlaces.BackColor = System.Drawing.Color.Transparent
        Me.lblDecimalPlaces.Location = New System.Drawing.Point(9, 51)
        Me.lblDecimalPlaces.Name = "lblDecimalPlaces"
        Me.lblDecimalPlaces.Size = New System.Drawing.Size(307, 21)
        Me.lblDecimalPlaces.TabIndex = 12
        Me.lblDecimalPlaces.Text = "To this number of decimal places:"
        Me.lblDecimalPlaces.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblExportUnits
        '
        Me.lblExportUnits.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblExportUnits.AutoEllipsis = True
        Me.lblExportUnits.BackColor = System.Drawing.Color.Transparent
        Me.lblExportUnits.Location = New System.Drawing.Point(9, 25)
        Me.lblExportUnits.Name = "lblExportUnits"
        Me.lblExportUnits.Size = New System.Drawing.Size(307, 21)
        Me.lblExportUnits.TabIndex = 11
        Me.lblExportUnits.Text = "Write IDF files in these units:"
        Me.lblExportUnits.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tabIDFExport
        '
        Me.tabIDFExport.AttachedControl = Me.TabControlPanel3
        Me.tabIDFExport.Name = "tabIDFExport"
        Me.tabIDFExport.Text = "IDF Export"
        '
        'TabControlPanel12
        '
        Me.TabControlPanel12.Controls.Add(Me.gpIDFEncode)
        Me.TabControlPanel12.Controls.Add(Me.lblIDFRead)
        Me.TabControlPanel12.Controls.Add(Me.rdNameNumber)
        Me.TabControlPanel12.Controls.Add(Me.rdNameOnly)
        Me.TabControlPanel12.Controls.Add(Me.chkSwapName)
        Me.TabControlPanel12.Controls.Add(Me.gbRotations)
        Me.TabControlPanel12.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlPanel12.Location = New System.Drawing.Point(0, 0)
        Me.TabControlPanel12.Name = "TabControlPanel12"
        Me.TabControlPanel12.Padding = New System.Windows.Forms.Padding(1)
        Me.TabControlPanel12.Size = New System.Drawing.Size(542, 570)
        '
        '
        '
        Me.TabControlPanel12.Style.BackColor1.Color = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(253, Byte), Integer), CType(CType(254, Byte), Integer))
        Me.TabControlPanel12.Style.BackColor2.Color = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(188, Byte), Integer), CType(CType(227, Byte), Integer))
        Me.TabControlPanel12.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.TabControlPanel12.Style.BorderColor.Color = System.Drawing.Color.FromArgb(CType(CType(146, Byte), Integer), CType(CType(165, Byte), Integer), CType(CType(199, Byte), Integer))
        Me.TabControlPanel12.Style.BorderSide = CType(((DevComponents.DotNetBar.eBorderSide.Left Or DevComponents.DotNetBar.eBorderSide.Top) _
            Or DevComponents.DotNetBar.eBorderSide.Right), DevComponents.DotNetBar.eBorderSide)
        Me.TabControlPanel12.Style.GradientAngle = -90
        Me.TabControlPanel12.TabIndex = 11
        Me.TabControlPanel12.TabItem = Me.TabIDFImport
        '
        'gpIDFEncode
        '
        Me.gpIDFEncode.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gpIDFEncode.BackColor = System.Drawing.Color.Transparent
        Me.gpIDFEncode.Controls.Add(Me.rbEuropeIDF)
        Me.gpIDFEncode.Controls.Add(Me.rbJISIDF)
        Me.gpIDFEncode.Controls.Add(Me.rbASCIIIDF)
        Me.gpIDFEncode.Location = New System.Drawing.Point(6, 123)
        Me.gpIDFEncode.Name = "gpIDFEncode"
        Me.gpIDFEncode.Size = New System.Drawing.Size(531, 90)
        Me.gpIDFEncode.TabIndex = 67
        Me.gpIDFEncode.TabStop = False
        Me.gpIDFEncode.Text = "IDF file encoding:"
        '
        'rbEuropeIDF
        '
        Me.rbEuropeIDF.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rbEuropeIDF.AutoEllipsis = True
        Me.rbEuropeIDF.Location = New System.Drawing.Point(15, 40)
        Me.rbEuropeIDF.Name = "rbEuropeIDF"
        Me.rbEuropeIDF.Size = New System.Drawing.Size(512, 21)
        Me.rbEuropeIDF.TabIndex = 50
        Me.rbEuropeIDF.TabStop = True
        Me.rbEuropeIDF.Text = "Western Europe (Windows 1252)"
        Me.rbEuropeIDF.UseVisualStyleBackColor = True
        '
        'rbJISIDF
        '
        Me.rbJISIDF.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rbJISIDF.AutoEllipsis = True
        Me.rbJISIDF.Location = New System.Drawing.Point(15, 62)
        Me.rbJISIDF.Name = "rbJISIDF"
        Me.rbJISIDF.Size = New System.Drawing.Size(512, 21)
        Me.rbJISIDF.TabIndex = 49
        Me.rbJISIDF.TabStop = True
        Me.rbJISIDF.Text = "Japanese (Shift_JIS)"
        Me.rbJISIDF.UseVisualStyleBackColor = True
        '
        'rbASCIIIDF
        '
        Me.rbASCIIIDF.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rbASCIIIDF.AutoEllipsis = True
        Me.rbASCIIIDF.Checked = True
        Me.rbASCIIIDF.Location = New System.Drawing.Point(15, 18)
        Me.rbASCIIIDF.Name = "rbASCIIIDF"
        Me.rbASCIIIDF.Size = New System.Drawing.Size(510, 21)
        Me.rbASCIIIDF.TabIndex = 48
        Me.rbASCIIIDF.TabStop = True
        Me.rbASCIIIDF.Text = "ASCII"
        Me.rbASCIIIDF.UseVisualStyleBackColor = True
        '
        'lblIDFRead
        '
        Me.lblIDFRead.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblIDFRead.AutoEllipsis = True
        Me.lblIDFRead.BackColor = System.Drawing.Color.Transparent
        Me.lblIDFRead.Location = New System.Drawing.Point(12, 48)
        Me.lblIDFRead.Name = "lblIDFRead"
        Me.lblIDFRead.Size = New System.Drawing.Size(520, 21)
        Me.lblIDFRead.TabIndex = 8
        Me.lblIDFRead.Text = "When reading IDF 2.0 and 3.0 files:"
        Me.lblIDFRead.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'rdNameNumber
        '
        Me.rdNameNumber.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rdNameNumber.AutoEllipsis = True
        Me.rdNameNumber.BackColor = System.Drawing.Color.Transparent
        Me.rdNameNumber.Checked = True
        Me.rdNameNumber.Location = New System.Drawing.Point(21, 92)
        Me.rdNameNumber.Name = "rdNameNumber"
        Me.rdNameNumber.Size = New System.Drawing.Size(508, 21)
        Me.rdNameNumber.TabIndex = 7
        Me.rdNameNumber.TabStop = True
        Me.rdNameNumber.Text = "Link Board and Library file by Component Name and Part Number"
        Me.rdNameNumber.UseVisualStyleBackColor = False
        '
        'rdNameOnly
        '
        Me.rdNameOnly.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rdNameOnly.AutoEllipsis = True
        Me.rdNameOnly.BackColor = System.Drawing.Color.Transparent
        Me.rdNameOnly.Location = New System.Drawing.Point(21, 69)
        Me.rdNameOnly.Name = "rdNameOnly"
        Me.rdNameOnly.Size = New System.Drawing.Size(508, 21)
        Me.rdNameOnly.TabIndex = 6
        Me.rdNameOnly.Text = "Link Board and Library file by Component Name Only"
        Me.rdNameOnly.UseVisualStyleBackColor = False
        '
        'chkSwapName
        '
        Me.chkSwapName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkSwapName.AutoEllipsis = True
        Me.chkSwapName.BackColor = System.Drawing.Color.Transparent
        Me.chkSwapName.Location = New System.Drawing.Point(15, 19)
        Me.chkSwapName.Name = "chkSwapName"
        Me.chkSwapName.Size = New System.Drawing.Size(514, 21)
        Me.chkSwapName.TabIndex = 5
        Me.chkSwapName.Text = "Swap Part Name and Part Number"
        Me.chkSwapName.UseVisualStyleBackColor = False
        '
        'gbRotations
        '
        Me.gbRotations.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbRotations.BackColor = System.Drawing.Color.Transparent
        Me.gbRotations.Controls.Add(Me.clbSystems)
        Me.gbRotations.Controls.Add(Me.lblReverse)
        Me.gbRotations.Location = New System.Drawing.Point(5, 218)
        Me.gbRotations.Name = "gbRotations"
        Me.gbRotations.Size = New System.Drawing.Size(531, 342)
        Me.gbRotations.TabIndex = 2
        Me.gbRotations.TabStop = False
        Me.gbRotations.Text = "Component Rotation"
        '
        'clbSystems
        '
        Me.clbSystems.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.clbSystems.FormattingEnabled = True
        Me.clbSystems.Location = New System.Drawing.Point(10, 61)
        Me.clbSystems.Name = "clbSystems"
        Me.clbSystems.Size = New System.Drawing.Size(509, 259)
        Me.clbSystems.TabIndex = 6
        '
        'lblReverse
        '
        Me.lblReverse.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblReverse.AutoEllipsis = True
        Me.lblReverse.Location = New System.Drawing.Point(12, 22)
        Me.lblReverse.Name = "lblReverse"
        Me.lblReverse.Size = New System.Drawing.Size(513, 33)
        Me.lblReverse.TabIndex = 0
        Me.lblReverse.Text = "Reverse the rotation direction of components on the underside of the board when p" & _
            "rocessing IDF files from  the following ECAD systems:"
        '
        'TabIDFImport
        '
        Me.TabIDFImport.AttachedControl = Me.TabControlPanel12
        Me.TabIDFImport.Name = "TabIDFImport"
        Me.TabIDFImport.Text = "IDF Import"
        '
        'TabControlPanel13
        '
        Me.TabControlPanel13.Controls.Add(Me.gpPADSEncode)
        Me.TabControlPanel13.Controls.Add(Me.chkSwapPADS)
        Me.TabControlPanel13.Controls.Add(Me.chkViaMultipleLayer)
        Me.TabControlPanel13.Controls.Add(Me.chkIgnoreDecal)
        Me.TabControlPanel13.Controls.Add(Me.txtPADSHolePrefix)
        Me.TabControlPanel13.Controls.Add(Me.lblPADSPrefix)
        Me.TabControlPanel13.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlPanel13.Location = New System.Drawing.Point(0, 0)
        Me.TabControlPanel13.Name = "TabControlPanel13"
        Me.TabControlPanel13.Padding = New System.Windows.Forms.Padding(1)
        Me.TabControlPanel13.Size = New System.Drawing.Size(542, 570)
        '
        '
        '
        Me.TabControlPanel13.Style.BackColor1.Color = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(253, Byte), Integer), CType(CType(254, Byte), Integer))
        Me.TabControlPanel13.Style.BackColor2.Color = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(188, Byte), Integer), CType(CType(227, Byte), Integer))
        Me.TabControlPanel13.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.TabControlPanel13.Style.BorderColor.Color = System.Drawing.Color.FromArgb(CType(CType(146, Byte), Integer), CType(CType(165, Byte), Integer), CType(CType(199, Byte), Integer))
        Me.TabControlPanel13.Style.BorderSide = CType(((DevComponents.DotNetBar.eBorderSide.Left Or DevComponents.DotNetBar.eBorderSide.Top) _
            Or DevComponents.DotNetBar.eBorderSide.Right), DevComponents.DotNetBar.eBorderSide)
        Me.TabControlPanel13.Style.GradientAngle = -90
        Me.TabControlPanel13.TabIndex = 12
        Me.TabControlPanel13.TabItem = Me.tabPADSImport
        '
        'gpPADSEncode
        '
        Me.gpPADSEncode.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gpPADSEncode.BackColor = System.Drawing.Color.Transparent
        Me.gpPADSEncode.Controls.Add(Me.rbEurope)
        Me.gpPADSEncode.Controls.Add(Me.rbJIS)
        Me.gpPADSEncode.Controls.Add(Me.rbASCII)
        Me.gpPADSEncode.Location = New System.Drawing.Point(5, 11)
        Me.gpPADSEncode.Name = "gpPADSEncode"
        Me.gpPADSEncode.Size = New System.Drawing.Size(531, 90)
        Me.gpPADSEncode.TabIndex = 66
        Me.gpPADSEncode.TabStop = False
        Me.gpPADSEncode.Text = "PADS file encoding:"
        '
        'rbEurope
        '
        Me.rbEurope.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rbEurope.AutoEllipsis = True
        Me.rbEurope.Location = New System.Drawing.Point(15, 41)
        Me.rbEurope.Name = "rbEurope"
        Me.rbEurope.Size = New System.Drawing.Size(512, 21)
        Me.rbEurope.TabIndex = 50
        Me.rbEurope.TabStop = True
        Me.rbEurope.Text = "Western Europe (Windows 1252)"
        Me.rbEurope.UseVisualStyleBackColor = True
        '
        'rbJIS
        '
        Me.rbJIS.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rbJIS.AutoEllipsis = True
        Me.rbJIS.Location = New System.Drawing.Point(15, 62)
        Me.rbJIS.Name = "rbJIS"
        Me.rbJIS.Size = New System.Drawing.Size(512, 21)
        Me.rbJIS.TabIndex = 49
        Me.rbJIS.TabStop = True
        Me.rbJIS.Text = "Japanese (Shift_JIS)"
        Me.rbJIS.UseVisualStyleBackColor = True
        '
        'rbASCII
        '
        Me.rbASCII.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rbASCII.AutoEllipsis = True
        Me.rbASCII.Checked = True
        Me.rbASCII.Location = New System.Drawing.Point(15, 20)
        Me.rbASCII.Name = "rbASCII"
        Me.rbASCII.Size = New System.Drawing.Size(510, 18)
        Me.rbASCII.TabIndex = 48
        Me.rbASCII.TabStop = True
        Me.rbASCII.Text = "ASCII"
        Me.rbASCII.UseVisualStyleBackColor = True
        '
        'chkSwapPADS
        '
        Me.chkSwapPADS.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkSwapPADS.AutoEllipsis = True
        Me.chkSwapPADS.BackColor = System.Drawing.Color.Transparent
        Me.chkSwapPADS.Location = New System.Drawing.Point(18, 149)
        Me.chkSwapPADS.Name = "chkSwapPADS"
        Me.chkSwapPADS.Size = New System.Drawing.Size(518, 21)
        Me.chkSwapPADS.TabIndex = 16
        Me.chkSwapPADS.Text = "Swap part name and part number"
        Me.chkSwapPADS.UseVisualStyleBackColor = False
        '
        'chkViaMultipleLayer
        '
        Me.chkViaMultipleLayer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkViaMultipleLayer.AutoEllipsis = True
        Me.chkViaMultipleLayer.BackColor = System.Drawing.Color.Transparent
        Me.chkViaMultipleLayer.Location = New System.Drawing.Point(18, 175)
        Me.chkViaMultipleLayer.Name = "chkViaSingleLayer"
        Me.chkViaMultipleLayer.Size = New System.Drawing.Size(518, 21)
        Me.chkViaMultipleLayer.TabIndex = 17
        Me.chkViaMultipleLayer.Text = "Only create Via if it spans layers"
        Me.chkViaMultipleLayer.UseVisualStyleBackColor = False
        '
        'chkIgnoreDecal
        '
        Me.chkIgnoreDecal.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkIgnoreDecal.AutoEllipsis = True
        Me.chkIgnoreDecal.BackColor = System.Drawing.Color.Transparent
        Me.chkIgnoreDecal.Location = New System.Drawing.Point(18, 201)
        Me.chkIgnoreDecal.Name = "chkIgnoreDecal"
        Me.chkIgnoreDecal.Size = New System.Drawing.Size(518, 21)
        Me.chkIgnoreDecal.TabIndex = 18
        Me.chkIgnoreDecal.Text = "Ignore Decal name in component name"
        Me.chkIgnoreDecal.UseVisualStyleBackColor = False
        '
        'txtPADSHolePrefix
        '
        Me.txtPADSHolePrefix.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPADSHolePrefix.Location = New System.Drawing.Point(347, 113)
        Me.txtPADSHolePrefix.Name = "txtPADSHolePrefix"
        Me.txtPADSHolePrefix.Size = New System.Drawing.Size(189, 20)
        Me.txtPADSHolePrefix.TabIndex = 11
        '
        'lblPADSPrefix
        '
        Me.lblPADSPrefix.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPADSPrefix.BackColor = System.Drawing.Color.Transparent
        Me.lblPADSPrefix.Location = New System.Drawing.Point(15, 105)
        Me.lblPADSPrefix.Name = "lblPADSPrefix"
        Me.lblPADSPrefix.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPADSPrefix.Size = New System.Drawing.Size(326, 40)
        Me.lblPADSPrefix.TabIndex = 15
        Me.lblPADSPrefix.Text = "These component prefixes represent PADS mounting holes:"
        Me.lblPADSPrefix.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tabPADSImport
        '
        Me.tabPADSImport.AttachedControl = Me.TabControlPanel13
        Me.tabPADSImport.Name = "tabPADSImport"
        Me.tabPADSImport.Text = "PADS Import"
        '
        'TabControlPanel14
        '
        Me.TabControlPanel14.Controls.Add(Me.lblEnterpriseVault)
        Me.TabControlPanel14.Controls.Add(Me.txtEnterpriseVault)
        Me.TabControlPanel14.Controls.Add(Me.chkUseEnterprise)
        Me.TabControlPanel14.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlPanel14.Location = New System.Drawing.Point(0, 0)
        Me.TabControlPanel14.Name = "TabControlPanel14"
        Me.TabControlPanel14.Padding = New System.Windows.Forms.Padding(1)
        Me.TabControlPanel14.Size = New System.Drawing.Size(542, 626)
        '
        '
        '
        Me.TabControlPanel14.Style.BackColor1.Color = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(253, Byte), Integer), CType(CType(254, Byte), Integer))
        Me.TabControlPanel14.Style.BackColor2.Color = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(188, Byte), Integer), CType(CType(227, Byte), Integer))
        Me.TabControlPanel14.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.TabControlPanel14.Style.BorderColor.Color = System.Drawing.Color.FromArgb(CType(CType(146, Byte), Integer), CType(CType(165, Byte), Integer), CType(CType(199, Byte), Integer))
        Me.TabControlPanel14.Style.BorderSide = CType(((DevComponents.DotNetBar.eBorderSide.Left Or DevComponents.DotNetBar.eBorderSide.Top) _
            Or DevComponents.DotNetBar.eBorderSide.Right), DevComponents.DotNetBar.eBorderSide)
        Me.TabControlPanel14.Style.GradientAngle = -90
        Me.TabControlPanel14.TabIndex = 18
        Me.TabControlPanel14.TabItem = Me.tabPDM
        '
        'lblEnterpriseVault
        '
        Me.lblEnterpriseVault.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblEnterpriseVault.AutoEllipsis = True
        Me.lblEnterpriseVault.BackColor = System.Drawing.Color.Transparent
        Me.lblEnterpriseVault.Location = New System.Drawing.Point(32, 42)
        Me.lblEnterpriseVault.Name = "lblEnterpriseVault"
        Me.lblEnterpriseVault.Size = New System.Drawing.Size(287, 21)
        Me.lblEnterpriseVault.TabIndex = 82
        Me.lblEnterpriseVault.Text = "Vault View Name:"
        Me.lblEnterpriseVault.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtEnterpriseVault
        '
        Me.txtEnterpriseVault.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtEnterpriseVault.Location = New System.Drawing.Point(322, 43)
        Me.txtEnterpriseVault.Name = "txtEnterpriseVault"
        Me.txtEnterpriseVault.Size = New System.Drawing.Size(208, 20)
        Me.txtEnterpriseVault.TabIndex = 83
        '
        'chkUseEnterprise
        '
        Me.chkUseEnterprise.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkUseEnterprise.AutoEllipsis = True
        Me.chkUseEnterprise.BackColor = System.Drawing.Color.Transparent
        Me.chkUseEnterprise.Location = New System.Drawing.Point(15, 19)
        Me.chkUseEnterprise.Name = "chkUseEnterprise"
        Me.chkUseEnterprise.Size = New System.Drawing.Size(512, 21)
        Me.chkUseEnterprise.TabIndex = 81
        Me.chkUseEnterprise.Text = "Check SolidWorks Enterprise PDM Vault for latest files"
        Me.chkUseEnterprise.UseVisualStyleBackColor = False
        '
        'tabPDM
        '
        Me.tabPDM.AttachedControl = Me.TabControlPanel14
        Me.tabPDM.Name = "tabPDM"
        Me.tabPDM.Text = "PDM"
        '
        'TabControlPanel7
        '
        Me.TabControlPanel7.Controls.Add(Me.gpProgressOptions)
        Me.TabControlPanel7.Controls.Add(Me.chkPromptOnError)
        Me.TabControlPanel7.Controls.Add(Me.gbPrompt)
        Me.TabControlPanel7.Controls.Add(Me.gbWarnings)
        Me.TabControlPanel7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlPanel7.Location = New System.Drawing.Point(0, 0)
        Me.TabControlPanel7.Name = "TabControlPanel7"
        Me.TabControlPanel7.Padding = New System.Windows.Forms.Padding(1)
        Me.TabControlPanel7.Size = New System.Drawing.Size(542, 570)
        '
        '
        '
        Me.TabControlPanel7.Style.BackColor1.Color = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(253, Byte), Integer), CType(CType(254, Byte), Integer))
        Me.TabControlPanel7.Style.BackColor2.Color = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(188, Byte), Integer), CType(CType(227, Byte), Integer))
        Me.TabControlPanel7.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.TabControlPanel7.Style.BorderColor.Color = System.Drawing.Color.FromArgb(CType(CType(146, Byte), Integer), CType(CType(165, Byte), Integer), CType(CType(199, Byte), Integer))
        Me.TabControlPanel7.Style.BorderSide = CType(((DevComponents.DotNetBar.eBorderSide.Left Or DevComponents.DotNetBar.eBorderSide.Top) _
            Or DevComponents.DotNetBar.eBorderSide.Right), DevComponents.DotNetBar.eBorderSide)
        Me.TabControlPanel7.Style.GradientAngle = -90
        Me.TabControlPanel7.TabIndex = 6
        Me.TabControlPanel7.TabItem = Me.tabWarnings
        '
        'gpProgressOptions
        '
        Me.gpProgressOptions.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gpProgressOptions.BackColor = System.Drawing.Color.Transparent
        Me.gpProgressOptions.Controls.Add(Me.rbShowWarnings)
        Me.gpProgressOptions.Controls.Add(Me.rbShowAll)
        Me.gpProgressOptions.Location = New System.Drawing.Point(5, 329)
        Me.gpProgressOptions.Name = "gpProgressOptions"
        Me.gpProgressOptions.Size = New System.Drawing.Size(531, 75)
        Me.gpProgressOptions.TabIndex = 60
        Me.gpProgressOptions.TabStop = False
        Me.gpProgressOptions.Text = "Progress messages: "
        '
        'rbShowWarnings
        '
        Me.rbShowWarnings.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rbShowWarnings.AutoEllipsis = True
        Me.rbShowWarnings.Location = New System.Drawing.Point(19, 45)
        Me.rbShowWarnings.Name = "rbShowWarnings"
        Me.rbShowWarnings.Size = New System.Drawing.Size(505, 24)
        Me.rbShowWarnings.TabIndex = 60
        Me.rbShowWarnings.Text = "Show only warnings and errors"
        Me.rbShowWarnings.UseVisualStyleBackColor = True
        '
        'rbShowAll
        '
        Me.rbShowAll.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rbShowAll.AutoEllipsis = True
        Me.rbShowAll.Checked = True
        Me.rbShowAll.Location = New System.Drawing.Point(19, 22)
        Me.rbShowAll.Name = "rbShowAll"
        Me.rbShowAll.Size = New System.Drawing.Size(505, 24)
        Me.rbShowAll.TabIndex = 59
        Me.rbShowAll.TabStop = True
        Me.rbShowAll.Text = "Show all messages"
        Me.rbShowAll.UseVisualStyleBackColor = True
        '
        'chkPromptOnError
        '
        Me.chkPromptOnError.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkPromptOnError.AutoEllipsis = True
        Me.chkPromptOnError.BackColor = System.Drawing.Color.Transparent
        Me.chkPromptOnError.Location = New System.Drawing.Point(18, 411)
        Me.chkPromptOnError.Name = "chkPromptOnError"
        Me.chkPromptOnError.Size = New System.Drawing.Size(505, 21)
        Me.chkPromptOnError.TabIndex = 59
        Me.chkPromptOnError.Text = "Show message if CircuitWorks encounters errors or warnings on import"
        Me.chkPromptOnError.UseVisualStyleBackColor = False
        '
        'gbPrompt
        '
        Me.gbPrompt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbPrompt.BackColor = System.Drawing.Color.Transparent
        Me.gbPrompt.Controls.Add(Me.chkComponentSave)
        Me.gbPrompt.Controls.Add(Me.chkBoardSave)
        Me.gbPrompt.Location = New System.Drawing.Point(5, 251)
        Me.gbPrompt.Name = "gbPrompt"
        Me.gbPrompt.Size = New System.Drawing.Size(531, 75)
        Me.gbPrompt.TabIndex = 16
        Me.gbPrompt.TabStop = False
        Me.gbPrompt.Text = "Warn me before: "
        '
        'chkComponentSave
        '
        Me.chkComponentSave.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkComponentSave.AutoEllipsis = True
        Me.chkComponentSave.Location = New System.Drawing.Point(20, 45)
        Me.chkComponentSave.Name = "chkComponentSave"
        Me.chkComponentSave.Size = New System.Drawing.Size(505, 21)
        Me.chkComponentSave.TabIndex = 58
        Me.chkComponentSave.Text = "Overwriting any Component Models"
        Me.chkComponentSave.UseVisualStyleBackColor = True
        '
        'chkBoardSave
        '
        Me.chkBoardSave.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkBoardSave.AutoEllipsis = True
        Me.chkBoardSave.Location = New System.Drawing.Point(20, 22)
        Me.chkBoardSave.Name = "chkBoardSave"
        Me.chkBoardSave.Size = New System.Drawing.Size(505, 21)
        Me.chkBoardSave.TabIndex = 57
        Me.chkBoardSave.Text = "Overwriting the Board Model"
        Me.chkBoardSave.UseVisualStyleBackColor = True
        '
        'gbWarnings
        '
        Me.gbWarnings.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbWarnings.BackColor = System.Drawing.Color.Transparent
        Me.gbWarnings.Controls.Add(Me.txtNoteWarning)
        Me.gbWarnings.Controls.Add(Me.lblNotes)
        Me.gbWarnings.Controls.Add(Me.txtAreaWarning)
        Me.gbWarnings.Controls.Add(Me.lblFilledAreas)
        Me.gbWarnings.Controls.Add(Me.txtPadWarning)
        Me.gbWarnings.Controls.Add(Me.lblPads)
        Me.gbWarnings.Controls.Add(Me.txtTraceWarning)
        Me.gbWarnings.Controls.Add(Me.lblTraces)
        Me.gbWarnings.Controls.Add(Me.txtOutlineWarning)
        Me.gbWarnings.Controls.Add(Me.lblKeepout)
        Me.gbWarnings.Controls.Add(Me.txtHoleWarning)
        Me.gbWarnings.Controls.Add(Me.lblDrilledHoles)
        Me.gbWarnings.Controls.Add(Me.txtComponentWarning)
        Me.gbWarnings.Controls.Add(Me.lblNewComponents)
        Me.gbWarnings.Controls.Add(Me.lblWarnings)
        Me.gbWarnings.Location = New System.Drawing.Point(5, 6)
        Me.gbWarnings.Name = "gbWarnings"
        Me.gbWarnings.Size = New System.Drawing.Size(531, 239)
        Me.gbWarnings.TabIndex = 15
        Me.gbWarnings.TabStop = False
        Me.gbWarnings.Text = "Warnings: "
        '
        'txtNoteWarning
        '
        Me.txtNoteWarning.Location = New System.Drawing.Point(35, 208)
        Me.txtNoteWarning.Name = "txtNoteWarning"
        Me.txtNoteWarning.Size = New System.Drawing.Size(103, 20)
        Me.txtNoteWarning.TabIndex = 56
        '
        'lblNotes
        '
        Me.lblNotes.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblNotes.AutoEllipsis = True
        Me.lblNotes.Location = New System.Drawing.Point(140, 211)
        Me.lblNotes.Name = "lblNotes"
        Me.lblNotes.Size = New System.Drawing.Size(385, 21)
        Me.lblNotes.TabIndex = 13
        Me.lblNotes.Text = "Annotations"
        '
        'txtAreaWarning
        '
        Me.txtAreaWarning.Location = New System.Drawing.Point(35, 181)
        Me.txtAreaWarning.Name = "txtAreaWarning"
        Me.txtAreaWarning.Size = New System.Drawing.Size(103, 20)
        Me.txtAreaWarning.TabIndex = 55
        '
        'lblFilledAreas
        '
        Me.lblFilledAreas.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblFilledAreas.AutoEllipsis = True
        Me.lblFilledAreas.Location = New System.Drawing.Point(140, 185)
        Me.lblFilledAreas.Name = "lblFilledAreas"
        Me.lblFilledAreas.Size = New System.Drawing.Size(385, 21)
        Me.lblFilledAreas.TabIndex = 11
        Me.lblFilledAreas.Text = "Filled Areas"
        '
        'txtPadWarning
        '
        Me.txtPadWarning.Location = New System.Drawing.Point(35, 156)
        Me.txtPadWarning.Name = "txtPadWarning"
        Me.txtPadWarning.Size = New System.Drawing.Size(103, 20)
        Me.txtPadWarning.TabIndex = 54
        '
        'lblPads
        '
        Me.lblPads.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPads.AutoEllipsis = True
        Me.lblPads.Location = New System.Drawing.Point(140, 159)
        Me.lblPads.Name = "lblPads"
        Me.lblPads.Size = New System.Drawing.Size(385, 21)
        Me.lblPads.TabIndex = 9
        Me.lblPads.Text = "Pads"
        '
        'txtTraceWarning
        '
        Me.txtTraceWarning.Location = New System.Drawing.Point(35, 129)
        Me.txtTraceWarning.Name = "txtTraceWarning"
        Me.txtTraceWarning.Size = New System.Drawing.Size(103, 20)
        Me.txtTraceWarning.TabIndex = 53
        '
        'lblTraces
        '
        Me.lblTraces.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTraces.AutoEllipsis = True
        Me.lblTraces.Location = New System.Drawing.Point(140, 132)
        Me.lblTraces.Name = "lblTraces"
        Me.lblTraces.Size = New System.Drawing.Size(385, 21)
        Me.lblTraces.TabIndex = 7
        Me.lblTraces.Text = "Traces"
        '
        'txtOutlineWarning
        '
        Me.txtOutlineWarning.Location = New System.Drawing.Point(35, 103)
        Me.txtOutlineWarning.Name = "txtOutlineWarning"
        Me.txtOutlineWarning.Size = New System.Drawing.Size(103, 20)
        Me.txtOutlineWarning.TabIndex = 52
        '
        'lblKeepout
        '
        Me.lblKeepout.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblKeepout.AutoEllipsis = True
        Me.lblKeepout.Location = New System.Drawing.Point(140, 106)
        Me.lblKeepout.Name = "lblKeepout"
        Me.lblKeepout.Size = New System.Drawing.Size(385, 21)
        Me.lblKeepout.TabIndex = 5
        Me.lblKeepout.Text = "Keep-Out or Keep-In Areas"
        '
        'txtHoleWarning
        '
        Me.txtHoleWarning.Location = New System.Drawing.Point(35, 78)
        Me.txtHoleWarning.Name = "txtHoleWarning"
        Me.txtHoleWarning.Size = New System.Drawing.Size(103, 20)
        Me.txtHoleWarning.TabIndex = 51
        '
        'lblDrilledHoles
        '
        Me.lblDrilledHoles.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDrilledHoles.AutoEllipsis = True
        Me.lblDrilledHoles.Location = New System.Drawing.Point(140, 81)
        Me.lblDrilledHoles.Name = "lblDrilledHoles"
        Me.lblDrilledHoles.Size = New System.Drawing.Size(388, 21)
        Me.lblDrilledHoles.TabIndex = 3
        Me.lblDrilledHoles.Text = "Drilled Holes"
        '
        'txtComponentWarning
        '
        Me.txtComponentWarning.Location = New System.Drawing.Point(35, 52)
        Me.txtComponentWarning.Name = "txtComponentWarning"
        Me.txtComponentWarning.Size = New System.Drawing.Size(103, 20)
        Me.txtComponentWarning.TabIndex = 50
        '
        'lblNewComponents
        '
        Me.lblNewComponents.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblNewComponents.AutoEllipsis = True
        Me.lblNewComponents.Location = New System.Drawing.Point(140, 55)
        Me.lblNewComponents.Name = "lblNewComponents"
        Me.lblNewComponents.Size = New System.Drawing.Size(388, 21)
        Me.lblNewComponents.TabIndex = 1
        Me.lblNewComponents.Text = "New Components"
        '
        'lblWarnings
        '
        Me.lblWarnings.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblWarnings.AutoEllipsis = True
        Me.lblWarnings.Location = New System.Drawing.Point(12, 26)
        Me.lblWarnings.Name = "lblWarnings"
        Me.lblWarnings.Size = New System.Drawing.Size(513, 21)
        Me.lblWarnings.TabIndex = 0
        Me.lblWarnings.Text = "Warn me when CircuitWorks has to create more than:"
        '
        'tabWarnings
        '
        Me.tabWarnings.AttachedControl = Me.TabControlPanel7
        Me.tabWarnings.Name = "tabWarnings"
        Me.tabWarnings.Text = "Warnings"
        '
        'TabControlPanel17
        '
        Me.TabControlPanel17.Controls.Add(Me.CtlCustomProperties2)
        Me.TabControlPanel17.Controls.Add(Me.CtlCustomProperties1)
        Me.TabControlPanel17.Controls.Add(Me.chkComponentProperties)
        Me.TabControlPanel17.Controls.Add(Me.chkBoardProperties)
        Me.TabControlPanel17.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlPanel17.Location = New System.Drawing.Point(0, 0)
        Me.TabControlPanel17.Name = "TabControlPanel17"
        Me.TabControlPanel17.Padding = New System.Windows.Forms.Padding(1)
        Me.TabControlPanel17.Size = New System.Drawing.Size(542, 570)
        '
        '
        '
        Me.TabControlPanel17.Style.BackColor1.Color = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(253, Byte), Integer), CType(CType(254, Byte), Integer))
        Me.TabControlPanel17.Style.BackColor2.Color = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(188, Byte), Integer), CType(CType(227, Byte), Integer))
        Me.TabControlPanel17.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.TabControlPanel17.Style.BorderColor.Color = System.Drawing.Color.FromArgb(CType(CType(146, Byte), Integer), CType(CType(165, Byte), Integer), CType(CType(199, Byte), Integer))
        Me.TabControlPanel17.Style.BorderSide = CType(((DevComponents.DotNetBar.eBorderSide.Left Or DevComponents.DotNetBar.eBorderSide.Top) _
            Or DevComponents.DotNetBar.eBorderSide.Right), DevComponents.DotNetBar.eBorderSide)
        Me.TabControlPanel17.Style.GradientAngle = -90
        Me.TabControlPanel17.TabIndex = 21
        Me.TabControlPanel17.TabItem = Me.tabThermal
        '
        'CtlCustomProperties2
        '
        Me.CtlCustomProperties2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CtlCustomProperties2.BackColor = System.Drawing.SystemColors.Control
        Me.CtlCustomProperties2.Location = New System.Drawing.Point(18, 303)
        Me.CtlCustomProperties2.Name = "CtlCustomProperties2"
        Me.CtlCustomProperties2.Size = New System.Drawing.Size(504, 222)
        Me.CtlCustomProperties2.TabIndex = 41
        '
        'CtlCustomProperties1
        '
        Me.CtlCustomProperties1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CtlCustomProperties1.BackColor = System.Drawing.SystemColors.Control
        Me.CtlCustomProperties1.Location = New System.Drawing.Point(15, 39)
        Me.CtlCustomProperties1.Name = "CtlCustomProperties1"
        Me.CtlCustomProperties1.Size = New System.Drawing.Size(504, 222)
        Me.CtlCustomProperties1.TabIndex = 40
        '
        'chkComponentProperties
        '
        Me.chkComponentProperties.AutoSize = True
        Me.chkComponentProperties.BackColor = System.Drawing.Color.Transparent
        Me.chkComponentProperties.Location = New System.Drawing.Point(15, 277)
        Me.chkComponentProperties.Name = "chkComponentProperties"
        Me.chkComponentProperties.Size = New System.Drawing.Size(342, 17)
        Me.chkComponentProperties.TabIndex = 37
        Me.chkComponentProperties.Text = "Add these thermal properties to the SolidWorks component models:"
        Me.chkComponentProperties.UseVisualStyleBackColor = False
        '
        'chkBoardProperties
        '
        Me.chkBoardProperties.AutoSize = True
        Me.chkBoardProperties.BackColor = System.Drawing.Color.Transparent
        Me.chkBoardProperties.Location = New System.Drawing.Point(15, 19)
        Me.chkBoardProperties.Name = "chkBoardProperties"
        Me.chkBoardProperties.Size = New System.Drawing.Size(311, 17)
        Me.chkBoardProperties.TabIndex = 36
        Me.chkBoardProperties.Text = "Add these thermal properties to the SolidWorks board model:"
        Me.chkBoardProperties.UseVisualStyleBackColor = False
        '
        'tabThermal
        '
        Me.tabThermal.AttachedControl = Me.TabControlPanel17
        Me.tabThermal.Name = "tabThermal"
        Me.tabThermal.Text = "Thermal"
        '
        'TabControlPanel18
        '
        Me.TabControlPanel18.Controls.Add(Me.chkNewDateFormat)
        Me.TabControlPanel18.Controls.Add(Me.chkParentChildAssociation)
        Me.TabControlPanel18.Controls.Add(Me.chkCollaborationOptionUIPage)
        Me.TabControlPanel18.Controls.Add(Me.gbCollaborativeSpaces)
        Me.TabControlPanel18.DisabledBackColor = System.Drawing.Color.Empty
        Me.TabControlPanel18.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlPanel18.Location = New System.Drawing.Point(0, 0)
        Me.TabControlPanel18.Name = "TabControlPanel18"
        Me.TabControlPanel18.Padding = New System.Windows.Forms.Padding(1)
        Me.TabControlPanel18.Size = New System.Drawing.Size(542, 626)
        '
        '
        '
        Me.TabControlPanel18.Style.BackColor1.Color = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(253, Byte), Integer), CType(CType(254, Byte), Integer))
        Me.TabControlPanel18.Style.BackColor2.Color = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(188, Byte), Integer), CType(CType(227, Byte), Integer))
        Me.TabControlPanel18.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.TabControlPanel18.Style.BorderColor.Color = System.Drawing.Color.FromArgb(CType(CType(146, Byte), Integer), CType(CType(165, Byte), Integer), CType(CType(199, Byte), Integer))
        Me.TabControlPanel18.Style.GradientAngle = -90
        Me.TabControlPanel18.TabIndex = 22
        Me.TabControlPanel18.TabItem = Me.tabCollaborationOptions
        '
        'gbCollaborativeSpaces
        '
        Me.gbCollaborativeSpaces.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbCollaborativeSpaces.BackColor = System.Drawing.Color.Transparent
        Me.gbCollaborativeSpaces.Controls.Add(Me.lblSearch)
        Me.gbCollaborativeSpaces.Controls.Add(Me.cbSearch)
        Me.gbCollaborativeSpaces.Controls.Add(Me.listCollabSpaces)
        Me.gbCollaborativeSpaces.Controls.Add(Me.UpButton)
        Me.gbCollaborativeSpaces.Controls.Add(Me.DownButton)
        Me.gbCollaborativeSpaces.Location = New System.Drawing.Point(5, 100)
        Me.gbCollaborativeSpaces.Name = "gbCollaborativeSpaces"
        Me.gbCollaborativeSpaces.Size = New System.Drawing.Size(531, 280)
        Me.gbCollaborativeSpaces.TabIndex = 4
        Me.gbCollaborativeSpaces.TabStop = False
        Me.gbCollaborativeSpaces.Text = "Collaborative Spaces"
        '
        'lblSearch
        '
        Me.lblSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSearch.AutoEllipsis = True
        Me.lblSearch.Location = New System.Drawing.Point(10, 30)
        Me.lblSearch.Name = "lblSearch"
        Me.lblSearch.Size = New System.Drawing.Size(180, 18)
        Me.lblSearch.TabIndex = 5
        Me.lblSearch.Text = "Component Search Parameter: "
        '
        'cbSearch
        '
        Me.cbSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cbSearch.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbSearch.FormattingEnabled = True
        Me.cbSearch.Location = New System.Drawing.Point(190, 30)
        Me.cbSearch.Size = New System.Drawing.Size(155, 21)
        Me.cbSearch.TabIndex = 6
        '
        'listCollabSpaces
        '
        Me.listCollabSpaces.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.listCollabSpaces.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.IncludeExcludeCollabSpaces, Me.CollabSpacesNames})
        Me.listCollabSpaces.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.listCollabSpaces.CheckBoxes = True
        Me.listCollabSpaces.FullRowSelect = True
        Me.listCollabSpaces.GridLines = True
        Me.listCollabSpaces.HideSelection = False
        Me.listCollabSpaces.Location = New System.Drawing.Point(10, 100)
        Me.listCollabSpaces.MultiSelect = False
        Me.listCollabSpaces.Name = "listCollabSpaces"
        Me.listCollabSpaces.Size = New System.Drawing.Size(509, 156)
        Me.listCollabSpaces.View = System.Windows.Forms.View.Details
        '
        'IncludeExcludeCollabSpaces
        '
        Me.IncludeExcludeCollabSpaces.Text = "Include"
        Me.IncludeExcludeCollabSpaces.Width = 80
        '
        'CollabSpacesNames
        '
        Me.CollabSpacesNames.Text = "Collaborative Spaces"
        Me.CollabSpacesNames.Width = 430
        '
        'UpButton
        '
        Me.UpButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UpButton.Location = New System.Drawing.Point(390, 60)
        Me.UpButton.Name = "UpButton"
        Me.UpButton.Size = New System.Drawing.Size(60, 25)
        Me.UpButton.TabIndex = 8
        Me.UpButton.Text = "Up"
        Me.UpButton.UseVisualStyleBackColor = True
        Me.UpButton.Enabled = False
        '
        'DownButton
        '
        Me.DownButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DownButton.Location = New System.Drawing.Point(460, 60)
        Me.DownButton.Name = "DownButton"
        Me.DownButton.Size = New System.Drawing.Size(60, 25)
        Me.DownButton.TabIndex = 9
        Me.DownButton.Text = "Down"
        Me.DownButton.UseVisualStyleBackColor = True
        Me.DownButton.Enabled = False
        '
        'tabCollaborationOptions
        '
        Me.tabCollaborationOptions.AttachedControl = Me.TabControlPanel18
        Me.tabCollaborationOptions.Name = "tabCollaborationOptions"
        Me.tabCollaborationOptions.Text = "Collaboration Options"
        '
        'ItemPanel1
        '
        '
        '
        '
        Me.ItemPanel1.BackgroundStyle.BackColor = System.Drawing.Color.White
        Me.ItemPanel1.BackgroundStyle.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ItemPanel1.BackgroundStyle.BorderBottomWidth = 1
        Me.ItemPanel1.BackgroundStyle.BorderColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.ItemPanel1.BackgroundStyle.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ItemPanel1.BackgroundStyle.BorderLeftWidth = 1
        Me.ItemPanel1.BackgroundStyle.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ItemPanel1.BackgroundStyle.BorderRightWidth = 1
        Me.ItemPanel1.BackgroundStyle.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ItemPanel1.BackgroundStyle.BorderTopWidth = 1
        Me.ItemPanel1.BackgroundStyle.Class = ""
        Me.ItemPanel1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemPanel1.ContainerControlProcessDialogKey = True
        Me.ItemPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ItemPanel1.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnGeneral, Me.btnIDFImport, Me.btnIDFExport, Me.btnPADSImport, Me.btnPADSExport, Me.btnProStep, Me.btnCollaborationOptions, Me.btnSolidWorks, Me.btnSWExport, Me.btnModels, Me.btnFeatures, Me.btnWarnings, Me.btnCompare, Me.btnLibrary, Me.btnThermal, Me.btnPDM, Me.btnDatabase, Me.btnResources})
        Me.ItemPanel1.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemPanel1.LicenseKey = "00000000-0000-0000-0000-000000000000"
        Me.ItemPanel1.Location = New System.Drawing.Point(0, 0)
        Me.ItemPanel1.Name = "ItemPanel1"
        Me.ItemPanel1.Size = New System.Drawing.Size(156, 592)
        Me.ItemPanel1.TabIndex = 46
        Me.ItemPanel1.Text = "ProStep EDMD"
        '
        'btnGeneral
        '
        Me.btnGeneral.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnGeneral.Checked = True
        Me.btnGeneral.ImagePaddingHorizontal = 16
        Me.btnGeneral.Name = "btnGeneral"
        Me.btnGeneral.OptionGroup = "options"
        Me.SuperTooltip1.SetSuperTooltip(Me.btnGeneral, New DevComponents.DotNetBar.SuperTooltipInfo("General Options", "", "View and change general options such as language and unit settings.", CType(resources.GetObject("btnGeneral.SuperTooltip"), System.Drawing.Image), Nothing, DevComponents.DotNetBar.eTooltipColor.Office2003))
        Me.btnGeneral.Text = "General"
        '
        'btnIDFImport
        '
        Me.btnIDFImport.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnIDFImport.ImagePaddingHorizontal = 16
        Me.btnIDFImport.Name = "btnIDFImport"
        Me.btnIDFImport.OptionGroup = "options"
        Me.SuperTooltip1.SetSuperTooltip(Me.btnIDFImport, New DevComponents.DotNetBar.SuperTooltipInfo("IDF Import Options", "", "View and change options affecting how IDF files are imported.", CType(resources.GetObject("btnIDFImport.SuperTooltip"), System.Drawing.Image), Nothing, DevComponents.DotNetBar.eTooltipColor.Office2003))
        Me.btnIDFImport.Text = "IDF Import"
        '
        'btnIDFExport
        '
        Me.btnIDFExport.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnIDFExport.ImagePaddingHorizontal = 16
        Me.btnIDFExport.Name = "btnIDFExport"
        Me.btnIDFExport.OptionGroup = "options"
        Me.SuperTooltip1.SetSuperTooltip(Me.btnIDFExport, New DevComponents.DotNetBar.SuperTooltipInfo("IDF Export Options", "", "View and change options affecting how IDF files are exported.", CType(resources.GetObject("btnIDFExport.SuperTooltip"), System.Drawing.Image), Nothing, DevComponents.DotNetBar.eTooltipColor.Office2003))
        Me.btnIDFExport.Text = "IDF Export"
        '
        'btnPADSImport
        '
        Me.btnPADSImport.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnPADSImport.ImagePaddingHorizontal = 16
        Me.btnPADSImport.Name = "btnPADSImport"
        Me.btnPADSImport.OptionGroup = "options"
        Me.SuperTooltip1.SetSuperTooltip(Me.btnPADSImport, New DevComponents.DotNetBar.SuperTooltipInfo("PADS Import Options", "", "View and change options affecting how PADS (*.asc) files are imported.", CType(resources.GetObject("btnPADSImport.SuperTooltip"), System.Drawing.Image), Nothing, DevComponents.DotNetBar.eTooltipColor.Office2003))
        Me.btnPADSImport.Text = "PADS Import"
        '
        'btnPADSExport
        '
        Me.btnPADSExport.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnPADSExport.ImagePaddingHorizontal = 16
        Me.btnPADSExport.Name = "btnPADSExport"
        Me.btnPADSExport.OptionGroup = "options"
        Me.SuperTooltip1.SetSuperTooltip(Me.btnPADSExport, New DevComponents.DotNetBar.SuperTooltipInfo("PADS Export Options", "", "View and change options affecting how PADS files are exported.", CType(resources.GetObject("btnPADSExport.SuperTooltip"), System.Drawing.Image), Nothing, DevComponents.DotNetBar.eTooltipColor.Office2003))
        Me.btnPADSExport.Text = "PADS Export"
        '
        'btnProStep
        '
        Me.btnProStep.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnProStep.ImagePaddingHorizontal = 16
        Me.btnProStep.Name = "btnProStep"
        Me.btnProStep.OptionGroup = "options"
        Me.SuperTooltip1.SetSuperTooltip(Me.btnProStep, New DevComponents.DotNetBar.SuperTooltipInfo("ProStep EDMD Options", "", "View and change options to determine how ProStep files are imported and exported" & _
                    " from CircuitWorks.", CType(resources.GetObject("btnProStep.SuperTooltip"), System.Drawing.Image), Nothing, DevComponents.DotNetBar.eTooltipColor.Office2003))
        Me.btnProStep.Text = "ProStep EDMD"
        '
        'btnCollaborationOptions
        '
        Me.btnCollaborationOptions.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnCollaborationOptions.ImagePaddingHorizontal = 16
        Me.btnCollaborationOptions.Name = "btnCollaborationOptions"
        Me.btnCollaborationOptions.OptionGroup = "options"
        Me.SuperTooltip1.SetSuperTooltip(Me.btnCollaborationOptions, New DevComponents.DotNetBar.SuperTooltipInfo("3DEXPERIENCE Collaboration Options", "", "View and Check Collaboration Options", CType(resources.GetObject("btnCollaborationOptions.SuperTooltip"), System.Drawing.Image), Nothing, DevComponents.DotNetBar.eTooltipColor.Office2003))
        Me.btnCollaborationOptions.Text = "Collaboration Options"
        '
        'btnSolidWorks
        '
        Me.btnSolidWorks.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnSolidWorks.ImagePaddingHorizontal = 16
        Me.btnSolidWorks.Name = "btnSolidWorks"
        Me.btnSolidWorks.OptionGroup = "options"
        Me.SuperTooltip1.SetSuperTooltip(Me.btnSolidWorks, New DevComponents.DotNetBar.SuperTooltipInfo("SolidWorks Import Options", "", "View and change options affecting how models are built in SolidWorks.", CType(resources.GetObject("btnSolidWorks.SuperTooltip"), System.Drawing.Image), Nothing, DevComponents.DotNetBar.eTooltipColor.Office2003))
        Me.btnSolidWorks.Text = "SolidWorks Import"
        '
        'btnSWExport
        '
        Me.btnSWExport.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnSWExport.ImagePaddingHorizontal = 16
        Me.btnSWExport.Name = "btnSWExport"
        Me.btnSWExport.OptionGroup = "options"
        Me.SuperTooltip1.SetSuperTooltip(Me.btnSWExport, New DevComponents.DotNetBar.SuperTooltipInfo("SolidWorks Export Options", "", "View and change options affecting how models are exported from SolidWorks.", CType(resources.GetObject("btnSWExport.SuperTooltip"), System.Drawing.Image), Nothing, DevComponents.DotNetBar.eTooltipColor.Office2003))
        Me.btnSWExport.Text = "SolidWorks Export"
        '
        'btnModels
        '
        Me.btnModels.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnModels.ImagePaddingHorizontal = 16
        Me.btnModels.Name = "btnModels"
        Me.btnModels.OptionGroup = "options"
        Me.SuperTooltip1.SetSuperTooltip(Me.btnModels, New DevComponents.DotNetBar.SuperTooltipInfo("Models Options", "", "View and change options that determine what models are called and where they are " & _
                    "saved.", CType(resources.GetObject("btnModels.SuperTooltip"), System.Drawing.Image), Nothing, DevComponents.DotNetBar.eTooltipColor.Office2003))
        Me.btnModels.Text = "Models"
        '
        'btnFeatures
        '
        Me.btnFeatures.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnFeatures.ImagePaddingHorizontal = 16
        Me.btnFeatures.Name = "btnFeatures"
        Me.btnFeatures.OptionGroup = "options"
        Me.SuperTooltip1.SetSuperTooltip(Me.btnFeatures, New DevComponents.DotNetBar.SuperTooltipInfo("Features Options", "", "View and change options affecting how features are named and colored in CAD and t" & _
                    "he Preview Image.", CType(resources.GetObject("btnFeatures.SuperTooltip"), System.Drawing.Image), Nothing, DevComponents.DotNetBar.eTooltipColor.Office2003))
        Me.btnFeatures.Text = "Features"
        '
        'btnWarnings
        '
        Me.btnWarnings.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnWarnings.ImagePaddingHorizontal = 16
        Me.btnWarnings.Name = "btnWarnings"
        Me.btnWarnings.OptionGroup = "options"
        Me.SuperTooltip1.SetSuperTooltip(Me.btnWarnings, New DevComponents.DotNetBar.SuperTooltipInfo("Warnings Options", "", "View and change options determining when the user is warned about potential proble" & _
                    "ms that could occur when building models.", CType(resources.GetObject("btnWarnings.SuperTooltip"), System.Drawing.Image), Nothing, DevComponents.DotNetBar.eTooltipColor.Office2003))
        Me.btnWarnings.Text = "Warnings"
        '
        'btnCompare
        '
        Me.btnCompare.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnCompare.ImagePaddingHorizontal = 16
        Me.btnCompare.Name = "btnCompare"
        Me.btnCompare.OptionGroup = "options"
        Me.SuperTooltip1.SetSuperTooltip(Me.btnCompare, New DevComponents.DotNetBar.SuperTooltipInfo("Compare Options", "", "View and change options determining how CircuitWorks compares two sets of ECAD da" & _
                    "ta.", CType(resources.GetObject("btnCompare.SuperTooltip"), System.Drawing.Image), Nothing, DevComponents.DotNetBar.eTooltipColor.Office2003))
    End Sub
End Class
