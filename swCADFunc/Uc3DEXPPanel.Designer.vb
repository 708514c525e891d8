Partial Class Uc3DEXPPanel
    Inherits System.Windows.Forms.UserControl

    Private WithEvents gpSetup As System.Windows.Forms.GroupBox
    Private WithEvents ecadTaskStatusPanel As System.Windows.Forms.Panel
    Private WithEvents ecadResponseWatingPanel As System.Windows.Forms.Panel
    Private WithEvents lblEcadTaskStatusPanel As System.Windows.Forms.Label
    Private WithEvents lblEcadResponseWatingPanel As System.Windows.Forms.Label

    Private btnUpdateStatus As System.Windows.Forms.Button = New Button()
    Private btnBuildModel As System.Windows.Forms.Button = New Button()

    Private WithEvents SuperTooltip1 As DevComponents.DotNetBar.SuperTooltip

    Private Sub InitializeComponent()
        Me.SuperTooltip1 = New DevComponents.DotNetBar.SuperTooltip()
        Me.ecadTaskStatusPanel = New System.Windows.Forms.Panel()
        Me.ecadResponseWatingPanel = New System.Windows.Forms.Panel()
        Me.lblEcadTaskStatusPanel = New System.Windows.Forms.Label()
        Me.lblEcadResponseWatingPanel = New System.Windows.Forms.Label()
        Me.gpSetup = New System.Windows.Forms.GroupBox()
        Me.gpSetup.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.gpSetup.BackColor = System.Drawing.Color.Transparent
        Me.gpSetup.Location = New System.Drawing.Point(4, 4)
        Me.gpSetup.Name = ("gpSetup")
        Me.gpSetup.Size = New System.Drawing.Size(142, 142)
        Me.gpSetup.TabIndex = 1
        Me.gpSetup.TabStop = False
        Me.gpSetup.Text = cwLanguage.clsLanguage.langStr(3113)


        btnUpdateStatus.Text = cwLanguage.clsLanguage.langStr(3109)
        btnUpdateStatus.Tag = btnUpdateStatus
        btnUpdateStatus.Location = New System.Drawing.Point(10, 30)
        btnUpdateStatus.Size = New System.Drawing.Size(120, 30)

        Dim tipUpdateStatus As DevComponents.DotNetBar.SuperTooltipInfo = New DevComponents.DotNetBar.SuperTooltipInfo()
        SetTooltipFooter(tipUpdateStatus)
        tipUpdateStatus.HeaderText = cwLanguage.clsLanguage.langStr(3109)
        tipUpdateStatus.BodyText = cwLanguage.clsLanguage.langStr(3114)
        Me.SuperTooltip1.SetSuperTooltip(btnUpdateStatus, tipUpdateStatus)

        btnBuildModel.Text = cwLanguage.clsLanguage.langStr(631)
        btnBuildModel.Tag = btnBuildModel
        btnBuildModel.Location = New System.Drawing.Point(160, 30)
        btnBuildModel.Size = New System.Drawing.Size(120, 30)

        Dim tipBuildModel As DevComponents.DotNetBar.SuperTooltipInfo = New DevComponents.DotNetBar.SuperTooltipInfo()
        SetTooltipFooter(tipBuildModel)
        tipBuildModel.HeaderText = cwLanguage.clsLanguage.langStr(631)
        tipBuildModel.BodyText = cwLanguage.clsLanguage.langStr(1114)
        Me.SuperTooltip1.SetSuperTooltip(btnBuildModel, tipBuildModel)

        ecadTaskStatusPanel.Size = New System.Drawing.Size(14, 14)
        ecadTaskStatusPanel.BackColor = Color.Green
        ecadTaskStatusPanel.Location = New Point(10, 105)
        ecadResponseWatingPanel.Size = New System.Drawing.Size(14, 14)
        ecadResponseWatingPanel.BackColor = Color.Green
        ecadResponseWatingPanel.Location = New Point(10, 75)

        lblEcadTaskStatusPanel.Text = cwLanguage.clsLanguage.langStr(3110)
        lblEcadTaskStatusPanel.Location = New Point(30, 105)
        lblEcadTaskStatusPanel.AutoSize = True
        lblEcadResponseWatingPanel.Text = ""
        lblEcadResponseWatingPanel.Location = New Point(30, 75)
        lblEcadResponseWatingPanel.AutoSize = True
        gpSetup.Controls.Add(ecadTaskStatusPanel)
        gpSetup.Controls.Add(ecadResponseWatingPanel)
        gpSetup.Controls.Add(lblEcadTaskStatusPanel)
        gpSetup.Controls.Add(lblEcadResponseWatingPanel)
        gpSetup.Controls.Add(btnUpdateStatus)
        gpSetup.Controls.Add(btnBuildModel)

        Me.Controls.Add(gpSetup)

        AddHandler btnUpdateStatus.Click, AddressOf Me.btnUpdateStatus_Click
        AddHandler btnBuildModel.Click, AddressOf Me.btnBuildModel_Click
    End Sub
End Class
