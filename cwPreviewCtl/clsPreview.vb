Imports cwUDTDEF
Imports cwOPTDEF

''' <summary>
''' The 2D preview of a board: draws the shown revision's board on a bitmap kept in the control, in
''' board units scaled to the control, with the colours of the options. Zoom, pan, top or bottom view
''' (the bottom is seen mirrored), picking entities with the mouse, and printing of the kept picture.
''' </summary>
Public Class clsPreview
    Inherits UserControl

    ''' <summary>The kinds of entity a click may pick; combined as flags.</summary>
    <Flags>
    Public Enum enSelectionFilter
        ''' <summary>
        ''' Each value is a separate bit, so SelectionFilter can hold any mix of kinds; the same
        ''' values key m_Show, which holds every kind except enNone.
        ''' </summary>
        enNone = 0
        enComponents = 1
        enNPTH = 2
        enPTH = 4
        enTraces = 8
        enPads = 16
        enVias = 32
        enFilledAreas = 64
        ''' <summary>
        ''' As Items shows, this kind takes in every keep-in and keep-out list of the board, the
        ''' component groups and the other outlines.
        ''' </summary>
        enKeepouts = 128
    End Enum

    ''' <summary>
    ''' Raised by ShowFront after the picture has been redrawn for the new side.
    ''' </summary>
    Public Event BoardSideChanged(ByVal TopView As Boolean)
    ''' <summary>0 pick, 1 pan, 2 zoom, 3 zoom window.</summary>
    Public Event PanModeChanged(ByVal NewMode As Byte)
    ''' <summary>
    ''' Carries no data; handlers read SelectedInstances. It is raised after every pick, including a
    ''' click on nothing that empties the selection.
    ''' </summary>
    Public Event uMouseClick()

    ''' <summary>
    ''' With the default enNone, PickAt tests no kind at all, so every click in pick mode only
    ''' clears the selection.
    ''' </summary>
    Public Property SelectionFilter As enSelectionFilter = enSelectionFilter.enNone
    ''' <summary>When an animation ends, stay on the animated revision (True) or go back to the latest.</summary>
    Public Property UseNew As Boolean
    ''' <summary>Index of the revision shown; -1 (or out of range) shows the latest.</summary>
    Public Property DisplayedRevision As Integer = -1
    ''' <summary>Steps left of a running animation; setting it to 0 stops the animation.</summary>
    Public lAnimating As Integer
    ''' <summary>Files that a full draw writes the top and bottom copper to (trace decals); empty: none.</summary>
    Public Property topTracesBMP As String = ""
    Public Property bottomTracesBMP As String = ""
    ''' <summary>The picked entities: the placed instance (or the entity itself when it has none) and its entity.</summary>
    Public ReadOnly Property SelectedInstances As New Dictionary(Of Object, clsBaseComponent)

    ''' <summary>
    ''' Set only by ShowPreview; until then CurrentBoard returns Nothing, and drawing, picking and
    ''' animating do nothing beyond clearing the picture.
    ''' </summary>
    Private m_Revisions As clsECADRevisions
    ''' <summary>
    ''' Counted from 1; a number outside the board list makes CurrentBoard fall back to the first
    ''' board.
    ''' </summary>
    Private m_BoardNo As Integer = 1
    ''' <summary>
    ''' A 1×1 bitmap, so that OnPaint and printing have an image before the first Compose; Compose
    ''' replaces it whenever the client size changes.
    ''' </summary>
    Private m_Bitmap As New Bitmap(1, 1)
    Private m_Top As Boolean = True
    ''' <summary>
    ''' m_Scale is pixels per board unit, and (m_CX, m_CY) is the board point shown at the centre of
    ''' the control; ViewMatrix builds the view from these three alone.
    ''' </summary>
    Private m_Scale As Double = 1
    Private m_CX As Double, m_CY As Double
    ''' <summary>
    ''' Tool mode, changed only through SetMode; mouse moves and releases act on it.
    ''' </summary>
    Private m_Mode As Byte
    ''' <summary>
    ''' m_Down is where the left button went down, m_Last the previous mouse position, and
    ''' m_Dragging is True from a left-button press until its release.
    ''' </summary>
    Private m_Down As Point, m_Last As Point, m_Dragging As Boolean
    ''' <summary>
    ''' Shared by the page setup dialog and every print document, so settings chosen once apply to
    ''' later prints and previews.
    ''' </summary>
    Private m_PageSettings As New PageSettings
    ''' <summary>
    ''' Cache of geometry colours by entity type, filled lazily by ColourOf; component colours are
    ''' never stored here.
    ''' </summary>
    Private m_Colours As New Dictionary(Of clsBaseComponent.ComponentType, Color)
    ''' <summary>
    ''' Besides visibility, the order of these keys sets the order in which BoardBounds and PickAt
    ''' go through the kinds; since every kind used is present, indexing in Compose and SetShown
    ''' always finds its key.
    ''' </summary>
    Private m_Show As New Dictionary(Of enSelectionFilter, Boolean) From {
        {enSelectionFilter.enComponents, True}, {enSelectionFilter.enNPTH, True}, {enSelectionFilter.enPTH, True},
        {enSelectionFilter.enTraces, True}, {enSelectionFilter.enPads, True}, {enSelectionFilter.enVias, True},
        {enSelectionFilter.enFilledAreas, True}, {enSelectionFilter.enKeepouts, True}}
    Private m_ShowNotes As Boolean = True
    Private m_ShowOrigins As Boolean
    Private m_ShowRefDes As Boolean
    Private m_ShowFiltered As Boolean

    Public Sub New()
        ' The whole kept bitmap is copied out in OnPaint, and double buffering keeps that copy and
        ' the rubber band from flickering.
        DoubleBuffered = True
        ' The board window sets a transparent back colour; the picture is then drawn on the window colour.
        SetStyle(ControlStyles.SupportsTransparentBackColor, True)
    End Sub

#Region "Show"

    ''' <summary>Shows board n (from 1) of the shown revision, fitted to the control.</summary>
    Public Sub ShowPreview(ByVal Revisions As clsECADRevisions, ByVal n As Integer)
        ' The revisions must be stored first, because CurrentBoard, and through it BoardBounds and
        ' the drawing, read them.
        m_Revisions = Revisions
        m_BoardNo = n
        ' The keys of the old selection belong to the previous board, so they are dropped before
        ' anything is drawn.
        SelectedInstances.Clear()
        RefreshPens()
        ' Refits the view each time a board is shown, so zoom and pan from an earlier board are
        ' lost.
        FitTo(BoardBounds())
        DrawPreview(True)
    End Sub

    Public Sub ShowComponents(ByVal Show As Boolean, ByVal RefreshPreview As Boolean)
        SetShown(enSelectionFilter.enComponents, Show, RefreshPreview)
    End Sub
    Public Sub ShowNonPlatedHoles(ByVal Show As Boolean, ByVal RefreshPreview As Boolean)
        SetShown(enSelectionFilter.enNPTH, Show, RefreshPreview)
    End Sub
    Public Sub ShowPlatedHoles(ByVal Show As Boolean, ByVal RefreshPreview As Boolean)
        SetShown(enSelectionFilter.enPTH, Show, RefreshPreview)
    End Sub
    Public Sub ShowTraces(ByVal Show As Boolean, ByVal RefreshPreview As Boolean)
        SetShown(enSelectionFilter.enTraces, Show, RefreshPreview)
    End Sub
    Public Sub ShowPads(ByVal Show As Boolean, ByVal RefreshPreview As Boolean)
        SetShown(enSelectionFilter.enPads, Show, RefreshPreview)
    End Sub
    Public Sub ShowVias(ByVal Show As Boolean, ByVal RefreshPreview As Boolean)
        SetShown(enSelectionFilter.enVias, Show, RefreshPreview)
    End Sub
    Public Sub ShowFilledAreas(ByVal Show As Boolean, ByVal RefreshPreview As Boolean)
        SetShown(enSelectionFilter.enFilledAreas, Show, RefreshPreview)
    End Sub
    ''' <summary>
    ''' This switches the enKeepouts kind, which covers all the outline lists that Items gathers for
    ''' it.
    ''' </summary>
    Public Sub ShowOutlines(ByVal Show As Boolean, ByVal RefreshPreview As Boolean)
        SetShown(enSelectionFilter.enKeepouts, Show, RefreshPreview)
    End Sub
    Public Sub ShowAnnotations(ByVal Show As Boolean, ByVal RefreshPreview As Boolean)
        ' Only the flag changes; notes are drawn in Compose after all entities.
        m_ShowNotes = Show
        If RefreshPreview Then DrawPreview(False)
    End Sub
    Public Sub ShowOrigins(ByVal Show As Boolean, ByVal RefreshPreview As Boolean)
        m_ShowOrigins = Show
        If RefreshPreview Then DrawPreview(False)
    End Sub
    Public Sub ShowRefDes(ByVal Show As Boolean, ByVal RefreshPreview As Boolean)
        m_ShowRefDes = Show
        If RefreshPreview Then DrawPreview(False)
    End Sub
    ''' <summary>Filtered-out entities are drawn as dashed outlines while this is on.</summary>
    Public Sub ShowFiltered(ByVal Show As Boolean, ByVal RefreshPreview As Boolean)
        ' While on, Items also yields filtered-out entities, DrawItem draws them dashed, and
        ' PickAt may pick them.
        m_ShowFiltered = Show
        If RefreshPreview Then DrawPreview(False)
    End Sub

    ''' <summary>
    ''' A False RefreshPreview lets a caller switch several kinds and then redraw once.
    ''' </summary>
    Private Sub SetShown(ByVal Kind As enSelectionFilter, ByVal Show As Boolean, ByVal RefreshPreview As Boolean)
        m_Show(Kind) = Show
        If RefreshPreview Then DrawPreview(False)
    End Sub

    ''' <summary>Top (True) or bottom view; the bottom is seen mirrored left to right.</summary>
    Public Sub ShowFront(ByVal Top As Boolean)
        ' m_Top must change before the redraw, because ViewMatrix mirrors by it and DrawItem pales
        ' the entities of the other side by it.
        m_Top = Top
        DrawPreview(False)
        RaiseEvent BoardSideChanged(Top)
    End Sub

    ''' <summary>Takes the preview colours of each entity type from the options again.</summary>
    Public Sub RefreshPens()
        ' Clearing the cache is enough, because ColourOf reads each type again on its next use;
        ' nothing is redrawn here.
        m_Colours.Clear()
    End Sub

#End Region

#Region "Draw"

    ''' <summary>Draws all that is switched on into the kept bitmap and puts it on screen; Full also
    ''' writes the trace decal files.</summary>
    Public Sub DrawPreview(ByVal Full As Boolean)
        ' Compose comes first, so the screen picture is ready before the decals; WriteTraceBitmaps
        ' changes m_Top while it works and restores it afterwards.
        Compose()
        If Full Then WriteTraceBitmaps()
        PutPreviewOnScreen()
    End Sub

    ' Each kind is drawn in its place among the others, so a change of one kind redraws the kept
    ' picture; PutPreviewOnScreen then shows it.
    Public Sub DrawBoard()
        Compose()
    End Sub
    Public Sub DrawComponents()
        Compose()
    End Sub
    Public Sub DrawNonPlatedHoles()
        Compose()
    End Sub
    Public Sub DrawPlatedHoles()
        Compose()
    End Sub
    Public Sub DrawTraces()
        Compose()
    End Sub
    Public Sub DrawPads()
        Compose()
    End Sub
    Public Sub DrawVias()
        Compose()
    End Sub
    Public Sub DrawFilledAreas()
        Compose()
    End Sub
    Public Sub DrawOutlines()
        Compose()
    End Sub
    Public Sub DrawAnnotations()
        Compose()
    End Sub

    Public Sub PutPreviewOnScreen()
        ' Update paints the invalidated area at once instead of waiting for the message loop, so
        ' each step of an animation or drag appears before the next one starts.
        Invalidate()
        Update()
    End Sub

    ''' <summary>The kept picture (for a derived control).</summary>
    Protected ReadOnly Property PreviewImage As Bitmap
        Get
            ' This is the live bitmap itself, and Compose disposes and replaces it when the size
            ' changes, so a derived control should not keep it across draws.
            Return m_Bitmap
        End Get
    End Property

    Private ReadOnly Property Background As Color
        Get
            ' A back colour with any transparency is replaced by the window colour, so that
            ' clearing the bitmap and the paler blend in DrawItem both work on an opaque colour.
            Return If(BackColor.A = 255, BackColor, SystemColors.Window)
        End Get
    End Property

    Private Sub Compose()
        ' A minimised or zero-sized control still gets a 1×1 bitmap, since a bitmap cannot have a
        ' zero size.
        Dim w As Integer = Math.Max(1, ClientSize.Width), h As Integer = Math.Max(1, ClientSize.Height)
        If m_Bitmap.Width <> w OrElse m_Bitmap.Height <> h Then
            m_Bitmap.Dispose()
            m_Bitmap = New Bitmap(w, h)
        End If
        Using g As Graphics = Graphics.FromImage(m_Bitmap)
            ' The background is cleared before the board is checked, so with no board the control
            ' shows a plain background.
            g.Clear(Background)
            Dim b As clsBoard = CurrentBoard()
            If b Is Nothing Then Return
            g.SmoothingMode = SmoothingMode.AntiAlias
            ' Layer order: the board fill at the bottom, then filled areas, traces, pads, vias,
            ' plated and non-plated holes, components and outlines, so holes show over the copper
            ' and outlines over everything.
            DrawBoardOn(g, b, ViewMatrix())
            For Each Kind As enSelectionFilter In {enSelectionFilter.enFilledAreas, enSelectionFilter.enTraces, enSelectionFilter.enPads,
                    enSelectionFilter.enVias, enSelectionFilter.enPTH, enSelectionFilter.enNPTH, enSelectionFilter.enComponents, enSelectionFilter.enKeepouts}
                If Not m_Show(Kind) Then Continue For
                For Each item In Items(b, Kind, m_ShowFiltered)
                    DrawItem(g, item.Key, item.Value, Kind, ViewMatrix(), ColourOf(item.Value), False)
                Next
            Next
            ' Each note is drawn with its text box ending one font height above the note's point,
            ' in the note's own colour.
            If m_ShowNotes Then
                For Each objNote As clsNote In b.Notes
                    If objNote Is Nothing OrElse (objNote.IsFilteredOut() AndAlso Not m_ShowFiltered) Then Continue For
                    Dim p As PointF = ToScreen(objNote.Xpos, objNote.Ypos)
                    Using br As New SolidBrush(ColourOf(objNote))
                        g.DrawString(objNote.Text, Font, br, p.X, p.Y - Font.Height)
                    End Using
                Next
            End If
            ' The origin cross is 16 pixels wide at board point 0,0 and does not scale with the
            ' zoom.
            If m_ShowOrigins Then
                Dim o As PointF = ToScreen(0, 0)
                g.DrawLine(Pens.Red, o.X - 8, o.Y, o.X + 8, o.Y)
                g.DrawLine(Pens.Red, o.X, o.Y - 8, o.X, o.Y + 8)
            End If
            ' Highlights come last, over every layer, whatever the show flags say, as outlines at
            ' least 2 pixels wide in the system highlight colour.
            For Each item In SelectedInstances
                DrawItem(g, item.Key, item.Value, KindOf(item.Value), ViewMatrix(), SystemColors.Highlight, True)
            Next
        End Using
    End Sub

    Private Sub DrawBoardOn(ByVal g As Graphics, ByVal b As clsBoard, ByVal m As Matrix)
        ' The board is passed as both key and entity; PathOf moves no clsBoard, so its outline
        ' stays in board coordinates.
        Using p As GraphicsPath = PathOf(b, b, m)
            Using br As New SolidBrush(ColourOf(b))
                g.FillPath(br, p)
            End Using
            Using pen As New Pen(ColourOf(b))
                g.DrawPath(pen, p)
            End Using
        End Using
    End Sub

    ''' <summary>Draws one entity: closed shapes filled (those on the far side paler), open ones as lines
    ''' of their width; filtered-out ones and highlights as outlines.</summary>
    Private Sub DrawItem(ByVal g As Graphics, ByVal Key As Object, ByVal Ent As clsBaseComponent, ByVal Kind As enSelectionFilter, ByVal m As Matrix, ByVal c As Color, ByVal Highlight As Boolean)
        ' An entity counts as filtered when either it or the instance that places it is filtered
        ' out.
        Dim Filtered As Boolean = Ent.IsFilteredOut() OrElse (TypeOf Key Is clsInstance AndAlso CType(Key, clsInstance).IsFilteredOut())
        ' A component's side comes from its placed instance; every other entity gives its own
        ' side.
        Dim OnTop As Boolean = If(TypeOf Key Is clsInstance AndAlso TypeOf Ent Is clsComponent, CType(Key, clsInstance).OnTop, Ent.OnTop)
        ' Holes and vias go through the board, so they are never paled. An entity on the far side
        ' is blended halfway to the background: red 200,0,0 on white becomes 227,127,127, and
        ' alpha is kept.
        If OnTop <> m_Top AndAlso Kind <> enSelectionFilter.enPTH AndAlso Kind <> enSelectionFilter.enNPTH AndAlso Kind <> enSelectionFilter.enVias Then
            c = Color.FromArgb(c.A, (CInt(c.R) + Background.R) \ 2, (CInt(c.G) + Background.G) \ 2, (CInt(c.B) + Background.B) \ 2)
        End If
        Using p As GraphicsPath = PathOf(Key, Ent, m)
            ' An entity without shape segments draws nothing, not even its reference designator.
            If p.PointCount = 0 Then Return
            ' The path is already in pixels, so the pen width is the board line width times the
            ' scale, at least 1 pixel or 2 for a highlight; for example, width 0.2 at scale 10
            ' gives a 2-pixel pen.
            Using pen As New Pen(c, CSng(Math.Max(If(Highlight, 2, 1), LineWidth(Ent) * m_Scale)))
                If Filtered Then pen.DashStyle = DashStyle.Dash
                ' Only closed, unfiltered, non-outline shapes are filled, using the alternate rule
                ' set in PathOf; everything else is stroked.
                If Highlight OrElse Filtered OrElse Kind = enSelectionFilter.enKeepouts OrElse Not IsClosed(Ent) Then
                    g.DrawPath(pen, p)
                Else
                    Using br As New SolidBrush(c)
                        g.FillPath(br, p)
                    End Using
                End If
            End Using
        End Using
        ' For components, Items always supplies a clsInstance key. The designator is centred on
        ' the instance position, and highlight passes skip it so that the label is not drawn a
        ' second time.
        If m_ShowRefDes AndAlso Kind = enSelectionFilter.enComponents AndAlso Not Highlight Then
            Dim objInstance As clsInstance = CType(Key, clsInstance)
            Dim pt As PointF = ToScreen(objInstance.Xpos, objInstance.Ypos)
            Dim sz As SizeF = g.MeasureString(objInstance.RefDes, Font)
            g.DrawString(objInstance.RefDes, Font, Brushes.Black, pt.X - sz.Width / 2, pt.Y - sz.Height / 2)
        End If
    End Sub

    ''' <summary>Writes the copper of each side alone (traces, pads, filled areas on the board colour),
    ''' over the board's extent, to topTracesBMP and bottomTracesBMP; the bottom seen from below.</summary>
    Private Sub WriteTraceBitmaps()
        ' With no board or no traces, no decal is written, and any existing files are left as they
        ' are.
        Dim b As clsBoard = CurrentBoard()
        If b Is Nothing OrElse b.nTraces = 0 Then Return
        Dim r As RectangleF = BoardBounds()
        If r.Width <= 0 OrElse r.Height <= 0 Then Return
        ' The longer side of the board becomes 2048 pixels; a 100×50 board gives s = 20.48 and a
        ' 2048×1024 bitmap.
        Dim s As Double = 2048 / Math.Max(r.Width, r.Height)
        ' The view side is saved because DrawItem pales against m_Top; setting it to the side
        ' being written keeps that side's copper at full colour.
        Dim ViewTop As Boolean = m_Top
        For Each Top As Boolean In {True, False}
            m_Top = Top
            Dim FileName As String = If(Top, topTracesBMP, bottomTracesBMP)
            If String.IsNullOrEmpty(FileName) Then Continue For
            Try
                Using bmp As New Bitmap(Math.Max(1, CInt(r.Width * s)), Math.Max(1, CInt(r.Height * s)))
                    Using g As Graphics = Graphics.FromImage(bmp)
                        ' Copper is drawn on the board colour, so the decal shows only copper
                        ' against the board.
                        g.Clear(ColourOf(b))
                        Dim mx As Double = If(Top, 1, -1)
                        ' The top maps x to (x − Left)·s; the bottom maps x to (Right − x)·s and
                        ' so is seen from below; y goes to (Bottom − y)·s so the highest board y
                        ' lands on row 0. With Left 0, Right 100 and s 20.48, x = 10 becomes 204.8
                        ' on top and 1843.2 below.
                        Dim m As New Matrix(CSng(s * mx), 0, 0, CSng(-s), CSng(If(Top, -r.Left * s, r.Right * s)), CSng(r.Bottom * s))
                        ' Only filled areas, traces and pads are written. The show flags are
                        ' ignored here, and filtered-out entities are left out.
                        For Each Kind As enSelectionFilter In {enSelectionFilter.enFilledAreas, enSelectionFilter.enTraces, enSelectionFilter.enPads}
                            For Each item In Items(b, Kind, False)
                                ' The side test uses the entity's own OnTop, even when the key is
                                ' an instance.
                                If item.Value.OnTop = Top Then DrawItem(g, item.Key, item.Value, Kind, m, ColourOf(item.Value), False)
                            Next
                        Next
                    End Using
                    ' Saved as BMP, replacing any file of that name.
                    bmp.Save(FileName, Imaging.ImageFormat.Bmp)
                End Using
            Catch
                ' A folder that can't be written leaves no decal; the build then goes without it.
            End Try
        Next
        ' Restores the view side so later screen draws mirror and pale as before.
        m_Top = ViewTop
    End Sub

#End Region

#Region "Model"

    Private Function CurrentBoard() As clsBoard
        If m_Revisions Is Nothing Then Return Nothing
        ' The revision set's own objECAD is shown unless DisplayedRevision is a valid revision
        ' index.
        Dim ecad As clsUDTDEF = m_Revisions.objECAD
        If DisplayedRevision >= 0 AndAlso DisplayedRevision < m_Revisions.nRevisions Then ecad = m_Revisions.Revisions(DisplayedRevision).objECAD
        If ecad Is Nothing OrElse ecad.nBoards = 0 Then Return Nothing
        ' For example, with 3 boards and m_BoardNo 5, the first board (index 0) is returned.
        Return ecad.Boards(If(m_BoardNo >= 1 AndAlso m_BoardNo <= ecad.nBoards, m_BoardNo - 1, 0))
    End Function

    ''' <summary>The entities of a kind as (placed instance or entity, entity) pairs; filtered-out ones
    ''' only when asked.</summary>
    Private Iterator Function Items(ByVal b As clsBoard, ByVal Kind As enSelectionFilter, ByVal WithFiltered As Boolean) As IEnumerable(Of KeyValuePair(Of Object, clsBaseComponent))
        Dim list As IEnumerable(Of clsBaseComponent)
        Select Case Kind
            Case enSelectionFilter.enComponents : list = b.Components
            Case enSelectionFilter.enNPTH : list = b.NonPlatedHoles
            Case enSelectionFilter.enPTH : list = b.PlatedHoles
            Case enSelectionFilter.enTraces : list = b.Traces
            Case enSelectionFilter.enPads : list = b.Pads
            Case enSelectionFilter.enVias : list = b.Vias
            Case enSelectionFilter.enFilledAreas : list = b.FilledAreas
            Case Else
                ' Every kind not named above, enKeepouts in practice, reads all the outline lists
                ' joined into one sequence.
                list = {b.RouteKeepIns, b.RouteKeepOuts, b.CompKeepIns, b.CompKeepOuts, b.ViaKeepOuts, b.TraceKeepOuts, b.TestPKeepOuts,
                        b.SilkKeepOuts, b.HoleKeepOuts, b.SoldermaskKeepOuts, b.CompGroups, b.OtherOutlines}.SelectMany(Function(a) a)
        End Select
        For Each ent As clsBaseComponent In list
            ' Null entries are skipped; filtered-out ones are skipped unless WithFiltered is set.
            If ent Is Nothing OrElse (ent.IsFilteredOut() AndAlso Not WithFiltered) Then Continue For
            ' A component yields one pair for each placed instance, so a part placed twice is
            ' drawn, bounded and picked twice under different keys.
            If Kind = enSelectionFilter.enComponents Then
                For Each objInstance As clsInstance In ent.Instances
                    If objInstance Is Nothing OrElse (objInstance.IsFilteredOut() AndAlso Not WithFiltered) Then Continue For
                    Yield New KeyValuePair(Of Object, clsBaseComponent)(objInstance, ent)
                Next
            Else
                ' Other entities are keyed by their first instance when they have one, and
                ' otherwise by themselves; SelectFromTree uses the same rule, so both produce
                ' equal dictionary keys.
                Dim Key As Object = If(ent.Instances.Length > 0 AndAlso ent.Instances(0) IsNot Nothing, ent.Instances(0), ent)
                Yield New KeyValuePair(Of Object, clsBaseComponent)(Key, ent)
            End If
        Next
    End Function

    Private Function KindOf(ByVal Ent As clsBaseComponent) As enSelectionFilter
        If TypeOf Ent Is clsComponent Then Return enSelectionFilter.enComponents
        ' A hole's kind follows its Plated flag; any entity type not checked here counts as an
        ' outline.
        If TypeOf Ent Is clsHole Then Return If(CType(Ent, clsHole).Plated, enSelectionFilter.enPTH, enSelectionFilter.enNPTH)
        If TypeOf Ent Is clsTrace Then Return enSelectionFilter.enTraces
        If TypeOf Ent Is clsPad Then Return enSelectionFilter.enPads
        If TypeOf Ent Is clsVia Then Return enSelectionFilter.enVias
        If TypeOf Ent Is clsFilledArea Then Return enSelectionFilter.enFilledAreas
        Return enSelectionFilter.enKeepouts
    End Function

    Private Function ColourOf(ByVal Ent As clsBaseComponent) As Color
        Dim r, g, b, t As Byte
        ' Component colours are read from the options on every call, per component, and are never
        ' cached.
        If TypeOf Ent Is clsComponent Then
            clsOptions.Instance.GetComponentColour(True, Ent, r, g, b, t)
            Return Color.FromArgb(Alpha(t), r, g, b)
        End If
        ' Other colours depend only on the entity type and are cached until RefreshPens.
        If Not m_Colours.ContainsKey(Ent.Type) Then
            clsOptions.Instance.GetGeometryColour(True, Ent.Type, r, g, b, t)
            m_Colours(Ent.Type) = Color.FromArgb(Alpha(t), r, g, b)
        End If
        Return m_Colours(Ent.Type)
    End Function

    ''' <summary>Transparency in percent as an alpha value.</summary>
    Private Shared Function Alpha(ByVal t As Byte) As Integer
        ' Transparency is capped at 100; 0 gives 255 (opaque), 40 gives 255 − 102 = 153, and 100
        ' or more gives 0.
        Return 255 - CInt(Math.Min(CInt(t), 100) * 255 / 100)
    End Function

    Private Shared Function IsClosed(ByVal Ent As clsBaseComponent) As Boolean
        ' Traces never count as closed, so they are always stroked at their width; an entity
        ' without a shape is not closed either.
        If TypeOf Ent Is clsTrace OrElse Ent.Shape Is Nothing Then Return False
        Return Ent.Shape.Extrusions.Any(Function(x) x IsNot Nothing AndAlso x.ClosedProfile)
    End Function

    Private Shared Function LineWidth(ByVal Ent As clsBaseComponent) As Double
        ' Only the first extrusion gives the width; with none, the result is 0 and DrawItem falls
        ' back to its 1- or 2-pixel minimum.
        If Ent.Shape Is Nothing OrElse Ent.Shape.nExtrusions = 0 OrElse Ent.Shape.Extrusions(0) Is Nothing Then Return 0
        Return Ent.Shape.Extrusions(0).LineWidth
    End Function

    ''' <summary>The entity's outline as a path through the matrix m: a component's shape placed by its
    ''' instance (turned, and turned over for the bottom side), any other entity's shape moved to its
    ''' position. Shapes within shapes (cut-outs) are left open by the alternate fill.</summary>
    Private Function PathOf(ByVal Key As Object, ByVal Ent As clsBaseComponent, ByVal m As Matrix) As GraphicsPath
        ' Each extrusion becomes its own figure; under the alternate rule, a figure lying inside
        ' another is left as a hole when filled.
        Dim p As New GraphicsPath(FillMode.Alternate)
        If Ent.Shape IsNot Nothing Then
            For Each objExtrusion As clsExtrusion In Ent.Shape.Extrusions
                If objExtrusion Is Nothing OrElse objExtrusion.nLineSegments = 0 Then Continue For
                p.StartFigure()
                For Each s As clsLineSegment In objExtrusion.LineSegments
                    If s Is Nothing Then Continue For
                    Dim cx, cy As Double
                    s.GetCentre(cx, cy)
                    ' Circles, and holes with a positive diameter, become a full ellipse round the
                    ' centre that GetCentre gives.
                    If s.IsCircle OrElse (s.segType = clsLineSegment.enumsegType.Hole AndAlso s.Diameter > 0) Then
                        Dim rad As Single = CSng(s.Diameter / 2)
                        p.AddEllipse(CSng(cx) - rad, CSng(cy) - rad, 2 * rad, 2 * rad)
                    ElseIf s.IsArc Then
                        Dim rad As Double = s.Radius()
                        ' The arc starts at the angle, in degrees, from the centre to its first
                        ' point; for example, a centre at 0,0 and a start at 0,10 give 90. The
                        ' sweep is IncludeAngle.
                        Dim a As Double = Math.Atan2(s.y1 - cy, s.x1 - cx) * 180 / Math.PI
                        p.AddArc(CSng(cx - rad), CSng(cy - rad), CSng(2 * rad), CSng(2 * rad), CSng(a), CSng(s.IncludeAngle))
                    ElseIf s.segType = clsLineSegment.enumsegType.LINE Then
                        p.AddLine(CSng(s.x1), CSng(s.y1), CSng(s.x2), CSng(s.y2))
                    End If
                Next
                ' Traces stay open even when their profile is closed, so they are stroked rather
                ' than filled.
                If objExtrusion.ClosedProfile AndAlso Not TypeOf Ent Is clsTrace Then p.CloseFigure()
            Next
        End If
        ' Matrix calls prepend by default, so a point is first flipped (bottom side), then rotated
        ' by Rotation degrees about the local origin, then moved to the position.
        Dim place As New Matrix
        If TypeOf Key Is clsInstance AndAlso TypeOf Ent Is clsComponent Then
            Dim objInstance As clsInstance = CType(Key, clsInstance)
            place.Translate(CSng(objInstance.Xpos), CSng(objInstance.Ypos))
            place.Rotate(CSng(objInstance.Rotation))
            If Not objInstance.OnTop Then place.Scale(1, -1)
        ElseIf Not TypeOf Ent Is clsBoard Then
            place.Translate(CSng(Ent.Xpos), CSng(Ent.Ypos))
            place.Rotate(CSng(Ent.Rotation))
        End If
        ' The view matrix is appended, so placement happens in board units before the view scales
        ' and mirrors the result.
        place.Multiply(m, MatrixOrder.Append)
        p.Transform(place)
        Return p
    End Function

#End Region

#Region "View"

    ''' <summary>Board units to the control: scaled, y up, the bottom view mirrored left to right.</summary>
    Private Function ViewMatrix() As Matrix
        Dim mx As Double = If(m_Top, 1, -1)
        ' x' = s·mx·x + W/2 − s·mx·CX and y' = −s·y + H/2 + s·CY, so (CX, CY) lands at the centre.
        ' With W 400, H 300, s 2, CX 50, CY 20 in top view, board point 60,20 maps to 220,150.
        Return New Matrix(CSng(m_Scale * mx), 0, 0, CSng(-m_Scale),
                          CSng(ClientSize.Width / 2 - m_Scale * mx * m_CX), CSng(ClientSize.Height / 2 + m_Scale * m_CY))
    End Function

    Private Function ToScreen(ByVal x As Double, ByVal y As Double) As PointF
        Dim pts() As PointF = {New PointF(CSng(x), CSng(y))}
        ' The matrix is rebuilt on each call, so it always reflects the current scale, centre,
        ' side and size.
        ViewMatrix().TransformPoints(pts)
        Return pts(0)
    End Function

    Private Function ToBoard(ByVal p As Point) As PointF
        Dim m As Matrix = ViewMatrix()
        ' The inverse turns pixels back into board units; it exists as long as m_Scale is not
        ' zero.
        m.Invert()
        Dim pts() As PointF = {New PointF(p.X, p.Y)}
        m.TransformPoints(pts)
        Return pts(0)
    End Function

    ''' <summary>The board outline's extent, or that of all it holds when it has none.</summary>
    Private Function BoardBounds() As RectangleF
        Dim b As clsBoard = CurrentBoard()
        If b Is Nothing Then Return RectangleF.Empty
        Dim r As RectangleF = PathBounds(b, b)
        ' The outline's extent is used whenever it has a positive width or height.
        If r.Width > 0 OrElse r.Height > 0 Then Return r
        ' Otherwise every kind counts, hidden and filtered-out entities included.
        For Each Kind As enSelectionFilter In m_Show.Keys
            For Each item In Items(b, Kind, True)
                r = Union(r, PathBounds(item.Key, item.Value))
            Next
        Next
        Return r
    End Function

    Private Function PathBounds(ByVal Key As Object, ByVal Ent As clsBaseComponent) As RectangleF
        Using p As GraphicsPath = PathOf(Key, Ent, New Matrix)
            Return If(p.PointCount = 0, RectangleF.Empty, p.GetBounds())
        End Using
    End Function

    Private Shared Function Union(ByVal a As RectangleF, ByVal b As RectangleF) As RectangleF
        ' A rectangle without a positive width and height is treated as nothing, so the empty
        ' starting value at 0,0 does not drag the union out to the origin.
        If a.IsEmpty Then Return b
        If b.IsEmpty Then Return a
        Return RectangleF.Union(a, b)
    End Function

    ''' <summary>Centres the view on r (board units) and scales it to fill the control less a margin.</summary>
    Private Sub FitTo(ByVal r As RectangleF)
        ' When both sizes are zero or less there is nothing to fit, and the view stays as it was.
        If r.Width <= 0 AndAlso r.Height <= 0 Then Return
        m_CX = r.X + r.Width / 2
        m_CY = r.Y + r.Height / 2
        ' The smaller ratio fits both directions, and 0.9 leaves a 10% margin. For example, a
        ' 400×300 control and a 100×50 rectangle give min(4, 6) × 0.9 = 3.6; the tiny floor keeps
        ' a zero-width line from dividing by zero.
        m_Scale = 0.9 * Math.Min(Math.Max(1, ClientSize.Width) / Math.Max(r.Width, 0.000001), Math.Max(1, ClientSize.Height) / Math.Max(r.Height, 0.000001))
    End Sub

    Public Sub ZoomExtents()
        FitTo(BoardBounds())
        DrawPreview(False)
    End Sub

    Public Sub ZoomToSelection()
        ' The tree's selection replaces any picked one, unless the tree has nothing selected.
        SelectFromTree()
        Dim r As RectangleF = RectangleF.Empty
        For Each item In SelectedInstances
            r = Union(r, PathBounds(item.Key, item.Value))
        Next
        ' With nothing selected, or only zero-sized bounds, the view does not change.
        If r.IsEmpty Then Return
        ' Each side grows by half the size plus one unit; a 10×4 selection becomes 22×10, so after
        ' FitTo it fills about half the view.
        r.Inflate(r.Width * 0.5F + 1, r.Height * 0.5F + 1)
        FitTo(r)
        DrawPreview(False)
    End Sub

    ''' <summary>Multiplies the scale by f keeping the board point under p in place.</summary>
    Private Sub ZoomAbout(ByVal p As Point, ByVal f As Double)
        Dim before As PointF = ToBoard(p)
        ' Changing the scale moves the point under p; the centre is then shifted by that drift so
        ' the point returns under the cursor. f above 1 zooms in.
        m_Scale *= f
        Dim after As PointF = ToBoard(p)
        m_CX += before.X - after.X
        m_CY += before.Y - after.Y
        DrawPreview(False)
    End Sub

    ' Each tool is switched on (Active) or off; at most one is on at a time.
    Public Sub PanView(ByVal Active As Boolean)
        ' Turning any tool off returns to pick mode, even if a different tool was the active one.
        SetMode(If(Active, CByte(1), CByte(0)))
    End Sub
    Public Sub ZoomView(ByVal Active As Boolean)
        SetMode(If(Active, CByte(2), CByte(0)))
    End Sub
    Public Sub ZoomWindow(ByVal Active As Boolean)
        SetMode(If(Active, CByte(3), CByte(0)))
    End Sub

    Private Sub SetMode(ByVal NewMode As Byte)
        m_Mode = NewMode
        Cursor = If(NewMode = 1, Cursors.Hand, If(NewMode = 0, Cursors.Default, Cursors.Cross))
        ' Raised on every call, including when the mode does not change.
        RaiseEvent PanModeChanged(NewMode)
    End Sub

#End Region

#Region "Mouse"

    Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
        MyBase.OnMouseWheel(e)
        ' Each wheel notch (delta 120) scales by 1.2, about the cursor; two notches give 1.44, and
        ' one notch back divides by 1.2.
        If CurrentBoard() IsNot Nothing Then ZoomAbout(e.Location, Math.Pow(1.2, e.Delta / 120))
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        m_Down = e.Location
        m_Last = e.Location
        ' Only the left button starts a drag, but every button records the press position.
        m_Dragging = (e.Button = MouseButtons.Left)
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        If Not m_Dragging Then Return
        Select Case m_Mode
            Case 1
                ' The board follows the mouse; at scale 2, a 10-pixel move right in top view
                ' lowers m_CX by 5 units. The bottom view is mirrored, so the sign flips there.
                m_CX -= (e.X - m_Last.X) / m_Scale * If(m_Top, 1, -1)
                m_CY += (e.Y - m_Last.Y) / m_Scale
                DrawPreview(False)
            Case 2
                ' Dragging up zooms in about the press point; 100 pixels up gives e ≈ 2.72, and
                ' dragging down zooms out.
                Dim f As Double = Math.Exp((m_Last.Y - e.Y) / 100.0)
                m_Last = e.Location
                ZoomAbout(m_Down, f)
            Case 3
                ' Only a repaint is needed; OnPaint draws the rubber band from m_Down to m_Last,
                ' which is updated below before the paint runs.
                Invalidate()
        End Select
        m_Last = e.Location
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        If Not m_Dragging Then Return
        m_Dragging = False
        ' A zoom-window drag must move more than 3 pixels in both directions; smaller drags are
        ' ignored.
        If m_Mode = 3 AndAlso Math.Abs(e.X - m_Down.X) > 3 AndAlso Math.Abs(e.Y - m_Down.Y) > 3 Then
            Dim a As PointF = ToBoard(m_Down), b As PointF = ToBoard(e.Location)
            ' Both corners are taken to board units and ordered by min and max, since the view
            ' flips y, and x as well in the bottom view.
            FitTo(RectangleF.FromLTRB(Math.Min(a.X, b.X), Math.Min(a.Y, b.Y), Math.Max(a.X, b.X), Math.Max(a.Y, b.Y)))
            DrawPreview(False)
        ElseIf m_Mode = 0 AndAlso Math.Abs(e.X - m_Down.X) <= 3 AndAlso Math.Abs(e.Y - m_Down.Y) <= 3 Then
            PickAt(e.Location)
        End If
    End Sub

    ''' <summary>Picks the entity under p nearest to it, of a kind the selection filter allows and that is
    ''' shown, and raises uMouseClick; a click on nothing clears the selection.</summary>
    Private Sub PickAt(ByVal p As Point)
        Dim b As clsBoard = CurrentBoard()
        If b Is Nothing Then Return
        Dim bp As PointF = ToBoard(p)
        ' The default pair has a Nothing key, which below means nothing was hit.
        Dim best As KeyValuePair(Of Object, clsBaseComponent) = Nothing
        Dim bestDist As Double = Double.MaxValue
        For Each Kind As enSelectionFilter In m_Show.Keys
            ' A kind is tested only when the selection filter allows it and it is currently shown.
            If Not SelectionFilter.HasFlag(Kind) OrElse Not m_Show(Kind) Then Continue For
            For Each item In Items(b, Kind, m_ShowFiltered)
                ' Hit testing is done in board units, with an identity view, against the clicked
                ' board point.
                Using path As GraphicsPath = PathOf(item.Key, item.Value, New Matrix)
                    If path.PointCount = 0 Then Continue For
                    Dim hit As Boolean
                    ' The tolerance is the line width or 4 pixels in board units, whichever is
                    ' larger; at scale 2, that is at least 2 units.
                    Using pen As New Pen(Color.Black, CSng(Math.Max(LineWidth(item.Value), 4 / m_Scale)))
                        ' Closed shapes are hit anywhere inside; open ones only near their path.
                        hit = (IsClosed(item.Value) AndAlso path.IsVisible(bp)) OrElse path.IsOutlineVisible(bp, pen)
                    End Using
                    If Not hit Then Continue For
                    Dim r As RectangleF = path.GetBounds()
                    ' Among hits, the nearest bounding-box centre wins, so a small pad inside a
                    ' large filled area wins when the click is nearer the pad's centre; on a tie,
                    ' the first kind in m_Show order stays.
                    Dim d As Double = (r.X + r.Width / 2 - bp.X) ^ 2 + (r.Y + r.Height / 2 - bp.Y) ^ 2
                    If d < bestDist Then bestDist = d : best = item
                End Using
            Next
        Next
        ' A pick always replaces the selection with at most one entity.
        SelectedInstances.Clear()
        If best.Key IsNot Nothing Then SelectedInstances(best.Key) = best.Value
        DrawPreview(False)
        RaiseEvent uMouseClick()
    End Sub

    ''' <summary>Takes the tree's selected items (revisions' selectedItems: node kind, entity and instance
    ''' numbers from 1, 0 for all) as the selection.</summary>
    Private Sub SelectFromTree()
        Dim b As clsBoard = CurrentBoard()
        ' With no tree selection, the current selection is left unchanged.
        If b Is Nothing OrElse m_Revisions.selectedItems Is Nothing OrElse m_Revisions.selectedItems.Length = 0 Then Return
        SelectedInstances.Clear()
        For Each sel As clsSelectedItem In m_Revisions.selectedItems
            If sel Is Nothing Then Continue For
            Dim list As clsBaseComponent() = b.EntitiesOfNode(sel.nodeType)
            ' cptID counts from 1 within the list for the node's kind; numbers outside it are
            ' skipped.
            If list Is Nothing OrElse sel.cptID < 1 OrElse sel.cptID > list.Length Then Continue For
            Dim ent As clsBaseComponent = list(sel.cptID - 1)
            If ent Is Nothing Then Continue For
            If TypeOf ent Is clsComponent Then
                For i As Integer = 0 To ent.Instances.Length - 1
                    ' An instID below 1 selects every placed instance of the component.
                    If ent.Instances(i) IsNot Nothing AndAlso (sel.instID < 1 OrElse sel.instID = i + 1) Then SelectedInstances(ent.Instances(i)) = ent
                Next
            Else
                ' Same key rule as Items, so highlights and bounds match the drawn entries.
                SelectedInstances(If(ent.Instances.Length > 0 AndAlso ent.Instances(0) IsNot Nothing, ent.Instances(0), ent)) = ent
            End If
        Next
    End Sub

    ''' <summary>Draws the tree's selection in the highlight colour.</summary>
    Public Sub HighlightEntity()
        SelectFromTree()
        DrawPreview(False)
    End Sub

    ''' <summary>Draws the component placed with this reference designator in the highlight colour.</summary>
    Public Sub HighlightEntity(ByVal RefDes As String)
        Dim b As clsBoard = CurrentBoard()
        If b Is Nothing Then Return
        ' An unknown designator leaves the selection empty, and the redraw removes old highlights.
        Dim objInstance As clsInstance = b.GetInstanceByRefDes(RefDes)
        SelectedInstances.Clear()
        If objInstance IsNot Nothing AndAlso objInstance.parentComponent IsNot Nothing Then SelectedInstances(objInstance) = objInstance.parentComponent
        DrawPreview(False)
    End Sub

    Public Sub ClearSelectedInstances()
        ' Nothing is redrawn; the old highlights stay on screen until the next draw.
        SelectedInstances.Clear()
    End Sub

#End Region

#Region "Animate"

    Public ReadOnly Property IsAnimating As Boolean
        Get
            Return lAnimating > 0
        End Get
    End Property

    ''' <summary>Shows the revision DisplayedRevision (the latest when none) and the one before it in turn,
    ''' so that its changes stand out; False when an animation is already running.</summary>
    Public Function Animate() As Boolean
        ' The IsAnimating check also stops a second start from inside the DoEvents loop below.
        If IsAnimating OrElse m_Revisions Is Nothing Then Return False
        Dim Rev As Integer = DisplayedRevision
        ' A negative or too-large index means the latest revision.
        If Rev < 0 OrElse Rev >= m_Revisions.nRevisions Then Rev = m_Revisions.nRevisions - 1
        ' Six steps of 400 ms each: even counts show Rev and odd ones the revision before it,
        ' three times each. When Rev is 0 there is no earlier revision, so only it is shown.
        lAnimating = 6
        While lAnimating > 0 AndAlso Not IsDisposed
            DisplayedRevision = If(lAnimating Mod 2 = 0 OrElse Rev = 0, Rev, Rev - 1)
            DrawPreview(False)
            Dim until As Date = Date.Now.AddMilliseconds(400)
            While Date.Now < until AndAlso lAnimating > 0
                ' DoEvents keeps the window working during the wait and lets other code set
                ' lAnimating to 0, which ends both loops at once.
                Application.DoEvents()
                Threading.Thread.Sleep(20)
            End While
            If lAnimating > 0 Then lAnimating -= 1
        End While
        lAnimating = 0
        ' Depending on UseNew, the view stays on the animated revision or returns to the latest.
        DisplayedRevision = If(UseNew, Rev, -1)
        ' The control may have been closed during DoEvents, so it is not drawn on after disposal.
        If Not IsDisposed Then DrawPreview(False)
        Return True
    End Function

#End Region

#Region "Print"

    ''' <summary>Prints the kept picture fitted to the page on the printer the user picks; False when printing fails.</summary>
    Public Function PrintImage() As Boolean
        Try
            Using doc As PrintDocument = NewDocument(), dlg As New PrintDialog
                dlg.Document = doc
                dlg.UseEXDialog = True
                ' Printing happens only on OK; a cancelled dialog still returns True.
                If dlg.ShowDialog(Me) = DialogResult.OK Then doc.Print()
            End Using
            Return True
        Catch
            ' Any exception from the dialog or from printing gives False.
            Return False
        End Try
    End Function

    Public Function ShowPrintPreview() As Boolean
        Try
            Using doc As PrintDocument = NewDocument(), dlg As New PrintPreviewDialog
                dlg.Document = doc
                dlg.ShowDialog(Me)
            End Using
            Return True
        Catch
            Return False
        End Try
    End Function

    Public Sub ShowPageSetup()
        Try
            Using dlg As New PageSetupDialog
                ' The dialog edits the shared m_PageSettings in place, so later print documents
                ' use the changes.
                dlg.PageSettings = m_PageSettings
                dlg.ShowDialog(Me)
            End Using
        Catch ex As Exception
            ' Errors are shown to the user instead of being passed on.
            MessageBox.Show(ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    Private Function NewDocument() As PrintDocument
        Dim doc As New PrintDocument
        doc.DefaultPageSettings = m_PageSettings
        ' Each print prints one page: the bitmap is fitted inside the margins, keeping its
        ' proportions, from the top-left corner. For margins of 700×1000 and a 400×300 bitmap, f =
        ' min(1.75, 3.33) = 1.75, giving 700×525.
        AddHandler doc.PrintPage, Sub(sender As Object, e As PrintPageEventArgs)
                                      Dim r As Rectangle = e.MarginBounds
                                      Dim f As Double = Math.Min(r.Width / m_Bitmap.Width, r.Height / m_Bitmap.Height)
                                      ' The bitmap is read when the page prints, so the print
                                      ' shows the picture current at that moment.
                                      e.Graphics.DrawImage(m_Bitmap, r.X, r.Y, CInt(m_Bitmap.Width * f), CInt(m_Bitmap.Height * f))
                                  End Sub
        Return doc
    End Function

#End Region

#Region "Control"

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        ' The picture is only copied here; all drawing happens in Compose.
        e.Graphics.DrawImageUnscaled(m_Bitmap, 0, 0)
        ' During a zoom-window drag, the dotted rubber band is drawn over the picture without
        ' changing the kept bitmap.
        If m_Dragging AndAlso m_Mode = 3 Then
            Using pen As New Pen(ForeColor) With {.DashStyle = DashStyle.Dot}
                e.Graphics.DrawRectangle(pen, Math.Min(m_Down.X, m_Last.X), Math.Min(m_Down.Y, m_Last.Y), Math.Abs(m_Last.X - m_Down.X), Math.Abs(m_Last.Y - m_Down.Y))
            End Using
        End If
    End Sub

    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        MyBase.OnResize(e)
        ' A resize keeps the centre and scale and redraws at the new size; it does not refit.
        If CurrentBoard() IsNot Nothing Then DrawPreview(False)
    End Sub

#End Region

End Class
