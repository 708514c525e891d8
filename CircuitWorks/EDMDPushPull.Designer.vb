<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EDMDPushPull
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
        Me.gb3dexperience = New System.Windows.Forms.GroupBox()
        Me.lblCollaborator = New System.Windows.Forms.Label()
        Me.txtUserName = New System.Windows.Forms.TextBox()
        Me.lblComments = New System.Windows.Forms.Label()
        Me.txtComments = New System.Windows.Forms.TextBox()
        Me.gbReadyToSendChange = New System.Windows.Forms.GroupBox()
        Me.btnClearText = New System.Windows.Forms.Button()
        Me.btnSearchUser = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblBaselined = New System.Windows.Forms.Label()
        Me.gb3dexperience.SuspendLayout()
        Me.gbReadyToSendChange.SuspendLayout()
        Me.SuspendLayout()
        'gb3dexperience
        Me.gb3dexperience.Controls.Add(Me.lblBaselined)
        Me.gb3dexperience.Location = New System.Drawing.Point(8, 8)
        Me.gb3dexperience.Name = "gb3dexperience"
        Me.gb3dexperience.Size = New System.Drawing.Size(331, 63)
        Me.gb3dexperience.TabIndex = 4
        Me.gb3dexperience.TabStop = False
        Me.gb3dexperience.Text = "3DEXPERIENCE"
        'lblCollaborator
        Me.lblCollaborator.Location = New System.Drawing.Point(4, 19)
        Me.lblCollaborator.Name = "lblCollaborator"
        Me.lblCollaborator.Size = New System.Drawing.Size(78, 24)
        Me.lblCollaborator.TabIndex = 5
        Me.lblCollaborator.Text = "Collaborator :"
        Me.lblCollaborator.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'txtUserName
        Me.txtUserName.Location = New System.Drawing.Point(87, 23)
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.Size = New System.Drawing.Size(216, 20)
        Me.txtUserName.TabIndex = 6
        'lblComments
        Me.lblComments.Location = New System.Drawing.Point(4, 52)
        Me.lblComments.Name = "lblComments"
        Me.lblComments.Size = New System.Drawing.Size(82, 27)
        Me.lblComments.TabIndex = 8
        Me.lblComments.Text = "Comments :"
        Me.lblComments.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'txtComments
        Me.txtComments.Location = New System.Drawing.Point(7, 82)
        Me.txtComments.Multiline = True
        Me.txtComments.Name = "txtComments"
        Me.txtComments.Size = New System.Drawing.Size(316, 76)
        Me.txtComments.TabIndex = 9
        'gbReadyToSendChange
        Me.gbReadyToSendChange.Controls.Add(Me.btnClearText)
        Me.gbReadyToSendChange.Controls.Add(Me.txtComments)
        Me.gbReadyToSendChange.Controls.Add(Me.lblComments)
        Me.gbReadyToSendChange.Controls.Add(Me.btnSearchUser)
        Me.gbReadyToSendChange.Controls.Add(Me.txtUserName)
        Me.gbReadyToSendChange.Controls.Add(Me.lblCollaborator)
        Me.gbReadyToSendChange.Location = New System.Drawing.Point(8, 78)
        Me.gbReadyToSendChange.Name = "gbReadyToSendChange"
        Me.gbReadyToSendChange.Size = New System.Drawing.Size(329, 166)
        Me.gbReadyToSendChange.TabIndex = 10
        Me.gbReadyToSendChange.TabStop = False
        Me.gbReadyToSendChange.Text = "Ready to send change"
        'btnClearText
        Me.btnClearText.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.btnClearText.FlatAppearance.BorderSize = 0
        Me.btnClearText.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClearText.Image = My.Resources.Resources.Props_Reject_20x20
        Me.btnClearText.Location = New System.Drawing.Point(284, 24)
        Me.btnClearText.Name = "btnClearText"
        Me.btnClearText.Size = New System.Drawing.Size(18, 18)
        Me.btnClearText.TabIndex = 10
        Me.btnClearText.UseVisualStyleBackColor = True
        'btnSearchUser
        Me.btnSearchUser.Image = My.Resources.Resources.find
        Me.btnSearchUser.Location = New System.Drawing.Point(304, 22)
        Me.btnSearchUser.Name = "btnSearchUser"
        Me.btnSearchUser.Size = New System.Drawing.Size(22, 22)
        Me.btnSearchUser.TabIndex = 7
        Me.btnSearchUser.UseVisualStyleBackColor = True
        'btnCancel
        Me.btnCancel.Location = New System.Drawing.Point(262, 249)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 11
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        'btnOK
        Me.btnOK.Location = New System.Drawing.Point(181, 249)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 12
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        'lblBaselined
        Me.lblBaselined.AutoSize = True
        Me.lblBaselined.Location = New System.Drawing.Point(8, 29)
        Me.lblBaselined.Name = "lblBaseLined"
        Me.lblBaselined.Size = New System.Drawing.Size(105, 13)
        Me.lblBaselined.TabIndex = 4
        Me.lblBaselined.Text = "- Baselined : Yes/No"
        'EDMDPushPull
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(347, 281)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.gbReadyToSendChange)
        Me.Controls.Add(Me.gb3dexperience)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "EDMDPushPull"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "EDMD Collaboration"
        Me.gb3dexperience.ResumeLayout(False)
        Me.gb3dexperience.PerformLayout()
        Me.gbReadyToSendChange.ResumeLayout(False)
        Me.gbReadyToSendChange.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents gb3dexperience As System.Windows.Forms.GroupBox
    Friend WithEvents lblCollaborator As System.Windows.Forms.Label
    Friend WithEvents txtUserName As System.Windows.Forms.TextBox
    Friend WithEvents btnSearchUser As System.Windows.Forms.Button
    Friend WithEvents lblComments As System.Windows.Forms.Label
    Friend WithEvents txtComments As System.Windows.Forms.TextBox
    Friend WithEvents gbReadyToSendChange As System.Windows.Forms.GroupBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents btnClearText As System.Windows.Forms.Button
    Friend WithEvents lblBaselined As System.Windows.Forms.Label
End Class
