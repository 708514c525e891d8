<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEDMDReport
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEDMDReport))
        Me.gbChanges = New System.Windows.Forms.GroupBox()
        Me.tvChanges = New DevComponents.AdvTree.AdvTree()
        Me.colMessages = New DevComponents.AdvTree.ColumnHeader()
        Me.colChangeFilenames = New DevComponents.AdvTree.ColumnHeader()
        Me.colResponseFilenames = New DevComponents.AdvTree.ColumnHeader()
        Me.colChangeId = New DevComponents.AdvTree.ColumnHeader()
        Me.colChangeDesc = New DevComponents.AdvTree.ColumnHeader()
        Me.colChangeBy = New DevComponents.AdvTree.ColumnHeader()
        Me.colResponseBy = New DevComponents.AdvTree.ColumnHeader()
        Me.colChangeDate = New DevComponents.AdvTree.ColumnHeader()
        Me.colResponseDate = New DevComponents.AdvTree.ColumnHeader()
        Me.colStatus = New DevComponents.AdvTree.ColumnHeader()
        Me.colBuiltInSW = New DevComponents.AdvTree.ColumnHeader()
        Me.colChangeNote = New DevComponents.AdvTree.ColumnHeader()
        Me.colResponseNote = New DevComponents.AdvTree.ColumnHeader()
        Me.NodeConnector1 = New DevComponents.AdvTree.NodeConnector()
        Me.ElementStyle1 = New DevComponents.DotNetBar.ElementStyle()
        Me.lblCaption = New System.Windows.Forms.Label()
        Me.btnSaveAsCSV = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.gbChanges.SuspendLayout()
        CType(Me.tvChanges, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gbChanges
        '
        Me.gbChanges.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.gbChanges.Controls.Add(Me.tvChanges)
        Me.gbChanges.Location = New System.Drawing.Point(1, 54)
        Me.gbChanges.Name = "gbChanges"
        Me.gbChanges.Size = New System.Drawing.Size(1107, 471)
        Me.gbChanges.TabIndex = 25
        Me.gbChanges.TabStop = False
        Me.gbChanges.Text = "History of '%1'"
        '
        'tvChanges
        '
        Me.tvChanges.AccessibleRole = System.Windows.Forms.AccessibleRole.Outline
        Me.tvChanges.AllowDrop = True
        Me.tvChanges.BackColor = System.Drawing.SystemColors.Window
        '
        '
        '
        Me.tvChanges.BackgroundStyle.Class = "TreeBorderKey"
        Me.tvChanges.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.tvChanges.CellEdit = True
        Me.tvChanges.Columns.Add(Me.colMessages)
        Me.tvChanges.Columns.Add(Me.colChangeFilenames)
        Me.tvChanges.Columns.Add(Me.colResponseFilenames)
        Me.tvChanges.Columns.Add(Me.colChangeId)
        Me.tvChanges.Columns.Add(Me.colChangeDesc)
        Me.tvChanges.Columns.Add(Me.colChangeBy)
        Me.tvChanges.Columns.Add(Me.colResponseBy)
        Me.tvChanges.Columns.Add(Me.colChangeDate)
        Me.tvChanges.Columns.Add(Me.colResponseDate)
        Me.tvChanges.Columns.Add(Me.colStatus)
        Me.tvChanges.Columns.Add(Me.colBuiltInSW)
        Me.tvChanges.Columns.Add(Me.colChangeNote)
        Me.tvChanges.Columns.Add(Me.colResponseNote)
        Me.tvChanges.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvChanges.GridLinesColor = System.Drawing.Color.LightGray
        Me.tvChanges.GridRowLines = True
        Me.tvChanges.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.tvChanges.Location = New System.Drawing.Point(3, 16)
        Me.tvChanges.Name = "tvChanges"
        Me.tvChanges.NodesConnector = Me.NodeConnector1
        Me.tvChanges.NodeStyle = Me.ElementStyle1
        Me.tvChanges.PathSeparator = ";"
        Me.tvChanges.Size = New System.Drawing.Size(1101, 452)
        Me.tvChanges.Styles.Add(Me.ElementStyle1)
        Me.tvChanges.TabIndex = 0
        '
        'colMessages
        '
        Me.colMessages.Editable = False
        Me.colMessages.Name = "colMessages"
        Me.colMessages.Text = "Messages"
        Me.colMessages.Width.Absolute = 74
        '
        'colChangeFilenames
        '
        Me.colChangeFilenames.Name = "colChangeFilenames"
        Me.colChangeFilenames.Text = "Change File"
        Me.colChangeFilenames.Width.Absolute = 74
        '
        'colResponseFilenames
        '
        Me.colResponseFilenames.Name = "colResponseFilenames"
        Me.colResponseFilenames.Text = "Response File"
        Me.colResponseFilenames.Width.Absolute = 74
        '
        'colChangeId
        '
        Me.colChangeId.Name = "colChangeId"
        Me.colChangeId.Text = "Change Id"
        Me.colChangeId.Width.Absolute = 74
        '
        'colChangeDesc
        '
        Me.colChangeDesc.Name = "colChangeDesc"
        Me.colChangeDesc.Text = "Change Description"
        Me.colChangeDesc.Width.Absolute = 74
        '
        'colChangeBy
        '
        Me.colChangeBy.Name = "colChangeBy"
        Me.colChangeBy.Text = "Change By"
        Me.colChangeBy.Width.Absolute = 74
        '
        'colResponseBy
        '
        Me.colResponseBy.Name = "colResponseBy"
        Me.colResponseBy.Text = "Response By"
        Me.colResponseBy.Width.Absolute = 74
        '
        'colChangeDate
        '
        Me.colChangeDate.Name = "colChangeDate"
        Me.colChangeDate.Text = "Change Date"
        Me.colChangeDate.Width.Absolute = 74
        '
        'colResponseDate
        '
        Me.colResponseDate.Name = "colResponseDate"
        Me.colResponseDate.Text = "Response Date"
        Me.colResponseDate.Width.Absolute = 74
        '
        'colStatus
        '
        Me.colStatus.Name = "colStatus"
        Me.colStatus.Text = "Status"
        Me.colStatus.Width.Absolute = 74
        '
        'colBuiltInSW
        '
        Me.colBuiltInSW.Name = "colBuiltInSW"
        Me.colBuiltInSW.Text = "Built In SW"
        Me.colBuiltInSW.Width.Absolute = 74
        '
        'colChangeNote
        '
        Me.colChangeNote.Name = "colChangeNote"
        Me.colChangeNote.Text = "Change Note"
        Me.colChangeNote.Width.Absolute = 74
        '
        'colResponseNote
        '
        Me.colResponseNote.Name = "colResponseNote"
        Me.colResponseNote.Text = "Response Note"
        Me.colResponseNote.Width.Absolute = 74
        '
        'NodeConnector1
        '
        Me.NodeConnector1.LineColor = System.Drawing.SystemColors.ControlText
        '
        'ElementStyle1
        '
        Me.ElementStyle1.Class = ""
        Me.ElementStyle1.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ElementStyle1.Name = "ElementStyle1"
        Me.ElementStyle1.TextColor = System.Drawing.SystemColors.ControlText
        '
        'lblCaption
        '
        Me.lblCaption.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCaption.AutoEllipsis = True
        Me.lblCaption.Location = New System.Drawing.Point(12, 5)
        Me.lblCaption.Name = "lblCaption"
        Me.lblCaption.Size = New System.Drawing.Size(1082, 46)
        Me.lblCaption.TabIndex = 26
        Me.lblCaption.Text = "The following represents the complete history of changes to the EDMD board. Click " &
    "'Export to CSV' to output a csv file representing these changes."
        Me.lblCaption.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnSaveAsCSV
        '
        Me.btnSaveAsCSV.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSaveAsCSV.Location = New System.Drawing.Point(897, 535)
        Me.btnSaveAsCSV.Name = "btnSaveAsCSV"
        Me.btnSaveAsCSV.Size = New System.Drawing.Size(98, 23)
        Me.btnSaveAsCSV.TabIndex = 31
        Me.btnSaveAsCSV.Text = "&Export to CSV..."
        Me.btnSaveAsCSV.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(1014, 535)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(80, 23)
        Me.btnOK.TabIndex = 30
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'frmEDMDReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1109, 570)
        Me.Controls.Add(Me.btnSaveAsCSV)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lblCaption)
        Me.Controls.Add(Me.gbChanges)
        Me.DoubleBuffered = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmEDMDReport"
        Me.Text = "EDMD Report"
        Me.gbChanges.ResumeLayout(False)
        CType(Me.tvChanges, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents gbChanges As Windows.Forms.GroupBox
    Friend WithEvents NodeConnector1 As DevComponents.AdvTree.NodeConnector
    Friend WithEvents ElementStyle1 As DevComponents.DotNetBar.ElementStyle
    Friend WithEvents lblCaption As Windows.Forms.Label
    Friend WithEvents btnSaveAsCSV As Windows.Forms.Button
    Friend WithEvents btnOK As Windows.Forms.Button
    Friend WithEvents ImageList1 As Windows.Forms.ImageList
    Private WithEvents tvChanges As DevComponents.AdvTree.AdvTree
    Private WithEvents colMessages As DevComponents.AdvTree.ColumnHeader
    Private WithEvents colChangeFilenames As DevComponents.AdvTree.ColumnHeader
    Private WithEvents colResponseFilenames As DevComponents.AdvTree.ColumnHeader
    Private WithEvents colChangeId As DevComponents.AdvTree.ColumnHeader
    Private WithEvents colChangeDesc As DevComponents.AdvTree.ColumnHeader
    Private WithEvents colChangeBy As DevComponents.AdvTree.ColumnHeader
    Private WithEvents colResponseBy As DevComponents.AdvTree.ColumnHeader
    Private WithEvents colChangeDate As DevComponents.AdvTree.ColumnHeader
    Private WithEvents colResponseDate As DevComponents.AdvTree.ColumnHeader
    Private WithEvents colStatus As DevComponents.AdvTree.ColumnHeader
    Private WithEvents colBuiltInSW As DevComponents.AdvTree.ColumnHeader
    Private WithEvents colChangeNote As DevComponents.AdvTree.ColumnHeader
    Private WithEvents colResponseNote As DevComponents.AdvTree.ColumnHeader

End Class
