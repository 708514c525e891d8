Imports System.Windows.Forms

Partial Class frmOptions
    Inherits DevComponents.DotNetBar.Office2007Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart5()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOptions))
        Me.btnCompare.Text = "Compare"
        Me.btnLibrary.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnLibrary.ImagePaddingHorizontal = 16
        Me.btnLibrary.Name = "btnLibrary"
        Me.btnLibrary.OptionGroup = "options"
        Me.SuperTooltip1.SetSuperTooltip(Me.btnLibrary, New DevComponents.DotNetBar.SuperTooltipInfo("Library Options", "", "View and change options determining how components are matched in the library.", CType(resources.GetObject("btnLibrary.SuperTooltip"), System.Drawing.Image), Nothing, DevComponents.DotNetBar.eTooltipColor.Lime))
        Me.btnLibrary.Text = "Library"
        '
        'btnThermal
        '
        Me.btnThermal.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnThermal.ImagePaddingHorizontal = 16
        Me.btnThermal.Name = "btnThermal"
        Me.btnThermal.OptionGroup = "options"
        Me.btnThermal.Text = "Thermal Properties"
        '
        'btnPDM
        '
        Me.btnPDM.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnPDM.ImagePaddingHorizontal = 16
        Me.btnPDM.Name = "btnPDM"
        Me.btnPDM.OptionGroup = "options"
        Me.btnPDM.Text = "PDM"
        '
        'btnDatabase
        '
        Me.btnDatabase.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnDatabase.ImagePaddingHorizontal = 16
        Me.btnDatabase.Name = "btnDatabase"
        Me.btnDatabase.OptionGroup = "options"
        Me.SuperTooltip1.SetSuperTooltip(Me.btnDatabase, New DevComponents.DotNetBar.SuperTooltipInfo("Database Options", "", "View and change Database configuration options.", CType(resources.GetObject("btnDatabase.SuperTooltip"), System.Drawing.Image), Nothing, DevComponents.DotNetBar.eTooltipColor.Lime))
        Me.btnDatabase.Text = "Database"
        '
        'btnResources
        '
        Me.btnResources.BeginGroup = True
        Me.btnResources.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnResources.ImagePaddingHorizontal = 16
        Me.btnResources.Name = "btnResources"
        Me.btnResources.OptionGroup = "options"
        Me.SuperTooltip1.SetSuperTooltip(Me.btnResources, New DevComponents.DotNetBar.SuperTooltipInfo("Resources", "", "View system information about this version of CircuitWorks.", CType(resources.GetObject("btnResources.SuperTooltip"), System.Drawing.Image), Nothing, DevComponents.DotNetBar.eTooltipColor.Lime))
        Me.btnResources.Text = "Resources"
        '
        'btnResetAll
        '
        Me.btnResetAll.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnResetAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnResetAll.CallBasePaintBackground = True
        Me.btnResetAll.Location = New System.Drawing.Point(3, 642)
        Me.btnResetAll.Name = "btnResetAll"
        Me.btnResetAll.Size = New System.Drawing.Size(90, 25)
        Me.btnResetAll.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnReset, Me.btnResetFolders, Me.btnResetFeatures, Me.btnResetThermalProperties})
        Me.btnResetAll.TabIndex = 47
        Me.btnResetAll.Text = "Reset..."
        '
        'btnReset
        '
        Me.btnReset.GlobalItem = False
        Me.btnReset.Name = "btnReset"
        Me.btnReset.Text = "Reset All Options..."
        '
        'btnResetFolders
        '
        Me.btnResetFolders.GlobalItem = False
        Me.btnResetFolders.Name = "btnResetFolders"
        Me.btnResetFolders.Text = "Reset Folder Schemes..."
        '
        'btnResetFeatures
        '
        Me.btnResetFeatures.GlobalItem = False
        Me.btnResetFeatures.Name = "btnResetFeatures"
        Me.btnResetFeatures.Text = "Reset Colors and Features..."
        '
        'btnResetThermalProperties
        '
        Me.btnResetThermalProperties.Name = "btnResetThermalProperties"
        Me.btnResetThermalProperties.Text = "Reset Thermal Properties..."
        '
        'btnSettings
        '
        Me.btnSettings.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnSettings.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSettings.Location = New System.Drawing.Point(120, 642)
        Me.btnSettings.Name = "btnSettings"
        Me.btnSettings.Size = New System.Drawing.Size(90, 25)
        Me.btnSettings.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnLoadSettings, Me.btnSaveSettings})
        Me.btnSettings.TabIndex = 49
        Me.btnSettings.Text = "Settings"
        '
        'btnLoadSettings
        '
        Me.btnLoadSettings.GlobalItem = False
        Me.btnLoadSettings.Name = "btnLoadSettings"
        Me.btnLoadSettings.Text = "Load Settings"
        '
        'btnSaveSettings
        '
        Me.btnSaveSettings.GlobalItem = False
        Me.btnSaveSettings.Name = "btnSaveSettings"
        Me.btnSaveSettings.Text = "Save Settings"
        '
        'SuperTooltip1
        '
        Me.SuperTooltip1.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.SuperTooltip1.PositionBelowControl = False
        Me.SuperTooltip1.DefaultFont = New System.Drawing.Font("Segoe UI", 9.0!)
        '
        'PanelOverall
        '
        Me.PanelOverall.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelOverall.Controls.Add(Me.PanelRight)
        Me.PanelOverall.Controls.Add(Me.PanelLeft)
        Me.PanelOverall.Location = New System.Drawing.Point(0, 4)
        Me.PanelOverall.Name = "PanelOverall"
        Me.PanelOverall.Size = New System.Drawing.Size(701, 626)
        Me.PanelOverall.TabIndex = 48
        '
        'PanelRight
        '
        Me.PanelRight.Controls.Add(Me.TabControl)
        Me.PanelRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelRight.Location = New System.Drawing.Point(159, 0)
        Me.PanelRight.Name = "PanelRight"
        Me.PanelRight.Size = New System.Drawing.Size(542, 626)
        Me.PanelRight.TabIndex = 1
        '
        'PanelLeft
        '
        Me.PanelLeft.Controls.Add(Me.ItemPanel1)
        Me.PanelLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.PanelLeft.Location = New System.Drawing.Point(0, 0)
        Me.PanelLeft.Name = "PanelLeft"
        Me.PanelLeft.Padding = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.PanelLeft.Size = New System.Drawing.Size(159, 626)
        Me.PanelLeft.TabIndex = 0
        '
        'OpenFile_CW_lite
        '
        Me.OpenFile_CW_lite.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OpenFile_CW_lite.AutoEllipsis = True
        Me.OpenFile_CW_lite.BackColor = System.Drawing.Color.Transparent
        Me.OpenFile_CW_lite.Location = New System.Drawing.Point(15, 70)
        Me.OpenFile_CW_lite.Name = "OpenFile_CW_lite"
        Me.OpenFile_CW_lite.Size = New System.Drawing.Size(502, 21)
        Me.OpenFile_CW_lite.TabIndex = 15
        Me.OpenFile_CW_lite.Text = "Open files in CircuitWorks Lite"
        Me.OpenFile_CW_lite.UseVisualStyleBackColor = False
        '
        'chkApplyFilters
        '
        Me.chkApplyFilters.AutoEllipsis = True
        Me.chkApplyFilters.BackColor = System.Drawing.Color.Transparent
        Me.chkApplyFilters.AutoSize = True
        Me.chkApplyFilters.Location = New System.Drawing.Point(15, 21)
        Me.chkApplyFilters.Name = "chkApplyFilters"
        Me.chkApplyFilters.Size = New System.Drawing.Size(200, 20)
        Me.chkApplyFilters.TabIndex = 0
        Me.chkApplyFilters.Text = "Apply filters on opening file"
        '
        'lblFiltersFile
        '
        Me.lblFiltersFile.AutoEllipsis = True
        Me.lblFiltersFile.BackColor = System.Drawing.Color.Transparent
        Me.lblFiltersFile.Location = New System.Drawing.Point(15, 43)
        Me.lblFiltersFile.Name = "lblFiltersFile"
        Me.lblFiltersFile.Size = New System.Drawing.Size(105, 21)
        Me.lblFiltersFile.TabIndex = 1
        Me.lblFiltersFile.Text = "Filters File:"
        Me.lblFiltersFile.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtFiltersFileLocation
        '
        Me.txtFiltersFileLocation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFiltersFileLocation.Location = New System.Drawing.Point(103, 42)
        Me.txtFiltersFileLocation.Name = "txtFiltersFileLocation"
        Me.txtFiltersFileLocation.Enabled = False
        Me.txtFiltersFileLocation.Size = New System.Drawing.Size(393, 20)
        Me.txtFiltersFileLocation.TabIndex = 2
        '
        'btnBrowseFiltersFile
        '
        Me.btnBrowseFiltersFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBrowseFiltersFile.Location = New System.Drawing.Point(497, 40)
        Me.btnBrowseFiltersFile.TabIndex = 3
        '
        'frmOptions
        '
        Me.ClientSize = New System.Drawing.Size(701, 676)
        Me.Controls.Add(Me.PanelOverall)
        Me.Controls.Add(Me.btnResetAll)
        Me.Controls.Add(Me.btnSettings)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.DoubleBuffered = True
        Me.HelpButton = True
        Me.ShowIcon = False
        Me.MaximizeBox = False
        Me.MinimumSize = New System.Drawing.Size(618, 680)
        Me.Name = "frmOptions"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "CircuitWorks Options"
        CType(Me.TabControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl.ResumeLayout(False)
        Me.TabControlPanel16.ResumeLayout(False)
        Me.TabControlPanel16.PerformLayout()
        Me.gpChangeFiles.ResumeLayout(False)
        Me.gpFileFormat.ResumeLayout(False)
        Me.TabControlPanel15.ResumeLayout(False)
        Me.TabControlPanel4.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.pnlSQLInstructions.ResumeLayout(False)
        Me.pnlSQLInstructions.PerformLayout()
        CType(Me.picInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControlPanel1.ResumeLayout(False)
        Me.gpSetup.ResumeLayout(False)
        Me.gbGeneral.ResumeLayout(False)
        Me.gbFilters.ResumeLayout(False)
        Me.gbPreview.ResumeLayout(False)
        Me.gpTree.ResumeLayout(False)
        Me.TabControlPanel10.ResumeLayout(False)
        Me.TabControlPanel10.PerformLayout()
        Me.TabControlPanel8.ResumeLayout(False)
        Me.gpAbout.ResumeLayout(False)
        Me.TabControlPanel11.ResumeLayout(False)
        Me.gbExportWizard.ResumeLayout(False)
        Me.gbExportWizard.PerformLayout()
        Me.gbExport.ResumeLayout(False)
        Me.gbFacePrompt.ResumeLayout(False)
        Me.TabControlPanel2.ResumeLayout(False)
        Me.TabControlPanel2.PerformLayout()
        Me.gpConductiveLayers.ResumeLayout(False)
        Me.TabControlPanel6.ResumeLayout(False)
        Me.gbOrientation.ResumeLayout(False)
        Me.gbOrientation.PerformLayout()
        CType(Me.pbOrientation, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbFolders.ResumeLayout(False)
        Me.gbFolders.PerformLayout()
        Me.gbAdminFileName.ResumeLayout(False)
        Me.gbAdminFileName.PerformLayout()
        Me.gbNameNewParts.ResumeLayout(False)
        Me.gbNameNewParts.PerformLayout()
        Me.TabControlPanel5.ResumeLayout(False)
        Me.PanelColour.ResumeLayout(False)
        Me.gpPreview.ResumeLayout(False)
        CType(Me.pbPreviewColour, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gpColour.ResumeLayout(False)
        Me.gpModel.ResumeLayout(False)
        Me.gpModel.PerformLayout()
        CType(Me.pbModelColour, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControlPanel9.ResumeLayout(False)
        Me.TabControlPanel9.PerformLayout()
        Me.TabControlPanel3.ResumeLayout(False)
        Me.gpHoleExport.ResumeLayout(False)
        Me.gpGeneral.ResumeLayout(False)
        Me.TabControlPanel12.ResumeLayout(False)
        Me.gpIDFEncode.ResumeLayout(False)
        Me.gbRotations.ResumeLayout(False)
        Me.TabControlPanel13.ResumeLayout(False)
        Me.TabControlPanel13.PerformLayout()
        Me.gpPADSEncode.ResumeLayout(False)
        Me.TabControlPanel14.ResumeLayout(False)
        Me.TabControlPanel14.PerformLayout()
        Me.TabControlPanel7.ResumeLayout(False)
        Me.gpProgressOptions.ResumeLayout(False)
        Me.gbPrompt.ResumeLayout(False)
        Me.gbWarnings.ResumeLayout(False)
        Me.gbWarnings.PerformLayout()
        Me.TabControlPanel17.ResumeLayout(False)
        Me.TabControlPanel17.PerformLayout()
        Me.TabControlPanel18.ResumeLayout(False)
        Me.gbCollaborativeSpaces.ResumeLayout(False)
        Me.PanelOverall.ResumeLayout(False)
        Me.PanelRight.ResumeLayout(False)
        Me.PanelLeft.ResumeLayout(False)
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ResumeLayout(False)

    End Sub

End Class
