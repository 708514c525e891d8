Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports cwCustomControls

Partial Class frmOptions
    Inherits DevComponents.DotNetBar.Office2007Form

End Class
