' Builds one CAD part from an in-memory component model and saves it. For each component type it
' decides how the part is modeled and whether an existing file is kept, overwritten or fetched
' from the platform. Control runs through CreateCADPart and optional name generation, then into a
' Select Case on ModelIn.Type that calls ModelBoard, ModelComponent or ModelKeepoutPart, and ends
' in one shared save step that writes the file, records it in the database tables and checks it
' in. The form-level objects objCADInterface, objDatabase, objRevisions and objOverwriteForm and
' the clsOptions singleton carry state between these steps. The ByRef RetVal and the Boolean
' result report the outcome, and the feedback window shows progress throughout.
Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.ListViewItem
Imports System.IO
Imports cwUDTDEF
Imports cwLanguage.clsLanguage
Imports cwLibrary.clsLibrary
Imports cwOPTDEF
Imports swCADFunc
Partial Public Class frmCWMain
    Inherits DevComponents.DotNetBar.Office2007RibbonForm
#Region "Build"
  ''' <summary>
  ''' Returns True when the part was built and saved, or when an existing board or component file
  ''' was kept instead. RetVal starts at 1. It is set to 3 when the board overwrite choice is 0, and
  ''' to 4 when the user cancels a missing-cache prompt or the save fails. ModelIn is changed in
  ''' place: its Orientation, CADPath and swDocID can all be rewritten before the save. CloseFile is
  ''' handed to SaveActivePartDoc, and skipGenerateName keeps the CADPath the caller set.
  ''' </summary>
  Private Function BuildCADModel(ByRef ModelIn As clsBaseComponent,
                              ByVal CloseFile As Boolean, ByRef RetVal As Byte, Optional ByVal skipGenerateName As Boolean = False) As Boolean
    ' Result of the most recent step; the shared save block near the end runs only when this is
    ' still True after the type-specific case.
    Dim RetBool As Boolean
    ' Board only: set when an existing board file or platform record is found, which is what
    ' brings up the overwrite choice.
    Dim FileExists As Boolean
    ' Board overwrite choice: 0 cancels the build, 1 remodels and overwrites, 2 keeps the existing
    ' board.
    Dim OverwriteStatus As Byte
    ' Set when the user or the options choose to keep an existing file; at the end it turns a
    ' False RetBool into a True return.
    Dim KeptExisting As Boolean = False
    Try
      ' The feedback window is not opened while isRevertMCADChangesBtnClicked is set.
      If Not isRevertMCADChangesBtnClicked Then
        ShowFeedbackWindow(0)
      End If
      ' Default result code; only the cancel and save-failure paths below change it, and the
      ' exception path leaves it as it was.
      RetVal = 1
      ' BuildStage moves to BuildStarted here; only the cancel path and the exception handler set
      ' it again.
      objRevisions.BuildStage = cwUDTDEF.clsECADRevisions.eBuildStage.BuildStarted
      ' Lets the form repaint the feedback window before the long-running CAD calls start.
      System.Windows.Forms.Application.DoEvents()

      'added below line to avoid null object error
      clsSWFunc.Instance().GetSW3DExperienceState()

      'Show connectedFromDatabase status message
      ShowConnectedStatusMessage()
      ' Paired with FormOnTop(False) in Finally, so the form is restored on every exit path,
      ' including the early Exit Function and Return statements.
      FormOnTop(True)

      ' Creates the new part document that all modeling calls below draw into; if this fails, the
      ' outer Else closes the active document and returns False.
      RetBool = objCADInterface.CreateCADPart
      If RetBool Then
        ' Standard and CDI orientations are replaced by the orientation from options; any other
        ' orientation set on the model is kept.
        If ModelIn.Orientation = eOrientation.Standard Or ModelIn.Orientation = eOrientation.CDI Then
          ModelIn.Orientation = clsOptions.Instance.Orientation
        End If
        'Generates the custom CAD Name for the component
        If Not skipGenerateName Then
          ' With no revision title, the name comes from the first board's name; with a title, the
          ' title is used and True is passed as the extra GenerateCADName argument.
          If String.IsNullOrEmpty(objRevisions.Title) Then
            ModelIn.CADPath =
            GenerateCADName(ModelIn, objRevisions.objECAD.Boards(0).Name)
          Else
            ModelIn.CADPath =
            GenerateCADName(ModelIn, objRevisions.Title, True)
          End If
        End If
        Select Case ModelIn.Type
          Case eCWComponentTypes.CW_BOARD
            ' Starts from the remembered board choice, which survives only when a file exists, the
            ' prompt is not shown and the remembered value is not 0; a remembered 0 becomes 1
            ' below.
            OverwriteStatus = clsOptions.Instance.LastOverwriteStatusForBoard
            FileExists = False
            Dim BoardPath As String = ""
            Dim BoardPLMIDSW As String = ""
            Dim BoardName As String

            ' Both platform modes look the board up by the file name of the first board's CADPath,
            ' not by ModelIn.CADPath, reading its platform ID and local cache path from the
            ' database.
            If clsOptions.Instance.IsSwXDotWorks Then

              BoardName = System.IO.Path.GetFileNameWithoutExtension(
            objRevisions.objECAD.Boards(0).CADPath)

              ' The Boolean results of both lookups are not checked; the decisions below rest only
              ' on the returned ID and path, which stay empty strings when nothing is found.
              RetBool = objDatabase.GetPLMIDForDocument(BoardName,
            BoardPLMIDSW, True)
              RetBool = objDatabase.GetCachePathForDocument(BoardName,
            BoardPath, True)
              ' A real ID (neither empty nor the "Temp" marker) whose cache file is missing, in
              ' the file-open state, asks the user first. OK treats the board as new, with
              ' FileExists False. Cancel closes the active document and returns False with RetVal
              ' 4.
              If BoardPLMIDSW <> "" And BoardPLMIDSW <> "Temp" And Not File.Exists(BoardPath) And clsOptions.Instance.SW3DExperienceState = eSW3DEXP.SW3DEXPSTATE_FileOpen Then
                'Change 1 (Check if the part already exists but not present in the cache)
                Dim ResponseStr As String
                ResponseStr = langStr(2724, BoardName & ".sldprt")
                If DialogResult.OK = MessageBox.Show(ResponseStr, Appname, MessageBoxButtons.OKCancel) Then
                  FileExists = False
                Else
                  objCADInterface.CloseActiveDoc(False)
                  RetVal = 4
                  BuildCADModel = False
                  Exit Function
                End If
              ElseIf BoardPLMIDSW <> "" And BoardPLMIDSW <> "Temp" Then
                FileExists = True
                ModelIn.CADPath = BoardPath
                ModelIn.swDocID = BoardPLMIDSW
              End If
            ElseIf clsOptions.Instance.Is3DEXPConnector Then
              'Get the plmid using geosuite variable with check
              BoardName = System.IO.Path.GetFileNameWithoutExtension(
             objRevisions.objECAD.Boards(0).CADPath)

              RetBool = objDatabase.GetPLMIDForDocument(BoardName,
             BoardPLMIDSW, True)
              RetBool = objDatabase.GetCachePathForDocument(BoardName,
             BoardPath, True)

              ' Same missing-cache prompt and outcomes as the add-in branch above.
              If BoardPLMIDSW <> "" And BoardPLMIDSW <> "Temp" And Not File.Exists(BoardPath) And clsOptions.Instance.SW3DExperienceState = eSW3DEXP.SW3DEXPSTATE_FileOpen Then
                'Change 1 (Check if the part already exists but not present in the cache)
                Dim ResponseStr As String
                ResponseStr = langStr(2724, BoardName & ".sldprt")
                If DialogResult.OK = MessageBox.Show(ResponseStr, Appname, MessageBoxButtons.OKCancel) Then
                  FileExists = False
                Else
                  objCADInterface.CloseActiveDoc(False)
                  RetVal = 4
                  BuildCADModel = False
                  Exit Function
                End If
              ElseIf BoardPLMIDSW <> "" Or File.Exists(BoardPath) Then
                ModelIn.CADPath = BoardPath
                If BoardPLMIDSW = "Temp" Then
                  Dim tempPLMID As String
                  ' For a "Temp" record the ID is read back from the cached file's configuration.
                  ' A non-empty result counts as existing and replaces the local BoardPLMIDSW,
                  ' which case 2 later stores on the model.
                  tempPLMID = clsSWFunc.Instance().GetFileConfigPLMID(BoardPath)
                  If tempPLMID <> "" Then
                    FileExists = True
                    BoardPLMIDSW = tempPLMID
                  Else
                    'Change (Avoided below condition, it will create more than one file) (Condition verifying if the file is not in cache and not in 3DX)
                    If File.Exists(BoardPath) Then
                      FileExists = True
                      ModelIn.swDocID = BoardPLMIDSW
                    End If
                  End If
                Else
                  ' Reached with a real ID, which marks the board as existing, or with an empty ID
                  ' and a cache file present, where nothing is set and the board is remodeled as
                  ' new.
                  If BoardPLMIDSW <> "" Then
                    ModelIn.swDocID = BoardPLMIDSW
                    If BoardPLMIDSW <> "Temp" Then
                      FileExists = True
                    End If
                  End If
                End If
              End If
            Else
              ' Outside the platform modes, only the generated local CADPath is checked on disk.
              If My.Computer.FileSystem.FileExists(ModelIn.CADPath) Then
                FileExists = True
              End If
            End If

            If FileExists Then
              ' The overwrite prompt is offered only to admin users with PromptBoardSave on; API
              ' calls always overwrite with choice 1.
              If clsOptions.Instance.PromptBoardSave And
                 clsOptions.Instance.IsAdminUser Then
                'If overwrite is set as CWConnector options, check for action to be taken
                If IsAPICall Then ' added to avoid requiring the tabDispOptions to be loaded when running the addin
                  OverwriteStatus = 1
                Else
                  ' For this source format the revision count decides. Example: 3 revisions
                  ' overwrite (1), exactly 1 keeps the existing board (2), and 0 leaves the 1 set
                  ' just before.
                  If objRevisions.SourceFormat = clsECADRevisions.eSourceFormat.eSourceTWPCB_API Then
                    OverwriteStatus = 1
                    If objRevisions.nRevisions > 1 Then
                      OverwriteStatus = 1
                    ElseIf objRevisions.nRevisions = 1 Then
                      OverwriteStatus = 2
                    End If
                  Else
                    Dim ActionChoice As Object
                    Dim frmOverwriteBrd As frmOverwriteBoard
                    ' Platform modes show only the file name in the dialog; otherwise the full
                    ' path is shown.
                    ActionChoice = ModelIn.CADPath
                    If clsOptions.Instance.IsSwXDotWorks Or clsOptions.Instance.Is3DEXPConnector Then
                      ActionChoice = System.IO.Path.GetFileName(ModelIn.CADPath)
                    End If
                    frmOverwriteBrd = New frmOverwriteBoard(ActionChoice)
                    frmOverwriteBrd.ShowDialog()
                    ' With "don't remind" checked, the dialog's own answer is ignored and the
                    ' remembered board choice is used instead.
                    If Not frmOverwriteBrd.chkDontRemind.Checked Then
                      OverwriteStatus = frmOverwriteBrd.formReturnVal
                      frmOverwriteBrd.Dispose()
                      frmOverwriteBrd = Nothing
                    Else
                      OverwriteStatus = clsOptions.Instance.LastOverwriteStatusForBoard
                      frmOverwriteBrd.Dispose()
                    End If

                  End If
                End If
              ElseIf clsOptions.Instance.LastOverwriteStatusForBoard = 0 Then
                OverwriteStatus = 1
              End If
            Else ' if board file doesnot exist
              OverwriteStatus = 1
            End If

            Select Case OverwriteStatus
              ' Cancel: the build is marked canceled, the part just created is closed, and the
              ' function returns False with RetVal 3.
              Case 0
                objRevisions.BuildStage = clsECADRevisions.eBuildStage.BuildCanceled
                objCADInterface.CloseActiveDoc(True)
                RetVal = 3
                BuildCADModel = False
                Exit Function
              Case 1
                ShowFeedback(langStr(44), 4)  ' changing the language variables to their appropriate strings
                ' Before remodeling, an existing board file is detached from its old state. With
                ' the platform off it is deleted from disk. In the file-open or connector mode,
                ' its database record is reset to the "Temp" ID.
                If File.Exists(ModelIn.CADPath) Then
                  If clsOptions.Instance.IsSwXDotWorks And clsOptions.Instance.SW3DExperienceState = eSW3DEXP.SW3DEXPSTATE_3DEXPRessOFF Then
                    ' Clearing the attributes first lets File.Delete remove a read-only file,
                    ' which would otherwise throw.
                    System.IO.File.SetAttributes(ModelIn.CADPath, System.IO.FileAttributes.Normal)
                    File.Delete(ModelIn.CADPath)

                  ElseIf clsOptions.Instance.IsSwXDotWorks And clsOptions.Instance.SW3DExperienceState = eSW3DEXP.SW3DEXPSTATE_FileOpen Then
                    Dim bBoardName As String = System.IO.Path.GetFileNameWithoutExtension(ModelIn.CADPath)
                    objDatabase.UpdatePLMIDForDocument(bBoardName, "Temp", True)
                  ElseIf clsOptions.Instance.Is3DEXPConnector Then
                    Dim bBoardName As String = System.IO.Path.GetFileNameWithoutExtension(ModelIn.CADPath)
                    objDatabase.UpdatePLMIDForDocument(bBoardName, "Temp", True)
                  End If
                End If

                ' In connector mode swDocID is cleared before remodeling, so only the save step
                ' below can give the rebuilt board an ID.
                If clsOptions.Instance.Is3DEXPConnector Then
                  ModelIn.swDocID = ""
                End If
                ' AddCustomNamesToFile runs whether or not ModelBoard succeeded; only the folder,
                ' sketch and update steps depend on RetBool.
                RetBool = Me.ModelBoard()
                AddCustomNamesToFile()
                If RetBool Then
                  ' Dir returns an empty string for a missing folder, so the board folder is
                  ' created on first successful use.
                  If Dir(clsLocalOptions.Instance.BoardPath, FileAttribute.Directory) = "" Then
                    My.Computer.FileSystem.CreateDirectory(clsLocalOptions.Instance.BoardPath)
                  End If
                  ShowFeedback(langStr(45)) ' changing the language variables to their appropriate strings
                  objCADInterface.RenameDefaultSketchNamesToCWFeatureName()
                  objCADInterface.UpdateActiveCADModel()
                Else
                  ShowFeedback(langStr(54), 7)
                End If
              ' Keep: the existing board is reused. With the platform off, a missing local file is
              ' downloaded by its ID into BoardPath and registered in the table. In file-open
              ' mode, a missing file is remodeled instead.
              Case 2
                If clsOptions.Instance.IsSwXDotWorks Then

                  If Not My.Computer.FileSystem.FileExists(ModelIn.CADPath) Then
                    If clsOptions.Instance.SW3DExperienceState = eSW3DEXP.SW3DEXPSTATE_3DEXPRessOFF Then
                      RetBool = clsSWFunc.Instance().DownloadFileFromPlatform(BoardPLMIDSW, BoardPath)
                      ModelIn.CADPath = BoardPath
                      objCADInterface.AddNewPathTo3DXTable(BoardPLMIDSW, BoardPath, True)
                    ElseIf clsOptions.Instance.SW3DExperienceState = eSW3DEXP.SW3DEXPSTATE_FileOpen Then
                      RetBool = Me.ModelBoard()
                    End If
                  Else
                    ' A local file whose model ID is still "Temp" with the platform off returns at
                    ' once. The new part is closed, the file is added to the CAD path list, and
                    ' True is returned without the save step or the feedback below.
                    If ModelIn.swDocID = "Temp" And clsOptions.Instance.SW3DExperienceState = eSW3DEXP.SW3DEXPSTATE_3DEXPRessOFF Then
                      objCADInterface.CloseActiveDoc(True)
                      BuildCADModel = True
                      If File.Exists(ModelIn.CADPath) And ModelIn.swDocID = "Temp" Then
                        Call AddCadPathToList(ModelIn.CADPath)
                      End If
                      Return BuildCADModel
                    End If
                  End If

                ElseIf clsOptions.Instance.Is3DEXPConnector Then

                  ' The connector always takes the looked-up ID onto the model, then downloads or
                  ' remodels a missing file as the add-in branch does, and writes the ID back
                  ' under the board's file name.
                  ModelIn.swDocID = BoardPLMIDSW

                  If Not My.Computer.FileSystem.FileExists(ModelIn.CADPath) And clsOptions.Instance.SW3DExperienceState = eSW3DEXP.SW3DEXPSTATE_3DEXPRessOFF And ModelIn.swDocID <> "Temp" Then
                    RetBool = clsSWFunc.Instance().DownloadFileFromPlatform(BoardPLMIDSW, BoardPath)
                    ModelIn.CADPath = BoardPath
                    objCADInterface.AddNewPathTo3DXTable(BoardPLMIDSW, BoardPath, True)
                  ElseIf Not My.Computer.FileSystem.FileExists(ModelIn.CADPath) And clsOptions.Instance.SW3DExperienceState = eSW3DEXP.SW3DEXPSTATE_FileOpen Then
                    RetBool = Me.ModelBoard()
                  End If

                  ' Uses the possibly updated CADPath, so after a download the record is keyed by
                  ' the downloaded file's name.
                  Dim bBoardName As String = System.IO.Path.GetFileNameWithoutExtension(ModelIn.CADPath)
                  objDatabase.UpdatePLMIDForDocument(bBoardName, BoardPLMIDSW, True)

                End If

                ShowFeedback(langStr(65)) ' changing the language variables to their appropriate strings
                ' Keeping the board always ends with RetBool False, so the shared save step below
                ' is skipped and the active document is closed. The build still counts as done.
                RetBool = False
                KeptExisting = True
            End Select

          ' Footprints and generic components first resolve CADPath to a platform copy, then
          ' choose between overwriting and keeping; the database lookup key is the file name with
          ' ".sldprt" appended.
          Case eCWComponentTypes.CW_FOOTPRINT,
         eCWComponentTypes.CW_GENERIC

            If clsOptions.Instance.IsSwXDotWorks Then

              Dim ComponmentPath As String = ""
              Dim Componment3DXPLMID As String = ""
              Dim ComponmentFileName As String
              ComponmentFileName = System.IO.Path.GetFileNameWithoutExtension(ModelIn.CADPath)
              ComponmentFileName = ComponmentFileName & ".sldprt"
              RetBool = objDatabase.GetPLMIDForDocument(ComponmentFileName, Componment3DXPLMID, False)

              ' With the platform off, the file is downloaded by ID, and CADPath changes only when
              ' the download yields a path.
              If clsOptions.Instance.SW3DExperienceState = eSW3DEXP.SW3DEXPSTATE_3DEXPRessOFF Then
                clsSWFunc.Instance().DownloadFileFromPlatform(Componment3DXPLMID, ComponmentPath)
                If ComponmentPath <> "" Then
                  ModelIn.CADPath = ComponmentPath
                End If

              ElseIf clsOptions.Instance.SW3DExperienceState = eSW3DEXP.SW3DEXPSTATE_FileOpen Then
                ' In file-open mode, a known ID with no cache file asks the user. OK deletes the
                ' component record and marks the model "Temp" so it is built as new. Cancel
                ' returns False with RetVal 4.
                If Componment3DXPLMID <> "" Then
                  RetBool = objDatabase.GetCachePathForDocument(ComponmentFileName, ComponmentPath, False)
                  If File.Exists(ComponmentPath) Then
                    ModelIn.CADPath = ComponmentPath
                  Else
                    'MessageBox.show of delete and ok
                    Dim ResponseStr As String
                    ResponseStr = langStr(2724, ComponmentFileName)
                    If DialogResult.OK = MessageBox.Show(ResponseStr, Appname, MessageBoxButtons.OKCancel) Then
                      objDatabase.DeleteComponent(ModelIn.ID)
                      ModelIn.swDocID = "Temp"
                    Else
                      objCADInterface.CloseActiveDoc(False)
                      RetVal = 4
                      BuildCADModel = False
                      Exit Function
                    End If
                  End If
                End If

              End If
            ElseIf clsOptions.Instance.Is3DEXPConnector Then
              Dim Componment3DXPLMIDCO As String = ""
              Dim ComponmentPathCO As String = ""
              Dim ComponmentFileName As String

              ComponmentFileName = System.IO.Path.GetFileNameWithoutExtension(ModelIn.CADPath)
              ComponmentFileName = ComponmentFileName & ".sldprt"
              RetBool = objDatabase.GetPLMIDForDocument(ComponmentFileName, Componment3DXPLMIDCO, False)
              If Componment3DXPLMIDCO <> "" Then

                RetBool = objDatabase.GetCachePathForDocument(ComponmentFileName, ComponmentPathCO, False)
                ' Resolution order: the cached file first, then a download when the ID is real and
                ' the platform is off, otherwise the same missing-file prompt as the add-in
                ' branch.
                If File.Exists(ComponmentPathCO) Then
                  ModelIn.CADPath = ComponmentPathCO
                ElseIf Componment3DXPLMIDCO <> "Temp" And clsOptions.Instance.SW3DExperienceState = eSW3DEXP.SW3DEXPSTATE_3DEXPRessOFF Then
                  clsSWFunc.Instance().DownloadFileFromPlatform(Componment3DXPLMIDCO, ComponmentPathCO)
                  If ComponmentPathCO <> "" Then
                    ModelIn.CADPath = ComponmentPathCO
                    ' After a download, the new path is added to the table and the component
                    ' record is rewritten from the changed model.
                    objCADInterface.AddNewPathTo3DXTable(Componment3DXPLMIDCO, ComponmentPathCO, False)
                    objDatabase.UpdateComponent(ModelIn.ID, ModelIn, "", "", False)
                  End If
                Else
                  Dim ResponseStr As String
                  ResponseStr = langStr(2724, ComponmentFileName)
                  If DialogResult.OK = MessageBox.Show(ResponseStr, Appname, MessageBoxButtons.OKCancel) Then
                    objDatabase.DeleteComponent(ModelIn.ID)
                    ModelIn.swDocID = "Temp"
                  Else
                    objCADInterface.CloseActiveDoc(False)
                    RetVal = 4
                    BuildCADModel = False
                    Exit Function
                  End If
                End If
              End If
            End If

            ' An existing file at the resolved CADPath leads to the component overwrite choice;
            ' otherwise the part is modeled as new.
            If My.Computer.FileSystem.FileExists(ModelIn.CADPath) Then
              If clsOptions.Instance.PromptComponentSave And
                 clsOptions.Instance.IsAdminUser Then
                If Not IsAPICall Then
                  Dim CompAction As Object = ModelIn.CADPath
                  If clsOptions.Instance.IsSwXDotWorks Or clsOptions.Instance.Is3DEXPConnector Then
                    CompAction = System.IO.Path.GetFileName(ModelIn.CADPath)
                  End If
                  ' The dialog's answer is read afterwards from objOverwriteForm.OverwriteStatus.
                  objOverwriteForm.SetCaption(CompAction)
                  objOverwriteForm.ShowDialog()
                Else
                  'Replace everything if we are using the API
                  objOverwriteForm.OverwriteStatus = 2
                End If

              End If
              ' Checked outside the prompt block, so whenever this box is set the remembered
              ' component choice is used, API calls included.
              If objOverwriteForm.chkDontRemind.Checked Then
                objOverwriteForm.OverwriteStatus = clsOptions.Instance.LastOverwriteStatusForComponents
              End If
              ' Values below 3 remodel and overwrite the file; 3 or more keep the existing file,
              ' which still counts as success through KeptExisting.
              If objOverwriteForm.OverwriteStatus < 3 Then
                'Do not saved the file if so desired
                ShowFeedback(langStr(66, ModelIn.Name), 3) 'Saving Part " & ModelIn.Name & "...
                RetBool = Me.ModelComponent(ModelIn)
                If RetBool Then
                  ShowFeedback(langStr(32, ModelIn.Name)) 'Saved " & ModelIn.Name & "
                Else
                  ShowFeedback(langStr(34, ModelIn.Name), 7)
                End If
              Else
                ShowFeedback(langStr(67))
                RetBool = False
                KeptExisting = True
              End If
            Else
              ' A new component is modeled only when it has extrusions and the first one has a
              ' nonzero nLineSegments.
              If Not IsNothing(ModelIn.Shape.Extrusions) Then
                If ModelIn.Shape.Extrusions(0).nLineSegments Then
                  RetBool = Me.ModelComponent(ModelIn)
                End If
              End If
              If RetBool Then
                ShowFeedback(langStr(32, ModelIn.Name)) 'Saved " & ModelIn.Name & "
              Else
                ShowFeedback(langStr(34, ModelIn.Name), 7)
              End If
            End If
            ' The component folder is created only after a successful model; Dir returns an empty
            ' string for a missing folder.
            If RetBool And Dir(clsLocalOptions.Instance.ComponentPath, FileAttribute.Directory) = "" Then
              My.Computer.FileSystem.CreateDirectory(clsLocalOptions.Instance.ComponentPath)
            End If
          ' Every keepout-like case, Case Else included, follows one pattern with its own
          ' messages: call ModelKeepoutPart, then on success create OutlinePath if it is missing.
          Case eCWComponentTypes.CW_KEEPOUT_BOARD
            ShowFeedback(langStr(68, ModelIn.Name), 3) 'Saving board KO " & ModelIn.Name & "
            RetBool = Me.ModelKeepoutPart(ModelIn)
            If RetBool Then
              If Dir(clsOptions.Instance.OutlinePath, FileAttribute.Directory) = "" Then
                My.Computer.FileSystem.CreateDirectory(clsOptions.Instance.OutlinePath)
              End If
              ShowFeedback(langStr(70, ModelIn.Name)) 'Saved board KO " & ModelIn.Name & "
            Else
              ShowFeedback(langStr(71, ModelIn.Name), 7) 'Problem saving board KO " & ModelIn.Name & "
            End If
          Case eCWComponentTypes.CW_KEEPOUT_TOP
            ShowFeedback(langStr(72, ModelIn.Name), 3) 'Saving top KO " & ModelIn.Name & "
            RetBool = Me.ModelKeepoutPart(ModelIn)
            If RetBool Then
              If Dir(clsOptions.Instance.OutlinePath, FileAttribute.Directory) = "" Then
                My.Computer.FileSystem.CreateDirectory(clsOptions.Instance.OutlinePath)
              End If
              ShowFeedback(langStr(73, ModelIn.Name)) 'Saved top KO " & ModelIn.Name & "
            Else
              ShowFeedback(langStr(74, ModelIn.Name), 7) 'Problem saving top KO " & ModelIn.Name & "
            End If
          Case eCWComponentTypes.CW_KEEPOUT_BTM
            ShowFeedback(langStr(75, ModelIn.Name), 3) 'Saving bottom KO " & ModelIn.Name & "
            RetBool = Me.ModelKeepoutPart(ModelIn)
            If RetBool Then
              If Dir(clsOptions.Instance.OutlinePath, FileAttribute.Directory) = "" Then
                My.Computer.FileSystem.CreateDirectory(clsOptions.Instance.OutlinePath)
              End If
              ShowFeedback(langStr(76, ModelIn.Name)) 'Saved bottom KO " & ModelIn.Name & "
            Else
              ShowFeedback(langStr(77, ModelIn.Name), 7) 'Problem saving bottom KO " & ModelIn.Name & "
            End If
          Case eCWComponentTypes.CW_KEEPOUT_TOP_HEIGHT
            ShowFeedback(langStr(78, ModelIn.Name), 3) 'Saving height KO " & ModelIn.Name & "
            RetBool = Me.ModelKeepoutPart(ModelIn)
            If RetBool Then
              If Dir(clsOptions.Instance.OutlinePath, FileAttribute.Directory) = "" Then
                My.Computer.FileSystem.CreateDirectory(clsOptions.Instance.OutlinePath)
              End If
              ShowFeedback(langStr(79, ModelIn.Name)) 'Saved height KO " & ModelIn.Name & "
            Else
              ShowFeedback(langStr(80, ModelIn.Name), 7) 'Problem saving height KO " & ModelIn.Name & "
            End If
          Case eCWComponentTypes.CW_COMP_KEEPOUT_TOP
            ShowFeedback(langStr(81, ModelIn.Name), 3) 'Saving top_comp KO " & ModelIn.Name & "
            RetBool = Me.ModelKeepoutPart(ModelIn)
            If RetBool Then
              If Dir(clsOptions.Instance.OutlinePath, FileAttribute.Directory) = "" Then
                My.Computer.FileSystem.CreateDirectory(clsOptions.Instance.OutlinePath)
              End If
              ShowFeedback(langStr(82, ModelIn.Name)) 'Saved top_comp KO " & ModelIn.Name & "
            Else
              ShowFeedback(langStr(83, ModelIn.Name), 7) 'Problem saving top_comp KO " & ModelIn.Name & "
            End If
          Case eCWComponentTypes.CW_COMP_KEEPOUT_BTM
            ShowFeedback(langStr(84, ModelIn.Name), 3) 'Saving btm_comp KO " & ModelIn.Name & "
            RetBool = Me.ModelKeepoutPart(ModelIn)
            If RetBool Then
              If Dir(clsOptions.Instance.OutlinePath, FileAttribute.Directory) = "" Then
                My.Computer.FileSystem.CreateDirectory(clsOptions.Instance.OutlinePath)
              End If
              ShowFeedback(langStr(85, ModelIn.Name)) 'Saved btm_comp KO " & ModelIn.Name & "
            Else
              ShowFeedback(langStr(86, ModelIn.Name), 7) 'Problem saving btm_comp KO " & ModelIn.Name & "
            End If
          Case eCWComponentTypes.CW_KEEPOUT_QUICKCHECK_ENVELOPE
            ShowFeedback(langStr(87, ModelIn.Name), 3)
            RetBool = Me.ModelKeepoutPart(ModelIn)
            If RetBool Then
              If Dir(clsOptions.Instance.OutlinePath, FileAttribute.Directory) = "" Then
                My.Computer.FileSystem.CreateDirectory(clsOptions.Instance.OutlinePath)
              End If
              ShowFeedback(langStr(88, ModelIn.Name))
            Else
              ShowFeedback(langStr(89, ModelIn.Name), 7)
            End If
          Case eCWComponentTypes.CW_2DOUTLINE
            ShowFeedback(langStr(2704, ModelIn.Name), 3) 'Saving Gap Outline " & ModelIn.Name & "
            RetBool = Me.ModelKeepoutPart(ModelIn)
            If RetBool Then
              If Dir(clsOptions.Instance.OutlinePath, FileAttribute.Directory) = "" Then
                My.Computer.FileSystem.CreateDirectory(clsOptions.Instance.OutlinePath)
              End If
              ShowFeedback(langStr(2705, ModelIn.Name)) 'Saved Gap Outline " & ModelIn.Name & "
            Else
              ShowFeedback(langStr(2706, ModelIn.Name), 7) 'Problem saving Gap Outline" & ModelIn.Name & "
            End If
          Case eCWComponentTypes.CW_SPACER
            ShowFeedback(langStr(90, ModelIn.Name), 3) 'Saving spacer " & ModelIn.Name & "
            RetBool = Me.ModelKeepoutPart(ModelIn)
            If RetBool Then
              If Dir(clsOptions.Instance.OutlinePath, FileAttribute.Directory) = "" Then
                My.Computer.FileSystem.CreateDirectory(clsOptions.Instance.OutlinePath)
              End If
              ShowFeedback(langStr(91, ModelIn.Name)) 'Saved spacer " & ModelIn.Name & "
            Else
              ShowFeedback(langStr(92, ModelIn.Name), 7) 'Problem saving spacer " & ModelIn.Name & "
            End If
          Case eCWComponentTypes.CW_PLANAR_COMP_MOUNT_KEEPOUT
            ShowFeedback(langStr(93, ModelIn.Name), 3) 'Saving MF spacer " & ModelIn.Name & "
            RetBool = Me.ModelKeepoutPart(ModelIn)
            If RetBool Then
              If Dir(clsOptions.Instance.OutlinePath, FileAttribute.Directory) = "" Then
                My.Computer.FileSystem.CreateDirectory(clsOptions.Instance.OutlinePath)
              End If
              ShowFeedback(langStr(94, ModelIn.Name)) 'Saved MF spacer " & ModelIn.Name & "
            Else
              ShowFeedback(langStr(95, ModelIn.Name), 7) 'Problem saving MF spacer " & ModelIn.Name & "
            End If
          Case Else
            ShowFeedback(langStr(96, ModelIn.Name), 3) 'Saving profile KO " & ModelIn.Name & "
            RetBool = Me.ModelKeepoutPart(ModelIn)
            If RetBool Then
              If Dir(clsOptions.Instance.OutlinePath, FileAttribute.Directory) = "" Then
                My.Computer.FileSystem.CreateDirectory(clsOptions.Instance.OutlinePath)
              End If
              ShowFeedback(langStr(97, ModelIn.Name)) 'Saved profile KO " & ModelIn.Name & "
            Else
              ShowFeedback(langStr(98, ModelIn.Name), 7) 'Problem saving profile KO " & ModelIn.Name & "
            End If
        End Select

        ' Shared save step, reached only when the type-specific case left RetBool True.
        If RetBool Then

          'Add a CWX if selected with the options
          If clsOptions.Instance.AddCWXtoComponent And
            (ModelIn.Type = eCWComponentTypes.CW_FOOTPRINT Or
           ModelIn.Type = eCWComponentTypes.CW_GENERIC) Then
            ' Footprints and generic parts get the component coordinate system, named from
            ' options, before saving, when AddCWXtoComponent is set.
            objCADInterface.CreateCoOrdinateSystem(eCoordinateSystem.Component_CS, clsOptions.Instance.UCSName)
          End If

          Dim SaveAsEnabled As Boolean = False

          ' Board, board keepout, top keepout and planar mount keepout are saved with
          ' SaveAsEnabled True; every other type passes False.
          If ModelIn.Type = eCWComponentTypes.CW_BOARD _
                            Or ModelIn.Type = eCWComponentTypes.CW_KEEPOUT_BOARD _
                            Or ModelIn.Type = eCWComponentTypes.CW_KEEPOUT_TOP _
                            Or ModelIn.Type = eCWComponentTypes.CW_PLANAR_COMP_MOUNT_KEEPOUT Then

            SaveAsEnabled = True
          End If

          Dim FilePath As String = ""

          ' FilePath comes back from the save; when it is non-empty, it is stored as swDocID and
          ' in the boards table below.
          RetBool = objCADInterface.SaveActivePartDoc(ModelIn.CADPath, CloseFile, FilePath, SaveAsEnabled)
          ' A failed save reports the board or component folder from options, then returns False
          ' with RetVal 4; other types get no message here.
          If Not RetBool Then
            If ModelIn.Type = eCWComponentTypes.CW_BOARD Then
              ShowFeedback(langStr(2716, clsOptions.Instance.BoardPath), 7)
            ElseIf ModelIn.Type = eCWComponentTypes.CW_GENERIC Or ModelIn.Type = eCWComponentTypes.CW_FOOTPRINT Then
              ShowFeedback(langStr(2717, clsOptions.Instance.ComponentPath), 7)
            End If
            RetVal = 4
            BuildCADModel = False
            Exit Function
          End If

          If ModelIn.Type = eCWComponentTypes.CW_BOARD Then
            'check if path exists in database 
            Dim BoardID As String = ""

            ' An existing board record is updated by its ID. A new board is added with the "Temp"
            ' marker when the save returned no path in file-open or connector mode, and otherwise
            ' with the returned path.
            If objDatabase.IsBoardInLibrary(ModelIn, BoardID) Then
              objDatabase.UpdateBoard(CInt(BoardID), ModelIn)

            ElseIf clsOptions.Instance.SW3DExperienceState = eSW3DEXP.SW3DEXPSTATE_FileOpen _
                          And FilePath = "" Then
              AddModelTo3DXBOARDSTable(ModelIn, "Temp")
              ' no need to update Task Pane, Db Task panel will be updated when we is Saving PartSpace Doc on Save Button
            ElseIf clsOptions.Instance.Is3DEXPConnector And FilePath = "" Then
              AddModelTo3DXBOARDSTable(ModelIn, "Temp")
            Else
              AddModelTo3DXBOARDSTable(ModelIn, FilePath)
            End If

          ElseIf (ModelIn.Type = eCWComponentTypes.CW_GENERIC Or ModelIn.Type = eCWComponentTypes.CW_FOOTPRINT) _
                AndAlso (clsOptions.Instance.SW3DExperienceState = eSW3DEXP.SW3DEXPSTATE_3DEXPRessOFF _
                And FilePath <> "") Then

            ' For components with the platform off, a returned path becomes the model's swDocID.
            ModelIn.swDocID = FilePath

          End If

          ' When keepouts are not kept as features, these three keepout types are also added to
          ' the boards table with the returned path.
          If Not clsOptions.Instance.KeepoutsAsFeatures AndAlso
            (ModelIn.Type = eCWComponentTypes.CW_KEEPOUT_BOARD Or
            ModelIn.Type = eCWComponentTypes.CW_KEEPOUT_TOP Or
            ModelIn.Type = eCWComponentTypes.CW_PLANAR_COMP_MOUNT_KEEPOUT) Then

            AddModelTo3DXBOARDSTable(ModelIn, FilePath)
          End If

          ' A non-empty FilePath ends up as swDocID for every type, not only for the components
          ' handled above.
          If RetBool And FilePath <> "" Then
            ModelIn.swDocID = FilePath
          End If

          Dim CompAction As Object
          CompAction = ModelIn.CADPath
          ' Same display rule as the prompts: file name only in platform modes, full path
          ' otherwise.
          If clsOptions.Instance.IsSwXDotWorks Or clsOptions.Instance.Is3DEXPConnector Then
            CompAction = System.IO.Path.GetFileName(ModelIn.CADPath)
          End If

          If RetBool Then
            ShowFeedback(langStr(27, CompAction, False), 2) ' Saved " & CompAction...
            ' After the saved message, the file at CADPath is checked in through objDatabase.
            objDatabase.CheckInToPDM(ModelIn.CADPath, True)
          Else
            ShowFeedback(langStr(28, CompAction, False), 7) 'Problem saving " & CompAction...
          End If

        Else
          ' Reached when the type case failed or kept an existing file: the new part is closed,
          ' and the final assignment decides the result from KeptExisting.
          objCADInterface.CloseActiveDoc(True)
          BuildCADModel = False
        End If
      Else
        ShowFeedback(langStr(29, CADSystemName), 7) 'No CAD program detected
        objCADInterface.CloseActiveDoc(True)
        BuildCADModel = False
      End If
      ' A kept existing file is no failure.
      BuildCADModel = RetBool Or KeptExisting
    Catch ex As Exception
      ' Any exception marks the build as errored, closes the active document and returns False;
      ' RetVal keeps whatever was last set.
      ShowFeedback(langStr(30), 7)
      objRevisions.BuildStage = clsECADRevisions.eBuildStage.BuildError
      objCADInterface.CloseActiveDoc(True)
      BuildCADModel = False
    Finally
      ' Runs on every exit, including Exit Function and the early Return, undoing the
      ' FormOnTop(True) call at the start.
      FormOnTop(False)
    End Try
  End Function
#End Region


End Class
