''' <summary>
''' Asks for a new custom property of the library: its name, the value given to the components,
''' whether it goes to all components or the selected ones, and whether the list shows it as a
''' column. The library window reads the fields after OK.
''' </summary>
Public Class frmNewCustomProperty
    Inherits DevComponents.DotNetBar.Office2007Form

    Friend WithEvents lblPropName As System.Windows.Forms.Label
    Friend WithEvents txtPropName As System.Windows.Forms.TextBox
    Friend WithEvents lblPropValue As System.Windows.Forms.Label
    Friend WithEvents txtPropValue As System.Windows.Forms.TextBox
    Friend WithEvents chkApplyToAllComp As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowPropInTable As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' btnOK and btnCancel carry DialogResult values, so either one closes the modal dialog without
    ''' a Click handler. AcceptButton and CancelButton tie Enter and Esc to them.
    ''' </summary>
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.lblPropName = New System.Windows.Forms.Label()
        Me.txtPropName = New System.Windows.Forms.TextBox()
        Me.lblPropValue = New System.Windows.Forms.Label()
        Me.txtPropValue = New System.Windows.Forms.TextBox()
        Me.chkApplyToAllComp = New System.Windows.Forms.CheckBox()
        Me.chkShowPropInTable = New System.Windows.Forms.CheckBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblPropName
        '
        Me.lblPropName.AutoSize = True
        Me.lblPropName.Location = New System.Drawing.Point(12, 15)
        Me.lblPropName.Name = "lblPropName"
        Me.lblPropName.Text = "Property name:"
        '
        'txtPropName
        '
        Me.txtPropName.Location = New System.Drawing.Point(110, 12)
        Me.txtPropName.Name = "txtPropName"
        Me.txtPropName.Size = New System.Drawing.Size(190, 20)
        Me.txtPropName.TabIndex = 0
        '
        'lblPropValue
        '
        Me.lblPropValue.AutoSize = True
        Me.lblPropValue.Location = New System.Drawing.Point(12, 41)
        Me.lblPropValue.Name = "lblPropValue"
        Me.lblPropValue.Text = "Default value:"
        '
        'txtPropValue
        '
        Me.txtPropValue.Location = New System.Drawing.Point(110, 38)
        Me.txtPropValue.Name = "txtPropValue"
        Me.txtPropValue.Size = New System.Drawing.Size(190, 20)
        Me.txtPropValue.TabIndex = 1
        '
        'chkApplyToAllComp
        '
        Me.chkApplyToAllComp.AutoSize = True
        Me.chkApplyToAllComp.Location = New System.Drawing.Point(12, 68)
        Me.chkApplyToAllComp.Name = "chkApplyToAllComp"
        Me.chkApplyToAllComp.TabIndex = 2
        Me.chkApplyToAllComp.Text = "Apply to all components"
        '
        'chkShowPropInTable
        '
        Me.chkShowPropInTable.AutoSize = True
        Me.chkShowPropInTable.Location = New System.Drawing.Point(12, 91)
        Me.chkShowPropInTable.Name = "chkShowPropInTable"
        Me.chkShowPropInTable.TabIndex = 3
        Me.chkShowPropInTable.Text = "Show as a column of the list"
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(144, 120)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(225, 120)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "Cancel"
        '
        'frmNewCustomProperty
        '
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(312, 155)
        Me.Controls.Add(Me.lblPropName)
        Me.Controls.Add(Me.txtPropName)
        Me.Controls.Add(Me.lblPropValue)
        Me.Controls.Add(Me.txtPropValue)
        Me.Controls.Add(Me.chkApplyToAllComp)
        Me.Controls.Add(Me.chkShowPropInTable)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Name = "frmNewCustomProperty"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "New Custom Property"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

End Class
