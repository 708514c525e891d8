Imports cwUDTDEF
Imports cwOPTDEF
Imports cwPreviewCtl
Imports Xunit

' The preview of a 100 x 60 board with U1 on top at (25, 30), C1 below at (75, 30), both 10 x 10,
' and a hole at (50, 50), shown in a 200 x 120 control on white.
Public Class PreviewTests

    ''' <summary>The control with its kept picture and the mouse reachable.</summary>
    Private Class TestPreview
        Inherits clsPreview
        ''' <summary>
        ''' Copies the kept picture into an array indexed [x, y], the order that CentreOf and the
        ''' lookups a(2, 2) and a(100, 60) use. Its bounds come from PreviewImage rather than from
        ''' the control's Size.
        ''' </summary>
        Public Function Pixels() As Color(,)
            Dim a(PreviewImage.Width - 1, PreviewImage.Height - 1) As Color
            For x As Integer = 0 To PreviewImage.Width - 1
                For y As Integer = 0 To PreviewImage.Height - 1
                    a(x, y) = PreviewImage.GetPixel(x, y)
                Next
            Next
            Return a
        End Function
        ''' <summary>
        ''' Calls the protected handlers directly. A non-zero Wheel raises only OnMouseWheel and
        ''' returns. Otherwise a left press and then a release at p are raised, and the click test
        ''' counts one uMouseClick for each such call. In WinForms one wheel notch is 120, so 240 is
        ''' two notches.
        ''' </summary>
        Public Sub Mouse(ByVal p As Point, Optional ByVal Wheel As Integer = 0)
            Dim e As New MouseEventArgs(MouseButtons.Left, 1, p.X, p.Y, Wheel)
            If Wheel <> 0 Then OnMouseWheel(e) : Return
            OnMouseDown(e)
            OnMouseUp(e)
        End Sub
    End Class

    ''' <summary>
    ''' MakePreview sets this as the component preview colour with transparency 0, and CentreOf
    ''' matches pixels against it by exact ARGB.
    ''' </summary>
    Private Shared ReadOnly CptColour As Color = Color.FromArgb(200, 40, 60)

    ''' <summary>
    ''' Adds a closed rectangle centred at (x, y) with half-width hw and half-height hh, built from
    ''' four line segments. The index (i + 1) Mod 4 joins the fourth corner back to the first. For
    ''' example, the board's call (50, 30, 50, 30) spans x 0..100 and y 0..30+30 = 60.
    ''' </summary>
    Private Shared Sub Square(ByVal Ent As clsBaseComponent, ByVal x As Double, ByVal y As Double, ByVal hw As Double, ByVal hh As Double)
        Dim e As clsExtrusion = Ent.Shape.AddExtrusion()
        Dim pts = {(x - hw, y - hh), (x + hw, y - hh), (x + hw, y + hh), (x - hw, y + hh)}
        For i As Integer = 0 To 3
            Dim s As clsLineSegment = e.AddLineSegment()
            s.x1 = pts(i).Item1 : s.y1 = pts(i).Item2
            s.x2 = pts((i + 1) Mod 4).Item1 : s.y2 = pts((i + 1) Mod 4).Item2
        Next
    End Sub

    Private Shared Function MakePreview() As TestPreview
        ' The feature lives on the shared options singleton, so this colour stays set for every
        ' later test in the process.
        Dim f As clsFeature = clsOptions.Instance.GetFeature(clsBaseComponent.ComponentType.Component)
        f.PreviewRed = CptColour.R : f.PreviewGreen = CptColour.G : f.PreviewBlue = CptColour.B : f.PreviewTransparency = 0
        Dim revs As New clsECADRevisions
        revs.AddRevision()
        Dim b As clsBoard = revs.objECAD.AddBoard()
        Square(b, 50, 30, 50, 30)
        For Each c In {("U1", 25.0, True), ("C1", 75.0, False)}
            Dim cpt As clsComponent = b.AddComponent()
            ' Each component's outline is a 10 x 10 square about its own origin. The instance's
            ' Xpos and Ypos then place it at (25, 30) or (75, 30).
            Square(cpt, 0, 0, 5, 5)
            Dim inst As clsInstance = cpt.AddInstance()
            inst.RefDes = c.Item1 : inst.Xpos = c.Item2 : inst.Ypos = 30 : inst.OnTop = c.Item3
        Next
        Dim hole As clsHole = b.AddHole(False)
        ' The hole's outline is a single circle segment of diameter 4, placed through the hole's
        ' Xpos and Ypos.
        Dim h As clsLineSegment = hole.Shape.AddExtrusion().AddLineSegment(clsLineSegment.enumsegType.Circle)
        h.Diameter = 4
        hole.Xpos = 50 : hole.Ypos = 50
        Dim p As New TestPreview With {.Size = New Size(200, 120), .BackColor = Color.White}
        p.ShowPreview(revs, 1)
        Return p
    End Function

    ''' <summary>The centre of the pixels of the colour c, Nothing when there are none.</summary>
    Private Shared Function CentreOf(ByVal a As Color(,), ByVal c As Color) As Point?
        Dim n, sx, sy As Integer
        For x As Integer = 0 To a.GetLength(0) - 1
            For y As Integer = 0 To a.GetLength(1) - 1
                If a(x, y).ToArgb = c.ToArgb Then n += 1 : sx += x : sy += y
            Next
        Next
        ' Returning Nothing when no pixel matches lets a test assert that the colour is gone.
        If n = 0 Then Return Nothing
        Return New Point(sx \ n, sy \ n)
    End Function

    <Fact>
    Public Sub Draws_top_component_in_its_colour_on_the_board_and_hides_it_on_request()
        Using p As TestPreview = MakePreview()
            Dim a As Color(,) = p.Pixels()
            Dim u1 As Point? = CentreOf(a, CptColour)
            Assert.True(u1.HasValue AndAlso u1.Value.X < 100, "U1 is drawn left of the middle")
            ' The corner pixel is still the white background, while the control's middle pixel at
            ' (100, 60) has something drawn on it.
            Assert.Equal(Color.White.ToArgb, a(2, 2).ToArgb)
            Assert.NotEqual(Color.White.ToArgb, a(100, 60).ToArgb)
            p.ShowComponents(False, True)
            Assert.False(CentreOf(p.Pixels(), CptColour).HasValue)
        End Using
    End Sub

    <Fact>
    Public Sub Bottom_view_shows_the_bottom_component_mirrored()
        Using p As TestPreview = MakePreview()
            ' Starts as Nothing, so Assert.False passes only if BoardSideChanged was raised with
            ' False.
            Dim sideTop As Boolean? = Nothing
            AddHandler p.BoardSideChanged, Sub(top) sideTop = top
            p.ShowFront(False)
            ' C1 lies right of the middle (x 75) and is seen from below on the left.
            Dim c1 As Point? = CentreOf(p.Pixels(), CptColour)
            Assert.True(c1.HasValue AndAlso c1.Value.X < 100, "C1 is drawn left of the middle")
            Assert.False(sideTop)
        End Using
    End Sub

    <Fact>
    Public Sub Click_picks_a_component_only_when_the_filter_allows()
        Using p As TestPreview = MakePreview()
            ' Value throws if U1 has no pixel, which would fail the test before any click is made.
            Dim u1 As Point = CentreOf(p.Pixels(), CptColour).Value
            Dim clicks As Integer
            AddHandler p.uMouseClick, Sub() clicks += 1
            ' With only the NPTH filter set, the click on U1 selects nothing, but it still raises
            ' uMouseClick.
            p.SelectionFilter = clsPreview.enSelectionFilter.enNPTH
            p.Mouse(u1)
            Assert.Empty(p.SelectedInstances)
            p.SelectionFilter = clsPreview.enSelectionFilter.enComponents Or clsPreview.enSelectionFilter.enNPTH
            p.Mouse(u1)
            Assert.Equal("U1", CType(p.SelectedInstances.Keys.Single(), clsInstance).RefDes)
            ' Both clicks are counted whatever the filter allows.
            Assert.Equal(2, clicks)
        End Using
    End Sub

    <Fact>
    Public Sub Zoom_extents_after_zooming_in_gives_the_whole_board_back()
        Using p As TestPreview = MakePreview()
            Dim whole As Color(,) = p.Pixels()
            ' Two wheel notches at (50, 60) zoom in far enough that the corner pixel (2, 2) is no
            ' longer the white background.
            p.Mouse(New Point(50, 60), 240)
            Assert.NotEqual(whole(2, 2).ToArgb, p.Pixels()(2, 2).ToArgb)
            p.ZoomExtents()
            ' Compares every pixel in order, so ZoomExtents has to restore the exact picture that
            ' was first drawn.
            Assert.Equal(whole.Cast(Of Color).Select(Function(c) c.ToArgb), p.Pixels().Cast(Of Color).Select(Function(c) c.ToArgb))
        End Using
    End Sub

End Class
