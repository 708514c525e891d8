' Draws its own caption close button and pin button on top of the standard bar caption, using
' images from a resource manager. SetBarImages loads the three images through the DPI helper.
' OnPreRender runs for each caption part and sets its bounds to the image size at the right edge,
' keeping a slightly shrunk copy in pinRect or closeRect. OnPaint uses those stored rectangles
' after the base paint, so images must be set and a pre-render must have run before the buttons
' appear.
Imports System.Drawing
Imports System.Windows.Forms
Public Class PinBar
    Inherits DevComponents.DotNetBar.Bar
    Private pinImage As Image = Nothing
    Private closeImage As Image = Nothing
    Private unpinImage As Image = Nothing
    Private pinRect As Rectangle
    Private closeRect As Rectangle

    Sub New()
    End Sub
    Public Sub SetBarImages(ByVal rm As System.Resources.ResourceManager, ByVal objDPIHelper As cwDPIHelper.clsCWDPIHelper)

        pinImage = objDPIHelper.GetImageResource(rm, "Pin")
        closeImage = objDPIHelper.GetImageResource(rm, "Close")
        unpinImage = objDPIHelper.GetImageResource(rm, "UnPin")

    End Sub
    Protected Overloads Overrides Sub OnPreRender(ByVal e As DevComponents.DotNetBar.RenderBarEventArgs)
        If e.Part = DevComponents.DotNetBar.eBarRenderPart.CaptionClose And closeImage IsNot Nothing Then
            e.Bounds.Height = closeImage.Height
            e.Bounds.Width = closeImage.Width
            ' The close button sits flush with the right edge; with a 200-wide display and a
            ' 16-pixel image, X is 184.
            e.Bounds.X = Me.DisplayRectangle.Width - closeImage.Width
            e.Bounds.Y = Me.DisplayRectangle.Y
            closeRect = e.Bounds

            ' Shrinking by one pixel on each side turns 16x16 into 14x14 at offset +1, so the
            ' white fill leaves a one-pixel edge of the base-drawn button.
            closeRect.Inflate(-1, -1)

        ElseIf e.Part = DevComponents.DotNetBar.eBarRenderPart.CaptionPin And pinImage IsNot Nothing Then
            e.Bounds.Height = pinImage.Height
            e.Bounds.Width = pinImage.Width
            ' The pin goes one image width left of close, with a one-pixel gap: 200 - 32 - 1 =
            ' 167, so it spans 167 to 182.
            e.Bounds.X = Me.DisplayRectangle.Width - 2 * pinImage.Width - 1
            e.Bounds.Y = Me.DisplayRectangle.Y
            pinRect = e.Bounds
            pinRect.Inflate(-1, -1)
        End If
        MyBase.OnPreRender(e)
    End Sub

    Protected Overloads Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)

        ' In auto-hide mode the unpin image is shown in the pin slot instead of the pin image.
        If Me.AutoHide Then
            If unpinImage IsNot Nothing Then
                Using bkBrush As New SolidBrush(Color.White)
                    e.Graphics.FillRectangle(bkBrush, pinRect)
                End Using
                e.Graphics.DrawImage(unpinImage, New Point(pinRect.X, pinRect.Y))
            End If

        Else
            If pinImage IsNot Nothing Then
                Using bkBrush As New SolidBrush(Color.White)
                    e.Graphics.FillRectangle(bkBrush, pinRect)
                End Using
                e.Graphics.DrawImage(pinImage, New Point(pinRect.X, pinRect.Y))
            End If

        End If
        If closeImage IsNot Nothing Then
            Using bkBrush As New SolidBrush(Color.White)
                e.Graphics.FillRectangle(bkBrush, closeRect)
            End Using
            e.Graphics.DrawImage(closeImage, New Point(closeRect.X, closeRect.Y))
        End If

    End Sub

End Class
