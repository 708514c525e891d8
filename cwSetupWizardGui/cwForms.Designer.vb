<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFileNotFound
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFileNotFound))
        Me.pnlAll = New System.Windows.Forms.Panel
        Me.pnlTop = New System.Windows.Forms.Panel
        Me.pnlBottom = New System.Windows.Forms.Panel
        Me.chkDontAskAgain = New System.Windows.Forms.CheckBox
        Me.btnYes = New System.Windows.Forms.Button
        Me.lblCaption = New System.Windows.Forms.Label
        Me.picInfo = New System.Windows.Forms.PictureBox
        Me.btnNo = New System.Windows.Forms.Button
        Me.pnlAll.SuspendLayout()
        Me.pnlTop.SuspendLayout()
        Me.pnlBottom.SuspendLayout()
        CType(Me.picInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlAll
        '
        Me.pnlAll.Controls.Add(Me.pnlBottom)
        Me.pnlAll.Controls.Add(Me.pnlTop)
        Me.pnlAll.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlAll.Location = New System.Drawing.Point(0, 0)
        Me.pnlAll.Name = "pnlAll"
        Me.pnlAll.Size = New System.Drawing.Size(482, 153)
        Me.pnlAll.TabIndex = 0
        '
        'pnlTop
        '
        Me.pnlTop.Controls.Add(Me.picInfo)
        Me.pnlTop.Controls.Add(Me.lblCaption)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(482, 107)
        Me.pnlTop.TabIndex = 0
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.btnNo)
        Me.pnlBottom.Controls.Add(Me.chkDontAskAgain)
        Me.pnlBottom.Controls.Add(Me.btnYes)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlBottom.Location = New System.Drawing.Point(0, 107)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(482, 46)
        Me.pnlBottom.TabIndex = 1
        '
        'chkDontAskAgain
        '
        Me.chkDontAskAgain.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkDontAskAgain.AutoSize = True
        Me.chkDontAskAgain.Location = New System.Drawing.Point(12, 16)
        Me.chkDontAskAgain.Name = "chkDontAskAgain"
        Me.chkDontAskAgain.Size = New System.Drawing.Size(77, 17)
        Me.chkDontAskAgain.TabIndex = 11
        Me.chkDontAskAgain.Text = "Apply to all"
        Me.chkDontAskAgain.UseVisualStyleBackColor = True
        '
        'btnYes
        '
        Me.btnYes.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnYes.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnYes.Location = New System.Drawing.Point(304, 12)
        Me.btnYes.Name = "btnYes"
        Me.btnYes.Size = New System.Drawing.Size(80, 22)
        Me.btnYes.TabIndex = 12
        Me.btnYes.Text = "&Yes"
        Me.btnYes.UseVisualStyleBackColor = True
        '
        'lblCaption
        '
        Me.lblCaption.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCaption.AutoEllipsis = True
        Me.lblCaption.Location = New System.Drawing.Point(44, 9)
        Me.lblCaption.Name = "lblCaption"
        Me.lblCaption.Size = New System.Drawing.Size(426, 89)
        Me.lblCaption.TabIndex = 1
        Me.lblCaption.Text = "The file %1 for the component %2 does not exist.  Do you want to copy the compone" & _
            "nt anyway?"
        '
        'picInfo
        '
        Me.picInfo.Image = CType(resources.GetObject("picInfo.Image"), System.Drawing.Image)
        Me.picInfo.Location = New System.Drawing.Point(12, 12)
        Me.picInfo.Name = "picInfo"
        Me.picInfo.Size = New System.Drawing.Size(26, 26)
        Me.picInfo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picInfo.TabIndex = 2
        Me.picInfo.TabStop = False
        '
        'btnNo
        '
        Me.btnNo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNo.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnNo.Location = New System.Drawing.Point(390, 12)
        Me.btnNo.Name = "btnNo"
        Me.btnNo.Size = New System.Drawing.Size(80, 22)
        Me.btnNo.TabIndex = 13
        Me.btnNo.Text = "&No"
        Me.btnNo.UseVisualStyleBackColor = True
        '
        'frmFileNotFound
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(482, 153)
        Me.ControlBox = False
        Me.Controls.Add(Me.pnlAll)
        Me.Name = "frmFileNotFound"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "File not found"
        Me.pnlAll.ResumeLayout(False)
        Me.pnlTop.ResumeLayout(False)
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlBottom.PerformLayout()
        CType(Me.picInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlAll As System.Windows.Forms.Panel
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents chkDontAskAgain As System.Windows.Forms.CheckBox
    Friend WithEvents btnYes As System.Windows.Forms.Button
    Friend WithEvents lblCaption As System.Windows.Forms.Label
    Friend WithEvents picInfo As System.Windows.Forms.PictureBox
    Friend WithEvents btnNo As System.Windows.Forms.Button
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCopyLibrary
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
        Me.gbExisting = New System.Windows.Forms.GroupBox
        Me.rdoCopyOverwrite = New System.Windows.Forms.RadioButton
        Me.rdoChangeLocation = New System.Windows.Forms.RadioButton
        Me.lblExistingLibrary = New System.Windows.Forms.Label
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.gbExisting.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbExisting
        '
        Me.gbExisting.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbExisting.BackColor = System.Drawing.Color.Transparent
        Me.gbExisting.Controls.Add(Me.rdoCopyOverwrite)
        Me.gbExisting.Controls.Add(Me.rdoChangeLocation)
        Me.gbExisting.Location = New System.Drawing.Point(13, 60)
        Me.gbExisting.Name = "gbExisting"
        Me.gbExisting.Size = New System.Drawing.Size(571, 112)
        Me.gbExisting.TabIndex = 59
        Me.gbExisting.TabStop = False
        '
        'rdoCopyOverwrite
        '
        Me.rdoCopyOverwrite.AutoSize = True
        Me.rdoCopyOverwrite.Location = New System.Drawing.Point(27, 19)
        Me.rdoCopyOverwrite.Name = "rdoCopyOverwrite"
        Me.rdoCopyOverwrite.Size = New System.Drawing.Size(218, 17)
        Me.rdoCopyOverwrite.TabIndex = 53
        Me.rdoCopyOverwrite.TabStop = True
        Me.rdoCopyOverwrite.Text = "Copy components to new library location."
        Me.rdoCopyOverwrite.UseVisualStyleBackColor = True
        '
        'rdoChangeLocation
        '
        Me.rdoChangeLocation.AutoSize = True
        Me.rdoChangeLocation.Location = New System.Drawing.Point(27, 49)
        Me.rdoChangeLocation.Name = "rdoChangeLocation"
        Me.rdoChangeLocation.Size = New System.Drawing.Size(157, 17)
        Me.rdoChangeLocation.TabIndex = 55
        Me.rdoChangeLocation.TabStop = True
        Me.rdoChangeLocation.Text = "Change library location only."
        Me.rdoChangeLocation.UseVisualStyleBackColor = True
        '
        'lblExistingLibrary
        '
        Me.lblExistingLibrary.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblExistingLibrary.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExistingLibrary.ForeColor = System.Drawing.Color.Black
        Me.lblExistingLibrary.Location = New System.Drawing.Point(13, 13)
        Me.lblExistingLibrary.Name = "lblExistingLibrary"
        Me.lblExistingLibrary.Size = New System.Drawing.Size(778, 38)
        Me.lblExistingLibrary.TabIndex = 52
        Me.lblExistingLibrary.Text = "An existing library was detected in '%1'. One of the following options must be se" & _
            "lected before the wizard can continue:"
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(428, 11)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 60
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(509, 11)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 61
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.gbExisting)
        Me.Panel1.Controls.Add(Me.lblExistingLibrary)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(596, 239)
        Me.Panel1.TabIndex = 62
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.btnOK)
        Me.Panel2.Controls.Add(Me.btnCancel)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 193)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(596, 46)
        Me.Panel2.TabIndex = 63
        '
        'frmCopyLibrary
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(596, 239)
        Me.ControlBox = False
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmCopyLibrary"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Existing library detected"
        Me.gbExisting.ResumeLayout(False)
        Me.gbExisting.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents gbExisting As System.Windows.Forms.GroupBox
    Friend WithEvents lblExistingLibrary As System.Windows.Forms.Label
    Friend WithEvents rdoCopyOverwrite As System.Windows.Forms.RadioButton
    Friend WithEvents rdoChangeLocation As System.Windows.Forms.RadioButton
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
End Class
