''' <summary>
''' Square image button of a form, sized to hold an image of the DPI image size.
''' </summary>
Public Class cwFormButton
    Inherits Button

    ' Space between the image and the button's edge, on each side.
    Private Const ImageMargin As Integer = 4

    Public Sub New(ByVal name As String)
        MyBase.New()
        Me.Name = name
        Dim side As Integer = clsCWDPIHelper.Instance().GetImageSize() + 2 * ImageMargin
        Me.Size = New Size(side, side)
        Me.ImageAlign = ContentAlignment.MiddleCenter
        Me.UseVisualStyleBackColor = True
    End Sub

End Class
