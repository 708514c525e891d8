''' <summary>
''' Asks for one property from a list: the library window fills cbAddColumn with the property
''' names and sets the caption and label; OK returns the selected name in cbAddColumn.
''' </summary>
Public Class frmAddPropertyColumn
    Inherits DevComponents.DotNetBar.Office2007Form

    Friend WithEvents lblAvailableProperties As System.Windows.Forms.Label
    ''' <summary>
    ''' Set to DropDownList, so only names the caller added can be picked; SelectedItem stays
    ''' Nothing until one is chosen.
    ''' </summary>
    Friend WithEvents cbAddColumn As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Its DialogResult closes the form with OK even when nothing is selected, so callers check
    ''' SelectedItem.
    ''' </summary>
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.lblAvailableProperties = New System.Windows.Forms.Label()
        Me.cbAddColumn = New System.Windows.Forms.ComboBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblAvailableProperties
        '
        Me.lblAvailableProperties.AutoSize = True
        Me.lblAvailableProperties.Location = New System.Drawing.Point(12, 12)
        Me.lblAvailableProperties.Name = "lblAvailableProperties"
        Me.lblAvailableProperties.Text = "Available properties:"
        '
        'cbAddColumn
        '
        Me.cbAddColumn.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbAddColumn.Location = New System.Drawing.Point(12, 32)
        Me.cbAddColumn.Name = "cbAddColumn"
        Me.cbAddColumn.Size = New System.Drawing.Size(256, 21)
        Me.cbAddColumn.TabIndex = 0
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(112, 66)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(193, 66)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        '
        'frmAddPropertyColumn
        '
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(280, 100)
        Me.Controls.Add(Me.lblAvailableProperties)
        Me.Controls.Add(Me.cbAddColumn)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Name = "frmAddPropertyColumn"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

End Class
