<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSaveTo3DExperience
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSaveTo3DExperience))
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.lblSaveAndUpdateCwDb = New System.Windows.Forms.Label()
        Me.lblRecomendSave = New System.Windows.Forms.Label()
        Me.btnSaveTo3dexperince = New System.Windows.Forms.Button()
        Me.lblSaveComponents = New System.Windows.Forms.Label()
        Me.btnDontSave = New System.Windows.Forms.Button()
        Me.lblSaveLater = New System.Windows.Forms.Label()
        Me.chkDontShow = New System.Windows.Forms.CheckBox()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(12, 12)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 7
        Me.PictureBox1.TabStop = False
        '
        'lblSaveAndUpdateCwDb
        '
        Me.lblSaveAndUpdateCwDb.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSaveAndUpdateCwDb.ForeColor = System.Drawing.Color.Navy
        Me.lblSaveAndUpdateCwDb.Location = New System.Drawing.Point(50, 15)
        Me.lblSaveAndUpdateCwDb.Name = "lblSaveAndUpdateCwDb"
        Me.lblSaveAndUpdateCwDb.Size = New System.Drawing.Size(346, 30)
        Me.lblSaveAndUpdateCwDb.TabIndex = 8
        Me.lblSaveAndUpdateCwDb.Text = "Save and Update CircuitWorks Database"
        '
        'lblRecomendSave
        '
        Me.lblRecomendSave.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblRecomendSave.Location = New System.Drawing.Point(50, 51)
        Me.lblRecomendSave.Name = "lblRecomendSave"
        Me.lblRecomendSave.Size = New System.Drawing.Size(346, 40)
        Me.lblRecomendSave.TabIndex = 10
        Me.lblRecomendSave.Text = "SOLIDWORKS recomends saving the assembly to 3DEXPERIENCE now in order to update th" & _
    "e CircuitWorks Database."
        '
        'btnSaveTo3dexperince
        '
        Me.btnSaveTo3dexperince.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSaveTo3dexperince.Location = New System.Drawing.Point(50, 95)
        Me.btnSaveTo3dexperince.Name = "btnSaveTo3dexperince"
        Me.btnSaveTo3dexperince.Size = New System.Drawing.Size(346, 77)
        Me.btnSaveTo3dexperince.TabIndex = 11
        Me.btnSaveTo3dexperince.Text = "&Save to 3DEXPERIENCE"
        Me.btnSaveTo3dexperince.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.btnSaveTo3dexperince.UseVisualStyleBackColor = False
        '
        'lblSaveComponents
        '
        Me.lblSaveComponents.Location = New System.Drawing.Point(59, 129)
        Me.lblSaveComponents.Name = "lblSaveComponents"
        Me.lblSaveComponents.Size = New System.Drawing.Size(229, 38)
        Me.lblSaveComponents.TabIndex = 12
        Me.lblSaveComponents.Text = "Components will be saved and CircuitWorks Database will be updated"
        '
        'btnDontSave
        '
        Me.btnDontSave.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDontSave.Location = New System.Drawing.Point(50, 178)
        Me.btnDontSave.Name = "btnDontSave"
        Me.btnDontSave.Size = New System.Drawing.Size(346, 77)
        Me.btnDontSave.TabIndex = 13
        Me.btnDontSave.Text = "Do&n't Save"
        Me.btnDontSave.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.btnDontSave.UseVisualStyleBackColor = False
        '
        'lblSaveLater
        '
        Me.lblSaveLater.Location = New System.Drawing.Point(59, 217)
        Me.lblSaveLater.Name = "lblSaveLater"
        Me.lblSaveLater.Size = New System.Drawing.Size(229, 23)
        Me.lblSaveLater.TabIndex = 14
        Me.lblSaveLater.Text = "Save later from the CircuitWorks menu."
        '
        'chkDontShow
        '
        Me.chkDontShow.ForeColor = System.Drawing.SystemColors.WindowText
        Me.chkDontShow.Location = New System.Drawing.Point(12, 287)
        Me.chkDontShow.Name = "chkDontShow"
        Me.chkDontShow.Size = New System.Drawing.Size(196, 24)
        Me.chkDontShow.TabIndex = 15
        Me.chkDontShow.Text = "Don't show again"
        Me.chkDontShow.UseVisualStyleBackColor = True
        '
        'frmSaveTo3DExperience
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(416, 316)
        Me.Controls.Add(Me.chkDontShow)
        Me.Controls.Add(Me.lblSaveLater)
        Me.Controls.Add(Me.btnDontSave)
        Me.Controls.Add(Me.lblSaveComponents)
        Me.Controls.Add(Me.btnSaveTo3dexperince)
        Me.Controls.Add(Me.lblRecomendSave)
        Me.Controls.Add(Me.lblSaveAndUpdateCwDb)
        Me.Controls.Add(Me.PictureBox1)
        Me.ForeColor = System.Drawing.SystemColors.Highlight
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSaveTo3DExperience"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "CircuitWorks"
        Me.TopMost = True
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents lblSaveAndUpdateCwDb As System.Windows.Forms.Label
    Friend WithEvents lblRecomendSave As System.Windows.Forms.Label
    Friend WithEvents btnSaveTo3dexperince As System.Windows.Forms.Button
    Friend WithEvents lblSaveComponents As System.Windows.Forms.Label
    Friend WithEvents btnDontSave As System.Windows.Forms.Button
    Friend WithEvents lblSaveLater As System.Windows.Forms.Label
    Friend WithEvents chkDontShow As System.Windows.Forms.CheckBox
End Class
