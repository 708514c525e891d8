Imports cwLanguage.clsLanguage
Imports cwUDTDEF

''' <summary>
''' The export wizard shown in the task pane. Page 1 takes the board face and the board's
''' orientation, page 2 lists the board's plated and non-plated holes with the names they are
''' exported under and whether they are exported, page 3 the keep-outs picked in the model with
''' the side of the board each is on. The model is read and written through the events, which
''' clsSWFunc handles; the orientation is stored on the model when the wizard finishes.
''' </summary>
Public Class ctlExportWizard
    Inherits UserControl

    ''' <summary>
    ''' The window of the name editor of the holes list while a name is being edited, else zero.
    ''' The program forwards Enter to it.
    ''' </summary>
    Public Shared editorHwnd As IntPtr = IntPtr.Zero

    Public Event BoardFaceSelected()
    Public Event WizardCompleted(ByVal proceedWithExport As Boolean)
    Public Event FillModifiedHolesList(ByRef ObjHolesList As clsHolesList, ByRef ObjHoleParameterList As clsHolesList)
    Public Event FillModifiedKeepoutList(ByRef ObjKeepoutList As clsModifiedKeepouts)
    Public Event GetBoardSideofCurrKeepout(ByRef curKeepoutName As String, ByRef curBoardIndex As Integer)
    Public Event HighlighFeature(ByRef HighlightPointArray As ArrayList)
    Public Event GenerateNamesForHoleFeatures(ByRef ObjDictionary As Dictionary(Of String, String), ByRef ObjHolesList As clsHolesList, ByVal bIgnoreNPTHs As Boolean, ByVal bIgnorePTHs As Boolean)
    Public Event GetCustomNameFromStorage(ByRef CircuitWorksFeatureName As String, ByRef CustomName As String, ByRef readFromFile As Boolean)
    Public Event GetCheckBoxFromStorage(ByRef CircuitWorksFeatureName As String, ByRef checkBoxState As Double, ByRef readFromFile As Boolean)
    Public Event IsSelectedObjectIsSlot(ByVal SelObj As Object, ByRef bSlot As Boolean)

    ''' <summary>True once the user has left the wizard with Cancel.</summary>
    Public userCancelled As Boolean = False
    ''' <summary>True when the board was picked from its far side, so its entities are mirrored.</summary>
    Public ReverseOrientation As Boolean = False

    Private Const LastPage As Integer = 3
    ''' <summary>Side texts in the order of the board index GetBoardSideofCurrKeepout gives (1 to 5).</summary>
    Private ReadOnly SideTextIds() As Integer = {409, 412, 441, 440, 442}

    Private swModel As SolidWorks.Interop.sldworks.ModelDoc2
    Private promptOnly As Boolean = False
    Private currentPage As Integer = 0
    Private running As Boolean = False
    Private objHoles As New clsHolesList
    Private holesLoaded As Boolean = False
    Private objNameMap As New Dictionary(Of String, String)
    Private objKeepouts As New clsModifiedKeepouts
    Private editedItem As ListViewItem

    Private WithEvents pnlBoard As New Panel
    Private WithEvents pnlHoles As New Panel
    Private WithEvents pnlKeepouts As New Panel
    Private lblTitle As New Label
    Private txtBoardFace As New TextBox
    Private WithEvents btnBoardFace As New Button
    Private optFront As New RadioButton
    Private optTop As New RadioButton
    Private optRight As New RadioButton
    Private WithEvents chkReverse As New CheckBox
    Private WithEvents lvHoles As New ListView
    Private WithEvents txtEditor As New TextBox
    Private WithEvents lvKeepouts As New ListView
    Private WithEvents cboSide As New ComboBox
    Private WithEvents btnBack As New Button
    Private WithEvents btnNext As New Button
    Private WithEvents btnFinish As New Button
    Private WithEvents btnCancel As New Button

    Public Sub New()
        Dim pnlButtons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 32, .FlowDirection = FlowDirection.RightToLeft}
        btnCancel.Text = langStr(719)
        btnFinish.Text = langStr(1763)
        btnNext.Text = langStr(1258)
        btnBack.Text = langStr(1259)
        pnlButtons.Controls.AddRange(New Control() {btnCancel, btnFinish, btnNext, btnBack})

        lblTitle.Dock = DockStyle.Top
        lblTitle.Text = langStr(1722)

        ' Page 1: board face and orientation.
        Dim lblFace As New Label With {.Text = langStr(1124), .Dock = DockStyle.Top}
        txtBoardFace.ReadOnly = True
        txtBoardFace.Dock = DockStyle.Top
        btnBoardFace.Text = langStr(1126)
        btnBoardFace.Dock = DockStyle.Top
        Dim grpOrientation As New GroupBox With {.Text = langStr(792), .Dock = DockStyle.Top, .Height = 110}
        optFront.Text = langStr(334)
        optTop.Text = langStr(335)
        optRight.Text = langStr(336)
        optFront.SetBounds(10, 20, 150, 22)
        optTop.SetBounds(10, 44, 150, 22)
        optRight.SetBounds(10, 68, 150, 22)
        grpOrientation.Controls.AddRange(New Control() {optFront, optTop, optRight})
        chkReverse.Text = langStr(831)
        chkReverse.Dock = DockStyle.Top
        pnlBoard.Controls.AddRange(New Control() {chkReverse, grpOrientation, btnBoardFace, txtBoardFace, lblFace})

        ' Page 2: holes, each with its exported name and whether it is exported.
        lvHoles.View = View.Details
        lvHoles.CheckBoxes = True
        lvHoles.FullRowSelect = True
        lvHoles.Dock = DockStyle.Fill
        lvHoles.Columns.Add(langStr(1571), 120)
        lvHoles.Columns.Add("", 120)
        lvHoles.Groups.Add("NPTH", langStr(580))
        lvHoles.Groups.Add("PTH", langStr(579))
        txtEditor.Visible = False
        pnlHoles.Controls.AddRange(New Control() {txtEditor, lvHoles})

        ' Page 3: keep-outs picked in the model and the side of the board each is on.
        lvKeepouts.View = View.Details
        lvKeepouts.FullRowSelect = True
        lvKeepouts.HideSelection = False
        lvKeepouts.Dock = DockStyle.Fill
        lvKeepouts.Columns.Add(langStr(875), 120)
        lvKeepouts.Columns.Add("", 80)
        cboSide.DropDownStyle = ComboBoxStyle.DropDownList
        cboSide.Dock = DockStyle.Bottom
        For Each nId As Integer In SideTextIds
            cboSide.Items.Add(langStr(nId))
        Next
        pnlKeepouts.Controls.AddRange(New Control() {lvKeepouts, cboSide})

        For Each pnlPage As Panel In New Panel() {pnlBoard, pnlHoles, pnlKeepouts}
            pnlPage.Dock = DockStyle.Fill
            pnlPage.Visible = False
        Next
        Me.Controls.AddRange(New Control() {pnlBoard, pnlHoles, pnlKeepouts, lblTitle, pnlButtons})
        Me.Size = New Size(300, 500)
    End Sub

    ''' <summary>
    ''' Starts the wizard on a model. With alignmentPromptOnly only the board page is shown and
    ''' Finish completes the wizard from it. The orientation shown is the model's stored one, or
    ''' the options' when the model has none.
    ''' </summary>
    Public Sub InitialiseControl(ByVal swApp As SolidWorks.Interop.sldworks.SldWorks, ByVal swModelIn As SolidWorks.Interop.sldworks.ModelDoc2, ByVal alignmentPromptOnly As Boolean, ByVal RefList As List(Of String))
        swModel = swModelIn
        promptOnly = alignmentPromptOnly
        userCancelled = False
        ReverseOrientation = False
        chkReverse.Checked = False
        txtBoardFace.Text = ""
        objHoles = New clsHolesList
        holesLoaded = False
        objNameMap.Clear()
        objKeepouts = New clsModifiedKeepouts
        lvHoles.Items.Clear()
        lvKeepouts.Items.Clear()

        Dim nAlignment As Integer = 0
        If swModel IsNot Nothing Then Integer.TryParse(swModel.GetCustomInfoValue("", "CW_Orientation"), nAlignment)
        If nAlignment < 1 Or nAlignment > 6 Then nAlignment = cwOPTDEF.clsOptions.Instance.Orientation
        Select Case (nAlignment - 1) Mod 3
            Case 1 : optTop.Checked = True
            Case 2 : optRight.Checked = True
            Case Else : optFront.Checked = True
        End Select
        running = True
    End Sub

    ''' <summary>
    ''' Shows page PageNo (1 board, 2 holes, 3 keep-outs) in place of the others, or with Show
    ''' False hides it. The holes are read the first time their page is shown.
    ''' </summary>
    Public Sub ShowPage(ByVal PageNo As Integer, ByVal Show As Boolean)
        Dim pnlPages() As Panel = {pnlBoard, pnlHoles, pnlKeepouts}
        If PageNo < 1 Or PageNo > LastPage Then Exit Sub
        If Not Show Then
            pnlPages(PageNo - 1).Visible = False
            Exit Sub
        End If

        EndNameEdit(True)
        If PageNo = 2 And Not holesLoaded Then LoadHoles()
        For i As Integer = 0 To LastPage - 1
            pnlPages(i).Visible = (i = PageNo - 1)
        Next
        currentPage = PageNo
        btnBack.Enabled = PageNo > 1
        btnNext.Visible = Not promptOnly
        btnNext.Enabled = PageNo < LastPage
        btnFinish.Enabled = promptOnly Or PageNo = LastPage
    End Sub

    ''' <summary>
    ''' Stops the wizard taking selections and ends a name edit, keeping what was entered. It
    ''' does not mark the wizard cancelled.
    ''' </summary>
    Public Sub RequestCancel()
        EndNameEdit(True)
        running = False
    End Sub

    ''' <summary>
    ''' Told that the user moved to another document: while the wizard is still open on its model,
    ''' the user is warned that the export waits for it.
    ''' </summary>
    Public Sub ShowWarningIfInterupted()
        If running And Not IsDisposed Then
            MessageBox.Show(langStr(3024), langStr(1722), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    ''' <summary>
    ''' Takes an object selected in the model for the page shown: a face is the board face, on the
    ''' holes page a slot is added to the non-plated holes, and on the keep-outs page a sketch or
    ''' feature is added as a keep-out with the side of the board it is on.
    ''' </summary>
    Public Sub AddFeatureToList(ByVal SWFeature As Object, ByVal TypeName As String, ByVal CompType As clsBaseComponent.ComponentType)
        If Not running Or SWFeature Is Nothing Then Exit Sub

        Select Case currentPage
            Case 1
                If TypeName = "Face" Then
                    txtBoardFace.Text = TypeName
                End If
            Case 2
                Dim bSlot As Boolean = False
                RaiseEvent IsSelectedObjectIsSlot(SWFeature, bSlot)
                If bSlot Then
                    Dim objHole As New clsHolesInfo
                    objHole.SWFeatureName = SWFeature.Name
                    objHole.CircuitWorksFeatureName = SWFeature.Name
                    objHole.userDefinedName = SWFeature.Name
                    objHoles.listNonPlatedHoles.Add(objHole)
                    AddHoleItem(objHole, "NPTH")
                End If
            Case 3
                If TypeName = "Face" Or TypeName = "CoordSys" Then Exit Sub
                Dim KeepoutName As String = SWFeature.Name
                For Each objItem As ListViewItem In lvKeepouts.Items
                    If objItem.Text = KeepoutName Then Exit Sub
                Next
                Dim nSide As Integer = 0
                RaiseEvent GetBoardSideofCurrKeepout(KeepoutName, nSide)
                If nSide < 1 Or nSide > SideTextIds.Length Then nSide = 1
                Dim objKeepout As New clsModifiedKeepouts.clsModifiedKeepout
                objKeepout.KeepoutName = KeepoutName
                objKeepout.BoardSide = langStr(SideTextIds(nSide - 1))
                objKeepout.OnTop = (nSide = 1)
                objKeepouts.listModifedKeepouts.Add(objKeepout)
                Dim objNewItem As ListViewItem = lvKeepouts.Items.Add(KeepoutName)
                objNewItem.SubItems.Add(objKeepout.BoardSide)
                objNewItem.Tag = objKeepout
                objNewItem.Selected = True
        End Select
    End Sub

#Region "Holes"

    ''' <summary>
    ''' Lists the non-plated and the plated holes of the model, each with the name and the
    ''' exported state stored in the model, else its generated name, exported.
    ''' </summary>
    Private Sub LoadHoles()
        Dim objNPTH As New clsHolesList
        Dim objPTH As New clsHolesList
        RaiseEvent GenerateNamesForHoleFeatures(objNameMap, objNPTH, False, True)
        RaiseEvent GenerateNamesForHoleFeatures(objNameMap, objPTH, True, False)
        objHoles.listNonPlatedHoles.AddRange(objNPTH.listNonPlatedHoles)
        objHoles.listPlatedHoles.AddRange(objPTH.listPlatedHoles)

        lvHoles.Items.Clear()
        For Each objHole As clsHolesInfo In objHoles.listNonPlatedHoles
            ReadStoredHole(objHole, "_NPTH")
            AddHoleItem(objHole, "NPTH")
        Next
        For Each objHole As clsHolesInfo In objHoles.listPlatedHoles
            ReadStoredHole(objHole, "_PTH")
            AddHoleItem(objHole, "PTH")
        Next
        holesLoaded = True
    End Sub

    Private Sub ReadStoredHole(ByVal objHole As clsHolesInfo, ByVal Suffix As String)
        Dim FieldName As String = objHole.CircuitWorksFeatureName & Suffix
        Dim StoredName As String = ""
        Dim bFound As Boolean = False
        RaiseEvent GetCustomNameFromStorage(FieldName, StoredName, bFound)
        objHole.userDefinedName = If(bFound, StoredName, objHole.CircuitWorksFeatureName)

        Dim dState As Double = 1
        FieldName = objHole.CircuitWorksFeatureName & Suffix
        RaiseEvent GetCheckBoxFromStorage(FieldName, dState, bFound)
        objHole.include = (dState <> 0)
    End Sub

    Private Sub AddHoleItem(ByVal objHole As clsHolesInfo, ByVal GroupKey As String)
        Dim objItem As New ListViewItem(objHole.userDefinedName)
        objItem.SubItems.Add(objHole.CircuitWorksFeatureName)
        objItem.Checked = objHole.include
        objItem.Tag = objHole
        objItem.Group = lvHoles.Groups(GroupKey)
        lvHoles.Items.Add(objItem)
    End Sub

    Private Sub lvHoles_ItemChecked(ByVal sender As Object, ByVal e As ItemCheckedEventArgs) Handles lvHoles.ItemChecked
        Dim objHole As clsHolesInfo = TryCast(e.Item.Tag, clsHolesInfo)
        If objHole IsNot Nothing Then objHole.include = e.Item.Checked
    End Sub

    ''' <summary>
    ''' The selected holes are selected in the model through their highlight points.
    ''' </summary>
    Private Sub lvHoles_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lvHoles.SelectedIndexChanged
        Dim HighlightPoints As New ArrayList
        For Each objItem As ListViewItem In lvHoles.SelectedItems
            Dim objHole As clsHolesInfo = TryCast(objItem.Tag, clsHolesInfo)
            If objHole IsNot Nothing Then HighlightPoints.Add(New Double() {objHole.hilightPtX, objHole.hilightPtY, objHole.hilightPtZ})
        Next
        If HighlightPoints.Count > 0 Then RaiseEvent HighlighFeature(HighlightPoints)
    End Sub

    ''' <summary>
    ''' A double-click opens the name editor over the hole's name.
    ''' </summary>
    Private Sub lvHoles_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lvHoles.DoubleClick
        If lvHoles.SelectedItems.Count = 0 Then Exit Sub
        EndNameEdit(True)
        editedItem = lvHoles.SelectedItems(0)
        Dim rcName As Rectangle = editedItem.Bounds
        txtEditor.SetBounds(lvHoles.Left + rcName.Left, lvHoles.Top + rcName.Top, lvHoles.Columns(0).Width, rcName.Height)
        txtEditor.Text = editedItem.Text
        txtEditor.Visible = True
        txtEditor.BringToFront()
        txtEditor.Focus()
        editorHwnd = txtEditor.Handle
    End Sub

    Private Sub txtEditor_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtEditor.KeyDown
        If e.KeyCode = Keys.Enter Then
            EndNameEdit(True)
            e.Handled = True
        ElseIf e.KeyCode = Keys.Escape Then
            EndNameEdit(False)
            e.Handled = True
        End If
    End Sub

    Private Sub txtEditor_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles txtEditor.Leave
        EndNameEdit(True)
    End Sub

    ''' <summary>
    ''' Closes the name editor, keeping the new name when Keep is True and it is not empty.
    ''' </summary>
    Private Sub EndNameEdit(ByVal Keep As Boolean)
        If editedItem Is Nothing Then Exit Sub
        Dim objItem As ListViewItem = editedItem
        editedItem = Nothing
        If Keep And txtEditor.Text.Trim <> "" Then
            objItem.Text = txtEditor.Text.Trim
            CType(objItem.Tag, clsHolesInfo).userDefinedName = objItem.Text
        End If
        txtEditor.Visible = False
        editorHwnd = IntPtr.Zero
    End Sub

#End Region

#Region "Keep-outs"

    Private Sub lvKeepouts_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lvKeepouts.SelectedIndexChanged
        If lvKeepouts.SelectedItems.Count = 0 Then Exit Sub
        Dim objKeepout As clsModifiedKeepouts.clsModifiedKeepout = lvKeepouts.SelectedItems(0).Tag
        cboSide.SelectedItem = objKeepout.BoardSide
    End Sub

    Private Sub cboSide_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles cboSide.SelectionChangeCommitted
        If lvKeepouts.SelectedItems.Count = 0 Or cboSide.SelectedIndex < 0 Then Exit Sub
        Dim objItem As ListViewItem = lvKeepouts.SelectedItems(0)
        Dim objKeepout As clsModifiedKeepouts.clsModifiedKeepout = objItem.Tag
        objKeepout.BoardSide = cboSide.SelectedItem.ToString
        objKeepout.OnTop = (cboSide.SelectedIndex = 0)
        objItem.SubItems(1).Text = objKeepout.BoardSide
    End Sub

#End Region

#Region "Buttons"

    Private Sub btnBoardFace_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBoardFace.Click
        RaiseEvent BoardFaceSelected()
    End Sub

    Private Sub chkReverse_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkReverse.CheckedChanged
        ReverseOrientation = chkReverse.Checked
    End Sub

    Private Sub btnBack_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBack.Click
        ShowPage(currentPage - 1, True)
    End Sub

    Private Sub btnNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNext.Click
        ShowPage(currentPage + 1, True)
    End Sub

    ''' <summary>
    ''' Stores the orientation on the model, hands back the holes (once listed) and the keep-outs,
    ''' and completes the wizard so the export goes on.
    ''' </summary>
    Private Sub btnFinish_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnFinish.Click
        EndNameEdit(True)
        Dim nAlignment As Integer = If(optTop.Checked, 2, If(optRight.Checked, 3, 1))
        If swModel IsNot Nothing Then
            swModel.DeleteCustomInfo2("", "CW_Orientation")
            swModel.AddCustomInfo3("", "CW_Orientation", SolidWorks.Interop.swconst.swCustomInfoType_e.swCustomInfoText, CStr(nAlignment))
        End If
        If holesLoaded Then RaiseEvent FillModifiedHolesList(objHoles, objHoles)
        RaiseEvent FillModifiedKeepoutList(objKeepouts)
        userCancelled = False
        running = False
        RaiseEvent WizardCompleted(True)
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        EndNameEdit(False)
        userCancelled = True
        running = False
        RaiseEvent WizardCompleted(False)
    End Sub

#End Region

End Class
