''' <summary>
''' Holds one process-wide palette of colors, images and fonts as public shared fields, so drawing
''' code reads the same values without creating an instance. The fields are writable rather than
''' constant, so assigning one changes what every later reader sees.
''' </summary>
Public Class SWColorScheme
    ' Text
    Public Shared textClr As Color = Color.Black
    Public Shared textHotClr As Color = Color.Black

    ' Caption
    Public Shared captionBackgroundClr As Color = Color.FromArgb(255,241,241,241)
    ''' <summary>
    ''' The caption images have no initializer and stay Nothing until other code assigns them, so
    ''' anything drawing them must allow for a missing image.
    ''' </summary>
    Public Shared imgLogo As Image
    Public Shared imgHelp As Image
    Public Shared imgClose As Image
    Public Shared imgMinimize As Image
    Public Shared imgMaximize As Image
    Public Shared imgRestore As Image

    ' Outline
    Public Shared outlineClr As Color = Color.FromArgb(255, 192, 192, 192)

    ' Buttons 
    Public Shared btnTextClr As Color = Color.FromArgb(255, 0, 0, 0)
    Public Shared btnInactiveClr As Color = Color.FromArgb(255, 247, 247, 247)
    Public Shared btnOutlineClr As Color = Color.FromArgb(255, 177, 177, 177)
    Public Shared btnHotClr As Color = Color.FromArgb(255, 255, 255, 255)
    ''' <summary>
    ''' The hot outline is darker than the normal outline (98 against 177 per channel), giving a
    ''' hovered button a stronger border.
    ''' </summary>
    Public Shared btnHotOutlineClr As Color = Color.FromArgb(255, 98, 98, 98)
    Public Shared btnCheckedClr As Color = Color.FromArgb(255, 177, 177, 177)
    Public Shared btnPressedClr As Color = Color.FromArgb(255, 230, 230, 230)
    Public Shared btnPressedOutlineClr As Color = Color.FromArgb(255, 166, 166, 166)
    Public Shared captionBtnHotClr As Color = Color.FromArgb(255, 255, 255, 255)
    Public Shared captionBtnHotOutlineClr As Color = Color.FromArgb(255, 98, 98, 98)
    Public Shared captionBtnCheckedClr As Color = Color.FromArgb(255, 177, 177, 177)
    Public Shared captionBtnCheckedOutlineClr As Color = Color.FromArgb(255, 98, 98, 98)
    Public Shared captionBtnPressedClr As Color = Color.FromArgb(255, 230, 230, 230)
    Public Shared captionBtnPressedOutlineClr As Color = Color.FromArgb(255, 166, 166, 166)

    Public Shared cmBackgroundClr As Color = Color.FromArgb(255, 247, 247, 247)
    Public Shared arrowClr As Color = Color.FromArgb(255, 0, 0, 0)

    ''' <summary>
    ''' Each font is a single shared instance, so disposing it would leave every user holding a
    ''' disposed font.
    ''' </summary>
    Public Shared regularFont As Font = New Font("Segoe UI", 9)
    Public Shared boldFont As Font = New Font("Segoe UI", 9, FontStyle.Bold)
End Class
