<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOverwrite
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOverwrite))
        Me.lblCaption = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.PanelEx1 = New DevComponents.DotNetBar.PanelEx()
        Me.pnlDontCopy = New System.Windows.Forms.Panel()
        Me.ctxRightClick2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.PreviewToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.lblCWX2 = New System.Windows.Forms.Label()
        Me.lblDontCopy = New System.Windows.Forms.Label()
        Me.lbldate2 = New System.Windows.Forms.Label()
        Me.lblNoFilesChanged = New System.Windows.Forms.Label()
        Me.lblSize2 = New System.Windows.Forms.Label()
        Me.pictExisting = New System.Windows.Forms.PictureBox()
        Me.lblDirectory2 = New System.Windows.Forms.Label()
        Me.lblFilename2 = New System.Windows.Forms.Label()
        Me.pnlCopy = New System.Windows.Forms.Panel()
        Me.ctxRightClick = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.PreviewInEDrawingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.lblCWX1 = New System.Windows.Forms.Label()
        Me.lblDate1 = New System.Windows.Forms.Label()
        Me.lblSize = New System.Windows.Forms.Label()
        Me.lblDirectory1 = New System.Windows.Forms.Label()
        Me.lblFilename1 = New System.Windows.Forms.Label()
        Me.lblCopy = New System.Windows.Forms.Label()
        Me.lblReplace = New System.Windows.Forms.Label()
        Me.pictNew = New System.Windows.Forms.PictureBox()
        Me.lblClickFile = New System.Windows.Forms.Label()
        Me.chkDontAskAgain = New System.Windows.Forms.CheckBox()
        Me.PanelEx1.SuspendLayout()
        Me.pnlDontCopy.SuspendLayout()
        Me.ctxRightClick2.SuspendLayout()
        CType(Me.pictExisting, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlCopy.SuspendLayout()
        Me.ctxRightClick.SuspendLayout()
        CType(Me.pictNew, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblCaption
        '
        Me.lblCaption.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCaption.AutoEllipsis = True
        Me.lblCaption.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCaption.ForeColor = System.Drawing.SystemColors.Desktop
        Me.lblCaption.Location = New System.Drawing.Point(12, 9)
        Me.lblCaption.Name = "lblCaption"
        Me.lblCaption.Size = New System.Drawing.Size(772, 27)
        Me.lblCaption.TabIndex = 0
        Me.lblCaption.Text = "There is already a file with the same name in this location."
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(752, 682)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 22)
        Me.btnCancel.TabIndex = 10
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'PanelEx1
        '
        Me.PanelEx1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelEx1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        '
        '
        '
        Me.PanelEx1.CanvasColor = System.Drawing.SystemColors.Window
        Me.PanelEx1.Controls.Add(Me.pnlDontCopy)
        Me.PanelEx1.Controls.Add(Me.pnlCopy)
        Me.PanelEx1.Controls.Add(Me.lblClickFile)
        Me.PanelEx1.Controls.Add(Me.lblCaption)
        Me.PanelEx1.Location = New System.Drawing.Point(0, 0)
        Me.PanelEx1.Name = "PanelEx1"
        Me.PanelEx1.Size = New System.Drawing.Size(844, 676)
        '
        '
        '
        Me.PanelEx1.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelEx1.Style.BackColor1.Color = System.Drawing.SystemColors.Window
        Me.PanelEx1.Style.BackColor2.Color = System.Drawing.SystemColors.Window
        Me.PanelEx1.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx1.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemText
        Me.PanelEx1.Style.GradientAngle = 90
        Me.PanelEx1.TabIndex = 12
        '
        'pnlDontCopy
        '
        Me.pnlDontCopy.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlDontCopy.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.pnlDontCopy.ContextMenuStrip = Me.ctxRightClick2
        Me.pnlDontCopy.Controls.Add(Me.lblCWX2)
        Me.pnlDontCopy.Controls.Add(Me.lblDontCopy)
        Me.pnlDontCopy.Controls.Add(Me.lbldate2)
        Me.pnlDontCopy.Controls.Add(Me.lblNoFilesChanged)
        Me.pnlDontCopy.Controls.Add(Me.lblSize2)
        Me.pnlDontCopy.Controls.Add(Me.pictExisting)
        Me.pnlDontCopy.Controls.Add(Me.lblDirectory2)
        Me.pnlDontCopy.Controls.Add(Me.lblFilename2)
        Me.pnlDontCopy.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pnlDontCopy.Location = New System.Drawing.Point(16, 358)
        Me.pnlDontCopy.Name = "pnlDontCopy"
        Me.pnlDontCopy.Size = New System.Drawing.Size(810, 279)
        Me.pnlDontCopy.TabIndex = 23
        '
        'ctxRightClick2
        '
        Me.ctxRightClick2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PreviewToolStripMenuItem2})
        Me.ctxRightClick2.Name = "ctxRightClick"
        Me.ctxRightClick2.Size = New System.Drawing.Size(187, 26)
        '
        'PreviewToolStripMenuItem2
        '
        Me.PreviewToolStripMenuItem2.Name = "PreviewToolStripMenuItem2"
        Me.PreviewToolStripMenuItem2.Size = New System.Drawing.Size(186, 22)
        Me.PreviewToolStripMenuItem2.Text = "Preview in eDrawings"
        '
        'lblCWX2
        '
        Me.lblCWX2.AutoSize = True
        Me.lblCWX2.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCWX2.Location = New System.Drawing.Point(283, 184)
        Me.lblCWX2.Name = "lblCWX2"
        Me.lblCWX2.Size = New System.Drawing.Size(183, 15)
        Me.lblCWX2.TabIndex = 37
        Me.lblCWX2.Text = "Has CWX coordinate system: %1"
        '
        'lblDontCopy
        '
        Me.lblDontCopy.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDontCopy.AutoEllipsis = True
        Me.lblDontCopy.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDontCopy.ForeColor = System.Drawing.SystemColors.Desktop
        Me.lblDontCopy.Location = New System.Drawing.Point(3, 2)
        Me.lblDontCopy.Name = "lblDontCopy"
        Me.lblDontCopy.Size = New System.Drawing.Size(789, 22)
        Me.lblDontCopy.TabIndex = 31
        Me.lblDontCopy.Text = "Don't copy"
        '
        'lbldate2
        '
        Me.lbldate2.AutoSize = True
        Me.lbldate2.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbldate2.Location = New System.Drawing.Point(282, 158)
        Me.lbldate2.Name = "lbldate2"
        Me.lbldate2.Size = New System.Drawing.Size(105, 15)
        Me.lbldate2.TabIndex = 36
        Me.lbldate2.Text = "Date modified: %1"
        '
        'lblNoFilesChanged
        '
        Me.lblNoFilesChanged.AutoSize = True
        Me.lblNoFilesChanged.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNoFilesChanged.Location = New System.Drawing.Point(4, 24)
        Me.lblNoFilesChanged.Name = "lblNoFilesChanged"
        Me.lblNoFilesChanged.Size = New System.Drawing.Size(354, 15)
        Me.lblNoFilesChanged.TabIndex = 32
        Me.lblNoFilesChanged.Text = "No files will be changed. Leave this file in the destination folder:"
        '
        'lblSize2
        '
        Me.lblSize2.AutoSize = True
        Me.lblSize2.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSize2.Location = New System.Drawing.Point(282, 133)
        Me.lblSize2.Name = "lblSize2"
        Me.lblSize2.Size = New System.Drawing.Size(50, 15)
        Me.lblSize2.TabIndex = 35
        Me.lblSize2.Text = "Size: %1"
        '
        'pictExisting
        '
        Me.pictExisting.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pictExisting.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pictExisting.ContextMenuStrip = Me.ctxRightClick2
        Me.pictExisting.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pictExisting.Location = New System.Drawing.Point(7, 48)
        Me.pictExisting.Name = "pictExisting"
        Me.pictExisting.Size = New System.Drawing.Size(231, 220)
        Me.pictExisting.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pictExisting.TabIndex = 30
        Me.pictExisting.TabStop = False
        '
        'lblDirectory2
        '
        Me.lblDirectory2.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDirectory2.ForeColor = System.Drawing.SystemColors.Desktop
        Me.lblDirectory2.Location = New System.Drawing.Point(282, 77)
        Me.lblDirectory2.Name = "lblDirectory2"
        Me.lblDirectory2.Size = New System.Drawing.Size(510, 50)
        Me.lblDirectory2.TabIndex = 34
        Me.lblDirectory2.Text = "%1"
        '
        'lblFilename2
        '
        Me.lblFilename2.AutoSize = True
        Me.lblFilename2.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFilename2.Location = New System.Drawing.Point(282, 52)
        Me.lblFilename2.Name = "lblFilename2"
        Me.lblFilename2.Size = New System.Drawing.Size(23, 15)
        Me.lblFilename2.TabIndex = 33
        Me.lblFilename2.Text = "%1"
        '
        'pnlCopy
        '
        Me.pnlCopy.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlCopy.BackgroundImage = CType(resources.GetObject("pnlCopy.BackgroundImage"), System.Drawing.Image)
        Me.pnlCopy.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.pnlCopy.ContextMenuStrip = Me.ctxRightClick
        Me.pnlCopy.Controls.Add(Me.lblCWX1)
        Me.pnlCopy.Controls.Add(Me.lblDate1)
        Me.pnlCopy.Controls.Add(Me.lblSize)
        Me.pnlCopy.Controls.Add(Me.lblDirectory1)
        Me.pnlCopy.Controls.Add(Me.lblFilename1)
        Me.pnlCopy.Controls.Add(Me.lblCopy)
        Me.pnlCopy.Controls.Add(Me.lblReplace)
        Me.pnlCopy.Controls.Add(Me.pictNew)
        Me.pnlCopy.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pnlCopy.Location = New System.Drawing.Point(16, 63)
        Me.pnlCopy.Name = "pnlCopy"
        Me.pnlCopy.Size = New System.Drawing.Size(810, 279)
        Me.pnlCopy.TabIndex = 22
        '
        'ctxRightClick
        '
        Me.ctxRightClick.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PreviewInEDrawingsToolStripMenuItem})
        Me.ctxRightClick.Name = "ctxRightClick"
        Me.ctxRightClick.Size = New System.Drawing.Size(187, 26)
        '
        'PreviewInEDrawingsToolStripMenuItem
        '
        Me.PreviewInEDrawingsToolStripMenuItem.Name = "PreviewInEDrawingsToolStripMenuItem"
        Me.PreviewInEDrawingsToolStripMenuItem.Size = New System.Drawing.Size(186, 22)
        Me.PreviewInEDrawingsToolStripMenuItem.Text = "Preview in eDrawings"
        '
        'lblCWX1
        '
        Me.lblCWX1.AutoSize = True
        Me.lblCWX1.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCWX1.Location = New System.Drawing.Point(283, 172)
        Me.lblCWX1.Name = "lblCWX1"
        Me.lblCWX1.Size = New System.Drawing.Size(183, 15)
        Me.lblCWX1.TabIndex = 32
        Me.lblCWX1.Text = "Has CWX coordinate system: %1"
        '
        'lblDate1
        '
        Me.lblDate1.AutoSize = True
        Me.lblDate1.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDate1.Location = New System.Drawing.Point(282, 146)
        Me.lblDate1.Name = "lblDate1"
        Me.lblDate1.Size = New System.Drawing.Size(105, 15)
        Me.lblDate1.TabIndex = 31
        Me.lblDate1.Text = "Date modified: %1"
        '
        'lblSize
        '
        Me.lblSize.AutoSize = True
        Me.lblSize.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSize.Location = New System.Drawing.Point(282, 121)
        Me.lblSize.Name = "lblSize"
        Me.lblSize.Size = New System.Drawing.Size(50, 15)
        Me.lblSize.TabIndex = 30
        Me.lblSize.Text = "Size: %1"
        '
        'lblDirectory1
        '
        Me.lblDirectory1.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDirectory1.ForeColor = System.Drawing.SystemColors.Desktop
        Me.lblDirectory1.Location = New System.Drawing.Point(282, 72)
        Me.lblDirectory1.Name = "lblDirectory1"
        Me.lblDirectory1.Size = New System.Drawing.Size(510, 49)
        Me.lblDirectory1.TabIndex = 29
        Me.lblDirectory1.Text = "%1"
        '
        'lblFilename1
        '
        Me.lblFilename1.AutoSize = True
        Me.lblFilename1.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFilename1.Location = New System.Drawing.Point(282, 47)
        Me.lblFilename1.Name = "lblFilename1"
        Me.lblFilename1.Size = New System.Drawing.Size(23, 15)
        Me.lblFilename1.TabIndex = 28
        Me.lblFilename1.Text = "%1"
        '
        'lblCopy
        '
        Me.lblCopy.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCopy.AutoEllipsis = True
        Me.lblCopy.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCopy.ForeColor = System.Drawing.SystemColors.Desktop
        Me.lblCopy.Location = New System.Drawing.Point(3, 2)
        Me.lblCopy.Name = "lblCopy"
        Me.lblCopy.Size = New System.Drawing.Size(789, 22)
        Me.lblCopy.TabIndex = 26
        Me.lblCopy.Text = "Copy and Replace"
        '
        'lblReplace
        '
        Me.lblReplace.AutoSize = True
        Me.lblReplace.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReplace.Location = New System.Drawing.Point(4, 24)
        Me.lblReplace.Name = "lblReplace"
        Me.lblReplace.Size = New System.Drawing.Size(384, 15)
        Me.lblReplace.TabIndex = 27
        Me.lblReplace.Text = "Replace the file in the destination folder with the file you are copying:"
        '
        'pictNew
        '
        Me.pictNew.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pictNew.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pictNew.ContextMenuStrip = Me.ctxRightClick
        Me.pictNew.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pictNew.Location = New System.Drawing.Point(7, 47)
        Me.pictNew.Name = "pictNew"
        Me.pictNew.Size = New System.Drawing.Size(231, 221)
        Me.pictNew.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pictNew.TabIndex = 25
        Me.pictNew.TabStop = False
        '
        'lblClickFile
        '
        Me.lblClickFile.AutoSize = True
        Me.lblClickFile.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblClickFile.Location = New System.Drawing.Point(13, 36)
        Me.lblClickFile.Name = "lblClickFile"
        Me.lblClickFile.Size = New System.Drawing.Size(169, 15)
        Me.lblClickFile.TabIndex = 17
        Me.lblClickFile.Text = "Click the file you want to keep"
        '
        'chkDontAskAgain
        '
        Me.chkDontAskAgain.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkDontAskAgain.AutoSize = True
        Me.chkDontAskAgain.Location = New System.Drawing.Point(12, 683)
        Me.chkDontAskAgain.Name = "chkDontAskAgain"
        Me.chkDontAskAgain.Size = New System.Drawing.Size(77, 17)
        Me.chkDontAskAgain.TabIndex = 3
        Me.chkDontAskAgain.Text = "Apply to all"
        Me.chkDontAskAgain.UseVisualStyleBackColor = True
        '
        'frmOverwrite
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.MenuBar
        Me.ClientSize = New System.Drawing.Size(844, 712)
        Me.Controls.Add(Me.chkDontAskAgain)
        Me.Controls.Add(Me.PanelEx1)
        Me.Controls.Add(Me.btnCancel)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOverwrite"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Duplicate component found"
        Me.PanelEx1.ResumeLayout(False)
        Me.PanelEx1.PerformLayout()
        Me.pnlDontCopy.ResumeLayout(False)
        Me.pnlDontCopy.PerformLayout()
        Me.ctxRightClick2.ResumeLayout(False)
        CType(Me.pictExisting, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlCopy.ResumeLayout(False)
        Me.pnlCopy.PerformLayout()
        Me.ctxRightClick.ResumeLayout(False)
        CType(Me.pictNew, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblCaption As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents chkDontAskAgain As System.Windows.Forms.CheckBox
    Private WithEvents PanelEx1 As DevComponents.DotNetBar.PanelEx
    Friend WithEvents lblClickFile As System.Windows.Forms.Label
    Friend WithEvents ctxRightClick As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents PreviewInEDrawingsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ctxRightClick2 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents PreviewToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pnlDontCopy As System.Windows.Forms.Panel
    Friend WithEvents lblCWX2 As System.Windows.Forms.Label
    Friend WithEvents lblDontCopy As System.Windows.Forms.Label
    Friend WithEvents lbldate2 As System.Windows.Forms.Label
    Friend WithEvents lblNoFilesChanged As System.Windows.Forms.Label
    Friend WithEvents lblSize2 As System.Windows.Forms.Label
    Friend WithEvents pictExisting As System.Windows.Forms.PictureBox
    Friend WithEvents lblDirectory2 As System.Windows.Forms.Label
    Friend WithEvents lblFilename2 As System.Windows.Forms.Label
    Friend WithEvents pnlCopy As System.Windows.Forms.Panel
    Friend WithEvents lblCWX1 As System.Windows.Forms.Label
    Friend WithEvents lblDate1 As System.Windows.Forms.Label
    Friend WithEvents lblSize As System.Windows.Forms.Label
    Friend WithEvents lblDirectory1 As System.Windows.Forms.Label
    Friend WithEvents lblFilename1 As System.Windows.Forms.Label
    Friend WithEvents lblCopy As System.Windows.Forms.Label
    Friend WithEvents lblReplace As System.Windows.Forms.Label
    Friend WithEvents pictNew As System.Windows.Forms.PictureBox
End Class
