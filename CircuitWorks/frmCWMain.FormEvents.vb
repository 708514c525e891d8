' Gathers the board and design items into the array handed to the CAD assembly, and handles the
' main form's events: closing, ribbon tabs, preview selection toggles, dragging by the logo,
' border painting and theme colors. The SWColorScheme fields are written by LoadSWColorsAndLogo
' and read by ApplySWColors, PaintFormBorder and frmCWMain_Load, so they hold the intended colors
' only after that method has run. The logo drag works through downAt and m_bIsUsingLogoToDrag,
' which are shared by the logo's and the form's mouse handlers. Mouse capture is taken on the form
' at mouse down and released at mouse up, so the form's handlers keep getting moves while the
' pointer is off the logo.
Option Strict Off
Option Explicit On

Imports cw3DXWebClient.clsToolClass
Imports cw3DXWebClient.clsWebToolsServer
Imports cwOPTDEF.clsAuthenticateAPI
Imports cwOPTDEF.clsOptions
Imports cwUDTDEF.clsECADRevisions
Imports cwUDTDEF.clsBaseComponent

Imports DevComponents.DotNetBar
Imports cwUDTDEF.clsBaseComponent.enumViewTypes
Imports cwUDTDEF.clsECADRevisions.enumSourceCAD
Imports cwUDTDEF.clsSelectedItem
Imports System.Windows.Forms
Imports System.Windows
Imports cw3DXWebClient
Imports cwUDTDEF
Imports cwOPTDEF
Imports cwUDTDEF.clsFile
Imports cwUDTDEF.clsFlags
Imports swCADFunc
Imports System.Drawing
Imports System.IO
Imports System.Environment
Imports System.IO.MemoryStream
Imports DevComponents.DotNetBar.PropertyGrid
Imports System.Runtime.InteropServices
Imports System.Security
Imports cwUDTTreeCtl.clsTreeCallBack
Imports cwUDTTreeCtl.clsTreeNode
Imports cwPropertiesCtl.clsPropertiesCB
Imports cwLanguage.clsLanguage

Partial Public Class frmCWMain
    Inherits DevComponents.DotNetBar.Office2007RibbonForm

    ''' <summary>
    ''' Pointer position at the moment the logo was pressed, relative to the logo button; each later
    ''' move subtracts it to find how far the form should shift.
    ''' </summary>
    Private downAt As Point

    ''' <summary>
    ''' Builds one array holding every board, then the first board's components, then, unless
    ''' keepouts are treated as features, its keep-ins, keepouts and other outlines. An item is
    ''' skipped when IsFilteredOut is set or when no file exists at its CADPath. The array then goes
    ''' to objCADInterface.AddComponentsToAssembly, and that call's result is returned; if nothing
    ''' qualified, True is returned and no call is made.
    ''' </summary>
    Private Function AddComponentsToAssemblyFromAPI() As Boolean

        Dim bRetVal As Boolean
        Dim components() As clsBaseComponent = Nothing
        Dim iArrayIndex As Integer = 0
        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim nComponents As Integer = 0

        nComponents = objRevisions.objECAD.nBoards + objRevisions.objECAD.Boards(0).nComponents + objRevisions.objECAD.Boards(0).nCompKeepOuts + objRevisions.objECAD.Boards(0).nRouteKeepOuts + objRevisions.objECAD.Boards(0).nRouteKeepIns

        ' Boards are taken from every entry up to nBoards, so they always come first in the array;
        ' all later loops read only Boards(0).
        For j = 0 To objRevisions.objECAD.nBoards - 1
            If Not (objRevisions.objECAD.Boards(j).IsFilteredOut) Then
                If My.Computer.FileSystem.FileExists(objRevisions.objECAD.Boards(j).CADPath) Then
                    ' ReDim Preserve grows the array by exactly one slot for each accepted item,
                    ' so iArrayIndex is both the next free slot and the running count. For
                    ' example, after two boards and three components pass, it is 5 and the array
                    ' has 5 elements.
                    ReDim Preserve components(iArrayIndex)
                    components(iArrayIndex) = objRevisions.objECAD.Boards(j)
                    iArrayIndex = iArrayIndex + 1
                End If
            End If
        Next

        ' Only the first board's components are collected; components of any other board are not
        ' added here.
        For i = 0 To objRevisions.objECAD.Boards(0).nComponents - 1
            ' Zero-height components pass only when the ZeroHeightComponents option is set. A part
            ' of height 0 with the option off is skipped, while a part of height 1.6 passes either
            ' way. VB's Or evaluates both sides.
            If objRevisions.objECAD.Boards(0).Components(i).Height <> 0 Or CBool(clsOptions.Instance.ZeroHeightComponents) = True Then
                If Not (objRevisions.objECAD.Boards(0).Components(i).IsFilteredOut) Then
                    If My.Computer.FileSystem.FileExists(objRevisions.objECAD.Boards(0).Components(i).CADPath) Then
                        ReDim Preserve components(iArrayIndex)
                        components(iArrayIndex) = objRevisions.objECAD.Boards(0).Components(i)
                        iArrayIndex = iArrayIndex + 1
                    End If
                End If
            End If
        Next

        ' When KeepoutsAsFeatures is True, every keep-in, keepout and other-outline loop below is
        ' skipped, and only boards and components are sent.
        If clsOptions.Instance.KeepoutsAsFeatures = False Then

            For i = 0 To objRevisions.objECAD.Boards(0).nRouteKeepIns - 1
                If Not (objRevisions.objECAD.Boards(0).RouteKeepIns(i).IsFilteredOut) Then
                    If My.Computer.FileSystem.FileExists(objRevisions.objECAD.Boards(0).RouteKeepIns(i).CADPath) Then
                        ReDim Preserve components(iArrayIndex)
                        components(iArrayIndex) = objRevisions.objECAD.Boards(0).RouteKeepIns(i)
                        iArrayIndex = iArrayIndex + 1
                    End If
                End If
            Next

            For i = 0 To objRevisions.objECAD.Boards(0).nCompKeepIns - 1
                If Not (objRevisions.objECAD.Boards(0).CompKeepIns(i).IsFilteredOut) Then
                    If My.Computer.FileSystem.FileExists(objRevisions.objECAD.Boards(0).CompKeepIns(i).CADPath) Then
                        ReDim Preserve components(iArrayIndex)
                        components(iArrayIndex) = objRevisions.objECAD.Boards(0).CompKeepIns(i)
                        iArrayIndex = iArrayIndex + 1
                    End If
                End If

            Next

            For i = 0 To objRevisions.objECAD.Boards(0).nRouteKeepOuts - 1
                If Not (objRevisions.objECAD.Boards(0).RouteKeepOuts(i).IsFilteredOut) Then
                    If My.Computer.FileSystem.FileExists(objRevisions.objECAD.Boards(0).RouteKeepOuts(i).CADPath) Then
                        ReDim Preserve components(iArrayIndex)
                        components(iArrayIndex) = objRevisions.objECAD.Boards(0).RouteKeepOuts(i)
                        iArrayIndex = iArrayIndex + 1
                    End If
                End If
                j = j + 1
            Next

            For i = 0 To objRevisions.objECAD.Boards(0).nCompKeepOuts - 1
                If Not (objRevisions.objECAD.Boards(0).CompKeepOuts(i).IsFilteredOut) Then
                    If My.Computer.FileSystem.FileExists(objRevisions.objECAD.Boards(0).CompKeepOuts(i).CADPath) Then
                        ReDim Preserve components(iArrayIndex)
                        components(iArrayIndex) = objRevisions.objECAD.Boards(0).CompKeepOuts(i)
                        iArrayIndex = iArrayIndex + 1
                    End If
                End If
            Next

            For i = 0 To objRevisions.objECAD.Boards(0).nViaKeepOuts - 1
                If Not (objRevisions.objECAD.Boards(0).ViaKeepOuts(i).IsFilteredOut) Then
                    If My.Computer.FileSystem.FileExists(objRevisions.objECAD.Boards(0).ViaKeepOuts(i).CADPath) Then
                        ReDim Preserve components(iArrayIndex)
                        components(iArrayIndex) = objRevisions.objECAD.Boards(0).ViaKeepOuts(i)
                        iArrayIndex = iArrayIndex + 1
                    End If
                End If
            Next

            For i = 0 To objRevisions.objECAD.Boards(0).nTraceKeepOuts - 1
                If Not (objRevisions.objECAD.Boards(0).TraceKeepOuts(i).IsFilteredOut) Then
                    If My.Computer.FileSystem.FileExists(objRevisions.objECAD.Boards(0).TraceKeepOuts(i).CADPath) Then
                        ReDim Preserve components(iArrayIndex)
                        components(iArrayIndex) = objRevisions.objECAD.Boards(0).TraceKeepOuts(i)
                        iArrayIndex = iArrayIndex + 1
                    End If
                End If
            Next

            For i = 0 To objRevisions.objECAD.Boards(0).nTestPKeepOuts - 1
                If Not (objRevisions.objECAD.Boards(0).TestPKeepOuts(i).IsFilteredOut) Then
                    If My.Computer.FileSystem.FileExists(objRevisions.objECAD.Boards(0).TestPKeepOuts(i).CADPath) Then
                        ReDim Preserve components(iArrayIndex)
                        components(iArrayIndex) = objRevisions.objECAD.Boards(0).TestPKeepOuts(i)
                        iArrayIndex = iArrayIndex + 1
                    End If
                End If
            Next

            For i = 0 To objRevisions.objECAD.Boards(0).nSilkKeepOuts - 1
                If Not (objRevisions.objECAD.Boards(0).SilkKeepOuts(i).IsFilteredOut) Then
                    If My.Computer.FileSystem.FileExists(objRevisions.objECAD.Boards(0).SilkKeepOuts(i).CADPath) Then
                        ReDim Preserve components(iArrayIndex)
                        components(iArrayIndex) = objRevisions.objECAD.Boards(0).SilkKeepOuts(i)
                        iArrayIndex = iArrayIndex + 1
                    End If
                End If
            Next

            For i = 0 To objRevisions.objECAD.Boards(0).nHoleKeepOuts - 1
                If Not (objRevisions.objECAD.Boards(0).HoleKeepOuts(i).IsFilteredOut) Then
                    If My.Computer.FileSystem.FileExists(objRevisions.objECAD.Boards(0).HoleKeepOuts(i).CADPath) Then
                        ReDim Preserve components(iArrayIndex)
                        components(iArrayIndex) = objRevisions.objECAD.Boards(0).HoleKeepOuts(i)
                        iArrayIndex = iArrayIndex + 1
                    End If
                End If
            Next

            For i = 0 To objRevisions.objECAD.Boards(0).nOtherOutlines - 1
                If Not (objRevisions.objECAD.Boards(0).OtherOutlines(i).IsFilteredOut) Then
                    If My.Computer.FileSystem.FileExists(objRevisions.objECAD.Boards(0).OtherOutlines(i).CADPath) Then
                        ReDim Preserve components(iArrayIndex)
                        components(iArrayIndex) = objRevisions.objECAD.Boards(0).OtherOutlines(i)
                        iArrayIndex = iArrayIndex + 1
                    End If
                End If
            Next

            For i = 0 To objRevisions.objECAD.Boards(0).nSoldermaskKeepOuts - 1
                If Not (objRevisions.objECAD.Boards(0).SoldermaskKeepOuts(i).IsFilteredOut) Then
                    If My.Computer.FileSystem.FileExists(objRevisions.objECAD.Boards(0).SoldermaskKeepOuts(i).CADPath) Then
                        ReDim Preserve components(iArrayIndex)
                        components(iArrayIndex) = objRevisions.objECAD.Boards(0).SoldermaskKeepOuts(i)
                        iArrayIndex = iArrayIndex + 1
                    End If
                End If
            Next

        End If

        ' components stays Nothing only when no item passed the filters; in that case success is
        ' reported without touching the assembly.
        If components IsNot Nothing Then
            ' Passes the gathered items together with the source application name and the ECAD
            ' file path from objRevisions.
            bRetVal = objCADInterface.AddComponentsToAssembly(components, objRevisions.SourceAppName, True, objRevisions.ECADFilePath, False, False, False)
        Else
            bRetVal = True
        End If
        Return bRetVal

    End Function

    ''' <summary>
    ''' Runs the save and cleanup steps only when the close has not already been cancelled. A
    ''' cancelled close therefore leaves the stored settings, pop-ups, handlers and open flag
    ''' untouched.
    ''' </summary>
    Private Sub frmCircuitWorks_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        If (e.Cancel = False) Then
            ' Save the width and height of the main window 
            My.Settings.frmWidth = Me.Width
            ' Width, height and position are stored separately so the next start can restore both
            ' size and placement.
            My.Settings.frmHeight = Me.Height
            My.Settings.frmLocX = Me.Location.X
            My.Settings.frmLocY = Me.Location.Y
            ' The quick-access toolbar layout is written only when the user changed it, so an
            ' untouched toolbar leaves the stored layout as it was.
            If RibbonMain.QatLayoutChanged Then
                My.Settings.QATLayout = RibbonMain.QatLayout
            End If
            ' Persists every value set above; without this call they are kept only in memory for
            ' this session.
            My.Settings.Save()
            ClearPopUps()

            RemoveHandlers()
            ' Cleared last, after pop-ups and handlers are gone, so other code sees the main
            ' window as closed.
            isMainWindowOpen = False
        End If
    End Sub

    Private Sub barProperties_Closing(sender As Object, e As BarClosingEventArgs) Handles barProperties.Closing
        ' Closing the properties bar resets the help context to 50, the same value the filters bar
        ' uses.
        Me.HelpID = 50
    End Sub

    Private Sub barFilters_Closing(sender As Object, e As BarClosingEventArgs) Handles barFilters.Closing
        Me.HelpID = 50
    End Sub

    Private Sub rbTabPreview_Click(sender As Object, e As EventArgs) Handles rbTabPreview.Click
        ' Sets help context 71 for the Preview tab. The form is refreshed only on the first click,
        ' guarded by a flag that is then cleared.
        Me.HelpID = 71
        If Me.isPreviewTabClickedFirstTime Then
            RefreshMainForm()
            Me.isPreviewTabClickedFirstTime = False
        End If
    End Sub

    Private Sub rbTabChanges_Click(sender As Object, e As EventArgs) Handles rbTabChanges.Click
        ' Same pattern as the Preview tab, with its own first-time flag and help context 467, so
        ' each tab triggers one refresh of its own.
        Me.HelpID = 467
        If Me.isEDMDTabClickedFirstTime Then
            RefreshMainForm()
            Me.isEDMDTabClickedFirstTime = False
        End If
    End Sub

    Private Sub rbTabTools_Click(sender As Object, e As EventArgs) Handles rbTabTools.Click
        Me.HelpID = 70
    End Sub

    Private Sub btnSelComps_Click(sender As Object, e As EventArgs) Handles btnSelComps.Click
        ' Option Strict Off lets Checked be read and set late-bound on the sender. The toggle
        ' comes before SetPreviewSelectionFilter, so that call runs with the button already in its
        ' new state.
        sender.Checked = Not sender.Checked
        SetPreviewSelectionFilter()
    End Sub

    Private Sub btnSelNPTH_Click(sender As Object, e As EventArgs) Handles btnSelNPTH.Click
        sender.Checked = Not sender.Checked
        SetPreviewSelectionFilter()
    End Sub

    Private Sub btnSelPTH_Click(sender As Object, e As EventArgs) Handles btnSelPTH.Click
        sender.Checked = Not sender.Checked
        SetPreviewSelectionFilter()
    End Sub

    Private Sub btnSelTraces_Click(sender As Object, e As EventArgs) Handles btnSelTraces.Click
        sender.Checked = Not sender.Checked
        SetPreviewSelectionFilter()
    End Sub

    Private Sub btnSelPads_Click(sender As Object, e As EventArgs) Handles btnSelPads.Click
        sender.Checked = Not sender.Checked
        SetPreviewSelectionFilter()
    End Sub

    Private Sub btnSelFilledAreas_Click(sender As Object, e As EventArgs) Handles btnSelFilledAreas.Click
        sender.Checked = Not sender.Checked
        SetPreviewSelectionFilter()
    End Sub

    Private Sub btnSelVias_Click(sender As Object, e As EventArgs) Handles btnSelVias.Click
        sender.Checked = Not sender.Checked
        SetPreviewSelectionFilter()
    End Sub

    Private Sub barProperties_DockTabClosing(sender As Object, e As DockTabClosingEventArgs) Handles barProperties.DockTabClosing
        ' Closing the properties dock tab saves the properties first, passing Nothing as the
        ' argument.
        SaveProperties(Nothing)
    End Sub

    Private Sub btnSelKeepouts_Click(sender As Object, e As EventArgs) Handles btnSelKeepouts.Click
        sender.Checked = Not sender.Checked
        SetPreviewSelectionFilter()
    End Sub

    ''' <summary>
    ''' Adds a path to cadPathList only when it is not blank after trimming and not already listed,
    ''' so duplicates and whitespace-only paths are ignored. The test uses And, so both sides are
    ''' always evaluated, and a Nothing path throws at Trim. No return value is ever set, so callers
    ''' get Nothing.
    ''' </summary>
    Private Function AddCadPathToList(ByRef path As String)
        If path.Trim() <> "" And cadPathList.Contains(path) = False Then
            cadPathList.Add(path)
        End If

    End Function

    Private Sub btnLogo_MouseDown(sender As Object, e As MouseEventArgs) Handles btnLogo.MouseDown
        ' Sets the drag flag and stores the press point, then captures the mouse on the form
        ' handle. The form's MouseMove and MouseUp then keep receiving input even when the pointer
        ' leaves the logo.
        m_bIsUsingLogoToDrag = True
        downAt = e.Location
        SetCapture(Me.Handle)
    End Sub

    Private Sub btnLogo_MouseMove(sender As Object, e As MouseEventArgs) Handles btnLogo.MouseMove
        If m_bIsUsingLogoToDrag Then
            ' Shifts the form by the pointer's distance from the press point. With downAt (10,5)
            ' and a move reported at (14,8), the form moves by (4,3). Because the logo moves with
            ' the form, the next offset is again measured from the same spot.
            Me.Location += e.Location - downAt
        End If
    End Sub

    Private Sub btnLogo_MouseUp(sender As Object, e As MouseEventArgs) Handles btnLogo.MouseUp
        m_bIsUsingLogoToDrag = False
        ReleaseCapture()
    End Sub

    Private Sub frmCWMain_MouseMove(sender As Object, e As MouseEventArgs) Handles Me.MouseMove
        If m_bIsUsingLogoToDrag Then
            ' Same shift as the logo handler, for moves that arrive at the form while it holds the
            ' capture.
            Me.Location += e.Location - downAt
        End If
    End Sub

    Private Sub frmCWMain_MouseUp(sender As Object, e As MouseEventArgs) Handles Me.MouseUp
        ' The capture is released only when a logo drag is in progress, so ordinary mouse-ups on
        ' the form do nothing here.
        If m_bIsUsingLogoToDrag Then
            m_bIsUsingLogoToDrag = False
            ReleaseCapture()
        End If
    End Sub

    ''' <summary>
    ''' Draws the base border, then fills the caption-colored strips on either side of the ribbon
    ''' strip. It then draws a separator line just below the ribbon and a one-pixel outline around
    ''' the client area, all using SWColorScheme colors.
    ''' </summary>
    Protected Overrides Sub PaintFormBorder(e As PaintEventArgs)
        MyBase.PaintFormBorder(e)


        '' Get the main form's rectangle
        Dim clientRect As Rectangle = Me.ClientRectangle
        Dim ribbonRect As Rectangle = RibbonMain.RibbonStrip.DisplayRectangle

        '' Create the left and right rectangles
        Dim leftRect As New Rectangle(clientRect.X, clientRect.Y, (clientRect.Width - ribbonRect.Width) / 2, ribbonRect.Height + 1)
        ' Each side strip is half of the width the ribbon leaves uncovered. With a client width of
        ' 1000 and a ribbon width of 800, each strip is 100 wide and the right one starts at x
        ' 900. The "/" gives a Double, which Option Strict Off rounds to Integer using banker's
        ' rounding, so 201/2 becomes 100.
        Dim rightRect As New Rectangle(clientRect.X + clientRect.Width - (clientRect.Width - ribbonRect.Width) / 2, clientRect.Y, (clientRect.Width - ribbonRect.Width) / 2, ribbonRect.Height + 1)


        '' Fill in the left and right rectangles with the RibbonStrip background color
        Using brush As New SolidBrush(SWColorScheme.captionBackgroundClr)
            e.Graphics.FillRectangle(brush, leftRect)
            e.Graphics.FillRectangle(brush, rightRect)
        End Using

        '' Render the form border 
        Using lineBrush As New SolidBrush(SWColorScheme.outlineClr)
            Using lineColor As New Pen(lineBrush, 1)
                ' The separator runs across the full client width, one pixel below the ribbon's
                ' bottom edge, which matches the extra pixel added to the strip heights.
                e.Graphics.DrawLine(lineColor, New Point(clientRect.X, ribbonRect.Y + ribbonRect.Height + 1), New Point(clientRect.X + clientRect.Width, ribbonRect.Y + ribbonRect.Height + 1))
                ' Width - 1 and Height - 1 keep the right and bottom edges inside the client rectangle.
                e.Graphics.DrawRectangle(lineColor, clientRect.X, clientRect.Y, clientRect.Width - 1, clientRect.Height - 1)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Left empty so the base class draws no caption parts; the caption area is covered by the
    ''' fills in PaintFormBorder instead.
    ''' </summary>
    Protected Overrides Sub PaintCaptionParts(g As Graphics)
    End Sub

    ''' <summary>
    ''' When GetSWColorTheme returns 2, the set with white text, dark gray caption and the "_White"
    ''' images is used; every other value gets the light set with black text. Both branches assign
    ''' the same fields, so the scheme is fully set either way.
    ''' </summary>
    Private Sub LoadSWColorsAndLogo()

        '' Set default colors and images for the UI
        If clsSWFunc.Instance().GetSWColorTheme() = 2 Then

            '' Text color defaults
            SWColorScheme.textClr = Color.FromArgb(255, 255, 255, 255)
            SWColorScheme.textHotClr = Color.FromArgb(255, 0, 0, 0)

            '' Background color defaults
            SWColorScheme.cmBackgroundClr = Color.FromArgb(255, 241, 241, 241)
            SWColorScheme.captionBackgroundClr = Color.FromArgb(255, 73, 73, 73)

            '' Outline color defaults
            SWColorScheme.outlineClr = Color.FromArgb(255, 103, 103, 103)


            '' Button defaults
            SWColorScheme.btnTextClr = Color.FromArgb(255, 0, 0, 0)
            SWColorScheme.btnInactiveClr = Color.FromArgb(255, 247, 247, 247)
            SWColorScheme.btnOutlineClr = Color.FromArgb(255, 177, 177, 177)
            SWColorScheme.btnHotOutlineClr = Color.FromArgb(255, 98, 98, 98)
            SWColorScheme.btnHotClr = Color.FromArgb(255, 255, 255, 255)
            SWColorScheme.btnCheckedClr = Color.FromArgb(255, 177, 177, 177)
            SWColorScheme.btnPressedClr = Color.FromArgb(255, 230, 230, 230)
            SWColorScheme.btnPressedOutlineClr = Color.FromArgb(255, 166, 166, 166)

            '' Form caption defaults
            SWColorScheme.captionBtnHotClr = Color.FromArgb(255, 93, 93, 93)
            SWColorScheme.captionBtnHotOutlineClr = Color.FromArgb(255, 114, 114, 114)
            SWColorScheme.captionBtnCheckedClr = Color.FromArgb(255, 43, 43, 43)
            SWColorScheme.captionBtnCheckedOutlineClr = Color.FromArgb(255, 0, 0, 0)
            SWColorScheme.captionBtnPressedClr = Color.FromArgb(255, 60, 60, 60)
            SWColorScheme.captionBtnPressedOutlineClr = Color.FromArgb(255, 30, 30, 30)

            '' Arrow color defaults
            SWColorScheme.arrowClr = Color.FromArgb(255, 255, 255, 255)

            '' Image defaults
            SWColorScheme.imgLogo = Me.objDPIHelper.GetImageResource(rm, "Logo_White", cwDPIHelper.enumImageType.PNGType)
            SWColorScheme.imgHelp = Me.objDPIHelper.GetImageResource(rm, "Help_White", cwDPIHelper.enumImageType.ICOType)
            SWColorScheme.imgMinimize = Me.objDPIHelper.GetImageResource(rm, "Minimize_White", cwDPIHelper.enumImageType.ICOType)
            SWColorScheme.imgMaximize = Me.objDPIHelper.GetImageResource(rm, "Maximize_White", cwDPIHelper.enumImageType.ICOType)
            SWColorScheme.imgRestore = Me.objDPIHelper.GetImageResource(rm, "Restore_White", cwDPIHelper.enumImageType.ICOType)
            SWColorScheme.imgClose = Me.objDPIHelper.GetImageResource(rm, "Close_White", cwDPIHelper.enumImageType.ICOType)

        Else

            '' Text color defaults
            SWColorScheme.textClr = Color.FromArgb(255, 0, 0, 0)
            SWColorScheme.textHotClr = Color.FromArgb(255, 0, 0, 0)

            '' Background color defaults
            SWColorScheme.cmBackgroundClr = Color.FromArgb(255, 247, 247, 247)
            SWColorScheme.captionBackgroundClr = Color.FromArgb(255, 241, 241, 241)

            '' Outline color defaults
            SWColorScheme.outlineClr = Color.FromArgb(255, 192, 192, 192)

            '' Button defaults
            SWColorScheme.btnTextClr = Color.FromArgb(255, 0, 0, 0)
            SWColorScheme.btnInactiveClr = Color.FromArgb(255, 247, 247, 247)
            SWColorScheme.btnOutlineClr = Color.FromArgb(255, 177, 177, 177)
            SWColorScheme.btnHotOutlineClr = Color.FromArgb(255, 98, 98, 98)
            SWColorScheme.btnHotClr = Color.FromArgb(255, 255, 255, 255)
            SWColorScheme.btnCheckedClr = Color.FromArgb(255, 177, 177, 177)
            SWColorScheme.btnPressedClr = Color.FromArgb(255, 230, 230, 230)
            SWColorScheme.btnPressedOutlineClr = Color.FromArgb(255, 166, 166, 166)

            '' Form caption defaults
            SWColorScheme.captionBtnHotOutlineClr = Color.FromArgb(255, 98, 98, 98)
            SWColorScheme.captionBtnHotClr = Color.FromArgb(255, 255, 255, 255)
            SWColorScheme.captionBtnCheckedClr = Color.FromArgb(255, 177, 177, 177)
            SWColorScheme.captionBtnCheckedOutlineClr = Color.FromArgb(255, 98, 98, 98)
            SWColorScheme.captionBtnPressedClr = Color.FromArgb(255, 230, 230, 230)
            SWColorScheme.captionBtnPressedOutlineClr = Color.FromArgb(255, 166, 166, 166)

            '' Arrow color defaults
            SWColorScheme.arrowClr = Color.FromArgb(255, 0, 0, 0)

            '' Image defaults
            SWColorScheme.imgLogo = Me.objDPIHelper.GetImageResource(rm, "Logo", cwDPIHelper.enumImageType.PNGType)
            SWColorScheme.imgHelp = Me.objDPIHelper.GetImageResource(rm, "Help", cwDPIHelper.enumImageType.ICOType)
            SWColorScheme.imgMinimize = Me.objDPIHelper.GetImageResource(rm, "Minimize", cwDPIHelper.enumImageType.ICOType)
            SWColorScheme.imgMaximize = Me.objDPIHelper.GetImageResource(rm, "Maximize", cwDPIHelper.enumImageType.ICOType)
            SWColorScheme.imgRestore = Me.objDPIHelper.GetImageResource(rm, "Restore", cwDPIHelper.enumImageType.ICOType)
            SWColorScheme.imgClose = Me.objDPIHelper.GetImageResource(rm, "Close", cwDPIHelper.enumImageType.ICOType)
        End If
    End Sub

    Private Sub ApplySWColors()
        ' Builds the Metro color parameters from white and the caption background color, so it
        ' gives the intended result only after LoadSWColorsAndLogo has set that color.
        Me.StyleManager1.MetroColorParameters = New DevComponents.DotNetBar.Metro.ColorTables.MetroColorGeneratorParameters(Color.White, SWColorScheme.captionBackgroundClr)
    End Sub

    Private Sub frmCWMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim controlSize As Size = Me.RibbonMain.ClientSize

        '' Let's make the dark theme work
        Me.RibbonMain.AutoSize = False

        Dim titleRect As Rectangle = Me.rbFilter.GetTitleRectangle()

        Dim displayRect As Rectangle = Me.btnComponents.DisplayRectangle

        ' Ribbon height is the strip height plus four button heights; a 30-pixel strip and
        ' 20-pixel button give 110.
        Me.RibbonMain.Size = New Size(0, Me.RibbonMain.RibbonStrip.Height + (4 * displayRect.Height))
        Dim textSize As Size = TextRenderer.MeasureText(Me.btnStart.Text, SWColorScheme.boldFont)
        ' Start button width is its text measured in the bold font plus 10 pixels, so text 60 wide
        ' gives 70, and its height matches the Tools tab.
        Me.btnStart.FixedSize = New Size(textSize.Width + 10, Me.rbTabTools.Size.Height)
    End Sub

End Class
