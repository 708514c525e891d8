<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmECADUsersOnPlatform
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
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
    Friend WithEvents btnOk As System.Windows.Forms.Button
    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmECADUsersOnPlatform))
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.lblFoundUsers = New System.Windows.Forms.Label
        Me.lblSelectAddress = New System.Windows.Forms.Label
        Me.ecadUsersLstView = New System.Windows.Forms.ListView
        Me.ColumnHeaderID = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeaderName = New System.Windows.Forms.ColumnHeader
        Me.SuspendLayout()
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(305, 241)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.TabIndex = 1
        Me.btnOk.Text = "OK"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(390, 241)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblFoundUsers
        '
        Me.lblFoundUsers.AutoSize = True
        Me.lblFoundUsers.Location = New System.Drawing.Point(11, 13)
        Me.lblFoundUsers.Name = "lblFoundUsers"
        Me.lblFoundUsers.Size = New System.Drawing.Size(175, 13)
        Me.lblFoundUsers.TabIndex = 3
        Me.lblFoundUsers.Text = "CircuitWorks found more than one ''"
        '
        'lblSelectAddress
        '
        Me.lblSelectAddress.AutoSize = True
        Me.lblSelectAddress.Location = New System.Drawing.Point(11, 34)
        Me.lblSelectAddress.Name = "lblSelectAddress"
        Me.lblSelectAddress.Size = New System.Drawing.Size(133, 13)
        Me.lblSelectAddress.TabIndex = 4
        Me.lblSelectAddress.Text = "Select the address to use :"
        '
        'ecadUsersLstView
        '
        Me.ecadUsersLstView.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ecadUsersLstView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeaderID, Me.ColumnHeaderName})
        Me.ecadUsersLstView.FullRowSelect = True
        Me.ecadUsersLstView.GridLines = True
        Me.ecadUsersLstView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ecadUsersLstView.HideSelection = False
        Me.ecadUsersLstView.Location = New System.Drawing.Point(11, 53)
        Me.ecadUsersLstView.MultiSelect = False
        Me.ecadUsersLstView.Name = "ecadUsersLstView"
        Me.ecadUsersLstView.Size = New System.Drawing.Size(454, 181)
        Me.ecadUsersLstView.TabIndex = 5
        Me.ecadUsersLstView.UseCompatibleStateImageBehavior = False
        Me.ecadUsersLstView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeaderID
        '
        Me.ColumnHeaderID.Text = "User ID"
        Me.ColumnHeaderID.Width = 100
        '
        'ColumnHeaderName
        '
        Me.ColumnHeaderName.Text = "Name"
        Me.ColumnHeaderName.Width = 350
        '
        'frmECADUsersOnPlatform
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(475, 272)
        Me.Controls.Add(Me.ecadUsersLstView)
        Me.Controls.Add(Me.lblSelectAddress)
        Me.Controls.Add(Me.lblFoundUsers)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmECADUsersOnPlatform"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ECAD Users"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblFoundUsers As System.Windows.Forms.Label
    Friend WithEvents lblSelectAddress As System.Windows.Forms.Label
    Friend WithEvents ecadUsersLstView As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeaderID As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderName As System.Windows.Forms.ColumnHeader
End Class
