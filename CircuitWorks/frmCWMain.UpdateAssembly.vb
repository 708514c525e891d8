' Refreshes the open CAD assembly from ECAD revision data. UpdateAssembly chooses a path from the
' revision source format. For Prostep sources, it reads ECAD data back from the model and compares
' it with the stored revisions through objCompare, then applies the changes with
' ApplyAllChangesToSW, rebuilding the board part when the layer count differs. For other sources,
' it compares and then hands off to RemoveIntermediateMessagesAndUpdateSWAssembly.
' ApplyBoardUpdate and ApplyComponentUpdate apply individual board and instance changes through
' objCADInterface, and they temporarily overwrite and then restore the global Orientation and
' ShowCreation options.
#Region "Imports "

Imports System.IO
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Threading.Thread
Imports System.Environment
Imports System.Reflection
Imports System.IO.File
Imports Microsoft.Win32
Imports DevComponents.DotNetBar
Imports cwLanguage.clsLanguage
Imports swCADFunc.clsSWFunc
Imports cwEDMDUDT.clsCircuitWorks
Imports cw3dxWebClient.clsCW3DExperience
Imports cwIDF4UDT
Imports cwIDFUDT
Imports CircuitWorks.clsUtilitySETUP.clsEDMD
Imports System.Globalization.CultureInfo
Imports System.Threading.Timer
Imports cwUDTDEF

#End Region
Partial Public Class frmCWMain
    Inherits DevComponents.DotNetBar.Office2007RibbonForm


#Region "Private Functions"



#Region "Assembly Refresh"

    ''' <summary>
    ''' Returns False on cancel, on a compare failure or on a failed apply. It returns True in the
    ''' other cases, including when the user declines the document-name warning. The source-format
    ''' test uses the form's objRevisions, not the objRevisionsCW argument.
    ''' </summary>
    Private Function UpdateAssembly(ByRef objRevisionsCW As cwUDTDEF.clsECADRevisions, Optional ByVal showAssemUpdateMsg As Boolean = True) As Boolean

        Dim objECADlatest As cwUDTDEF.clsECADRevisions

        Dim MyResponse As DialogResult
        Dim ErrorMessage As String = ""

        Dim ValidSourceApp As Boolean = False
        ' ColdUpdate starts True and is handed to GetobjECADfromSW. It is read again at 208 to
        ' decide whether the fallback rebuild runs when the read-back data is not valid.
        Dim ColdUpdate As Boolean = True


        Cursor = Cursors.WaitCursor
        ' The active document name is used only in the non-Prostep branch, where it is checked
        ' against the board name.
        Dim strActivPath As String = objCADInterface.GetActiveDocName()

        If IsSourceProstep(objRevisions.SourceFormat) Then
            Dim objTempCompare As cwUDTDEF.clsCWCompare


            ShowProgressBar(True)
            ProgressBarMessage(langStr(1083))

            ' for IDX3, if user has not published to EDMD, a update should do only a cold update. 
            If cwOPTDEF.clsOptions.Instance.UseNewIDX3Project Then
                ' Index of the newest stored revision. For example, nRevisions = 3 gives index 2.
                Dim intIDX3_Latest As Integer = objRevisionsCW.nRevisions - 1
                ' In IDX3 mode, if the newest revision is owned by ECAD and carries a response
                ' file from a system other than "SOLIDWORKS", components are updated straight from
                ' the latest revision. The function then returns True without any compare.
                If objRevisionsCW.Revisions(intIDX3_Latest).Owner = cwUDTDEF.clsRevision.RevisionOwner.cwECAD And objRevisionsCW.Revisions(intIDX3_Latest).EDMDResponseFile <> "" And objRevisionsCW.Revisions(intIDX3_Latest).EDMDResponseSystem <> "" And objRevisionsCW.Revisions(intIDX3_Latest).EDMDResponseSystem <> "SOLIDWORKS" Then
                    UpdateAllComponents(objRevisionsCW.latest)
                    Return True
                End If


            End If

            ' Reads the current model back into revision form. ValidSourceApp reports whether the
            ' model's source data could be used, and it gates everything that follows.
            objECADlatest = GetobjECADfromSW(False, ValidSourceApp, ColdUpdate)
            If ValidSourceApp Then
                'set the ValidSourcApp-Flag
                ValidSourceApp = objCompare.Compare(objECADlatest.latest, objECADlatest.SourceAppVersion, objRevisionsCW.latest, objRevisionsCW.SourceAppVersion, objECADlatest.BoardName, objRevisionsCW.BoardName, True, cwOPTDEF.clsOptions.Instance.IgnoreFilteredCpts, False, ErrorMessage, True, True, cwOPTDEF.clsOptions.Instance.UseNewIDX3Project, cwOPTDEF.clsOptions.Instance.NewIDX3ECADPARTNER, False)

                'For TreeComapre we change the compare direction to see the eCAD-Changes
                objTempCompare = New cwUDTDEF.clsCWCompare
                ' ApplyBaseLine repeats the test at 59. When it is set, the reverse compare at 86
                ' is skipped and the primary compare is reused.
                Dim ApplyBaseLine As Boolean = False

                ' With only one stored revision, objTempCompare stays the newly created instance,
                ' and its objResults decides the branch at 93.
                If objRevisionsCW.nRevisions > 1 Then
                    If cwOPTDEF.clsOptions.Instance.UseNewIDX3Project Then
                        Dim intIDX3_Latest As Integer = objRevisionsCW.nRevisions - 1
                        If objRevisionsCW.Revisions(intIDX3_Latest).Owner = cwUDTDEF.clsRevision.RevisionOwner.cwECAD And objRevisionsCW.Revisions(intIDX3_Latest).EDMDResponseFile <> "" And objRevisionsCW.Revisions(intIDX3_Latest).EDMDResponseSystem <> "" And objRevisionsCW.Revisions(intIDX3_Latest).EDMDResponseSystem <> "SOLIDWORKS" Then
                            ApplyBaseLine = True
                        End If
                    End If

                    'Skip if we are a IDX3-User and already have updated the EDMD but not yet checked in Works
                    If cwOPTDEF.clsOptions.Instance.EDMDCheckChangeInSW And objCompare.objResults.objECAD.nBoards > 0 And ApplyBaseLine = False Then
                        ' The reverse compare checks the newest stored revision against
                        ' objCompare's results, so the ECAD-side changes are displayed. Its
                        ' outcome replaces ValidSourceApp.
                        ValidSourceApp = objTempCompare.Compare(objRevisionsCW.Revisions(objRevisionsCW.nRevisions - 1), objRevisionsCW.SourceAppVersion, objCompare.objResults, objRevisionsCW.SourceAppVersion, objRevisionsCW.BoardName, objRevisionsCW.BoardName, True, cwOPTDEF.clsOptions.Instance.IgnoreFilteredCpts, False, ErrorMessage, True, False, cwOPTDEF.clsOptions.Instance.UseNewIDX3Project, cwOPTDEF.clsOptions.Instance.NewIDX3ECADPARTNER, False)
                    Else
                        ' Otherwise the displayed results are exactly those of the primary
                        ' compare.
                        objTempCompare = objCompare
                    End If
                End If

                If ValidSourceApp Then
                    If Not objTempCompare.objResults Is Nothing Then
                        ' When the results hold at least one board, they are shown and the user
                        ' chooses how to apply them. Otherwise the layer-count test at 134 decides
                        ' between a rebuild and a plain apply.
                        If objTempCompare.objResults.objECAD.nBoards > 0 Then 'no board level changes

                            DisplayCompareResults(objTempCompare)
                            Cursor = Cursors.Default
                            ' IsSimplifyCollaborationOn returns True, so the answer is set to No
                            ' without asking, and the apply-all path at 124 runs.
                            If IsSimplifyCollaborationOn() Then
                                MyResponse = DialogResult.No
                            Else
                                MyResponse = MessageBox.Show(langStr(1413), Appname, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                            End If

                            Cursor = Cursors.WaitCursor
                            ShowCompareWindow(False)
                            ShowProgressBar(False)

                            ' Yes stores the temp results as a new revision, accepts it and
                            ' applies the full compare. It then marks the revision as ECAD-owned
                            ' before UndoChange and the child-form refresh.
                            If MyResponse = System.Windows.Forms.DialogResult.Yes Then
                                ' apply only thoße changes to SW which are not in the lastest eCAd-Revision
                                objRevisions.AddRevision()
                                objRevisions.Revisions(objRevisions.nRevisions - 1) = objTempCompare.objResults.CopyOf    'THe Lowest Level where thigs di change
                                objRevisions.AcceptRejectRevision(objRevisions.nRevisions - 1, True, True, False, True, False, False, "")
                                ApplyAllChangesToSW(objCompare.objResults)

                                '-----  Save Change History 
                                ' this was causing IDX3 problems because we did not add this change into the EDMD, but still ECAD did something
                                ' and we accepted those changes. 
                                objRevisions.Revisions(objRevisions.nRevisions - 1).Owner = cwUDTDEF.clsRevision.RevisionOwner.cwECAD
                                objRevisions.UndoChange(objRevisions.nRevisions - 1, True)
                                RefreshChildForms(True, True, "", True, False)

                            ElseIf MyResponse = System.Windows.Forms.DialogResult.No Then

                                ' On No, the apply outcome becomes ValidSourceApp, which decides
                                ' at 179 whether the pending changes are accepted.
                                ValidSourceApp = ApplyAllChangesToSW(objCompare.objResults)
                            Else
                                ' Cancel returns before any pending changes are accepted or the
                                ' source-file property is written.
                                Cursor = Cursors.Default
                                Return False
                            End If

                            Cursor = Cursors.Default


                        Else 'board level changes
                            ' When the read-back model and the compare results differ in layer
                            ' count, the board part is deleted and rebuilt instead of being
                            ' patched.
                            If objECADlatest.objECAD.nLayers <> objCompare.objResults.objECAD.nLayers Then 'change in board thickness 
                                Dim strDocPath As String = objCADInterface.GetActiveDocPath()

                                ' The assembly and the board part are closed first, so the part
                                ' file is not held open when it is deleted at 154.
                                objCADInterface.CloseAllDocuments(strDocPath)
                                objCADInterface.CloseAllDocuments(objRevisions.objECAD.Boards(0).CADPath)
                                Try
                                    Dim strCurrentDocPath As String = objRevisions.objECAD.Boards(0).CADPath

                                    ' If the stored board has no CAD path, the latest revision's
                                    ' path is used. Outside the xDotWorks and 3DEXPERIENCE
                                    ' connector modes, an empty path falls back to the board name
                                    ' plus ".sldprt", for example "MainBoard" becomes
                                    ' "MainBoard.sldprt".
                                    If String.IsNullOrEmpty(strCurrentDocPath) Then

                                        strCurrentDocPath = objECADlatest.latest.objECAD.Boards(0).CADPath

                                        If (Not cwOPTDEF.clsOptions.Instance.IsSwXDotWorks() And Not cwOPTDEF.clsOptions.Instance.Is3DEXPConnector()) AndAlso String.IsNullOrEmpty(strCurrentDocPath) AndAlso Not objECADlatest.latest.objECAD.Boards(0).Name.EndsWith(".sldprt") Then
                                            strCurrentDocPath = objECADlatest.latest.objECAD.Boards(0).Name & ".sldprt"
                                        End If

                                        objRevisions.objECAD.Boards(0).CADPath = strCurrentDocPath
                                    End If

                                    ' The read-only flag is cleared so the delete can proceed. Any
                                    ' failure here is swallowed by the empty Catch, and the
                                    ' rebuild below still runs.
                                    File.SetAttributes(strCurrentDocPath, FileAttributes.Normal)
                                    File.Delete(strCurrentDocPath)
                                Catch ex As Exception

                                End Try

                                Dim boolBuildResult As Boolean = False

                                ' After the rebuild, the assembly is reopened from the saved path
                                ' and BuildStage is reset to NotStarted.
                                BuildCADModel(objRevisions.objECAD.Boards(0), True, boolBuildResult, True)

                                objCADInterface.OpenAssemblyDocument(strDocPath)
                                objRevisions.BuildStage = cwUDTDEF.clsECADRevisions.eBuildStage.NotStarted

                            Else  'no change in board thickness 'compare already up to date

                                ApplyAllChangesToSW(objCompare.objResults)

                            End If
                        End If
                    Else

                        ApplyAllChangesToSW(objCompare.objResults)

                    End If


                    If ValidSourceApp Then
                        objRevisions.AcceptPendingChanges()
                        objChildForm.DisplayData(True)

                        'Write the Most current Path as Property into the SWAssyFile
                        objCADInterface.SetCustomProperty("", "CW_SourceFile", objRevisionsCW.Revisions(objRevisionsCW.Revisions.Count - 1).ECADFilePath)

                        If showAssemUpdateMsg Then
                            MessageBox.Show(langStr(1341), Appname, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If

                        ClearProgress()
                    Else
                        MessageBox.Show(langStr(1342), Appname, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Return False
                    End If

                    Cursor = Cursors.Default

                Else

                    Cursor = Cursors.Default
                    DisplayCompareError(ErrorMessage)
                    Return False
                End If


            Else

                ' This fallback runs only when the source data was invalid, the update was not
                ' cold, and xDotWorks runs with SW3DExperienceState 1. It rebuilds the board and
                ' each component, then reinserts them all.
                If Not ColdUpdate And cwOPTDEF.clsOptions.Instance.IsSwXDotWorks() And cwOPTDEF.clsOptions.Instance.SW3DExperienceState = 1 Then

                    Dim boolBuildResult As Boolean = False
                    Dim strDocPath As String = objCADInterface.GetActiveDocPath()

                    objCADInterface.CloseAllDocuments(strDocPath)

                    BuildCADModel(objRevisions.objECAD.Boards(0), True, boolBuildResult, False)

                    ' The VB upper bound makes the array nComponents + 1 long: the board sits at
                    ' index 0 and component i at index i + 1. For example, 3 components fill
                    ' objdefcomp(0..3).
                    Dim objdefcomp(objRevisions.objECAD.Boards(0).nComponents) As cwUDTDEF.clsBaseComponent
                    objdefcomp(0) = objRevisions.objECAD.Boards(0)

                    If objRevisions.objECAD.Boards(0).nComponents > 0 Then

                        For i As Integer = 0 To objRevisions.objECAD.Boards(0).nComponents - 1

                            BuildCADModel(objRevisions.objECAD.Boards(0).Components(i), True, boolBuildResult, False)

                            ' Each rebuilt component is registered in the library before
                            ' insertion.
                            objDatabase.IsComponentInLibrary(objRevisions.objECAD.Boards(0).Components(i), True, True, False, False, False)
                            objdefcomp(i + 1) = objRevisions.objECAD.Boards(0).Components(i)

                        Next i

                    End If

                    objCADInterface.OpenAssemblyDocument(strDocPath)
                    ' The insertion result replaces the values set by BuildCADModel and becomes
                    ' the function's return value.
                    boolBuildResult = objCADInterface.AddComponentsToAssembly(objdefcomp, "", False, "", False, False, False)
                    ShowFeedback(langStr(60, False), 0)
                    objRevisions.BuildStage = cwUDTDEF.clsECADRevisions.eBuildStage.NotStarted
                    ShowFeedback(langStr(1115, False), 8)
                    Cursor = Cursors.Default

                    Return boolBuildResult

                Else
                    Cursor = Cursors.Default
                    DisplayCompareError(ErrorMessage)
                    Return False
                End If
            End If
        Else

            ' In the non-Prostep path, when the update menu is tagged "SW" and a compare already
            ' has results, those results are applied without comparing again.
            If mnuUpdate2.Tag = "SW" And Not CompareListEmpty() And Not objCompare.objResults Is Nothing Then
                Cursor = Cursors.Default
                RemoveIntermediateMessagesAndUpdateSWAssembly()

            Else
                Cursor = Cursors.Default

                ' Names are compared upper-cased after RemoveInvalidChars. On a mismatch, the
                ' warning defaults to its second button, and any answer but Yes returns True with
                ' nothing changed.
                If ((RemoveInvalidChars(strActivPath.ToUpper)) <> (RemoveInvalidChars(objRevisionsCW.BoardName.ToUpper()))) Then

                    Dim strMessage As String = langStr(2401, strActivPath, objRevisionsCW.BoardName)
                    Dim strMessage1 As String = langStr(2402)
                    Dim NewPartMsg As String = String.Concat(strMessage, vbNewLine, strMessage1).ToCharArray

                    MyResponse = ShowMessage(NewPartMsg, MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)

                    If MyResponse <> DialogResult.Yes Then
                        Return True
                    End If
                End If

                Cursor = Cursors.WaitCursor

                ShowProgressBar(True)
                ProgressBarMessage(langStr(1083))

                ' This path always requests a cold read of the model.
                objECADlatest = GetobjECADfromSW(False, ValidSourceApp, True)

                If ValidSourceApp Then

                    ' Each component's HasCWX flag is refreshed from the CAD interface before
                    ' comparing. Only the first board is examined.
                    For k As Integer = 0 To objECADlatest.latest.objECAD.Boards(0).nComponents - 1
                        objECADlatest.latest.objECAD.Boards(0).Components(k).HasCWX = objCADInterface.CheckCWX(objECADlatest.latest.objECAD.Boards(0).Components(k))

                    Next

                    ' This compare passes False and an empty partner where the Prostep branch
                    ' passes the IDX3 options.
                    ValidSourceApp = objCompare.Compare(objECADlatest.latest, objECADlatest.SourceAppVersion, objRevisionsCW.latest, objRevisionsCW.SourceAppVersion, objECADlatest.BoardName, objRevisionsCW.BoardName, True, cwOPTDEF.clsOptions.Instance.IgnoreFilteredCpts, False, ErrorMessage, False, True, False, "", False)

                    Dim strECADFilename As String
                    Dim strCWFilename As String
                    If objRevisionsCW.ECADFilePath <> "" Then
                        strECADFilename = IO.Path.GetFileName(objRevisionsCW.ECADFilePath)
                    Else
                        strECADFilename = objRevisionsCW.BoardName
                    End If
                    If objECADlatest.ECADFilePath <> "" Then
                        strCWFilename = IO.Path.GetFileName(objECADlatest.ECADFilePath)
                    Else
                        strCWFilename = objECADlatest.BoardName & ".sldasm"
                    End If
                    'Write the Most current Path as Property into the SWAssyFile
                    objCADInterface.SetCustomProperty("", "CW_SourceFile", objRevisions.Revisions(objRevisions.Revisions.Count - 1).ECADFilePath)

                    Cursor = Cursors.Default

                    ' Results are always displayed. They are applied right away only when the menu
                    ' tag is "SW".
                    DisplayCompareResults(objCompare)

                    If mnuUpdate2.Tag = "SW" And Not CompareListEmpty() And Not objCompare.objResults Is Nothing Then
                        Cursor = Cursors.Default
                        RemoveIntermediateMessagesAndUpdateSWAssembly()
                    End If


                Else

                    Cursor = Cursors.Default

                    ShowMessage(langStr(2001), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)

                End If

            End If
        End If

        Return True

    End Function


    ''' <summary>
    ''' Runs UpdateAll with the wait cursor set. When UpdateAll reports a library document error,
    ''' neither the success message nor the failure message is shown.
    ''' </summary>
    Private Sub RemoveIntermediateMessagesAndUpdateSWAssembly()
        Cursor = Cursors.WaitCursor

        Dim bIsLibDocumError As Boolean = False

        Dim success As Boolean = UpdateAll(bIsLibDocumError)

        Cursor = Cursors.Default
        If bIsLibDocumError = False Then
            If success Then
                MessageBox.Show(langStr(1341), Appname, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show(langStr(1342), Appname, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End If

    End Sub


    ''' <summary>
    ''' Returns a constant True. For Prostep sources this makes ApplyBoardUpdate skip the copper
    ''' warning, and it makes UpdateAssembly answer No without asking.
    ''' </summary>
    Private Function IsSimplifyCollaborationOn() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' The method first tries an in-place update of the board entities. If that is not possible or
    ''' fails, the outcome decides between three paths: Cancel returns False, Yes deletes the board
    ''' and remodels it in place, and No deletes the board component and rebuilds it under a new
    ''' unused file name. A mate reference forces No, and Cadence in IDX3 mode forces Yes.
    ''' </summary>
    Private Function ApplyBoardUpdate(ByRef objBoardChangesIn As clsBoard, ByVal itemToUpdate As String) As Boolean


        Dim strBoardName As String
        Dim success As Boolean
        Dim strNewPath As String
        Dim boolHasMateReference As Boolean = False
        Dim BuildResult As Byte = 1
        Dim byDialogResult As DialogResult

        Dim bool3dxChangesHandlInMulipleDoc As Boolean = False

        strBoardName = objCADInterface.GetBoardComponentName(Nothing)
        ' Sets boolHasMateReference when the model contains a "MateReferences" feature.
        objCADInterface.FindFeatureName("MateReferences", boolHasMateReference)

        ' With IDX3 and the Cadence partner, the in-place update is skipped and success stays
        ' False, which leads to the Yes path.
        If cwOPTDEF.clsOptions.Instance.UseNewIDX3Project = True And cwOPTDEF.clsOptions.Instance.NewIDX3ECADPARTNER = "CADENCE" Then
            bool3dxChangesHandlInMulipleDoc = True
        End If

        'if 3DxConnect plugin handles changes
        If bool3dxChangesHandlInMulipleDoc = False Then
            'If document has a mate, update will not work and new file name must be added (by a backdoor way)
            If boolHasMateReference = False Then
                success = objCADInterface.UpdateBoardEntities(strBoardName, objBoardChangesIn, objRevisions.objECAD.Boards(0), itemToUpdate)
            Else
                success = False
            End If
        Else
            success = False
        End If

        If Not (success) Then

            'BoardChanges may not be properly applied due to updated Revisions. Asks user to continue update when board changes may not be applied or stop the update.
            'After we update Revision, Board will be selected to change, do not ask this message for mnuUpdate2.Tag = "SW"
            If bool3dxChangesHandlInMulipleDoc Then
                byDialogResult = DialogResult.Yes
            ElseIf boolHasMateReference = False Then
                byDialogResult = MessageBox.Show(langStr(2000), Appname, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
            Else
                byDialogResult = DialogResult.No
            End If

            If (byDialogResult = DialogResult.Cancel) Then
                Return (False)
            ElseIf (byDialogResult = DialogResult.Yes) Then

                ' Unless copper features are modelled in mode 2, a remodel needs confirmation,
                ' except for Prostep sources, where Yes is forced. Any answer but Yes aborts with
                ' False.
                If (cwOPTDEF.clsOptions.Instance.ModelCopperFeaturesAs <> 2) Then
                    Dim padsWithinLimits As Integer = (Me.objRevisions.objECAD.Boards(0).nPads - Me.objRevisions.objECAD.Boards(0).nFilteredPads)
                    Dim padLimit As Integer = cwOPTDEF.clsOptions.Instance.PadWarning
                    Dim traceWithinLimits As Integer = (Me.objRevisions.objECAD.Boards(0).nTraces - Me.objRevisions.objECAD.Boards(0).nFilteredTraces)
                    Dim traceLimit As Integer = cwOPTDEF.clsOptions.Instance.TraceWarning
                    Dim areaWithinLimits As Integer = (Me.objRevisions.objECAD.Boards(0).nFilledAreas - Me.objRevisions.objECAD.Boards(0).nFilteredFilledAreas)
                    Dim areaLimit As Integer = cwOPTDEF.clsOptions.Instance.AreaWarning

                    'Simplify collaboration ON
                    'Force state="Yes"
                    If IsSourceProstep(objRevisions.SourceFormat) And IsSimplifyCollaborationOn() Then
                        byDialogResult = System.Windows.Forms.DialogResult.Yes
                    Else
                        byDialogResult = MessageBox.Show(langStr(2002), Appname, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning)
                    End If

                    If (byDialogResult <> DialogResult.Yes) Then
                        Return False
                    End If
                End If

                ' A nonzero current assembly alignment replaces the Orientation option while
                ' ModelBoard runs. The option is then restored from AlignModelTo, so the user's
                ' setting survives.
                Dim BoardOrient As Byte = objCADInterface.GetCurrentAssyAlignment()

                Dim AlignModelTo As Byte = cwOPTDEF.clsOptions.Instance.Orientation

                'Delete board, features and extensions and extension file
                success = objCADInterface.DeleteComponentsFeatures(strBoardName)

                If BoardOrient <> 0 Then
                    cwOPTDEF.clsOptions.Instance.Orientation = BoardOrient
                End If

                ModelBoard(bool3dxChangesHandlInMulipleDoc)

                cwOPTDEF.clsOptions.Instance.Orientation = AlignModelTo

                ' this is done in the genericNewFunction
                Dim strErrorPath As String = ""
                objCADInterface.SaveActivePartDoc("", True, strErrorPath, True)

            Else
                'Delete board and features
                success = objCADInterface.DeleteComponentByName(strBoardName)

                Dim strNewBoardName As String

                ' Trailing text from the last dash onward is removed before the name is numbered.
                strNewBoardName = RemoveDash(strBoardName)

                If success = True Then
                    'check the max number of loops
                    For i As Integer = 1 To 999

                        ' The loop tries suffixes 1 to 999 until no file exists at the built path.
                        ' For example, "PCB-1" becomes "PCB", then i = 1 gives "PCB_1". If that
                        ' file exists, i = 2 replaces the numeric suffix and gives "PCB_2". If all
                        ' 999 names exist, Name and CADPath are left unchanged.
                        Dim index As Integer = strNewBoardName.LastIndexOf("_")

                        ' An underscore at position 0 is not treated as a suffix separator, so the
                        ' counter is appended instead.
                        If (index > 0) Then
                            Dim Check3 As Boolean
                            Check3 = IsNumeric(strNewBoardName.Substring(index + 1))

                            If (Check3 = True) Then
                                strNewBoardName = strNewBoardName.Substring(0, strNewBoardName.LastIndexOf("_"))
                                strNewBoardName = strNewBoardName & "_" & i
                            Else
                                strNewBoardName = strNewBoardName & "_" & i
                            End If
                        Else
                            strNewBoardName = strNewBoardName & "_" & i
                        End If

                        strNewPath = cwOPTDEF.clsOptions.Instance.BoardPath & strNewBoardName & cwOPTDEF.clsOptions.Instance.CADPartExt()

                        If My.Computer.FileSystem.FileExists(strNewPath) = False Then
                            objBoardChangesIn.Name = strNewBoardName
                            objBoardChangesIn.CADPath = strNewPath
                            Exit For
                        End If
                    Next

                End If

                ' ShowCreation is forced True for the build and then restored, which leaves the
                ' global option unchanged.
                If success = True Then
                    Dim showCreation As Boolean
                    showCreation = cwOPTDEF.clsOptions.Instance.ShowCreation
                    cwOPTDEF.clsOptions.Instance.ShowCreation = True
                    objBoardChangesIn.Orientation = cwOPTDEF.clsOptions.Instance.Orientation
                    success = BuildCADModel(objBoardChangesIn, True, BuildResult, False)
                    cwOPTDEF.clsOptions.Instance.ShowCreation = showCreation
                End If

                'Insert the board
                Dim dcomp() As clsBaseComponent
                ' A one-element array is used because AddComponentsToAssembly takes a component
                ' list. Its result overrides the build result in success.
                ReDim dcomp(0)
                dcomp(0) = objBoardChangesIn

                success = objCADInterface.AddComponentsToAssembly(dcomp, "", False, "", False, False, False)
            End If
        End If

        ' The view is zoomed to isometric on every path except the early Cancel and warning
        ' returns.
        objCADInterface.ZoomIsometric()

        Return success

    End Function

    ''' <summary>
    ''' InStrRev is 1-based, so Substring(0, index - 1) keeps only the text before the last dash.
    ''' For example, "BOARD-2" gives index 6 and returns "BOARD". A string without a dash is
    ''' returned unchanged.
    ''' </summary>
    Private Function RemoveDash(ByVal StringIn As String) As String
        Dim strStringOut As String

        Dim index As Integer = InStrRev(StringIn, "-")

        If index > 0 Then
            strStringOut = StringIn.Substring(0, index - 1)
        Else
            strStringOut = StringIn
        End If

        Return strStringOut

    End Function

    ''' <summary>
    ''' Applies one instance change. New instances whose part is not in the library get built and
    ''' registered first, a height change adjusts the configuration, and then the instance is either
    ''' deleted or repositioned. The return value is the result of that final delete or reposition.
    ''' </summary>
    Private Function ApplyComponentUpdate(ByRef ComponentIn As cwUDTDEF.clsComponent, ByVal InstanceNo As Integer) As Boolean

        Dim success As Boolean

        Dim BuildResult As Byte = 1

        ' For a new position, the part is built only when it is missing from the library. The
        ' library flags and child forms are then refreshed with the "CO" filter.
        If ComponentIn.Instances(InstanceNo).Changed = cwUDTDEF.clsInstance.InstanceChanged.NewPosition Then
            'Add new components to the assembly

            If Not objDatabase.IsComponentInLibrary(ComponentIn, False, True, False, False, False) Then
                Dim showCreation As Boolean
                showCreation = cwOPTDEF.clsOptions.Instance.ShowCreation
                cwOPTDEF.clsOptions.Instance.ShowCreation = True
                ComponentIn.Orientation = cwOPTDEF.clsOptions.Instance.Orientation
                ' The build result is overwritten by the library registration, and both are later
                ' overwritten at 549 or 552.
                success = Me.BuildCADModel(ComponentIn, True, BuildResult, False)
                success = objDatabase.IsComponentInLibrary(ComponentIn, True, True, False, False, False)
                cwOPTDEF.clsOptions.Instance.ShowCreation = showCreation
                Me.MarkLibraryComponents(objRevisions, False, False)

                RefreshChildForms(True, True, "CO", False, False)
            End If


            'Changes in the instance height only?

        ElseIf ComponentIn.Instances(InstanceNo).Changed = cwUDTDEF.clsInstance.InstanceChanged.InstanceHeightChanged Then

            ' removedSpace is InstanceHeight minus dLocation.instanceHeight. For example, 5.0 and
            ' 3.5 give 1.5, which is passed to ChangeConfigurationByRefDes.
            Dim removedSpace As Double = ComponentIn.Instances(InstanceNo).InstanceHeight - ComponentIn.Instances(InstanceNo).dLocation.instanceHeight
            objCADInterface.ChangeConfigurationByRefDes(ComponentIn, InstanceNo, removedSpace)

        End If

        'Delete the component if  it was removed
        If ComponentIn.Instances(InstanceNo).Changed = cwUDTDEF.clsInstance.InstanceChanged.Deleted Then
            ' Deleted instances are removed by reference designator. Every other state, including
            ' new and height-changed instances, goes through UpdateComponentPosition2.
            success = objCADInterface.DeleteComponentByRefDes(ComponentIn.Instances(InstanceNo).RefDes)
        Else
            ' moved to the interface because we need the top position of cwx linked components
            success = objCADInterface.UpdateComponentPosition2(ComponentIn, InstanceNo, True, objRevisions.SourceAppName)
        End If

        Return success

    End Function


#End Region


#End Region


End Class
