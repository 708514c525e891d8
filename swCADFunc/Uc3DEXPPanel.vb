''' <summary>
''' Shows two status indicators and passes its button clicks on to the host as events. Callers set
''' the task and response flags through the setter methods, then call SetECADResponseAndTaskStatus
''' to repaint the panels from them; setting a flag alone changes nothing on screen. The host
''' listens for UpdateECADTaskStatus and Build to do the actual work.
''' </summary>
Public Class Uc3DEXPPanel

    Public Event UpdateECADTaskStatus()
    Public Event Build(ByVal sender As Object, ByVal e As EventArgs)
    Private ecadTaskStatusFlag As Boolean = False
    Private ecadResponseStatusFlag As Boolean = False

    Private objDPIHelper As cwDPIHelper.clsCWDPIHelper = cwDPIHelper.clsCWDPIHelper.Instance()
    Private rm As System.Resources.ResourceManager = New System.Resources.ResourceManager("swCADFunc.resAddIn", System.Reflection.Assembly.GetExecutingAssembly())

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Maps each flag to a color and localized label: a True task flag shows yellow with string
    ''' 3111, otherwise green with 3110; a True response flag shows red with 3112, otherwise green
    ''' with an empty label.
    ''' </summary>
    Public Sub SetECADResponseAndTaskStatus()
        If ecadTaskStatusFlag = True Then
            ecadTaskStatusPanel.BackColor = Color.Yellow
            lblEcadTaskStatusPanel.Text = cwLanguage.clsLanguage.langStr(3111)
        Else
            ecadTaskStatusPanel.BackColor = Color.Green
            lblEcadTaskStatusPanel.Text = cwLanguage.clsLanguage.langStr(3110)
            ecadTaskStatusFlag = False
        End If

        If ecadResponseStatusFlag = True Then
            ecadResponseWatingPanel.BackColor = Color.Red
            lblEcadResponseWatingPanel.Text = cwLanguage.clsLanguage.langStr(3112)
        Else
            ecadResponseWatingPanel.BackColor = Color.Green
            lblEcadResponseWatingPanel.Text = ""
        End If
    End Sub

    Private Sub btnUpdateStatus_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' RaiseEvent runs the handlers synchronously, so the wait cursor stays up until every
        ' UpdateECADTaskStatus handler has returned.
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        RaiseEvent UpdateECADTaskStatus()
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub btnBuildModel_Click(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent Build(Me, e)
    End Sub

    Private Sub SetTooltipFooter(ByRef TooltipIn As DevComponents.DotNetBar.SuperTooltipInfo)
        TooltipIn.Color = CType(18, DevComponents.DotNetBar.eTooltipColor)
        TooltipIn.FooterText = cwLanguage.clsLanguage.langStr(664)
    End Sub

    Public Sub SetEcadTaskStatusFlag(flag As Boolean)
        Me.ecadTaskStatusFlag = flag
    End Sub

    Public Function GetEcadTaskStatusFlag() As Boolean
        Return Me.ecadTaskStatusFlag
    End Function

    Public Sub SetEcadResponseStatusFlag(flag As Boolean)
        Me.ecadResponseStatusFlag = flag
    End Sub

    Public Function GetEcadResponseStatusFlag() As Boolean
        Return Me.ecadResponseStatusFlag
    End Function

    Public Sub SetEnableDisableBuildModelBtnInSW(flag As Boolean)
        Me.btnBuildModel.Enabled = flag
    End Sub

End Class
