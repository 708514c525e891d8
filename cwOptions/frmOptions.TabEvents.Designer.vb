Partial Class frmOptions
    Inherits DevComponents.DotNetBar.Office2007Form

    Public Event ProstepEDMDTabSelected As ProstepEDMDTabSelectedEventHandler
End Class
