<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCWChild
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
      Me.TopLeftCornerSize = 0
      Me.TopRightCornerSize = 0
      Me.BottomLeftCornerSize = 0
      Me.BottomRightCornerSize = 0
      Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCWChild))
      Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
      Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
      Me.ctlPreview = New cwPreviewCtl.clsPreview()
      Me.ctlUDTTree = New cwUDTTree.ctlUDTTree()
      Me.ctlUDTTree2 = New cwUDTTree.ctlUDTTree()
      CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
      Me.SplitContainer1.Panel1.SuspendLayout()
      Me.SplitContainer1.Panel2.SuspendLayout()
      Me.SplitContainer1.SuspendLayout()
      CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
      Me.SplitContainer2.Panel1.SuspendLayout()
      Me.SplitContainer2.Panel2.SuspendLayout()
      Me.SplitContainer2.SuspendLayout()
      Me.SuspendLayout()
      '
      'SplitContainer1
      '
      Me.SplitContainer1.BackColor = System.Drawing.Color.LightGray
      Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
      Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
      Me.SplitContainer1.Name = "SplitContainer1"
      '
      'SplitContainer1.Panel1
      '
      Me.SplitContainer1.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(185, Byte), Integer))
      Me.SplitContainer1.Panel1.Controls.Add(Me.SplitContainer2)
      '
      'SplitContainer1.Panel2
      '
      Me.SplitContainer1.Panel2.BackColor = System.Drawing.Color.Transparent
      Me.SplitContainer1.Panel2.Controls.Add(Me.ctlPreview)
      Me.SplitContainer1.Size = New System.Drawing.Size(560, 396)
      Me.SplitContainer1.SplitterDistance = 155
      Me.SplitContainer1.TabIndex = 0
      '
      'SplitContainer2
      '
      Me.SplitContainer2.BackColor = System.Drawing.Color.FromArgb(CType(CType(202, Byte), Integer), CType(CType(205, Byte), Integer), CType(CType(214, Byte), Integer))
      Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
      Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
      Me.SplitContainer2.Name = "SplitContainer2"
      Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
      '
      'SplitContainer2.Panel1
      '
      Me.SplitContainer2.Panel1.Controls.Add(Me.ctlUDTTree)
      '
      'SplitContainer2.Panel2
      '
      Me.SplitContainer2.Panel2.Controls.Add(Me.ctlUDTTree2)
      Me.SplitContainer2.Panel2MinSize = 1
      Me.SplitContainer2.Size = New System.Drawing.Size(155, 396)
      Me.SplitContainer2.SplitterDistance = 198
      Me.SplitContainer2.TabIndex = 1
      '
      'ctlPreview
      '
      Me.ctlPreview.BackColor = System.Drawing.Color.Transparent
      Me.ctlPreview.Dock = System.Windows.Forms.DockStyle.Fill
      Me.ctlPreview.Location = New System.Drawing.Point(0, 0)
      Me.ctlPreview.Name = "ctlPreview"
      Me.ctlPreview.Size = New System.Drawing.Size(401, 396)
      Me.ctlPreview.TabIndex = 0
      '
      'ctlUDTTree
      '
      Me.ctlUDTTree.BackColor = System.Drawing.Color.FromArgb(CType(CType(226, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(236, Byte), Integer))
      Me.ctlUDTTree.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
      Me.ctlUDTTree.Dock = System.Windows.Forms.DockStyle.Fill
      Me.ctlUDTTree.Location = New System.Drawing.Point(0, 0)
      Me.ctlUDTTree.Name = "ctlUDTTree"
      Me.ctlUDTTree.Size = New System.Drawing.Size(155, 198)
      Me.ctlUDTTree.TabIndex = 0
      '
      'ctlUDTTree2
      '
      Me.ctlUDTTree2.BackColor = System.Drawing.Color.FromArgb(CType(CType(226, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(236, Byte), Integer))
      Me.ctlUDTTree2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
      Me.ctlUDTTree2.Dock = System.Windows.Forms.DockStyle.Fill
      Me.ctlUDTTree2.Location = New System.Drawing.Point(0, 0)
      Me.ctlUDTTree2.Name = "ctlUDTTree2"
      Me.ctlUDTTree2.Size = New System.Drawing.Size(155, 194)
      Me.ctlUDTTree2.TabIndex = 0
      '
      'frmCWChild
      '
      Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
      Me.ClientSize = New System.Drawing.Size(560, 396)
      Me.Controls.Add(Me.SplitContainer1)
      Me.DoubleBuffered = True
      Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
      Me.KeyPreview = True
      Me.Name = "frmCWChild"
      Me.SplitContainer1.Panel1.ResumeLayout(False)
      Me.SplitContainer1.Panel2.ResumeLayout(False)
      CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
      Me.SplitContainer1.ResumeLayout(False)
      Me.SplitContainer2.Panel1.ResumeLayout(False)
      Me.SplitContainer2.Panel2.ResumeLayout(False)
      CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
      Me.SplitContainer2.ResumeLayout(False)
      Me.ResumeLayout(False)
      AddHandler ctlUDTTree.NodeSelected, AddressOf ctlUDTTree_NodeSelected
      AddHandler ctlUDTTree2.NodeSelected, AddressOf ctlUDTTree_NodeSelected
      AddHandler objUDTTree.NodeSelected, AddressOf ctlUDTTree_NodeSelected
      AddHandler objUDTTree2.NodeSelected, AddressOf ctlUDTTree_NodeSelected
      AddHandler ctlUDTTree.NodeExpandCollapseRequested, AddressOf Handle_ExpandCollapse
      AddHandler ctlUDTTree2.NodeExpandCollapseRequested, AddressOf Handle_ExpandCollapse
      AddHandler objUDTTree.NodeExpandCollapseRequested, AddressOf Handle_ExpandCollapse
      AddHandler objUDTTree2.NodeExpandCollapseRequested, AddressOf Handle_ExpandCollapse

   End Sub
   Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
   Friend WithEvents ctlPreview As cwPreviewCtl.clsPreview
   Friend WithEvents ctlUDTTree As cwUDTTree.ctlUDTTree
   Friend WithEvents SplitContainer2 As SplitContainer
   Friend WithEvents ctlUDTTree2 As cwUDTTree.ctlUDTTree
End Class
