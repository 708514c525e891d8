Imports Microsoft.VisualBasic
Imports System
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmElectronicComponents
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
        Me.electronicCompsLstView = New System.Windows.Forms.ListView
        Me.ColumnHeaderName = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeaderPartNum = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeaderRevision = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeaderMaturityState = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeaderDescription = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeaderOwner = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeaderLastModified = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeaderCollabSpace = New System.Windows.Forms.ColumnHeader
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOk = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'electronicCompsLstView
        '
        Me.electronicCompsLstView.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.electronicCompsLstView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeaderName, Me.ColumnHeaderPartNum, Me.ColumnHeaderOwner, Me.ColumnHeaderLastModified, Me.ColumnHeaderCollabSpace, Me.ColumnHeaderRevision, Me.ColumnHeaderMaturityState, Me.ColumnHeaderDescription})
        Me.electronicCompsLstView.FullRowSelect = True
        Me.electronicCompsLstView.GridLines = True
        Me.electronicCompsLstView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.electronicCompsLstView.HideSelection = False
        Me.electronicCompsLstView.Location = New System.Drawing.Point(13, 14)
        Me.electronicCompsLstView.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.electronicCompsLstView.MultiSelect = False
        Me.electronicCompsLstView.Name = "electronicCompsLstView"
        Me.electronicCompsLstView.Size = New System.Drawing.Size(1216, 315)
        Me.electronicCompsLstView.TabIndex = 6
        Me.electronicCompsLstView.UseCompatibleStateImageBehavior = False
        Me.electronicCompsLstView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeaderName
        '
        Me.ColumnHeaderName.Text = "Name"
        Me.ColumnHeaderName.Width = 180
        '
        'ColumnHeaderPartNum
        '
        Me.ColumnHeaderPartNum.Text = "Part Number"
        Me.ColumnHeaderPartNum.Width = 110
        '
        'ColumnHeaderOwner
        '
        Me.ColumnHeaderOwner.Text = "Owner"
        Me.ColumnHeaderOwner.Width = 80
        '
        'ColumnHeaderLastModified
        '
        Me.ColumnHeaderLastModified.Text = "Last modified"
        Me.ColumnHeaderLastModified.Width = 150
        '
        'ColumnHeaderCollabSpace
        '
        Me.ColumnHeaderCollabSpace.Text = "Collaborative Space"
        Me.ColumnHeaderCollabSpace.Width = 140
        '
        'ColumnHeaderRevision
        '
        Me.ColumnHeaderRevision.Text = "Revision"
        Me.ColumnHeaderRevision.Width = 70
        '
        'ColumnHeaderMaturityState
        '
        Me.ColumnHeaderMaturityState.Text = "Maturity State"
        Me.ColumnHeaderMaturityState.Width = 110
        '
        'ColumnHeaderDescription
        '
        Me.ColumnHeaderDescription.Text = "Description"
        Me.ColumnHeaderDescription.Width = 120
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(1117, 342)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(112, 35)
        Me.btnCancel.TabIndex = 8
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(992, 342)
        Me.btnOk.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(112, 35)
        Me.btnOk.TabIndex = 7
        Me.btnOk.Text = "OK"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'frmElectronicComponents
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1242, 389)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.electronicCompsLstView)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmElectronicComponents"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Electronic Components"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents electronicCompsLstView As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeaderPartNum As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderName As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents ColumnHeaderRevision As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderMaturityState As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderDescription As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderOwner As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderLastModified As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderCollabSpace As System.Windows.Forms.ColumnHeader
End Class
