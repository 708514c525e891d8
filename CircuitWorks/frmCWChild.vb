' Child form that shows one loaded board: two docked tree controls (ctlUDTTree above, ctlUDTTree2
' below) beside a preview control, plus the twin trees objUDTTree and objUDTTree2, which can be
' hosted through swCADFunc.clsSWFunc.ShowUDTTreeWizard. Events from each tree pair are turned into
' preview redraws and re-raised as this form's own events, so the parent can refresh its
' properties dialog. Selection and expand/collapse state are copied from each docked tree to its
' twin and back. SetobjRevisions supplies the revision set that almost every member reads, and it
' stores a hash of the board data. The closing handler compares that hash to the current data and
' offers SaveECADFile, which maps the chosen file type to an IDF, EDMD, PADS or XML writer through
' SaveECADObject.
Imports System.Text
Imports System.ComponentModel
Imports DevComponents.DotNetBar
Imports cwOPTDEF
Imports cwUDTDEF

'**************************************************************
' Call CircuitWorks routines from this form
Public Class frmCWChild

   Public Event ChildFormClosed() ' Raised when 3D preview window closed
   Public Event BuildinCAD() 'Used to update properties and preview
   ''' <summary>
   ''' Tree is 1 when the request comes from the upper tree pair and 2 from the lower pair. ShowForm
   ''' is True only when the user asked for Properties, so False means refresh an open dialog
   ''' without opening one.
   ''' </summary>
   Public Event ShowProperties(ByVal Tree As Byte, ByVal ShowForm As Boolean) 'show properties in dialogue window
   Public Event SaveProperties(ByVal Tree As Byte, ByVal ShowForm As Boolean) 'save properties in dialogue window
   Public Event ShowingTopView() ' top view displayed
   Public Event ShowingBottomView() 'bottom of board displayed
   Public Event PreviewPanModeChanged(ByVal NewMode As Byte)
   Public Event UpdateRefDesignators()
   Public Event uMouseClick()
   Public Event ChangeAccepted(ByVal Rev As Integer)
   Public Event ChangeRejected(ByVal Rev As Integer)
   Public Event ChangeUndone(ByVal Rev As Integer)
   ''' <summary>
   ''' Handlers fill cachePath and plmID by reference. The association code treats an empty
   ''' cachePath afterwards as "not found" and falls back to an interactive pick.
   ''' </summary>
   Public Event GetElectronicPhysicalComponent(ByRef compPartNum As String, ByRef cachePath As String, ByRef plmID As String)

   ''' <summary>
   ''' Shared with the parent form and replaced by SetobjRevisions. SaveECADObject sets it to
   ''' Nothing after a critical PADS export error, so code that runs after a save checks for
   ''' Nothing.
   ''' </summary>
   Public objRevisions As clsECADRevisions 'changes if board file changes
   ''' <summary>
   ''' Library singleton used to look up, add, update and delete component entries when part files
   ''' are associated or disassociated.
   ''' </summary>
   Private objDatabase As belbeLor.clsLibrary
   Private objRules As clsRules 'changes if rule file changes
   ''' <summary>
   ''' Each xxxShown flag records the last value passed to the matching Show method and is read back
   ''' by the Showing property. The constructor sets the defaults.
   ''' </summary>
   Private TopViewShown As Boolean
   Private ComponentsShown As Boolean
   Private NonPlatedHolesShown As Boolean
   Private PlatedHolesShown As Boolean
   Private TracesShown As Boolean
   Private PadsShown As Boolean
   Private FilledAreasShown As Boolean
   Private OutlinesShown As Boolean
   Private AnnotationsShown As Boolean
   Private ViasShown As Boolean
   Private LayersShown As Boolean
   Private OriginsShown As Boolean
   Private RefDesShown As Boolean
   Private FilteredShown As Boolean
   Private Appname As String
   Private ShortAppname As String
   ''' <summary>
   ''' Fingerprint of the board data taken by ResetDirtyFlag. FormClosing compares a fresh
   ''' GetUniqueID result against it to decide whether there are unsaved changes.
   ''' </summary>
   Private DirtyFlag As String
   ''' <summary>
   ''' Last pan/zoom mode reported by the preview's PanModeChanged event, exposed through
   ''' PanViewMode.
   ''' </summary>
   Private PanMode As Byte
   ''' <summary>
   ''' True when the most recent node selection came from the lower tree pair (ctlUDTTree2 or
   ''' objUDTTree2), False when it came from the upper pair.
   ''' </summary>
   Private LowerTreeActive As Boolean
   ''' <summary>
   ''' When True, closing a changed single-revision board skips the save prompt and discards the
   ''' changes, so callers driving the form through code are not blocked by a dialog.
   ''' </summary>
   Private isAPI As Boolean

#Region "Public Properties"

   ''' <summary>
   ''' Pass-through to the preview control; this form keeps no copy of the filter.
   ''' </summary>
   Public Property SelectionFilter() As cwPreviewCtl.clsPreview.enSelectionFilter
      Get
         Return ctlPreview.SelectionFilter
      End Get
      Set(ByVal value As cwPreviewCtl.clsPreview.enSelectionFilter)
         ctlPreview.SelectionFilter = value
      End Set
   End Property

   Public Property UseNewPreview() As Boolean
      Get
         Return ctlPreview.UseNew
      End Get
      Set(ByVal value As Boolean)
         ctlPreview.UseNew = value
      End Set
   End Property

   ''' <summary>
   ''' Set by the caller before closing the form; FormClosing reads it to decide whether it may ask
   ''' the user about saving.
   ''' </summary>
   Public Property IsAPICall() As Boolean
      Get
         Return isAPI
      End Get
      Set(ByVal value As Boolean)
         isAPI = value
      End Set
   End Property
#End Region

   ''' <summary>
   ''' Field defaults come before InitializeComponent. Every visibility flag starts True except
   ''' OriginsShown. The two twin trees are created here because assigning the WithEvents fields is
   ''' what connects their Handles clauses, which routes their events into the same handlers as the
   ''' docked trees.
   ''' </summary>
   Public Sub New()
      MyBase.New()
      objDatabase = belbeLor.clsLibrary.Instance()
      objRules = New clsRules
      TopViewShown = True
      ComponentsShown = True
      NonPlatedHolesShown = True
      PlatedHolesShown = True
      TracesShown = True
      PadsShown = True
      FilledAreasShown = True
      OutlinesShown = True
      AnnotationsShown = True
      ViasShown = True
      LayersShown = True
      OriginsShown = False
      RefDesShown = True
      FilteredShown = True
      PanMode = 0
      LowerTreeActive = False
      isAPI = False
      objUDTTree = New cwUDTTree.ctlUDTTree
      objUDTTree2 = New cwUDTTree.ctlUDTTree
      InitializeComponent()  ' This call is required by the Windows Form Designer.
      ' Runs after InitializeComponent, so the language and application names are in place before
      ' any message box in this form uses Appname.
      cwLanguage.clsLanguage.CurrentLanguage = cwOPTDEF.clsOptions.Instance.CurrentLanguage
      Appname = cwOPTDEF.clsOptions.Instance.AppName
      ShortAppname = cwOPTDEF.clsOptions.Instance.ShortAppName
   End Sub

   ''' <summary>
   ''' Call this before DisplayData or any save. The lower tree pane opens only for a source format
   ''' whose enum value is at or above EDMD_1_2 and that has at least two revisions. For example, an
   ''' IDF3 board always collapses it, and an EDMD 2.0 board with three revisions shows it. The
   ''' dirty flag is then reset, so closing compares against the board as supplied.
   ''' </summary>
   Public Sub SetobjRevisions(ByRef objRevisionsIn As clsECADRevisions)
      objRevisions = objRevisionsIn
      If objRevisions.SourceFormat >= clsECADRevisions.eSourceFormat.EDMD_1_2 Then
         If objRevisions.nRevisions < 2 Then
            HideSplitTree()
         Else
            Me.ShowSplitTree()
         End If
      Else
         HideSplitTree()
      End If
      Me.ResetDirtyFlag()
   End Sub

   Public Sub ShowSplitTree()
      ' Containers 50 pixels tall or less are left unchanged. Otherwise the lower pane opens and
      ' the splitter moves to half the height, so a 400-pixel container splits at 200.
      If SplitContainer2.Height > 50 Then
         SplitContainer2.Panel2Collapsed = False
         SplitContainer2.SplitterDistance = SplitContainer2.Height / 2
      End If
   End Sub

   Public Sub HideSplitTree()
      If SplitContainer2.Height > 50 Then
         SplitContainer2.Panel2Collapsed = True
      End If
   End Sub

   Public Function GetobjRevisions() As clsECADRevisions
      Return objRevisions
   End Function

   Public Function GetLatestRevision() As clsRevision
      Return objRevisions.latest
   End Function

   Public Function GetSourceAppVersion() As String
      Return objRevisions.SourceAppVersion
   End Function

   Public Function GetBoardName() As String
      Return objRevisions.BoardName
   End Function

   Public Function GetobjRules() As clsRules
      Return objRules
   End Function

   ''' <summary>
   ''' Only the upper docked tree receives the holes list; the lower tree and the twins are not
   ''' updated here.
   ''' </summary>
   Public Sub FillModifiedList(ByRef objHolesList As clsHolesList)
      ctlUDTTree.FillTreeViewHolesList(objHolesList)
   End Sub

   Public Sub SetobjRules(ByRef objRulesIn As clsRules)
      objRules = objRulesIn
   End Sub

   Private WithEvents obj3DExperiencePanelChild As swCADFunc.Uc3DEXPPanel
   Private WithEvents objUDTTree As cwUDTTree.ctlUDTTree
   Private WithEvents objUDTTree2 As cwUDTTree.ctlUDTTree

   '***************************
   ' 3Dx docking pane
   ' Called when document opened
   Public Sub ShowUDTTreeWizardInSWTaskPane(ByRef lObjRevisions As clsECADRevisions)
      ' Order of calls: the panel is registered first with no tree, then the upper twin tree with
      ' the revisions. The lower twin is added only when there is more than one revision. Any
      ' exception is swallowed, so a failing host leaves the docked trees unaffected.
      Try
         objUDTTree.ShownInCW(True)
         swCADFunc.clsSWFunc.Instance.ShowUDTTreeWizard(obj3DExperiencePanelChild, Nothing, Nothing, False)
         swCADFunc.clsSWFunc.Instance.ShowUDTTreeWizard(Nothing, objUDTTree, lObjRevisions, True)
         If lObjRevisions.nRevisions > 1 Then
            objUDTTree2.ShownInCW(True)
            swCADFunc.clsSWFunc.Instance.ShowUDTTreeWizard(Nothing, objUDTTree2, lObjRevisions, False)
         End If
      Catch
      End Try
   End Sub
#Region "Displaying data"
   ''' <summary>
   ''' Loads both docked trees with revision index 1, then lets pending paint messages run before
   ''' the slower host and preview steps. TreeOnly skips the preview rebuild; the change
   ''' accept/reject/undo handlers pass True. The wait cursor is restored in Finally on every path,
   ''' including the early Exit Sub.
   ''' </summary>
   Public Sub DisplayData(ByVal TreeOnly As Boolean)
      Try
         Cursor.Current = Cursors.WaitCursor
         ctlUDTTree.ShownInCW(True)
         ctlUDTTree2.ShownInCW(True)
         Me.ctlUDTTree.ShowData(objRevisions, 1, False)
         Me.ctlUDTTree2.ShowData(objRevisions, 1, True)
         Application.DoEvents()
         ' In a connected mode, the twin trees are hosted only when the active CAD document
         ' belongs to this form.
         If (clsOptions.Instance.IsSwXDotWorks Or clsOptions.Instance.Is3DEXPConnector) And clsOptions.Instance.SW3DExperienceState = clsOptions.emSW3DExperienceState.Connected Then
            objUDTTree2.ShownInCW(True)
            Dim docPLMID As String = swCADFunc.clsSWFunc.Instance.GetActiveDocPLMID
            Dim boardName As String = swCADFunc.clsSWFunc.Instance.GetBoardComponentName(Nothing)
            Dim formText As String = Me.Text
            ' The component name is compared without its last hyphen suffix, and the caption
            ' without its extension, ignoring case. For example, "Board1-1" and "Board1.emn" both
            ' give "board1", so the twins are shown. A component name without a hyphen makes
            ' Substring throw, and the empty Catch then also skips the preview step.
            If Not String.IsNullOrEmpty(docPLMID) And clsOptions.Instance.ShowCollaborationOptionUIPage And Not String.IsNullOrEmpty(boardName) And Not String.IsNullOrEmpty(formText) Then
               boardName = boardName.Substring(0, boardName.LastIndexOf("-"c))
               Dim index As Object = formText.LastIndexOf("."c)
               If index <> -1 Then
                  formText = formText.Substring(0, CInt(index))
               End If
               If (CType(boardName, String).ToLower <> CType(formText, String).ToLower) Then
                  ' A name mismatch leaves the method before the preview step, so in that case the
                  ' preview is not redrawn even when TreeOnly is False.
                  Exit Sub
               End If
               ShowUDTTreeWizardInSWTaskPane(objRevisions)
            End If
         End If

         If Not TreeOnly Then
            ctlPreview.ShowPreview(objRevisions, 1)
            Application.DoEvents()
         End If
      Catch
      Finally
         Cursor.Current = Cursors.Default
      End Try
   End Sub
   ''' <summary>
   ''' Takes a fresh fingerprint of objRevisions.objECAD as the clean state. SetobjRevisions calls
   ''' it, and it can be called again after an external save.
   ''' </summary>
   Public Sub ResetDirtyFlag()
      DirtyFlag = GetUniqueID(objRevisions.objECAD)
   End Sub

   ''' <summary>
   ''' The assignment stores the string "0". GetUniqueID returns either a 20-character hash or an
   ''' empty string, so it can never match "0", and the next close therefore treats the board as
   ''' changed.
   ''' </summary>
   Public Sub SetDirtyFlag()
      DirtyFlag = 0
   End Sub

#End Region

#Region "Show top and show bottom"
   ''' <summary>
   ''' Flips the preview to the board's underside and records it; the BoardSideChanged handler is
   ''' what tells the parent which side is showing.
   ''' </summary>
   Public Sub ShowBottomView()
      ctlPreview.ShowFront(False)
      TopViewShown = False
   End Sub

   Public Sub ShowTopView()
      ctlPreview.ShowFront(True)
      TopViewShown = True
   End Sub
   Public ReadOnly Property ShowingTop() As Boolean
      Get
         Return TopViewShown
      End Get
   End Property

#End Region

#Region "Highlight feature"
   ''' <summary>
   ''' Zooming first means the highlight is drawn in the new view. The highlight uses the selection
   ''' the preview already holds.
   ''' </summary>
   Public Sub Highlight(ByVal Zoom As Boolean)
      If Zoom Then
         ctlPreview.ZoomToSelection()
      End If
      ctlPreview.HighlightEntity()
   End Sub

   Public Property FormCaption() As String
      Get
         Return Me.Text
      End Get
      Set(ByVal value As String)
         Me.Text = value
      End Set
   End Property

#End Region

#Region "Show Components"
   ''' <summary>
   ''' This and the other Show methods below forward Show and RefreshPreview unchanged to the
   ''' preview control, then record Show for the matching Showing property.
   ''' </summary>
   Public Sub ShowComponents(ByVal Show As Boolean, ByVal RefreshPreview As Boolean)
      ctlPreview.ShowComponents(Show, RefreshPreview)
      ComponentsShown = Show
   End Sub

   Public ReadOnly Property ShowingComponents() As Boolean
      Get
         Return ComponentsShown
      End Get
   End Property
#End Region

#Region "ShowNonPlatedHoles"
   Public Sub ShowNonPlatedHoles(ByVal Show As Boolean, ByVal RefreshPreview As Boolean)
      ctlPreview.ShowNonPlatedHoles(Show, RefreshPreview)
      NonPlatedHolesShown = Show
   End Sub

   Public ReadOnly Property ShowingNonPlatedHoles() As Boolean
      Get
         Return NonPlatedHolesShown
      End Get
   End Property
#End Region

#Region "ShowPlatedHoles"
   Public Sub ShowPlatedHoles(ByVal Show As Boolean, ByVal RefreshPreview As Boolean)
      ctlPreview.ShowPlatedHoles(Show, RefreshPreview)
      PlatedHolesShown = Show
   End Sub
   Public ReadOnly Property ShowingPlatedHoles() As Boolean
      Get
         Return PlatedHolesShown
      End Get
   End Property
#End Region

#Region "Show Traces"
   Public Sub ShowTraces(ByVal Show As Boolean, ByVal RefreshPreview As Boolean)
      ctlPreview.ShowTraces(Show, RefreshPreview)
      TracesShown = Show
   End Sub
   Public ReadOnly Property ShowingTraces() As Boolean
      Get
         Return TracesShown
      End Get
   End Property
#End Region

#Region "Show Pads"
   Public Sub ShowPads(ByVal Show As Boolean, ByVal RefreshPreview As Boolean)
      ctlPreview.ShowPads(Show, RefreshPreview)
      PadsShown = Show
   End Sub

   Public ReadOnly Property ShowingPads() As Boolean
      Get
         Return PadsShown
      End Get
   End Property
#End Region

#Region "Show FilledAreas"
   Public Sub ShowFilledAreas(ByVal Show As Boolean, ByVal RefreshPreview As Boolean)
      ctlPreview.ShowFilledAreas(Show, RefreshPreview)
      FilledAreasShown = Show
   End Sub
   Public ReadOnly Property ShowingFilledAreas() As Boolean
      Get
         Return FilledAreasShown
      End Get
   End Property
#End Region

#Region "Show Outlines"
   Public Sub ShowOutlines(ByVal Show As Boolean, ByVal RefreshPreview As Boolean)
      ctlPreview.ShowOutlines(Show, RefreshPreview)
      OutlinesShown = Show
   End Sub
   Public ReadOnly Property ShowingOutlines() As Boolean
      Get
         Return OutlinesShown
      End Get
   End Property
#End Region

#Region "Show Annotations"
   Public Sub ShowAnnotations(ByVal Show As Boolean, ByVal RefreshPreview As Boolean)
      ctlPreview.ShowAnnotations(Show, RefreshPreview)
      AnnotationsShown = Show
   End Sub
   Public ReadOnly Property ShowingAnnotations() As Boolean
      Get
         Return AnnotationsShown
      End Get
   End Property
#End Region

#Region "ShowVias"
   Public ReadOnly Property ShowingVias() As Boolean
      Get
         Return ViasShown
      End Get
   End Property
   Public Sub ShowVias(ByVal Show As Boolean, ByVal RefreshPreview As Boolean)
      ctlPreview.ShowVias(Show, RefreshPreview)
      ViasShown = Show
   End Sub

#End Region

#Region "Show Layers"
   Public ReadOnly Property ShowingLayers() As Boolean
      Get
         Return LayersShown
      End Get
   End Property
   ''' <summary>
   ''' Only the flag changes here; the preview control is not called and RefreshPreview is not used.
   ''' </summary>
   Public Sub ShowLayers(ByVal Show As Boolean, ByVal RefreshPreview As Boolean)
      LayersShown = Show
   End Sub
#End Region

   Public Sub ShowOrigins(ByVal Show As Boolean, ByVal RefreshPreview As Boolean)
      ctlPreview.ShowOrigins(Show, RefreshPreview)
      OriginsShown = Show
   End Sub
   Public ReadOnly Property ShowingOrigins() As Boolean
      Get
         Return OriginsShown
      End Get
   End Property

#Region "Show Reference Designators"
   Public Sub ShowRefDes(ByVal Show As Boolean, ByVal RefreshPreview As Boolean)
      ctlPreview.ShowRefDes(Show, RefreshPreview)
      RefDesShown = Show
   End Sub
   Public ReadOnly Property ShowingRefDes() As Boolean
      Get
         Return RefDesShown
      End Get
   End Property
#End Region

#Region "Show Filtered Components"
   Public Sub ShowFiltered(ByVal Show As Boolean, ByVal RefreshPreview As Boolean)
      ctlPreview.ShowFiltered(Show, RefreshPreview)
      FilteredShown = Show
   End Sub
   Public ReadOnly Property ShowingFiltered() As Boolean
      Get
         Return FilteredShown
      End Get
   End Property
#End Region

#Region "Pan and zoom mode"
   ''' <summary>
   ''' Reflects the mode last reported by the preview, not one set through this form.
   ''' </summary>
   Public ReadOnly Property PanViewMode() As Byte
      Get
         Return PanMode
      End Get
   End Property
#End Region

#Region "Select entities"
   ''' <summary>
   ''' Highlights whatever the preview currently treats as selected, then asks for a properties
   ''' refresh for the given tree without opening the dialog. The revision, node, component,
   ''' instance and extrude arguments are not used in this body.
   ''' </summary>
   Public Sub SelectEntity(ByVal Tree As Byte, ByVal Rev As Integer, ByVal Node As String, ByVal Cpt As Integer, ByVal Inst As Integer, ByVal ExtrudeNo As Integer)
      ctlPreview.HighlightEntity()
      RaiseEvent ShowProperties(Tree, False)
   End Sub

   ''' <summary>
   ''' Lets the preview find and highlight a component by its reference designator text.
   ''' </summary>
   Public Sub SelectEntity(ByVal RefDes As String)
      ctlPreview.HighlightEntity(RefDes)
   End Sub
#End Region

#Region "Saving"
   ''' <summary>
   ''' Writes the current revisions straight to the given path for the three IDF formats only. Any
   ''' other FileType leaves the function at its default, False. For IDF 2 and 3, an empty library
   ''' path is derived from the board extension without checking the disk, so "Board.emn" gives
   ''' "Board.emp". The number 2 or 3 passed to UDTtoIDFfile selects the IDF version.
   ''' </summary>
   Public Function SaveECADFileForCWlite(ByVal BoardFile As String, ByVal Libraryfile As String, ByVal FileType As clsECADRevisions.eSourceFormat) As Boolean
      Cursor.Current = Cursors.WaitCursor
      Select Case FileType
         Case clsECADRevisions.eSourceFormat.IDF2
            If Libraryfile = "" Then
               FindLibraryFile(BoardFile, Libraryfile, False)
            End If
            Dim objUDTIDF As New cwUDTIDF.clsUDTIDF
            SaveECADFileForCWlite = objUDTIDF.UDTtoIDFfile(objRevisions, 2, BoardFile, Libraryfile)

         Case clsECADRevisions.eSourceFormat.IDF3
            If Libraryfile = "" Then
               FindLibraryFile(BoardFile, Libraryfile, False)
            End If
            Dim objUDTIDF As New cwUDTIDF.clsUDTIDF
            SaveECADFileForCWlite = objUDTIDF.UDTtoIDFfile(objRevisions, 3, BoardFile, Libraryfile)

         Case clsECADRevisions.eSourceFormat.IDF4
            Dim objUDTIDF As New cwUDTIDF4.clsUDTIDF4
            SaveECADFileForCWlite = objUDTIDF.UDTtoIDF4file(objRevisions, BoardFile)
      End Select

      Cursor.Current = Cursors.Default()
   End Function

   ''' <summary>
   ''' Returns True only when a writer reports success. Any refusal, cancel or failed write returns
   ''' False. With ShowDialog False, the stored path and current source format are reused; with
   ''' True, the user picks the path and format, and both are stored back on objRevisions before
   ''' writing.
   ''' </summary>
   Public Function SaveECADFile(ByVal ShowDialog As Boolean) As Boolean
      Dim BoardName As String = ""
      Dim LibraryFile As String = ""
      Dim FileType As clsECADRevisions.eSourceFormat
      Dim Success As Boolean = False

      Dim Result As DialogResult
      Dim Result2 As DialogResult

      ' A board set with no boards can still be saved, but only after an explicit Yes. No or
      ' Cancel return False.
      If objRevisions.objECAD.nBoards = 0 Then

         Result = MessageBox.Show(cwLanguage.clsLanguage.langStr(18, Appname), Appname, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning)
         If Result <> DialogResult.Yes Then Return False
      End If

      BoardName = objRevisions.ECADFilePath
      ' With no stored path there is nothing to overwrite, so the dialog is forced even when the
      ' caller asked for a silent save.
      If BoardName = "" Then
         ShowDialog = True
      End If

      ' Saving back to eSourceFormat.PADS needs a confirmation whose default button is No.
      If objRevisions.SourceFormat = clsECADRevisions.eSourceFormat.PADS Then
         Result = MessageBox.Show(cwLanguage.clsLanguage.langStr(1550) & vbCrLf & cwLanguage.clsLanguage.langStr(1551), Appname, MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)
         If Result <> DialogResult.Yes Then Return False
      End If

      If ShowDialog Then
         With New SaveFileDialog()
            Result2 = DialogResult.Yes
            ' There are 19 filter entries and FilterIndex counts from 1. The Select Case blocks
            ' below depend on this exact order, so a new entry must go at the end or every later
            ' index must be renumbered.
            .Filter = "IDF 2.0 File (*.emn/*.emp)|*.emn|" &
                     "IDF 2.0 File (*.brd/*.pro)|*.brd|" &
                     "IDF 2.0 File (*.bdf/*.ldf)|*.bdf|" &
                     "IDF 2.0 File (*.idb/*.idl)|*.idb|" &
                     "IDF 2.0 File (*.brd/*.lib)|*.brd|" &
                     "IDF 3.0 File (*.emn/*.emp)|*.emn|" &
                     "IDF 3.0 File (*.brd/*.pro)|*.brd|" &
                     "IDF 3.0 File (*.bdf/*.ldf)|*.bdf|" &
                     "IDF 3.0 File (*.idb/*.idl)|*.idb|" &
                     "IDF 3.0 File (*.brd/*.lib)|*.brd|" &
                     "IDF 4.0 File (*.idf)|*.idf|" &
                     ShortAppname & " Data File (*.cwx)|*.cwx|" &
                     "PowerPCB 2007 File (*.asc)|*.asc|" & _
                     "ProStep EDMD 1.2 Baseline File (*.idx)|*.idx|" & _
                     "ProStep EDMD 2.0 Baseline File (*.idx)|*.idx|" & _
                     "ProStep EDMD 3.0 Baseline File (*.idx)|*.idx|" & _
                     "ProStep EDMD 1.2 Archive (*.idz)|*.idz|" & _
                     "ProStep EDMD 2.0 Archive (*.idz)|*.idz|" & _
                     "ProStep EDMD 3.0 Archive (*.idz)|*.idz"

            ' The first save falls back to the application folder. Later saves start in the stored
            ' board's folder when there is one.
            If clsOptions.Instance.LastFolder = "" Then
               clsOptions.Instance.LastFolder = App_Path()
            End If
            If BoardName = "" Then
               .InitialDirectory = clsOptions.Instance.LastFolder
            Else
               .InitialDirectory = System.IO.Path.GetDirectoryName(BoardName)
            End If
            ' The proposed file name comes from the revision set's board name, not the stored
            ' path, so the folder set just above is kept apart from the name.
            BoardName = objRevisions.BoardName 'Remove extension from BoardName
            Dim BoardfileString As String
            Select Case objRevisions.SourceFormat
               ' Starts the dialog on the entry matching the current format. The EDMD formats have
               ' no case here, so the dialog opens on its default entry.
               Case clsECADRevisions.eSourceFormat.Cwx
                  .FilterIndex = 12
               Case clsECADRevisions.eSourceFormat.IDF2
                  .FilterIndex = 1
               Case clsECADRevisions.eSourceFormat.IDF3
                  .FilterIndex = 6
               Case clsECADRevisions.eSourceFormat.IDF4
                  .FilterIndex = 11
               Case clsECADRevisions.eSourceFormat.PADS
                  .FilterIndex = 13
            End Select

            ' An empty extension leaves a trailing period, which is then dropped. For example,
            ' "Board.emn" becomes "Board." and then "Board".
            BoardName = System.IO.Path.ChangeExtension(BoardName, "")
            If BoardName <> "" Then
               BoardName = BoardName.Substring(0, BoardName.Length - 1)
            End If
            .FileName = BoardName
            Result = .ShowDialog
            BoardName = .FileName
            ' The trailing period is kept this time, so each case only appends the bare extension.
            ' "C:\b\Board.emn" gives "C:\b\Board.", then "C:\b\Board.emp" and "C:\b\Board.emn" for
            ' FilterIndex 6. The extension the user typed is replaced by the one for the chosen
            ' entry.
            BoardName = IO.Path.ChangeExtension(BoardName, "")
            ' Index 1 has no case of its own and is handled by Case Else as IDF 2.0 .emn/.emp.
            ' Several entries share an extension (.brd, .idx, .idz) and differ only in the format
            ' they set.
            Select Case .FilterIndex
               Case 2
                  LibraryFile = BoardName & "pro"
                  BoardName = BoardName & "brd"
                  FileType = clsECADRevisions.eSourceFormat.IDF2
                  BoardfileString = "IDF 2.0"

               Case 3
                  LibraryFile = BoardName & "ldf"
                  BoardName = BoardName & "bdf"
                  FileType = clsECADRevisions.eSourceFormat.IDF2
                  BoardfileString = "IDF 2.0"

               Case 4
                  LibraryFile = BoardName & "idl"
                  BoardName = BoardName & "idb"
                  FileType = clsECADRevisions.eSourceFormat.IDF2
                  BoardfileString = "IDF 2.0"

               Case 5
                  LibraryFile = BoardName & "lib"
                  BoardName = BoardName & "brd"
                  FileType = clsECADRevisions.eSourceFormat.IDF2
                  BoardfileString = "IDF 2.0"

               Case 6
                  LibraryFile = BoardName & "emp"
                  BoardName = BoardName & "emn"
                  FileType = clsECADRevisions.eSourceFormat.IDF3
                  BoardfileString = "IDF 3.0"

               Case 7
                  LibraryFile = BoardName & "pro"
                  BoardName = BoardName & "brd"
                  FileType = clsECADRevisions.eSourceFormat.IDF3
                  BoardfileString = "IDF 3.0"

               Case 8
                  LibraryFile = BoardName & "ldf"
                  BoardName = BoardName & "bdf"
                  FileType = clsECADRevisions.eSourceFormat.IDF3
                  BoardfileString = "IDF 3.0"

               Case 9
                  LibraryFile = BoardName & "idl"
                  BoardName = BoardName & "idb"
                  FileType = clsECADRevisions.eSourceFormat.IDF3
                  BoardfileString = "IDF 3.0"

               Case 10
                  LibraryFile = BoardName & "lib"
                  BoardName = BoardName & "brd"
                  FileType = clsECADRevisions.eSourceFormat.IDF3
                  BoardfileString = "IDF 3.0"

               Case 11
                  LibraryFile = ""
                  BoardName = BoardName & "idf"
                  FileType = clsECADRevisions.eSourceFormat.IDF4
                  BoardfileString = "IDF 4.0"

               Case 12
                  LibraryFile = ""
                  BoardName = BoardName & "cwx"
                  FileType = clsECADRevisions.eSourceFormat.Cwx
                  BoardfileString = ShortAppname & " Data File"

               Case 13
                  LibraryFile = ""
                  BoardName = BoardName & "asc"
                  FileType = clsECADRevisions.eSourceFormat.PADS
                  BoardfileString = "PowerPCB 2007"

               Case 14
                  LibraryFile = ""
                  BoardName = BoardName & "idx"
                  FileType = clsECADRevisions.eSourceFormat.EDMD_1_2
                  BoardfileString = "ProStep EDMD"

               Case 15
                  LibraryFile = ""
                  BoardName = BoardName & "idx"
                  FileType = clsECADRevisions.eSourceFormat.EDMD_2_0
                  BoardfileString = "ProStep EDMD"

               ' The EDMD 3.0 baseline gets a timestamped name instead of the typed one.
               ' "C:\b\Board." becomes "C:\b\Board_BASELINE_<yyyyMMdd>T<HHmmss>.idx", built from
               ' the local time in two separate Now calls.
               Case 16
                  LibraryFile = ""
                  BoardName = BoardName.TrimEnd("."c)
                  BoardName = BoardName & "_BASELINE_" & CDate(Now).ToString("yyyyMMdd") & "T" & CDate(Now).ToString("HHmmss") & ".idx"
                  FileType = clsECADRevisions.eSourceFormat.EDMD_3_0
                  BoardfileString = "ProStep EDMD"

               Case 17
                  LibraryFile = ""
                  BoardName = BoardName & "idz"
                  FileType = clsECADRevisions.eSourceFormat.EDMD_1_2
                  BoardfileString = "ProStep EDMD"

               Case 18
                  LibraryFile = ""
                  BoardName = BoardName & "idz"
                  FileType = clsECADRevisions.eSourceFormat.EDMD_2_0
                  BoardfileString = "ProStep EDMD"

               Case 19
                  LibraryFile = ""
                  BoardName = BoardName & "idz"
                  FileType = clsECADRevisions.eSourceFormat.EDMD_3_0
                  BoardfileString = "ProStep EDMD"

               Case Else
                  LibraryFile = BoardName & "emp"
                  BoardName = BoardName & "emn"
                  FileType = clsECADRevisions.eSourceFormat.IDF2
                  BoardfileString = "IDF 2.0"

            End Select
            ' Result2 starts as Yes, so the save proceeds unless the target IDF version is older
            ' than the source. In that case a Yes/No/Cancel question defaults to No, and anything
            ' but Yes stops the save.
            Select Case .FilterIndex
               Case 1, 2, 3, 4, 5  'IDF 2.0
                  If objRevisions.SourceFormat = clsECADRevisions.eSourceFormat.IDF3 Then
                     Result2 = MessageBox.Show(cwLanguage.clsLanguage.langStr(19), Appname, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                  End If
                  If objRevisions.SourceFormat = clsECADRevisions.eSourceFormat.IDF4 Then
                     Result2 = MessageBox.Show(cwLanguage.clsLanguage.langStr(20), Appname, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                  End If
               Case 6, 7, 8, 9, 10   'IDF 3.0
                  If objRevisions.SourceFormat = clsECADRevisions.eSourceFormat.IDF4 Then
                     Result2 = MessageBox.Show(cwLanguage.clsLanguage.langStr(21), Appname, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                  End If
            End Select
            If Result = DialogResult.OK And Result2 = DialogResult.Yes Then
               If BoardName <> "" Then
                  ' IDF 2 and 3 targets get a warning for the first board found with traces or
                  ' trace keep-outs. Yes ends the check for all remaining boards, and No returns
                  ' False before anything is written.
                  If (FileType = clsECADRevisions.eSourceFormat.IDF3 Or FileType = clsECADRevisions.eSourceFormat.IDF2) Then
                     For i As Integer = 0 To (objRevisions.objECAD.nBoards - 1)

                        If objRevisions.objECAD.Boards(i).nTraces <> 0 Or objRevisions.objECAD.Boards(i).nTraceKeepOuts <> 0 Then
                           If MessageBox.Show(cwLanguage.clsLanguage.langStr(2210) & vbCrLf & cwLanguage.clsLanguage.langStr(1551), Appname, MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                              Exit For
                           Else
                              Return False
                           End If

                        End If
                     Next

                  End If
                  ' Path and format are stored before writing, so a later save without the dialog
                  ' reuses them even if this write fails.
                  objRevisions.ECADFilePath = BoardName
                  objRevisions.SourceFormat = FileType
                  clsOptions.Instance.LastFolder = System.IO.Path.GetDirectoryName(BoardName)
                  Success = SaveECADObject(BoardName, LibraryFile, FileType)
               End If
            End If
            ' When the active CAD document has the board's name (ignoring case), the new source
            ' path is written to its CW_SourceFile custom property and the part is saved, so the
            ' document keeps pointing at the file just written.
            If Success Then
               Dim currentDocumentName As String = swCADFunc.clsSWFunc.Instance.GetActiveDocName()
               If Not String.IsNullOrEmpty(currentDocumentName) AndAlso currentDocumentName.ToLower().Equals(objRevisions.BoardName.ToLower()) Then
                  swCADFunc.clsSWFunc.Instance.SetCustomProperty("", "CW_SourceFile", objRevisions.ECADFilePath)
                  swCADFunc.clsSWFunc.Instance.SaveActivePartDoc(objRevisions.MCADNativeFilePath, False, "", False)
               End If
               MessageBox.Show(cwLanguage.clsLanguage.langStr(22, BoardfileString, BoardName), Appname, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
               ' A cancelled dialog ends quietly. A refused warning or a failed write shows the
               ' failure message.
               If Result <> DialogResult.Cancel Then
                  MessageBox.Show(cwLanguage.clsLanguage.langStr(23, BoardfileString), Appname, MessageBoxButtons.OK, MessageBoxIcon.Warning)
               End If
            End If

         End With 'New SaveFileDialog()
      Else 'If ShowDialog Then
         ' The library path is left empty so that SaveECADObject derives it from the board
         ' extension for IDF 2 and 3.
         Success = SaveECADObject(BoardName, LibraryFile, objRevisions.SourceFormat)
      End If ' If ShowDialog Then
      ' objRevisions can be Nothing here after a critical PADS export error. A board set with no
      ' name takes the saved path, which is the full path rather than a bare name.
      If objRevisions IsNot Nothing AndAlso objRevisions.BoardName = "" Then
         objRevisions.BoardName = BoardName
      End If
      Return Success
   End Function
#End Region

   ''' <summary>
   ''' Moves the preview to the revision the lower tree is stepping to, then plays the animation. A
   ''' False result gets one immediate retry, and the second result is not checked.
   ''' </summary>
   Private Sub ctlUDTTree2_Animate(ByVal Rev As Integer, ByVal Node As String, ByVal Cpt As Integer, ByVal Inst As Integer) Handles ctlUDTTree2.Animate, objUDTTree2.Animate
      If Me.IsDisposed Then Exit Sub
      ctlPreview.DisplayedRevision = Rev
      If Not ctlPreview.Animate() Then
         'Animate again if for some reason it fails (ie. Change component key too fast)
         ctlPreview.Animate()
      End If
   End Sub

   ''' <summary>
   ''' Runs only when Is3DEXPConnector is set and SW3DExperienceState is Connected. cpt counts from
   ''' 1 into the first board of the latest revision. The parent is first asked by part number; if
   ''' it returns no file, the user picks one through GetFileNameAndDocID. The component is then
   ''' updated in the library if it is already there, or added otherwise. The properties view is
   ''' refreshed and the outcome reported.
   ''' </summary>
   Private Sub AssociateUESComponent(ByVal cpt As Integer)
      If clsOptions.Instance.Is3DEXPConnector And clsOptions.Instance.SW3DExperienceState = clsOptions.emSW3DExperienceState.Connected Then
         Dim component As clsComponent
         Dim FileName As String = ""
         Dim DocID As String = ""
         Dim IsInLib As Boolean = False
         'search component based on part number if exists 
         component = objRevisions.latest.objECAD.Boards(0).Components(cpt - 1)
         ' The constant makes the check depend only on whether the component has a part number.
         Dim CheckPartNumber As String = "1"
         If Not String.IsNullOrEmpty(component.PartNumber) And CheckPartNumber.Equals("1") Then
            RaiseEvent GetElectronicPhysicalComponent(component.PartNumber, FileName, DocID)
            If Not String.IsNullOrEmpty(FileName) Then
               IsInLib = True
            End If
         End If

         If String.IsNullOrEmpty(FileName) Then
            IsInLib = swCADFunc.clsSWFunc.Instance.GetFileNameAndDocID("", FileName, DocID)
         End If
         ' Nothing is changed unless a file name was obtained and either the parent lookup or the
         ' interactive pick reported success.
         If IsInLib = False Or String.IsNullOrEmpty(FileName) Then Exit Sub
         Dim InLibrary As Boolean = objDatabase.IsComponentInLibrary(component, False, True, False, False, False)
         component.CADPath = FileName
         component.swDocID = DocID
         If InLibrary Then
            ' An entry already in the library is given the placeholder DocID "Temp" when none came
            ' back, before it is updated.
            If String.IsNullOrEmpty(component.swDocID) Then component.swDocID = "Temp"
            IsInLib = objDatabase.UpdateComponent(component.ID, component, "", "", False)
         Else
            IsInLib = objDatabase.AddComponent(component, "", "", False)
            ' Only a newly added component whose build status was Undefined is promoted to Normal.
            ' Refreshing the component nodes of the upper tree lets the new status show.
            If IsInLib = True And component.Buildstatus = clsComponent.enmBuildStatus.Undefined Then
               component.Buildstatus = clsComponent.enmBuildStatus.Normal
               ctlUDTTree.RefreshTree("CO", False, False)
            End If
         End If
         RaiseEvent ShowProperties(1, False)
         If IsInLib = True Then
            MsgBox(cwLanguage.clsLanguage.langStr(1665, System.IO.Path.GetFileName(FileName), component.Name), MsgBoxStyle.Information, Appname)
         Else
            MsgBox(cwLanguage.clsLanguage.langStr(1666, System.IO.Path.GetFileName(FileName), component.Name), MsgBoxStyle.Critical, Appname)
         End If
      End If
   End Sub

   ''' <summary>
   ''' Connected IsSwXDotWorks counterpart of AssociateUESComponent. It differs in how the lookup
   ''' key is chosen and in showSuccessMsg: False suppresses both the interactive fallback and the
   ''' result message, so only a lookup answered by the parent can associate silently.
   ''' </summary>
   Sub AssociateDotWorksComponent(ByVal cpt As Integer, Optional ByVal showSuccessMsg As Boolean = True)
      If (clsOptions.Instance.IsSwXDotWorks And clsOptions.Instance.SW3DExperienceState = clsOptions.emSW3DExperienceState.Connected) Then
         Dim component As clsComponent
         Dim FileName As String = ""
         Dim DocID As String = ""
         Dim IsInLib As Boolean = False
         'search component based on part number if exists 
         component = objRevisions.latest.objECAD.Boards(0).Components(cpt - 1)
         Dim CheckPartNumber As String = "1"
         If Not String.IsNullOrEmpty(component.PartNumber) And CheckPartNumber.Equals("1") Then
            Dim searchByTitle As String = swCADFunc.clsSWFunc.Instance.GetRegistryKey("SearchByTitle")

            ' A missing registry value counts as "0", so the part-number rule applies.
            If IsNothing(searchByTitle) Then
               searchByTitle = "0"
            End If

            ' The key is the component name when the SearchByTitle registry value is "1" and
            ' NewIDX3ECADPARTNER holds the same value SaveECADObject uses as its default.
            ' Otherwise the part number is used unless it already contains the name, ignoring
            ' case. PartNumber "RES-10K" with Name "R1" looks up "RES-10K"; PartNumber "R1-ALT"
            ' with Name "r1" looks up "r1".
            If searchByTitle = "1" Then
               If clsOptions.Instance.NewIDX3ECADPARTNER = "CADENCE" Then
                  RaiseEvent GetElectronicPhysicalComponent(component.Name, FileName, DocID)
               Else
                  If Not component.PartNumber.ToLower().Contains(component.Name.ToLower()) Then
                     RaiseEvent GetElectronicPhysicalComponent(component.PartNumber, FileName, DocID)
                  Else
                     RaiseEvent GetElectronicPhysicalComponent(component.Name, FileName, DocID)
                  End If
               End If
            Else
               If Not component.PartNumber.ToLower().Contains(component.Name.ToLower()) Then
                  RaiseEvent GetElectronicPhysicalComponent(component.PartNumber, FileName, DocID)
               Else
                  RaiseEvent GetElectronicPhysicalComponent(component.Name, FileName, DocID)
               End If
            End If
            If Not String.IsNullOrEmpty(FileName) Then
               IsInLib = True
            End If
         End If

         If String.IsNullOrEmpty(FileName) Then
            If showSuccessMsg Then
               IsInLib = swCADFunc.clsSWFunc.Instance.GetFileNameAndDocID("", FileName, DocID)
            End If
         End If
         ' A library update or add happens only with a non-empty file name from a successful
         ' lookup.
         If IsInLib = True And Not FileName = "" Then
            Dim InLibrary As Boolean = objDatabase.IsComponentInLibrary(component, False, True, False, False, False)
            component.CADPath = FileName
            component.swDocID = DocID
            If InLibrary Then
               'update component
               IsInLib = objDatabase.UpdateComponent(component.ID, component, "", "", False)
            Else
               IsInLib = objDatabase.AddComponent(component, "", "", False)
               If IsInLib = True And component.Buildstatus = clsComponent.enmBuildStatus.Undefined Then
                  component.Buildstatus = clsComponent.enmBuildStatus.Normal
                  ctlUDTTree.RefreshTree("CO", False, False)
               End If
            End If
            RaiseEvent ShowProperties(1, False)
            If showSuccessMsg Then
               If IsInLib = True Then
                  MsgBox(cwLanguage.clsLanguage.langStr(1665, System.IO.Path.GetFileName(FileName), component.Name), MsgBoxStyle.Information, Appname)
               Else
                  MsgBox(cwLanguage.clsLanguage.langStr(1666, System.IO.Path.GetFileName(FileName), component.Name), MsgBoxStyle.Critical, Appname)
               End If
            End If
         End If
      End If
   End Sub
   ''' <summary>
   ''' Connected IsSwXDotWorks is handed to AssociateDotWorksComponent. Any Is3DEXPConnector setting
   ''' goes to AssociateUESComponent, which itself does nothing unless connected. Otherwise the user
   ''' picks a part or assembly file, starting in the last library folder (or the component path the
   ''' first time). The chosen folder is saved in the options before the library entry is added or
   ''' updated. Exceptions are discarded with no message.
   ''' </summary>
   Private Sub ctlUDTTree_Associate(ByVal cpt As Integer) Handles ctlUDTTree.Associate, objUDTTree.Associate
      Dim Component As clsComponent
      Dim OpenFileDialog1 As New OpenFileDialog
      Dim FileName As String = ""
      Dim IsInLib As Boolean
      Dim SW3DExperienceStateVar As Integer = swCADFunc.clsSWFunc.Instance.GetSW3DExperienceState()
      Dim tableName As String = swCADFunc.clsSWFunc.Instance.GetComponentTableName()

      If (clsOptions.Instance.IsSwXDotWorks And clsOptions.Instance.SW3DExperienceState = clsOptions.emSW3DExperienceState.Connected) Then
         AssociateDotWorksComponent(cpt)
         Exit Sub
      ElseIf clsOptions.Instance.Is3DEXPConnector Then
         AssociateUESComponent(cpt)
         Exit Sub
      End If
      'Selects the part file for the component
      Try
         Component = objRevisions.latest.objECAD.Boards(0).Components(cpt - 1)
         If clsOptions.Instance.LastLibraryFolder = "" Then
            clsOptions.Instance.LastLibraryFolder = clsOptions.Instance.ComponentPath
         End If

         OpenFileDialog1.Title = cwLanguage.clsLanguage.langStr(358)
         OpenFileDialog1.Filter = cwLanguage.clsLanguage.langStr(359) & " (*.sldprt)|*.sldprt|" & cwLanguage.clsLanguage.langStr(360) & " (*.sldasm)|*.sldasm"

         OpenFileDialog1.InitialDirectory = clsOptions.Instance.LastLibraryFolder
         OpenFileDialog1.FileName = ""
         If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            FileName = OpenFileDialog1.FileName
            clsOptions.Instance.LastLibraryFolder = System.IO.Path.GetDirectoryName(FileName)
            clsOptions.Instance.Save()
            IsInLib = objDatabase.IsComponentInLibrary(Component, False, True, False, False, False)
            Component.CADPath = FileName
            If IsInLib Then
               'update component
               IsInLib = objDatabase.UpdateComponent(Component.ID, Component, "", "", False)
            Else
               IsInLib = objDatabase.AddComponent(Component, "", "", False)
               If IsInLib = True And Component.Buildstatus = clsComponent.enmBuildStatus.Undefined Then
                  Component.Buildstatus = clsComponent.enmBuildStatus.Normal
                  ctlUDTTree.RefreshTree("CO", False, False)
               End If
            End If
            RaiseEvent ShowProperties(1, False)
            If IsInLib = True Then
               MsgBox(cwLanguage.clsLanguage.langStr(1665, FileName, Component.Name), MsgBoxStyle.Information, Appname)
            Else
               MsgBox(cwLanguage.clsLanguage.langStr(1666, FileName, Component.Name), MsgBoxStyle.Critical, Appname)
            End If
         End If

      Catch ex As Exception
         'do nothing
      End Try
   End Sub
   'Disassociates the part file from the selected components
   Private Sub ctlUDTTree_Disassociate(ByVal cpt As Integer) Handles ctlUDTTree.Disassociate, objUDTTree.Disassociate
      ' Walks every selected item, not only the component given by cpt. Only components with build
      ' status Normal are offered for removal. One delete dialog is reused for the whole loop and
      ' disposed in Finally.
      Dim Component As clsComponent
      Dim DeleteStatus As New frmDelete()
      Dim FileToDelete As String = ""
      Try
         For i As Integer = 0 To (objRevisions.nSelectedItems - 1)
            Component = objRevisions.latest.objECAD.Boards(0).Components(objRevisions.selectedItems(i).cptID - 1)
            If Component.Buildstatus = clsComponent.enmBuildStatus.Normal Then
               FileToDelete = Component.CADPath
               ' In connected modes only the file name is shown, not the stored path.
               If (clsOptions.Instance.IsSwXDotWorks Or clsOptions.Instance.Is3DEXPConnector) Then
                  ' The caption shows the component name and the stored file, so the user confirms
                  ' against the exact file that DeleteParts would remove.
                  DeleteStatus.SetCaption(Component.Name, IO.Path.GetFileName(FileToDelete))
               Else
                  DeleteStatus.SetCaption(Component.Name, FileToDelete)
               End If
               DeleteStatus.ShowDialog()
               If DeleteStatus.DeleteStatus = frmDelete.DeleteCodes.Yes Then
                  ' A successful library delete resets the component to Undefined and clears its
                  ' CAD path and configuration. A failed delete only shows a warning and does not
                  ' stop the optional file delete below.
                  If objDatabase.DeleteComponent(Component.ID) = True Then 'Remove component from library
                     Component.Buildstatus = clsComponent.enmBuildStatus.Undefined
                     Component.CADPath = ""
                     Component.CADConfig = ""
                     ctlUDTTree.RefreshTree("CO", False, False)
                  Else
                     MessageBox.Show(cwLanguage.clsLanguage.langStr(341, Component.Name), Appname, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                  End If
                  If DeleteStatus.DeleteParts = True Then
                     'delete files
                     If System.IO.File.Exists(FileToDelete) Then
                        System.IO.File.Delete(FileToDelete)
                     End If
                  End If
                  ' Clears the dialog's answer, so the next selected component does not inherit
                  ' this Yes.
                  DeleteStatus.DeleteStatus = 0
                  RaiseEvent ShowProperties(1, False)
               End If

            End If
         Next
         Exit Sub
      Catch ex As Exception

         ' Any exception ends the whole loop, and the message names whichever file was current at
         ' that point, which may be empty.
         MessageBox.Show(cwLanguage.clsLanguage.langStr(341, FileToDelete) + " " + cwLanguage.clsLanguage.langStr(342), Appname, MessageBoxButtons.OK, MessageBoxIcon.Warning)
      Finally
         DeleteStatus.Dispose()
         Me.Cursor = Cursors.Default
      End Try
   End Sub

#Region "Treeview Events"

   ''' <summary>
   ''' Redraws only the component layer and pushes it to the screen, which is cheaper than a full
   ''' preview rebuild, then refreshes properties for tree 1.
   ''' </summary>
   Private Sub ctlUDTTree_NodeChanged(ByVal Rev As Integer, ByVal Node As String, ByVal Cpt As Integer, ByVal Inst As Integer) Handles ctlUDTTree.NodeChanged, objUDTTree.NodeChanged
      If Me.IsDisposed Then Exit Sub
      ctlPreview.DrawComponents()
      ctlPreview.PutPreviewOnScreen()
      RaiseEvent ShowProperties(1, False)
   End Sub

   Private Sub ctlUDTTree2_NodeChanged(ByVal Rev As Integer, ByVal Node As String, ByVal Cpt As Integer, ByVal Inst As Integer) Handles ctlUDTTree2.NodeChanged, objUDTTree2.NodeChanged
      If Me.IsDisposed Then Exit Sub
      ' Routes the lower tree's node change through SelectEntity, so properties are refreshed for
      ' tree 2.
      SelectEntity(2, Rev, Node, Cpt, Inst, 0)
   End Sub

   Private Sub ctlUDTTree_ZoomExtents() Handles ctlUDTTree.ZoomExtents, objUDTTree.ZoomExtents
      If Me.IsDisposed Then Exit Sub
      ctlPreview.ZoomExtents()
   End Sub

   Private Sub ctlUDTTree2_ZoomExtents() Handles ctlUDTTree2.ZoomExtents, objUDTTree2.ZoomExtents
      If Me.IsDisposed Then Exit Sub
      ctlPreview.ZoomExtents()
   End Sub

   Private Sub ctlUDTTree_ZoomSelected() Handles ctlUDTTree.ZoomSelected, objUDTTree.ZoomSelected
      If Me.IsDisposed Then Exit Sub
      ZoomSelected()
   End Sub

   Private Sub ctlUDTTree2_ZoomSelected() Handles ctlUDTTree2.ZoomSelected, objUDTTree2.ZoomSelected
      If Me.IsDisposed Then Exit Sub
      ZoomSelected()
   End Sub

   ''' <summary>
   ''' Shared by both tree pairs: zoom to the preview's selection, then highlight it.
   ''' </summary>
   Private Sub ZoomSelected()
      Highlight(True)
   End Sub

   ''' <summary>
   ''' Ignored when nothing is selected. After the parent builds, the upper tree's component nodes
   ''' are refreshed so new build states show; the lower-tree handler below refreshes the upper tree
   ''' too.
   ''' </summary>
   Private Sub ctlUDTTree_BuildinCAD() Handles ctlUDTTree.BuildinCAD, objUDTTree.BuildinCAD
      If objRevisions.nSelectedItems > 0 Then
         RaiseEvent BuildinCAD()
         ctlUDTTree.RefreshTree("CO", False, False)
      End If
   End Sub

   Private Sub ctlUDTTree2_BuildinCAD() Handles ctlUDTTree2.BuildinCAD, objUDTTree2.BuildinCAD
      If objRevisions.nSelectedItems > 0 Then
         RaiseEvent BuildinCAD()
         ctlUDTTree.RefreshTree("CO", False, False)
      End If
   End Sub

   ''' <summary>
   ''' Reads the first selected item from objRevisions, not from the sending tree, and selects the
   ''' same node in the sender's twin so the docked and hosted trees agree. sender must be a
   ''' ctlUDTTree or the cast throws. Any sender that is not one of the first three trees falls to
   ''' Else and is treated as objUDTTree2.
   ''' </summary>
   Private Sub ctlUDTTree_NodeSelected(ByVal sender As Object, ByVal updatePreview As Boolean) Handles ctlUDTTree.NodeSelected, ctlUDTTree2.NodeSelected, objUDTTree.NodeSelected, objUDTTree2.NodeSelected
      Dim udtTreeView As cwUDTTree.ctlUDTTree = CType(sender, cwUDTTree.ctlUDTTree)
      If Me.IsDisposed Then Exit Sub
      ' Returns early while there is no revision set or empty selection, for example during
      ' loading.
      If objRevisions Is Nothing OrElse objRevisions.selectedItems Is Nothing OrElse objRevisions.selectedItems.Length <= 0 Then Exit Sub
      Dim Rev As Integer = objRevisions.selectedItems(0).revisionID
      Dim Node As String = objRevisions.selectedItems(0).nodeType
      Dim Cpt As Integer = objRevisions.selectedItems(0).cptID
      Dim Inst As Integer = objRevisions.selectedItems(0).instID
      Dim Extrude As Integer = objRevisions.selectedItems(0).extrudeID
      Inst = objRevisions.selectedItems(0).instID
      Extrude = objRevisions.selectedItems(0).extrudeID
      RaiseEvent ShowProperties(1, False)
      If updatePreview Then ctlPreview.HighlightEntity()
      If udtTreeView Is ctlUDTTree Then
         objUDTTree.SelectNodeByRevision(Rev, Node, Cpt, Inst, Extrude)
         LowerTreeActive = False
      ElseIf udtTreeView Is ctlUDTTree2 Then
         objUDTTree2.SelectNodeByRevision(Rev, Node, Cpt, Inst, Extrude)
         LowerTreeActive = True
      ElseIf udtTreeView Is objUDTTree Then
         ctlUDTTree.SelectNodeByRevision(Rev, Node, Cpt, Inst, Extrude)
         LowerTreeActive = False
      Else
         ctlUDTTree2.SelectNodeByRevision(Rev, Node, Cpt, Inst, Extrude)
         LowerTreeActive = True
      End If
   End Sub

   Private Sub ctlUDTTree_NodeSelectionChanged() Handles ctlUDTTree.NodeSelectionChanged, objUDTTree.NodeSelectionChanged
      If Me.IsDisposed Then Exit Sub
      RaiseEvent SaveProperties(1, False)
   End Sub

   Private Sub ctlUDTTree2_NodeSelectionChanged() Handles ctlUDTTree2.NodeSelectionChanged, objUDTTree2.NodeSelectionChanged
      If Me.IsDisposed Then Exit Sub
      RaiseEvent SaveProperties(1, False)
   End Sub
   ''' <summary>
   ''' Mirrors an expand or collapse to the twin tree. The tag is "Rev,Node,Cpt,Inst[,Extrude]":
   ''' "1,CO,5,2" syncs revision 1, node CO, component 5, instance 2, with extrude 0. Tags with
   ''' fewer than four parts are ignored. A non-numeric number field makes Convert.ToInt32 throw a
   ''' FormatException out of this handler.
   ''' </summary>
   Private Sub Handle_ExpandCollapse(ByVal sender As Object, ByVal e As cwUDTTree.ctlUDTTree.ExpandCollapseEventArgs) Handles ctlUDTTree.NodeExpandCollapseRequested, ctlUDTTree2.NodeExpandCollapseRequested, objUDTTree.NodeExpandCollapseRequested, objUDTTree2.NodeExpandCollapseRequested
      Dim source As cwUDTTree.ctlUDTTree = CType(sender, cwUDTTree.ctlUDTTree)
      Dim target As cwUDTTree.ctlUDTTree = Nothing

      If source Is ctlUDTTree Then
         target = objUDTTree
      ElseIf source Is objUDTTree Then
         target = ctlUDTTree
      ElseIf source Is ctlUDTTree2 Then
         target = objUDTTree2
      ElseIf source Is objUDTTree2 Then
         target = ctlUDTTree2
      End If

      If target IsNot Nothing AndAlso Not Me.IsDisposed Then
         If Not String.IsNullOrEmpty(e.Tag) Then
            Dim tagParts() As String = e.Tag.Split(","c)
            If tagParts.Length >= 4 Then
               Dim Rev As Integer = Convert.ToInt32(tagParts(0))
               Dim Node As String = tagParts(1)
               Dim Cpt As Integer = Convert.ToInt32(tagParts(2))
               Dim Inst As Integer = Convert.ToInt32(tagParts(3))
               Dim ExtrudeNo As Integer = If(tagParts.Length >= 5, Convert.ToInt32(tagParts(4)), 0)
               target.SyncExpandCollapse(Rev, Node, Cpt, Inst, ExtrudeNo, e.IsExpanded)
            End If
         End If
      End If
   End Sub
   ''' <summary>
   ''' Explicit Properties requests open the dialog (ShowForm True): tree 1 for the upper pair, tree
   ''' 2 for the lower pair below.
   ''' </summary>
   Private Sub ctlUDTTree_Properties() Handles ctlUDTTree.Properties, objUDTTree.Properties
      If Me.IsDisposed Then Exit Sub
      RaiseEvent ShowProperties(1, True)
   End Sub

   Private Sub ctlUDTTree2_Properties() Handles ctlUDTTree2.Properties, objUDTTree2.Properties
      If Me.IsDisposed Then Exit Sub
      RaiseEvent ShowProperties(2, True)
   End Sub

   ''' <summary>
   ''' Any upper-tree data change rebuilds the whole preview, whatever the node type.
   ''' </summary>
   Private Sub ctlUDTTree_DataChange(ByVal Node As String) Handles ctlUDTTree.DataChange, objUDTTree.DataChange
      If Me.IsDisposed Then Exit Sub
      ctlPreview.DrawPreview(False)
      RaiseEvent ShowProperties(1, False)
   End Sub

   ''' <summary>
   ''' A lower-tree change redraws only the affected layer, chosen by node code. The keep-out and
   ''' outline-type codes share DrawOutlines, and an unknown code falls back to a full redraw under
   ''' a wait cursor. The upper tree is refreshed afterwards so both trees show the edited data.
   ''' </summary>
   Private Sub ctlUDTTree2_DataChange(ByVal Node As String) Handles ctlUDTTree2.DataChange, objUDTTree2.DataChange
      If Me.IsDisposed Then Exit Sub
      Select Case Node
         Case "BO"
            ctlPreview.DrawBoard()
            ctlPreview.PutPreviewOnScreen()
         Case "CO"
            ctlPreview.DrawComponents()
            ctlPreview.PutPreviewOnScreen()
         Case "NH"
            ctlPreview.DrawNonPlatedHoles()
            ctlPreview.PutPreviewOnScreen()
         Case "PH"
            ctlPreview.DrawPlatedHoles()
            ctlPreview.PutPreviewOnScreen()
         Case "CK", "RK", "VK", "TK", "PK", "SK", "HK", "CI", "RI", "CG", "OO", "UG", "SM"
            ctlPreview.DrawOutlines()
            ctlPreview.PutPreviewOnScreen()
         Case "TR"
            ctlPreview.DrawTraces()
            ctlPreview.PutPreviewOnScreen()
         Case "PD"
            ctlPreview.DrawPads()
            ctlPreview.PutPreviewOnScreen()
         Case "FA"
            ctlPreview.DrawFilledAreas()
            ctlPreview.PutPreviewOnScreen()
         Case "VA"
            ctlPreview.DrawVias()
            ctlPreview.PutPreviewOnScreen()
         Case "NN"
            ctlPreview.DrawAnnotations()
            ctlPreview.PutPreviewOnScreen()
         Case Else
            Cursor.Current = Cursors.WaitCursor
            ctlPreview.DrawPreview(False)
            Cursor.Current = Cursors.Default()
      End Select
      ctlUDTTree.RefreshTree("", False, False)
   End Sub

   ''' <summary>
   ''' Major changes reload the preview from objRevisions at revision index 1.
   ''' </summary>
   Private Sub ctlUDTTree_DataMajorChange() Handles ctlUDTTree.DataMajorChange, objUDTTree.DataMajorChange
      If Me.IsDisposed Then Exit Sub
      ctlPreview.ShowPreview(objRevisions, 1)
   End Sub

   ''' <summary>
   ''' A major change in the lower tree also reloads the upper tree, because its data may have
   ''' changed.
   ''' </summary>
   Private Sub ctlUDTTree2_DataMajorChange() Handles ctlUDTTree2.DataMajorChange, objUDTTree2.DataMajorChange
      If Me.IsDisposed Then Exit Sub
      ctlPreview.ShowPreview(objRevisions, 1)
      ctlUDTTree.ShowData(objRevisions, 1, False)
   End Sub

   ''' <summary>
   ''' These three handlers reload both trees without redrawing the preview, then pass the revision
   ''' number on to the parent.
   ''' </summary>
   Private Sub ctlUDTTree2_ChangeAccepted(ByVal Rev As Integer) Handles ctlUDTTree2.ChangeAccepted, objUDTTree2.ChangeAccepted
      DisplayData(True)
      RaiseEvent ChangeAccepted(Rev)
   End Sub

   Private Sub ctlUDTTree2_ChangeRejected(ByVal Rev As Integer) Handles ctlUDTTree2.ChangeRejected, objUDTTree2.ChangeRejected
      DisplayData(True)
      RaiseEvent ChangeRejected(Rev)
   End Sub

   Private Sub ctlUDTTree2_ChangeUndone(ByVal Rev As Integer) Handles ctlUDTTree2.ChangeUndone, objUDTTree2.ChangeUndone
      DisplayData(True)
      RaiseEvent ChangeUndone(Rev)
   End Sub
#End Region

#Region "Preview events"
   ''' <summary>
   ''' Re-raised as separate top and bottom events, so the parent can update its view buttons.
   ''' </summary>
   Private Sub ctlPreview_BoardSideChanged(ByVal TopView As Boolean) Handles ctlPreview.BoardSideChanged
      If TopView Then
         RaiseEvent ShowingTopView()
      Else
         RaiseEvent ShowingBottomView()
      End If
   End Sub
   ''' <summary>
   ''' Stored before being re-raised, so a parent handler that reads PanViewMode sees the new mode.
   ''' </summary>
   Private Sub ctlPreview_PanModeChanged(ByVal NewMode As Byte) Handles ctlPreview.PanModeChanged
      PanMode = NewMode
      RaiseEvent PreviewPanModeChanged(NewMode)
   End Sub

   Private Sub ctlPreview_uMouseClick() Handles ctlPreview.uMouseClick
      If Me.IsDisposed Then Exit Sub
      RaiseEvent uMouseClick()
   End Sub
#End Region

   Private Sub ctlUDTTree_UpdateRefDes() Handles ctlUDTTree.UpdateRefDes, objUDTTree.UpdateRefDes
      If Me.IsDisposed Then Exit Sub
      RaiseEvent UpdateRefDesignators()
   End Sub

   ''' <summary>
   ''' Writes objRevisions to BoardFile with the writer chosen by FileType and returns that writer's
   ''' result. An unhandled FileType leaves the function at its default, False. IDF 2 and 3 derive a
   ''' missing library path from the board extension.
   ''' </summary>
   Private Function SaveECADObject(ByVal BoardFile As String, ByVal Libraryfile As String, ByVal FileType As clsECADRevisions.eSourceFormat) As Boolean
      Cursor.Current = Cursors.WaitCursor
      Select Case FileType

         Case clsECADRevisions.eSourceFormat.Cwx
            Dim ObjSerializer As New clsSerializer
            SaveECADObject = ObjSerializer.SerializeAsXML(BoardFile, objRevisions)

         Case clsECADRevisions.eSourceFormat.IDF2
            If Libraryfile = "" Then
               FindLibraryFile(BoardFile, Libraryfile, False)
            End If
            Dim objUDTIDF As New cwUDTIDF.clsUDTIDF
            SaveECADObject = objUDTIDF.UDTtoIDFfile(objRevisions, 2, BoardFile, Libraryfile)

         Case clsECADRevisions.eSourceFormat.IDF3
            If Libraryfile = "" Then
               FindLibraryFile(BoardFile, Libraryfile, False)
            End If
            Dim objUDTIDF As New cwUDTIDF.clsUDTIDF
            SaveECADObject = objUDTIDF.UDTtoIDFfile(objRevisions, 3, BoardFile, Libraryfile)

         Case clsECADRevisions.eSourceFormat.IDF4
            Dim objUDTIDF As New cwUDTIDF4.clsUDTIDF4
            SaveECADObject = objUDTIDF.UDTtoIDF4file(objRevisions, BoardFile)

         ' The writer's result is returned unless the error dialog reports a critical error. In
         ' that case the revision set is dropped (objRevisions becomes Nothing) and False is
         ' returned, so callers must check objRevisions before using it again.
         Case clsECADRevisions.eSourceFormat.PADS
            Dim ObjSerializer As New clsSerializer
            Dim objPADS As cwPADSUDT.clsPADS
            objPADS = cwPADSUDT.clsPADS.FromUDT(objRevisions, clsOptions.Instance.PADSExportUnits, clsOptions.Instance.PADSSwapNameExport)
            SaveECADObject = objPADS.ToFile(BoardFile)
            Dim ErrorInfo() As clsImportError = objPADS.GetErrorInfo()
            If ErrorInfo IsNot Nothing Then
               Dim fr As New frmSaveErrors
               fr.BoardFileName = BoardFile
               fr.LibraryFileName = Libraryfile
               fr.SetMessage(ErrorInfo)
               fr.ShowDialog()
               If fr.CriticalError Then
                  objRevisions = Nothing
                  SaveECADObject = False
               End If
               fr.Dispose()
            End If

         Case clsECADRevisions.eSourceFormat.EDMD_1_2, clsECADRevisions.eSourceFormat.EDMD_2_0, clsECADRevisions.eSourceFormat.EDMD_3_0
            ' Recorded before it is written, so the shared folder's watcher leaves the file to this save and its rewrite.
            cwEDMDUDT.Messaging.RecordSent(BoardFile)
            ' EDMD 3.0 goes through one of two writer libraries chosen by NewIDX3ECADPARTNER, with
            ' a default applied when the option is unset. Any other partner value writes nothing
            ' and leaves the result False, though DescribeSent still runs.
            If FileType = clsECADRevisions.eSourceFormat.EDMD_3_0 Then
               If IsNothing(clsOptions.Instance.NewIDX3ECADPARTNER) Then
                  clsOptions.Instance.NewIDX3ECADPARTNER = "CADENCE"
               End If
               If clsOptions.Instance.NewIDX3ECADPARTNER = "MENTOR" Then
                  SaveECADObject = EDMD3X.EDMDMain.FromUDT(objRevisions.BoardName, objRevisions, -1, EDMD3X.EDMDBase.UnitsEnumFromExportUnits(clsOptions.Instance.EDMDExportUnits), EDMD3X.EDMDBase.AngularUnitsEnum.Degrees, "MCADSYSTEM", GetEDMDVersionFromSourceFormat(FileType), clsOptions.Instance.GetEDMDDecimalDelimiter(), clsOptions.Instance.EDMDRotate, "").Save(BoardFile, True, False, GetEDMDVersionFromSourceFormat(FileType), clsOptions.Instance.GetEDMDDecimalDelimiter, True)
               ElseIf clsOptions.Instance.NewIDX3ECADPARTNER = "CADENCE" Then
                  SaveECADObject = LORRELIO.EDMDMain.FromUDT(objRevisions.BoardName, objRevisions, -1, LORRELIO.EDMDBase.UnitsEnumFromExportUnits(clsOptions.Instance.EDMDExportUnits), LORRELIO.EDMDBase.AngularUnitsEnum.Degrees, "MCADSYSTEM", GetEDMDVersionFromSourceFormat(FileType), clsOptions.Instance.GetEDMDDecimalDelimiter(), clsOptions.Instance.EDMDRotate, "", False).Save(BoardFile, True, False, GetEDMDVersionFromSourceFormat(FileType), clsOptions.Instance.GetEDMDDecimalDelimiter, True)
               End If
               ' Rewrites the saved file in place after the writer has produced it; an archive (.idz) is not text and is left as written.
               If clsOptions.Instance.UseNewIDX3Project AndAlso Not BoardFile.EndsWith(".idz", StringComparison.OrdinalIgnoreCase) Then
                  AlterIDXFileToIDX3Format(BoardFile)
               End If
            Else
               ' EDMD 1.2 and 2.0 use the EDMD library. GetEDMDVersionFromSourceFormat gives it
               ' the version byte 0 or 1.
               SaveECADObject = EDMD.EDMDMain.FromUDT(objRevisions.BoardName, objRevisions, -1, EDMD.EDMDBase.UnitsEnumFromExportUnits(clsOptions.Instance.EDMDExportUnits), EDMD.EDMDBase.AngularUnitsEnum.Degrees, "MCADSYSTEM", GetEDMDVersionFromSourceFormat(FileType), clsOptions.Instance.GetEDMDDecimalDelimiter(), clsOptions.Instance.EDMDRotate).Save(BoardFile, True, False, GetEDMDVersionFromSourceFormat(FileType), clsOptions.Instance.GetEDMDDecimalDelimiter, True)
            End If
            ' Runs after the writer and any rewrite, so it sees the file in its final form.
            cwEDMDUDT.Messaging.DescribeSent(BoardFile)
      End Select
      Cursor.Current = Cursors.Default
   End Function

   ''' <summary>
   ''' Rewrites an EDMD text file in place. Each non-empty line is copied to TempIDX.txt in the same
   ''' folder with two element-name replacements, and empty lines are dropped. For example,
   ''' "&lt;foundation:EDMDCurveSet2d" becomes "&lt;d2:EDMDCurveSet2d". The temporary file is then
   ''' copied over the original and deleted. Both streams are closed before the copy, because the
   ''' original must not still be open when it is overwritten.
   ''' </summary>
   Public Sub AlterIDXFileToIDX3Format(ByVal boardFile As String)
      Dim lastIndex As Integer = boardFile.LastIndexOf(IO.Path.DirectorySeparatorChar)
      ' A path without a separator is left untouched.
      If Not lastIndex = -1 Then
         Dim tempFile = boardFile.Substring(0, lastIndex) & IO.Path.DirectorySeparatorChar & "TempIDX.txt"
         Dim reader As IO.StreamReader = IO.File.OpenText(boardFile)
         Dim writer As IO.StreamWriter = IO.File.CreateText(tempFile)
         Dim str As String
         str = reader.ReadLine
         While Not IsNothing(str)
            If str.Length > 0 Then
               str = str.Replace("pdm:nItemInstances", "pdm:ItemInstance")
               str = str.Replace("foundation:EDMDCurveSet2d", "d2:EDMDCurveSet2d")
               writer.WriteLine(str)
            End If
            str = reader.ReadLine
         End While
         reader.Close()
         writer.Close()
         IO.File.Copy(tempFile, boardFile, True)
         IO.File.Delete(tempFile)
      End If
   End Sub

   ''' <summary>
   ''' Saves the first board to the shared folder under its own name and returns the path it wrote
   ''' to, not a success flag. An existing file is made writable and deleted first, and failures
   ''' there are ignored. The format is EDMD_3_0, whatever extension the options give. ECADFilePath
   ''' and LastFolder are updated before writing.
   ''' </summary>
   Public Function SavePlatformProSTEPIDXFile() As String
      Dim SaveFile As String
      ' Folder and name are joined directly, so EDMDSharedFolder must end with a separator.
      ' "C:\Shared\" and "Board" give "C:\Shared\Board.idx" (Board.idz with the IDZ format chosen).
      SaveFile = clsOptions.Instance.EDMDSharedFolder & objRevisions.objECAD.Boards(0).Name & EDMD.EDMDMain.GetFileExtensionFromOptions()
      If IO.File.Exists(SaveFile) Then
         Try
            IO.File.SetAttributes(SaveFile, IO.FileAttributes.Normal)
            IO.File.Delete(SaveFile)
         Catch ex As Exception
         End Try
      End If
      objRevisions.ECADFilePath = SaveFile
      clsOptions.Instance.LastFolder = clsOptions.Instance.EDMDSharedFolder
      SaveECADObject(objRevisions.ECADFilePath, "", clsECADRevisions.eSourceFormat.EDMD_3_0)
      Return SaveFile
   End Function

   Public Sub Set3dxPanelObject(ByRef obj3dxPanel As swCADFunc.Uc3DEXPPanel)
      obj3DExperiencePanelChild = obj3dxPanel
   End Sub

   ''' <summary>
   ''' Inverse of GetEDMDVersionFromSourceFormat for 0 to 2. Any other byte maps to Cwx. A full
   ''' round trip is not guaranteed: Cwx maps to 1, and 1 maps back to EDMD_2_0.
   ''' </summary>
   Public Shared Function GetSourceFormatFromEDMDVersion(ByVal version As Byte) As clsECADRevisions.eSourceFormat
      Select Case version
         Case 0
            Return clsECADRevisions.eSourceFormat.EDMD_1_2
         Case 1
            Return clsECADRevisions.eSourceFormat.EDMD_2_0
         Case 2
            Return clsECADRevisions.eSourceFormat.EDMD_3_0
         Case Else
            Return clsECADRevisions.eSourceFormat.Cwx
      End Select
   End Function

   ''' <summary>
   ''' Gives the version byte the EDMD writers take. Any non-EDMD format gets 1, the same as
   ''' EDMD_2_0.
   ''' </summary>
   Private Function GetEDMDVersionFromSourceFormat(ByVal srcFormat As clsECADRevisions.eSourceFormat) As Byte
      Select Case srcFormat
         Case clsECADRevisions.eSourceFormat.EDMD_1_2
            Return 0
         Case clsECADRevisions.eSourceFormat.EDMD_2_0
            Return 1
         Case clsECADRevisions.eSourceFormat.EDMD_3_0
            Return 2
         Case Else
            Return 1
      End Select
   End Function

   ''' <summary>
   ''' Fingerprint of the board data, used as the dirty flag. The object graph is binary-serialized,
   ''' its bytes hashed with SHA-1, and the 20 hash bytes become a 20-character string. The
   ''' result is only compared for equality. Any failure returns an empty string.
   ''' </summary>
   Private Function GetUniqueID(ByRef objECADin As cwUDTDEF.clsUDTDEF) As String
      Dim objsha1cs As New System.Security.Cryptography.SHA1CryptoServiceProvider
      Dim ByteSourceText As Byte()
      Dim Asciier As New System.Text.ASCIIEncoding
      Dim Stream As IO.Stream
      Dim StreamReader As IO.StreamReader
      Dim FormatObj As Runtime.Serialization.Formatters.Binary.BinaryFormatter
      Dim ByteHash As Byte()
      Dim StrHash As String
      Try
         Stream = New IO.MemoryStream()
         FormatObj = New Runtime.Serialization.Formatters.Binary.BinaryFormatter
         ' The whole board object graph must be binary-serializable. Any member that is not makes
         ' Serialize throw, and the fingerprint is then the empty string.
         FormatObj.Serialize(Stream, objECADin)
         Stream.Position = 0
         StreamReader = New IO.StreamReader(Stream)

         ' ToArray copies the full buffer whatever the stream position, so the earlier rewind does
         ' not affect what is hashed.
         ByteSourceText = DirectCast(Stream, IO.MemoryStream).ToArray()
         ByteHash = objsha1cs.ComputeHash(ByteSourceText)
         StrHash = Asciier.GetString(ByteHash)
         StreamReader.Close()
         Return StrHash

      Catch ex As Exception
         Return ""
      End Try

   End Function

   ''' <summary>
   ''' Takes the last four characters, lowercased, as the extension. For a board file (emn, brd,
   ''' bdf, idb), LibraryFile becomes the matching library name. With Find True the disk is checked,
   ''' falling back to .pro and then to empty with False. "Board.BRD" gives "Board.lib" with Find
   ''' False; with Find True, a missing .lib and an existing .pro give "Board.pro". Any unlisted
   ''' extension leaves LibraryFile empty and returns False.
   ''' </summary>
   Private Function FindLibraryFile(ByRef FileNameIn As String, ByRef LibraryFile As String, ByVal Find As Boolean) As Boolean
      LibraryFile = ""
      Dim nLength As Integer = Len(FileNameIn)
      Dim FileExtension As String = Mid(FileNameIn, nLength - 3).ToLower

      Select Case FileExtension
         Case ".emn"
            LibraryFile = Replace(FileNameIn, ".emn", ".emp", , , CompareMethod.Text)
            If Find Then
               If Not My.Computer.FileSystem.FileExists(LibraryFile) Then
                  LibraryFile = Replace(FileNameIn, ".emn", ".pro", , , CompareMethod.Text)
                  If Not My.Computer.FileSystem.FileExists(LibraryFile) Then
                     LibraryFile = ""
                     Return False
                  Else
                     Return True
                  End If
               Else
                  Return True
               End If
            Else
               Return True
            End If

         Case ".brd"
            LibraryFile = Replace(FileNameIn, ".brd", ".lib", , , CompareMethod.Text)
            If Find Then
               If Not My.Computer.FileSystem.FileExists(LibraryFile) Then
                  LibraryFile = Replace(FileNameIn, ".brd", ".pro", , , CompareMethod.Text)
                  If Not My.Computer.FileSystem.FileExists(LibraryFile) Then
                     LibraryFile = ""
                     Return False
                  Else
                     Return True
                  End If
               Else
                  Return True
               End If
            Else
               Return True
            End If

         Case ".bdf"
            LibraryFile = Replace(FileNameIn, ".bdf", ".ldf", , , CompareMethod.Text)
            If Find Then
               If Not My.Computer.FileSystem.FileExists(LibraryFile) Then
                  LibraryFile = Replace(FileNameIn, ".bdf", ".pro", , , CompareMethod.Text)
                  If Not My.Computer.FileSystem.FileExists(LibraryFile) Then
                     LibraryFile = ""
                     Return False
                  Else
                     Return True
                  End If
               Else
                  Return True
               End If
            Else
               Return True
            End If

         Case ".idb"
            LibraryFile = Replace(FileNameIn, ".idb", ".idl", , , CompareMethod.Text)
            If Find Then
               If Not My.Computer.FileSystem.FileExists(LibraryFile) Then
                  LibraryFile = Replace(FileNameIn, ".idb", ".pro", , , CompareMethod.Text)
                  If Not My.Computer.FileSystem.FileExists(LibraryFile) Then
                     LibraryFile = ""
                     Return False
                  Else
                     Return True
                  End If
               Else
                  Return True
               End If
            Else
               Return True
            End If

         ' When a library file is passed, it becomes LibraryFile. With Find True, FileNameIn is
         ' rewritten by reference to the matching board name (.emp to .emn; .lib and .pro to .brd;
         ' .ldf to .bdf; .idl to .idb), and False is returned if that board is missing.
         Case ".emp" 'Take care of case if both IDF 3.0 and 2.0 libraries are provided
            LibraryFile = FileNameIn
            If Find Then
               FileNameIn = Replace(FileNameIn, ".emp", ".emn", , , CompareMethod.Text)
               If Not My.Computer.FileSystem.FileExists(FileNameIn) Then
                  LibraryFile = ""
                  Return False
               Else
                  Return True
               End If
            Else
               Return True
            End If

         Case ".lib"
            LibraryFile = FileNameIn
            If Find Then
               FileNameIn = Replace(FileNameIn, ".lib", ".brd", , , CompareMethod.Text)
               If Not My.Computer.FileSystem.FileExists(FileNameIn) Then
                  LibraryFile = ""
                  Return False
               Else
                  Return True
               End If
            Else
               Return True
            End If

         Case ".pro"
            LibraryFile = FileNameIn
            If Find Then
               FileNameIn = Replace(FileNameIn, ".pro", ".brd", , , CompareMethod.Text)
               If Not My.Computer.FileSystem.FileExists(FileNameIn) Then
                  LibraryFile = ""
                  Return False
               Else
                  Return True
               End If
            Else
               Return True
            End If

         Case ".ldf"
            LibraryFile = FileNameIn
            If Find Then
               FileNameIn = Replace(FileNameIn, ".ldf", ".bdf", , , CompareMethod.Text)
               If Not My.Computer.FileSystem.FileExists(FileNameIn) Then
                  LibraryFile = ""
                  Return False
               Else
                  Return True
               End If
            Else
               Return True
            End If

         Case ".idl"
            LibraryFile = FileNameIn
            If Find Then
               FileNameIn = Replace(FileNameIn, ".idl", ".idb", , , CompareMethod.Text)
               If Not My.Computer.FileSystem.FileExists(FileNameIn) Then
                  LibraryFile = ""
                  Return False
               Else
                  Return True
               End If
            Else
               Return True
            End If

      End Select

   End Function

   ''' <summary>
   ''' The trailing separator lets callers append a file name directly.
   ''' </summary>
   Private Function App_Path() As String
      Return IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & IO.Path.DirectorySeparatorChar
   End Function

   ''' <summary>
   ''' The close is checked in stages. First, a build in progress past Reviewing must be confirmed,
   ''' which marks the revision set Changed. Next, a changed fingerprint triggers a warning about
   ''' changes awaiting review, then a save prompt for single-revision boards only (skipped when
   ''' IsAPICall is set). Multi-revision boards close without a save prompt. Finally, a running
   ''' animation is stopped and this close is cancelled, so the user must close again.
   ''' </summary>
   Private Sub frmCWChild_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
      Dim Result As DialogResult
      Dim ChangesExist As Boolean
      If objRevisions.BuildStage > clsECADRevisions.eBuildStage.Reviewing Then
         Result = MessageBox.Show(cwLanguage.clsLanguage.langStr(240), Appname, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
         If Result = DialogResult.Yes Then
            objRevisions.BuildStage = clsECADRevisions.eBuildStage.Changed
         Else
            e.Cancel = True
            Exit Sub
         End If
      End If

      Cursor.Current = Cursors.WaitCursor
      ' Hashes the current data and compares it with the value from the last ResetDirtyFlag or
      ' SetDirtyFlag, under a wait cursor because serializing a large board can take a while.
      If GetUniqueID(objRevisions.objECAD) <> DirtyFlag Then
         ChangesExist = True
      Else
         ChangesExist = False
      End If
      Cursor.Current = Cursors.Default()

      If ChangesExist Then
         ' Changes still awaiting review need an explicit Yes to continue; No or Cancel keep the
         ' form open.
         If objRevisions.AnyChangesOfType(clsRevision.RevisionStatus.AwaitingReview, False) Then
            Result = MessageBox.Show(cwLanguage.clsLanguage.langStr(1339, Me.Text), cwOPTDEF.clsOptions.Instance.ShortAppName, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning)
            If (Result <> DialogResult.Yes) Then
               e.Cancel = True
               Exit Sub
            End If
         End If
         If objRevisions.nRevisions = 1 Then
            If IsAPICall = False Then
               Result = MessageBox.Show(cwLanguage.clsLanguage.langStr(152, Me.Text), cwOPTDEF.clsOptions.Instance.ShortAppName, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
            Else
               Result = System.Windows.Forms.DialogResult.No
            End If
         Else
            Result = DialogResult.No
         End If
         Select Case Result
            Case DialogResult.Yes
               ' A failed or cancelled save keeps the form open, unless a critical save error
               ' dropped the board.
               If Not SaveECADFile(True) AndAlso objRevisions IsNot Nothing Then e.Cancel = True
            Case DialogResult.No
            Case Else
               e.Cancel = True
         End Select
      End If
      ' Zeroing lAnimating tells the preview to stop animating, and the cancel keeps the form open
      ' while it stops.
      If ctlPreview.IsAnimating Then
         ctlPreview.lAnimating = 0
         e.Cancel = True
      End If
   End Sub
   ''' <summary>
   ''' Raised after the close has gone through, so the parent can drop its reference to this child.
   ''' </summary>
   Private Sub frmCWChild_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
      RaiseEvent ChildFormClosed()
   End Sub
   ''' <summary>
   ''' Shows the EDMD report for the whole revision set as a modal dialog and disposes it when it
   ''' closes; the revision number from the event is not passed on.
   ''' </summary>
   Private Sub ctlUDTTree2_ShowReport(ByVal rev As Integer) Handles ctlUDTTree2.ShowReport, objUDTTree2.ShowReport

      Dim objFrmEDMDReport As New frmEDMDReport(Me.objRevisions)
      objFrmEDMDReport.ShowDialog()
      objFrmEDMDReport.Dispose()
   End Sub
End Class
