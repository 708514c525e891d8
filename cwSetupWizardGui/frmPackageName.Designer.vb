<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPackageName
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
		Me.lblCaption = New System.Windows.Forms.Label()
		Me.btnOK = New System.Windows.Forms.Button()
		Me.btnCancel = New System.Windows.Forms.Button()
		Me.PanelEx1 = New System.Windows.Forms.Panel()
		Me.PictureBox2 = New System.Windows.Forms.PictureBox()
		Me.lblRequiredField = New System.Windows.Forms.Label()
		Me.txtPartNo = New System.Windows.Forms.TextBox()
		Me.txtPackageName = New System.Windows.Forms.TextBox()
		Me.lblPartNo = New System.Windows.Forms.Label()
		Me.lblPackageName = New System.Windows.Forms.Label()
		Me.pictNew = New System.Windows.Forms.PictureBox()
		Me.lblNewFile = New System.Windows.Forms.Label()
		Me.Panel1 = New System.Windows.Forms.Panel()
		Me.PanelEx1.SuspendLayout()
		CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.pictNew, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.Panel1.SuspendLayout()
		Me.SuspendLayout()
		'
		'lblCaption
		'
		Me.lblCaption.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.lblCaption.AutoEllipsis = True
		Me.lblCaption.Location = New System.Drawing.Point(15, 9)
		Me.lblCaption.Name = "lblCaption"
		Me.lblCaption.Size = New System.Drawing.Size(514, 52)
		Me.lblCaption.TabIndex = 0
		Me.lblCaption.Text = "CircuitWorks cannot obtain the 'Package Name' or 'Part Number' properties from th" &
	"e file '%1'. Please manually enter the properties below or click cancel to ignor" &
	"e this file."
		'
		'btnOK
		'
		Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btnOK.Location = New System.Drawing.Point(362, 8)
		Me.btnOK.Name = "btnOK"
		Me.btnOK.Size = New System.Drawing.Size(80, 22)
		Me.btnOK.TabIndex = 11
		Me.btnOK.Text = "&OK"
		Me.btnOK.UseVisualStyleBackColor = True
		'
		'btnCancel
		'
		Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.btnCancel.Location = New System.Drawing.Point(446, 8)
		Me.btnCancel.Name = "btnCancel"
		Me.btnCancel.Size = New System.Drawing.Size(80, 22)
		Me.btnCancel.TabIndex = 10
		Me.btnCancel.Text = "&Cancel"
		Me.btnCancel.UseVisualStyleBackColor = True
		'
		'PanelEx1
		'
		Me.PanelEx1.Controls.Add(Me.PictureBox2)
		Me.PanelEx1.Controls.Add(Me.lblRequiredField)
		Me.PanelEx1.Controls.Add(Me.txtPartNo)
		Me.PanelEx1.Controls.Add(Me.txtPackageName)
		Me.PanelEx1.Controls.Add(Me.lblPartNo)
		Me.PanelEx1.Controls.Add(Me.lblPackageName)
		Me.PanelEx1.Controls.Add(Me.pictNew)
		Me.PanelEx1.Controls.Add(Me.lblNewFile)
		Me.PanelEx1.Controls.Add(Me.lblCaption)
		Me.PanelEx1.Dock = System.Windows.Forms.DockStyle.Fill
		Me.PanelEx1.Location = New System.Drawing.Point(0, 0)
		Me.PanelEx1.Name = "PanelEx1"
		Me.PanelEx1.Size = New System.Drawing.Size(543, 476)
		Me.PanelEx1.TabIndex = 12
		'
		'PictureBox2
		'
		Me.PictureBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.PictureBox2.BackColor = System.Drawing.Color.DarkGray
		Me.PictureBox2.Location = New System.Drawing.Point(-5, 475)
		Me.PictureBox2.Name = "PictureBox2"
		Me.PictureBox2.Size = New System.Drawing.Size(548, 1)
		Me.PictureBox2.TabIndex = 14
		Me.PictureBox2.TabStop = False
		'
		'lblRequiredField
		'
		Me.lblRequiredField.AutoSize = True
		Me.lblRequiredField.Location = New System.Drawing.Point(12, 411)
		Me.lblRequiredField.Name = "lblRequiredField"
		Me.lblRequiredField.Size = New System.Drawing.Size(77, 13)
		Me.lblRequiredField.TabIndex = 24
		Me.lblRequiredField.Text = "*=required field"
		'
		'txtPartNo
		'
		Me.txtPartNo.Location = New System.Drawing.Point(144, 384)
		Me.txtPartNo.Name = "txtPartNo"
		Me.txtPartNo.Size = New System.Drawing.Size(386, 20)
		Me.txtPartNo.TabIndex = 23
		'
		'txtPackageName
		'
		Me.txtPackageName.Location = New System.Drawing.Point(144, 353)
		Me.txtPackageName.Name = "txtPackageName"
		Me.txtPackageName.Size = New System.Drawing.Size(386, 20)
		Me.txtPackageName.TabIndex = 22
		'
		'lblPartNo
		'
		Me.lblPartNo.Location = New System.Drawing.Point(9, 387)
		Me.lblPartNo.Name = "lblPartNo"
		Me.lblPartNo.Size = New System.Drawing.Size(129, 20)
		Me.lblPartNo.TabIndex = 21
		Me.lblPartNo.Text = "Part Number:"
		'
		'lblPackageName
		'
		Me.lblPackageName.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblPackageName.Location = New System.Drawing.Point(9, 356)
		Me.lblPackageName.Name = "lblPackageName"
		Me.lblPackageName.Size = New System.Drawing.Size(129, 23)
		Me.lblPackageName.TabIndex = 20
		Me.lblPackageName.Text = "Package Name:"
		'
		'pictNew
		'
		Me.pictNew.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.pictNew.Location = New System.Drawing.Point(12, 79)
		Me.pictNew.Name = "pictNew"
		Me.pictNew.Size = New System.Drawing.Size(518, 259)
		Me.pictNew.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
		Me.pictNew.TabIndex = 15
		Me.pictNew.TabStop = False
		'
		'lblNewFile
		'
		Me.lblNewFile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.lblNewFile.AutoEllipsis = True
		Me.lblNewFile.Location = New System.Drawing.Point(9, 61)
		Me.lblNewFile.Name = "lblNewFile"
		Me.lblNewFile.Size = New System.Drawing.Size(520, 15)
		Me.lblNewFile.TabIndex = 2
		Me.lblNewFile.Text = "Preview:"
		'
		'Panel1
		'
		Me.Panel1.Controls.Add(Me.btnCancel)
		Me.Panel1.Controls.Add(Me.btnOK)
		Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.Panel1.Location = New System.Drawing.Point(0, 438)
		Me.Panel1.Name = "Panel1"
		Me.Panel1.Size = New System.Drawing.Size(543, 38)
		Me.Panel1.TabIndex = 13
		'
		'frmPackageName
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(543, 476)
		Me.ControlBox = False
		Me.Controls.Add(Me.Panel1)
		Me.Controls.Add(Me.PanelEx1)
		Me.DoubleBuffered = True
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmPackageName"
		Me.ShowIcon = False
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Package name or part number not defined"
		Me.PanelEx1.ResumeLayout(False)
		Me.PanelEx1.PerformLayout()
		CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.pictNew, System.ComponentModel.ISupportInitialize).EndInit()
		Me.Panel1.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents lblCaption As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblNewFile As System.Windows.Forms.Label
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents pictNew As System.Windows.Forms.PictureBox
    Friend WithEvents txtPartNo As System.Windows.Forms.TextBox
    Friend WithEvents txtPackageName As System.Windows.Forms.TextBox
    Friend WithEvents lblPartNo As System.Windows.Forms.Label
    Friend WithEvents lblPackageName As System.Windows.Forms.Label
    Friend WithEvents lblRequiredField As System.Windows.Forms.Label
	Friend WithEvents Panel1 As System.Windows.Forms.Panel
	Private WithEvents PanelEx1 As System.Windows.Forms.Panel
End Class
