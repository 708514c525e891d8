Imports DevComponents.DotNetBar
Imports swCADFunc

''' <summary>
''' The main window's ribbon items: the suite's items drawn in the host's colour scheme
''' (SWColorScheme) and font.
''' </summary>
Public Class CMButton
    Inherits ButtonItem
End Class

''' <summary>
''' A button of the caption row (open, save, help, minimize, maximize, close).
''' </summary>
Public Class CaptionButton
    Inherits ButtonItem
End Class

''' <summary>
''' A ribbon tab.
''' </summary>
Public Class CMTab
    Inherits RibbonTabItem
End Class

''' <summary>
''' The first tab of the ribbon: a tab-like button whose sub items open as the file menu.
''' </summary>
Public Class CMFileTab
    Inherits ButtonItem
End Class

''' <summary>
''' A group of buttons on a ribbon tab, on the scheme's background.
''' </summary>
Public Class CMRibbonBar
    Inherits RibbonBar

    Public Sub New()
        MyBase.New()
        BackColor = SWColorScheme.cmBackgroundClr
        ForeColor = SWColorScheme.btnTextClr
        Font = SWColorScheme.regularFont
    End Sub
End Class

''' <summary>
''' The panel of one ribbon tab, on the scheme's background.
''' </summary>
Public Class CMRibbonPanel
    Inherits RibbonPanel

    Public Sub New()
        MyBase.New()
        BackColor = SWColorScheme.cmBackgroundClr
    End Sub
End Class
