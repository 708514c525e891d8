Partial Class MainUserControl
    Inherits System.Windows.Forms.UserControl

    Private layoutPanel As TableLayoutPanel

    Private Sub InitializeComponent()
        SuspendLayout()
        ' 
        ' MainUserControl
        ' 
        Name = "MainUserControl"
        Size = New System.Drawing.Size(300, 600)
        ResumeLayout(False)
    End Sub
End Class
