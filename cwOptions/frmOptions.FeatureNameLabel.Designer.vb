Partial Class frmOptions
    Inherits DevComponents.DotNetBar.Office2007Form

    Friend WithEvents lblFeatureName As System.Windows.Forms.Label
End Class
