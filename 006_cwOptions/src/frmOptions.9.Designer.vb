Partial Class frmOptions
    Inherits DevComponents.DotNetBar.Office2007Form

End Class
