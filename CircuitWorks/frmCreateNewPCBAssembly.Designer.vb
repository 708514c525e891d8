<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCreateNewPCBAssembly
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCreateNewPCBAssembly))
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.lblEnterpriseItemNumber = New System.Windows.Forms.Label()
        Me.btnCreate = New System.Windows.Forms.Button()
        Me.txtERReleaseAssembly = New System.Windows.Forms.TextBox()
        Me.txtEnterpriseItemNumber = New System.Windows.Forms.TextBox()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Location = New System.Drawing.Point(13, 17)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(40, 13)
        Me.lblTitle.TabIndex = 0
        Me.lblTitle.Text = "Title * :"
        '
        'lblEnterpriseItemNumber
        '
        Me.lblEnterpriseItemNumber.AutoSize = True
        Me.lblEnterpriseItemNumber.Location = New System.Drawing.Point(13, 54)
        Me.lblEnterpriseItemNumber.Name = "lblEnterpriseItemNumber"
        Me.lblEnterpriseItemNumber.Size = New System.Drawing.Size(130, 13)
        Me.lblEnterpriseItemNumber.TabIndex = 1
        Me.lblEnterpriseItemNumber.Text = "Enterprise Item Number * :"
        '
        'btnCreate
        '
        Me.btnCreate.Location = New System.Drawing.Point(441, 146)
        Me.btnCreate.Name = "btnCreate"
        Me.btnCreate.Size = New System.Drawing.Size(75, 23)
        Me.btnCreate.TabIndex = 2
        Me.btnCreate.Text = "Create"
        Me.btnCreate.UseVisualStyleBackColor = True
        '
        'txtERReleaseAssembly
        '
        Me.txtERReleaseAssembly.Location = New System.Drawing.Point(195, 17)
        Me.txtERReleaseAssembly.Name = "txtERReleaseAssembly"
        Me.txtERReleaseAssembly.Size = New System.Drawing.Size(402, 20)
        Me.txtERReleaseAssembly.TabIndex = 3
        '
        'txtEnterpriseItemNumber
        '
        Me.txtEnterpriseItemNumber.Location = New System.Drawing.Point(195, 52)
        Me.txtEnterpriseItemNumber.Name = "txtEnterpriseItemNumber"
        Me.txtEnterpriseItemNumber.Size = New System.Drawing.Size(402, 20)
        Me.txtEnterpriseItemNumber.TabIndex = 4
        '
        'lblDescription
        '
        Me.lblDescription.AutoSize = True
        Me.lblDescription.Location = New System.Drawing.Point(16, 87)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(66, 13)
        Me.lblDescription.TabIndex = 5
        Me.lblDescription.Text = "Description :"
        '
        'txtDescription
        '
        Me.txtDescription.Location = New System.Drawing.Point(195, 87)
        Me.txtDescription.Multiline = True
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(402, 50)
        Me.txtDescription.TabIndex = 6
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(522, 146)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'frmCreateNewPCBAssembly
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(609, 176)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.txtDescription)
        Me.Controls.Add(Me.lblDescription)
        Me.Controls.Add(Me.txtEnterpriseItemNumber)
        Me.Controls.Add(Me.txtERReleaseAssembly)
        Me.Controls.Add(Me.btnCreate)
        Me.Controls.Add(Me.lblEnterpriseItemNumber)
        Me.Controls.Add(Me.lblTitle)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCreateNewPCBAssembly"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "New PCB Assembly"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblTitle As Label
    Friend WithEvents lblEnterpriseItemNumber As Label
    Friend WithEvents btnCreate As Button
    Friend WithEvents txtERReleaseAssembly As TextBox
    Friend WithEvents txtEnterpriseItemNumber As TextBox
    Friend WithEvents lblDescription As Label
    Friend WithEvents txtDescription As TextBox
    Friend WithEvents btnCancel As Button
End Class
