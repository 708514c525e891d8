Imports DevComponents.DotNetBar
''' <summary>
''' Forces the progress bar item to draw in Office 2000 style format, 
''' even if running on other platform like Office 2007.
''' </summary>
''' <remarks></remarks>
Public Class Office2000ProgressBar
    Inherits DevComponents.DotNetBar.ProgressBarItem

    ''' <summary>
    ''' Displays the progress bar in Office 2000 style regardless of DotNetBar style.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property EffectiveStyle() As DevComponents.DotNetBar.eDotNetBarStyle
        Get
            ' Always returns Office2000, whatever style is set, so the classic look is used.
            Return DevComponents.DotNetBar.eDotNetBarStyle.Office2000
        End Get
    End Property

End Class
