<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProgress
    Inherits DevComponents.DotNetBar.Office2007Form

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmProgress))
        Me.lvProgress = New System.Windows.Forms.ListView()
        Me.Progress = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
        Me.ilListView = New System.Windows.Forms.ImageList(Me.components)
        Me.barStatus = New DevComponents.DotNetBar.Bar()
        Me.ProgressBar = New System.Windows.Forms.ProgressBar()
        Me.lblCount = New DevComponents.DotNetBar.LabelItem()
        CType(Me.barStatus, System.ComponentModel.ISupportInitialize).BeginInit
        Me.barStatus.SuspendLayout
        Me.SuspendLayout
        '
        'lvProgress
        '
        Me.lvProgress.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom)  _
            Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)),System.Windows.Forms.AnchorStyles)
        Me.lvProgress.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lvProgress.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Progress})
        Me.lvProgress.FullRowSelect = true
        Me.lvProgress.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lvProgress.Location = New System.Drawing.Point(0, 3)
        Me.lvProgress.Name = "lvProgress"
        Me.lvProgress.Size = New System.Drawing.Size(394, 142)
        Me.lvProgress.SmallImageList = Me.ilListView
        Me.lvProgress.TabIndex = 10
        Me.lvProgress.UseCompatibleStateImageBehavior = false
        Me.lvProgress.View = System.Windows.Forms.View.Details
        '
        'Progress
        '
        Me.Progress.Text = "Progress"
        Me.Progress.Width = 380
        '
        'ilListView
        '
        Me.ilListView.ImageStream = CType(resources.GetObject("ilListView.ImageStream"),System.Windows.Forms.ImageListStreamer)
        Me.ilListView.TransparentColor = System.Drawing.Color.Transparent
        Me.ilListView.Images.SetKeyName(0, "")
        Me.ilListView.Images.SetKeyName(1, "")
        Me.ilListView.Images.SetKeyName(2, "")
        Me.ilListView.Images.SetKeyName(3, "")
        Me.ilListView.Images.SetKeyName(4, "")
        Me.ilListView.Images.SetKeyName(5, "")
        Me.ilListView.Images.SetKeyName(6, "")
        Me.ilListView.Images.SetKeyName(7, "")
        Me.ilListView.Images.SetKeyName(8, "")
        Me.ilListView.Images.SetKeyName(9, "")
        Me.ilListView.Images.SetKeyName(10, "")
        Me.ilListView.Images.SetKeyName(11, "")
        Me.ilListView.Images.SetKeyName(12, "")
        Me.ilListView.Images.SetKeyName(13, "")
        Me.ilListView.Images.SetKeyName(14, "")
        Me.ilListView.Images.SetKeyName(15, "")
        Me.ilListView.Images.SetKeyName(16, "")
        Me.ilListView.Images.SetKeyName(17, "NonPlatedHoles16x16_New.ico")
        Me.ilListView.Images.SetKeyName(18, "PlatedHoles16x16_New.ico")
        Me.ilListView.Images.SetKeyName(19, "Keepout New 16x16.ico")
        Me.ilListView.Images.SetKeyName(20, "Pads 16x16.ico")
        Me.ilListView.Images.SetKeyName(21, "Filled_Areas 16x16.ico")
        Me.ilListView.Images.SetKeyName(22, "Traces 16x16.ico")
        If(Me.UseNewIcons) Then
        Dim tmpListView(17) As Image
        tmpListView(0) = Me.ilListView.Images(0)
        tmpListView(1) = Me.ilListView.Images(1)
        tmpListView(2) = Me.ilListView.Images(2)
        tmpListView(3) = Me.ilListView.Images(3)
        tmpListView(4) = Me.ilListView.Images(4)
        tmpListView(5) = Me.ilListView.Images(5)
        tmpListView(6) = Me.ilListView.Images(6)
        tmpListView(7) = Me.ilListView.Images(7)
        tmpListView(8) = Me.ilListView.Images(8)
        tmpListView(9) = Me.ilListView.Images(9)
        tmpListView(10) = Me.ilListView.Images(10)
        tmpListView(11) = Me.ilListView.Images(11)
        tmpListView(12) = Me.ilListView.Images(12)
        tmpListView(13) = Me.ilListView.Images(13)
        tmpListView(14) = Me.ilListView.Images(14)
        tmpListView(15) = Me.ilListView.Images(15)
        tmpListView(16) = Me.ilListView.Images(16)
        Me.ilListView.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit
        Me.ilListView.ImageSize = New System.Drawing.Size(20, 20)

        Me.ilListView.Images.Clear()
        Me.ilListView.Images.Add("0", tmpListView(0)) 'first image for valid components
        Me.ilListView.Images.Add("1", tmpListView(1)) 'invalid component found
        Me.ilListView.Images.Add("2", tmpListView(2)) 'first image for status - camera
        Me.ilListView.Images.Add("3", tmpListView(3)) 'first image for status - database
        Me.ilListView.Images.Add("4", tmpListView(4)) 'first image for status - attachments
        Me.ilListView.Images.Add("5", tmpListView(5)) 'first image for status - Notes
        Me.ilListView.Images.Add("6", tmpListView(6)) 'first image for folio file
        Me.ilListView.Images.Add("7", tmpListView(7)) 'Activex control
        Me.ilListView.Images.Add("8", tmpListView(8))
        Me.ilListView.Images.Add("9", tmpListView(9))
        Me.ilListView.Images.Add("10", tmpListView(10))
        Me.ilListView.Images.Add("11", tmpListView(11))
        Me.ilListView.Images.Add("12", tmpListView(12))
        Me.ilListView.Images.Add("13", tmpListView(13)) 'Split Page for Document form
        Me.ilListView.Images.Add("14", tmpListView(14)) 'PDF Doc for Document form
        Me.ilListView.Images.Add("15", tmpListView(15)) 'Image Doc for Document form
        Me.ilListView.Images.Add("16", tmpListView(16)) 'Map file for Document form
        Me.ilListView.Images.Add("17", CType(resources.GetObject("I_CWNonPlatedHolesNew_20"),System.Drawing.Image)) 'CWNonPlatedHoles
        Me.ilListView.Images.Add("18", CType(resources.GetObject("I_CWPlatedHolesNew_20"),System.Drawing.Image)) 'CWPlatedHoles
        Me.ilListView.Images.Add("19", CType(resources.GetObject("I_CWKeepoutNew_20"),System.Drawing.Image)) 'CWKeepout
        Me.ilListView.Images.Add("20", CType(resources.GetObject("I_CWPads_20"),System.Drawing.Image)) 'CWPads
        Me.ilListView.Images.Add("21", CType(resources.GetObject("I_CWFilledAreas_20"),System.Drawing.Image)) 'CWFilledAreas
        Me.ilListView.Images.Add("22", CType(resources.GetObject("I_CWTraces_20"),System.Drawing.Image)) 'CWTraces
        End If
        '
        'barStatus
        '
        Me.barStatus.AccessibleDescription = "DotNetBar Bar (barStatus)"
        Me.barStatus.AccessibleName = "DotNetBar Bar"
        Me.barStatus.AccessibleRole = System.Windows.Forms.AccessibleRole.StatusBar
        Me.barStatus.AntiAlias = true
        Me.barStatus.BarType = DevComponents.DotNetBar.eBarType.StatusBar
        Me.barStatus.Controls.Add(Me.ProgressBar)
        Me.barStatus.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.barStatus.GrabHandleStyle = DevComponents.DotNetBar.eGrabHandleStyle.ResizeHandle
        Me.barStatus.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.lblCount})
        Me.barStatus.ItemSpacing = 2
        Me.barStatus.Location = New System.Drawing.Point(0, 149)
        Me.barStatus.Name = "barStatus"
        Me.barStatus.Size = New System.Drawing.Size(392, 17)
        Me.barStatus.Stretch = true
        Me.barStatus.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.barStatus.TabIndex = 11
        Me.barStatus.TabStop = false
        '
        'ProgressBar
        '
        Me.ProgressBar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)  _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.ProgressBar.Location = New System.Drawing.Point(0, 3)
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.Size = New System.Drawing.Size(716, 13)
        Me.ProgressBar.TabIndex = 0
        '
        'lblCount
        '
        Me.lblCount.ItemAlignment = DevComponents.DotNetBar.eItemAlignment.Far
        Me.lblCount.Name = "lblCount"
        Me.lblCount.Text = "0/0"
        '
        'frmProgress
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(392, 166)
        Me.Controls.Add(Me.barStatus)
        Me.Controls.Add(Me.lvProgress)
        Me.ShowIcon = false
        Me.KeyPreview = true
        Me.MaximizeBox = false
        Me.MinimizeBox = false
        Me.MinimumSize = New System.Drawing.Size(260, 53)
        Me.Name = "frmProgress"
        Me.ShowIcon = false
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "CircuitWorks"
        Me.TopMost = true
        CType(Me.barStatus, System.ComponentModel.ISupportInitialize).EndInit
        Me.barStatus.ResumeLayout(false)
        Me.ResumeLayout(false)

End Sub
    Friend WithEvents lvProgress As System.Windows.Forms.ListView
    Friend WithEvents Progress As System.Windows.Forms.ColumnHeader
    Private WithEvents barStatus As DevComponents.DotNetBar.Bar
    Friend WithEvents lblCount As DevComponents.DotNetBar.LabelItem
    Friend WithEvents ilListView As System.Windows.Forms.ImageList
    Friend WithEvents ProgressBar As System.Windows.Forms.ProgressBar
End Class
