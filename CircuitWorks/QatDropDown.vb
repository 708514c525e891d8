' Paints the quick-access customize button itself, filling its rectangle with the caption color,
' or the hot color while the mouse is over it. On top of that it draws a small down-pointing
' triangle with a short bar above it. Offsets are scaled for screens above 96 DPI.
Imports System.Drawing
Imports DevComponents.DotNetBar
''' <summary>
''' Custom control for handling the drawing of the QAT to make it look like Office 2007
''' </summary>
''' <remarks></remarks>
Public Class QatDropDown
    Inherits QatCustomizeItem

    Public Overrides Sub Paint(ByVal p As DevComponents.DotNetBar.ItemPaintArgs)
        Dim bgcolor As Color = SWColorScheme.captionBackgroundClr
        If IsMouseOver Then
            bgcolor = SWColorScheme.captionBtnHotClr
        End If
        Dim ss1 As Single
        Using brsh As New SolidBrush(bgcolor)
            p.Graphics.FillRectangle(brsh, m_Rect)
        End Using

        ss1 = 1
        Dim dpi As Single = (p.Graphics.DpiX)
        ' At 144 DPI ss1 becomes 1.5; at 96 DPI or less it stays 1.
        If dpi > 96 Then
            ss1 = dpi / 96
        End If

        ' draw arrow part of the button
        Dim arrNoteArrow0(2) As Point
        ' The tip sits 4*ss1 below the centre, and the base corners lie 3*ss1 above the tip. At 96
        ' DPI that gives a triangle 4 wide and 3 tall.
        arrNoteArrow0(0) = New Point(m_Rect.Left + m_Rect.Width / 2, m_Rect.Top + m_Rect.Height / 2 + 4 * ss1)
        arrNoteArrow0(1) = New Point(arrNoteArrow0(0).X - 2 * ss1, arrNoteArrow0(0).Y - 3 * ss1)
        arrNoteArrow0(2) = New Point(arrNoteArrow0(0).X + 2 * ss1, arrNoteArrow0(1).Y)
        Dim arrowClr As Color = SWColorScheme.arrowClr
        Using gbr As New SolidBrush(arrowClr)
            p.Graphics.FillPolygon(gbr, arrNoteArrow0)
        End Using

        Using pen As New Pen(arrowClr)
            ' The bar spans the base corners and sits ss1+3 above the base, so at 96 DPI it is at
            ' centre-3.
            p.Graphics.DrawLine(pen, New PointF(arrNoteArrow0(1).X, arrNoteArrow0(1).Y - 1 * ss1 - 3), New PointF(arrNoteArrow0(2).X, arrNoteArrow0(2).Y - 1 * ss1 - 3))
        End Using

    End Sub

    ''' <summary>
    ''' Because the base sizing never runs here, m_Rect keeps whatever bounds it already has.
    ''' </summary>
    Public Overrides Sub RecalcSize()
    End Sub
End Class
