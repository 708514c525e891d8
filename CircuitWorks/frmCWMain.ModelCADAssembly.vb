' Reads a board file into a revisions object and turns it into CAD models and a board assembly.
' GetECADObject picks a reader by source format; for IDX-style files it first settles the ECAD
' partner stored in the options, then picks an EDMD loader by schema version and partner.
' ModelCADAssy, BuildinCAD and UpdateEngineeringReleaseAssembly then work on the form-level
' objRevisions that the reader assigned, along with the shared options singleton and
' objCADInterface. In platform mode with more than one revision, ModelCADAssy stops after opening
' the assembly and returns 2. UpdateEngineeringReleaseAssembly must then add the components, add
' the notes and save.
Imports LORRELIO
Imports System.ComponentModel
Imports _cw3DXWebClient.API.Models
Imports _cw3DXWebClient.API.Interfaces
Imports _cw3DXWebClient.Integration
Imports cwLibrary
Imports cwUDTDEF
Imports swCADFunc

Partial Public Class frmCWMain
    Inherits DevComponents.DotNetBar.Office2007RibbonForm

#Region "Global Variables"

    ''' <summary>
    ''' The result is the form-level objRevisions, which every branch overwrites. ErrorsFound
    ''' receives retVal, which flags errors rather than success. Only the CADENCE EDMD branch reads
    ''' lastECADChangeFile. AddToCurrentEDMDObject is set only by the EDMD branches and tells the
    ''' caller whether the result was merged into revisions already held by a child window.
    ''' </summary>
    Private Function GetECADObject(ByVal BoardFile As String, ByVal LibraryFile As String, ByVal FileType As clsECADRevisions.eSourceFormat, ByRef ErrorsFound As Boolean, ByRef objErrors() As clsImportError, ByRef lastECADChangeFile As String, Optional ByRef AddToCurrentEDMDObject As Boolean = False) As clsECADRevisions
        Dim retVal As Boolean = False

        Select Case FileType
            Case clsECADRevisions.eSourceFormat.CWUDT
                Dim objSerializer As New clsSerializer
                ' The serializer fills retVal and objErrors, and retVal becomes ErrorsFound below.
                objRevisions = objSerializer.DeserializeFromXML(BoardFile, retVal, objErrors)

            Case clsECADRevisions.eSourceFormat.IDF4
                Dim objIDF4UDTFactory As New cwIDF4UDT.clsIDF4UDT
                objRevisions = objIDF4UDTFactory.IDF4FiletoUDT(BoardFile, retVal, objErrors)

            Case clsECADRevisions.eSourceFormat.HYP
                ' PADSSwapName is passed negated, so with the option on the reader gets False.
                objRevisions = cwPADSUDT.clsPADS.PADSFiletoUDT(BoardFile, retVal, objErrors, Not cwOPTDEF.clsOptions.Instance.PADSSwapName)

            ' Partner detection runs before the version check because the EDMD 3.0 branch below
            ' chooses its loader from NewIDX3ECADPARTNER.
            Case clsECADRevisions.eSourceFormat.IDX, clsECADRevisions.eSourceFormat.IPC2581B, clsECADRevisions.eSourceFormat.IDX2
                ' Detection always runs when nothing is loaded yet or no partner is stored;
                ' otherwise it runs only in the two cases below, and the stored partner is kept
                ' for any other revision count.
                If IsNothing(objRevisions) Or IsNothing(cwOPTDEF.clsOptions.Instance.NewIDX3ECADPARTNER) Then
                    DetermineECADPartnerFromIDXFile(BoardFile)
                Else
                    ' With a single revision and MENTOR stored, the file is scanned again so its
                    ' own creator text can set the partner.
                    If (objRevisions.nRevisions = 1) And (cwOPTDEF.clsOptions.Instance.NewIDX3ECADPARTNER = "MENTOR") Then
                        DetermineECADPartnerFromIDXFile(BoardFile)
                    ElseIf objRevisions.nRevisions = 2 Then
                        ' With exactly two revisions, the second revision's (index 1) change file
                        ' is examined and its creator is read for the check below.
                        Dim majorCreator As String = LORRELIO.EDMDMain.DetermineCreatorFromIDXFile(objRevisions.Revisions(1).EDMDChangeFile)
                        'Set ECAD software to Cadence if last change file was from SOLIDWORKS and nRevisions = 2.STEP file is present in AD folder
                        If objRevisions.Revisions(1).EDMDChangeFile.StartsWith("MCAD_change", StringComparison.InvariantCultureIgnoreCase) OrElse
                            (objRevisions.Revisions(1).EDMDChangeFile.IndexOf("INCREMENT", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso
                             objRevisions.SourceFormat = 8 AndAlso
                             majorCreator.Equals("SOLIDWORKS", StringComparison.OrdinalIgnoreCase)) Then
                            ' Re-detection happens when that change file name starts with
                            ' MCAD_change, or when it contains INCREMENT, SourceFormat is 8 and
                            ' the creator is SOLIDWORKS.
                            DetermineECADPartnerFromIDXFile(BoardFile)
                        End If
                    End If
                End If

                ' Version check.  
                If (EDMD.Namespaces.EDMDSchemaVersion.EDMD30 = EDMD.SendInformation.GetEDMDVersion(BoardFile)) Then
                    'load EDMD 3.0 version
                    If cwOPTDEF.clsOptions.Instance.NewIDX3ECADPARTNER = "MENTOR" Then
                        ' EDMD 3.0 with partner MENTOR loads through EDMD3X, using the decimal
                        ' delimiter from the options.
                        Dim objEDMD As EDMD3X.EDMDMain = EDMD3X.EDMDMain.Load(BoardFile, cwOPTDEF.clsOptions.Instance.GetEDMDDecimalDelimiter(), objErrors, Nothing)
                        If objEDMD Is Nothing = False Then
                            ' Revisions already held by an open child window are looked up with
                            ' the loaded file name, so the new data can be merged into them.
                            Dim mcadRevisions As clsECADRevisions = GetECADObjectFromChildWindowByFolder(objEDMD.fileName)
                            ' For a New message, the found revisions are dropped when their first
                            ' revision's ECADFilePath differs from the loaded file name, compared
                            ' in upper case. A new message therefore merges only into a window
                            ' that shows the same file.
                            If objEDMD.MessageType = "New" And
                                Not mcadRevisions Is Nothing AndAlso
                                Not mcadRevisions.Revisions Is Nothing AndAlso
                                Not mcadRevisions.Revisions(0).ECADFilePath Is Nothing AndAlso
                                Not mcadRevisions.Revisions(0).ECADFilePath.ToUpper = objEDMD.fileName.ToUpper Then
                                mcadRevisions = Nothing
                            End If
                            'create the IDX3 objects.
                            AddToCurrentEDMDObject = Not mcadRevisions Is Nothing
                            ' A non-Nothing mcadRevisions makes AddToCurrentEDMDObject True, and
                            ' ToUDTAll receives it together with the EDMDRotate option.
                            objRevisions = EDMD3X.EDMDMain.ToUDTAll(BoardFile, cwOPTDEF.clsOptions.Instance.GetEDMDDecimalDelimiter(), objErrors, objEDMD, cwOPTDEF.clsOptions.Instance.EDMDRotate, mcadRevisions)
                        End If
                    ElseIf cwOPTDEF.clsOptions.Instance.NewIDX3ECADPARTNER = "CADENCE" Then
                        ' EDMD 3.0 with partner CADENCE loads through LORRELIO and applies the
                        ' same merge rule as the MENTOR branch.
                        Dim objEDMD As LORRELIO.EDMDMain = LORRELIO.EDMDMain.Load(BoardFile, cwOPTDEF.clsOptions.Instance.GetEDMDDecimalDelimiter(), objErrors, Nothing)
                        If objEDMD Is Nothing = False Then
                            Dim mcadRevisions As clsECADRevisions = GetECADObjectFromChildWindowByFolder(objEDMD.fileName)
                            If objEDMD.MessageType = "New" And
                                Not mcadRevisions Is Nothing AndAlso
                                Not mcadRevisions.Revisions Is Nothing AndAlso
                                Not mcadRevisions.Revisions(0).ECADFilePath Is Nothing AndAlso
                                Not mcadRevisions.Revisions(0).ECADFilePath.ToUpper = objEDMD.fileName.ToUpper Then
                                mcadRevisions = Nothing
                            End If
                            'create the IDX3 objects.
                            AddToCurrentEDMDObject = Not mcadRevisions Is Nothing
                            ' convertToIDX3 is True only when no revisions were loaded before this
                            ' call. Together with lastECADChangeFile, it is passed only in this
                            ' branch.
                            Dim convertToIDX3 As Boolean = False
                            If IsNothing(objRevisions) Then
                                convertToIDX3 = True
                            End If
                            objRevisions = LORRELIO.EDMDMain.ToUDTAll(BoardFile, cwOPTDEF.clsOptions.Instance.GetEDMDDecimalDelimiter(), objErrors, objEDMD, cwOPTDEF.clsOptions.Instance.EDMDRotate, mcadRevisions, lastECADChangeFile, convertToIDX3)
                            If objRevisions.Revisions.Length >= 1 Then
                                Dim latestRevisionIndex As Int32 = objRevisions.Revisions.Length - 1
                            End If
                        End If
                    End If
                Else
                    ' load EDMD 2.5x version
                    Dim objEDMD As EDMD.EDMDMain = EDMD.EDMDMain.Load(BoardFile, cwOPTDEF.clsOptions.Instance.GetEDMDDecimalDelimiter(), objErrors, Nothing)
                    ' Any schema other than 3.0 loads through the EDMD loader and applies the same
                    ' New-message merge rule.
                    If objEDMD Is Nothing = False Then
                        Dim mcadRevisions As clsECADRevisions = GetECADObjectFromChildWindowByFolder(objEDMD.fileName)
                        If objEDMD.MessageType = "New" And
                            Not mcadRevisions Is Nothing AndAlso
                            Not mcadRevisions.Revisions Is Nothing AndAlso
                            Not mcadRevisions.Revisions(0).ECADFilePath Is Nothing AndAlso
                            Not mcadRevisions.Revisions(0).ECADFilePath.ToUpper = objEDMD.fileName.ToUpper Then
                            mcadRevisions = Nothing
                        End If
                        'create the IDX3 objects.
                        AddToCurrentEDMDObject = Not mcadRevisions Is Nothing
                        objRevisions = EDMD.EDMDMain.ToUDTAll(BoardFile, cwOPTDEF.clsOptions.Instance.GetEDMDDecimalDelimiter(), objErrors, objEDMD, cwOPTDEF.clsOptions.Instance.EDMDRotate, mcadRevisions)
                    End If
                End If

                'check for errors
                If objErrors Is Nothing = False Or objRevisions Is Nothing = True Then
                    ' Any non-Nothing objErrors array counts as errors, even one with zero
                    ' entries, and so does a missing result.
                    retVal = True
                End If
            Case Else
                ' Every other format goes to the IDF reader, which is the only reader given
                ' LibraryFile.
                Dim objUDTFactory As New cwIDFUDT.clsIDFUDT
                objRevisions = objUDTFactory.IDFFiletoUDT(BoardFile, LibraryFile, retVal, objErrors)

        End Select
        'return the value
        ErrorsFound = retVal
        ' LastFolder receives the board file's folder. Only an error-free read updates it and
        ' saves the options.
        If Not ErrorsFound Then
            cwOPTDEF.clsOptions.Instance.LastFolder = IO.Path.GetDirectoryName(BoardFile)
            cwOPTDEF.clsOptions.Instance.Save()
        End If

        ' On a failed read the caller still gets whatever the reader returned, possibly Nothing,
        ' and the form field holds the same value.
        Return objRevisions
    End Function

    ''' <summary>
    ''' Sets NewIDX3ECADPARTNER to CADENCE or MENTOR by scanning the IDX file (an archive's first
    ''' .idx entry) line by line, in lower case.
    ''' </summary>
    Private Sub DetermineECADPartnerFromIDXFile(ByVal BoardFile As String)
        ' The first line that matches a rule decides the partner and ends the scan; blank lines
        ' are skipped.
        Dim idxFile As System.IO.StreamReader = EDMD.EDMDMain.OpenIdxText(BoardFile, Nothing, Nothing)
        Dim lineIn As String = idxFile.ReadLine
        While IsNothing(lineIn) = False
            If lineIn.Length > 0 Then
                lineIn = lineIn.ToLower
                ' Example: a line such as <CreatorSystem>SOLIDWORKS</CreatorSystem> matches both
                ' words once lower-cased. The partner then follows the configured
                ' EDMDExportVersion: CADENCE for 3.0, MENTOR otherwise.
                If lineIn.Contains("creatorsystem") And lineIn.Contains("solidworks") Then
                    If cwOPTDEF.clsOptions.Instance.EDMDExportVersion = EDMD.Namespaces.EDMDSchemaVersion.EDMD30 Then
                        cwOPTDEF.clsOptions.Instance.NewIDX3ECADPARTNER = "CADENCE"
                        Exit While
                    Else
                        cwOPTDEF.clsOptions.Instance.NewIDX3ECADPARTNER = "MENTOR"
                        Exit While
                    End If
                ElseIf lineIn.Contains("cadence") Or lineIn.Contains("allegro") Or lineIn.Contains("orcad") Then
                    cwOPTDEF.clsOptions.Instance.NewIDX3ECADPARTNER = "CADENCE"
                    Exit While
                ElseIf lineIn.Contains("mentor") Or lineIn.Contains("expedition") Or lineIn.Contains("padspro") Then
                    cwOPTDEF.clsOptions.Instance.NewIDX3ECADPARTNER = "MENTOR"
                    Exit While
                End If
            End If
            lineIn = idxFile.ReadLine
        End While

        'close the file 
        idxFile.Close()

        ' When no line matched, the partner keeps its earlier value; MENTOR is filled in only when
        ' that value is Nothing or empty.
        If IsNothing(cwOPTDEF.clsOptions.Instance.NewIDX3ECADPARTNER) Or cwOPTDEF.clsOptions.Instance.NewIDX3ECADPARTNER = "" Then
            'default to mentor
            cwOPTDEF.clsOptions.Instance.NewIDX3ECADPARTNER = "MENTOR"
        End If
        ' The revert flag overrides the scan result and any default, because it is applied last.
        If isRevertMCADChangesBtnClicked Then
            cwOPTDEF.clsOptions.Instance.NewIDX3ECADPARTNER = "CADENCE"
        End If
    End Sub

    ''' <summary>
    ''' Builds one item picked by Node: BD or BO builds the first board, CO builds a component and
    ''' CK builds a component keepout. Cpt is a 1-based index, so Cpt 3 reads element 2.
    ''' </summary>
    Private Sub BuildinCAD(ByVal Node As String, ByVal Cpt As Integer, ByVal Inst As Integer)
        Dim Arg As Boolean
        Dim Arg1 As Byte
        Arg1 = 1
        ' The user's ShowCreation setting is saved here and restored at the end, so forcing it on
        ' during the build does not last.
        Dim originalSetting As Boolean = cwOPTDEF.clsOptions.Instance.ShowCreation

        'force show creation on so that the user can 
        'watch the process.
        cwOPTDEF.clsOptions.Instance.ShowCreation = True

        Select Case Node
            Case "BD", "BO"
                Arg = BuildCADModel(objRevisions.objECAD.Boards(0), False, Arg1, False)
                ShowFeedback(cwLanguage.clsLanguage.langStr(1115, False), 8)
            Case "CO" 'Component Outline
                ' With Cpt 0, nothing is built and Arg stays False, so properties are not shown;
                ' BuildStage is still set to Complete.
                If Cpt > 0 Then
                    Arg = BuildCADModel(objRevisions.objECAD.Boards(0).Components(Cpt - 1), False, Arg1, False)
                    'only update database if successfully built
                    If Arg Then
                        ' Arg is reused, so ShowProperties below runs only when the library check
                        ' also returns True, not merely when the build succeeded.
                        Arg = objDatabase.IsComponentInLibrary(objRevisions.objECAD.Boards(0).Components(Cpt - 1), True, True, False, False, False)
                        If Arg = False Then
                            ShowFeedback(cwLanguage.clsLanguage.langStr(33, objRevisions.objECAD.Boards(0).Components(Cpt - 1).Name, False), 7)
                        End If
                    Else
                        ShowFeedback(cwLanguage.clsLanguage.langStr(55, False), 7)
                    End If
                    ShowFeedback(cwLanguage.clsLanguage.langStr(1115, False), 8)
                End If
            Case "CK" 'Component Keepout
                If Cpt > 0 Then
                    Arg = BuildCADModel(objRevisions.objECAD.Boards(0).CompKeepOuts(Cpt - 1), False, Arg1, False)
                    If Arg = False Then
                        ShowFeedback(cwLanguage.clsLanguage.langStr(56, False), 7)
                    End If
                    ShowFeedback(cwLanguage.clsLanguage.langStr(1115, False), 8)
                End If
        End Select

        If Arg Then
            'if Success then make the linked Properties available
            ShowProperties(False)
        End If
        ' BuildStage becomes Complete whatever the outcome of the build.
        objRevisions.BuildStage = clsECADRevisions.eBuildStage.Complete
        cwOPTDEF.clsOptions.Instance.ShowCreation = originalSetting
    End Sub

    ''' <summary>
    ''' Appends one line to timerFileName, only when IsSwXDotWorks is set and the CAD interface
    ''' reports the log flag as the string 1. The file is opened and closed on each call.
    ''' </summary>
    Public Sub WriteTimerData(ByVal value As String)
        'only active for sw and swx for benchmarking purposes
        If cwOPTDEF.clsOptions.Instance.IsSwXDotWorks And objCADInterface.GetLogFilesFlag = "1" Then 'call to retrieve the LogFiles Flag
            'write the data to file
            Dim streamWriter As IO.StreamWriter
            ' File.AppendText creates the file when it does not yet exist.
            streamWriter = IO.File.AppendText(timerFileName)
            streamWriter.WriteLine(value)
            streamWriter.Close()
        End If
    End Sub

    ''' <summary>
    ''' Returns 1 when the run ends normally, including every early jump to BuildFinished and a
    ''' failed assembly creation, and 0 on an exception. It returns 2 in platform mode with more
    ''' than one revision. On the 2 path, BuildStage stays 1 and mnuSaveText stays disabled until
    ''' UpdateEngineeringReleaseAssembly resets them.
    ''' </summary>
    Private Function ModelCADAssy(ByRef originalPlmID As String) As Integer
        Dim Arg1 As Byte
        Dim sModelName As String
        Dim Arg2 As Boolean
        Dim retVal As Integer

        Try

            ' force to hide all overwrite elements
            objOverwriteForm.OverwriteStatus = 0

            ' BuildStage 1 marks a build in progress; BuildFinished or the Catch block sets it
            ' back to 0.
            objRevisions.BuildStage = 1

            'disable export function until completed
            mnuSaveText.Enabled = False

            'Load UDT to CAD
            ' Check and see if the CAD partner can change this. 
            If cwOPTDEF.clsOptions.Instance.ConstrainGeometry = False And objCADInterface.UseConstrainedSketches() Then
                ' Shows a notice when the options turn geometry constraints off but the CAD
                ' interface still uses constrained sketches.
                ShowMessage(cwLanguage.clsLanguage.langStr(58, ShortAppname) & vbCr & vbCr & cwLanguage.clsLanguage.langStr(59, ShortAppname), vbOKOnly, vbInformation, vbDefaultButton1)
            End If


            'verify that boards are in Objects and have Features
            If objRevisions.objECAD.nBoards > 0 Then
                ' A BuildCADModels result of 3 or 4 skips the rest for boards and components. The
                ' keepout, keepin and outline groups below jump only on 3.
                Arg1 = BuildCADModels(objRevisions.objECAD.Boards)
                If Arg1 = 3 Or Arg1 = 4 Then
                    GoTo BuildFinished
                End If
            End If
            If objRevisions.objECAD.Boards(0).nComponents > 0 Then
                Arg1 = BuildCADModels(objRevisions.objECAD.Boards(0).Components)
                If Arg1 = 3 Or Arg1 = 4 Then
                    GoTo BuildFinished
                End If
            End If
            ' Keepouts, keepins and other outlines are built as separate models only when
            ' KeepoutsAsFeatures is False.
            If cwOPTDEF.clsOptions.Instance.KeepoutsAsFeatures = False Then
                If objRevisions.objECAD.Boards(0).nCompKeepOuts > 0 Then
                    Arg1 = BuildCADModels(objRevisions.objECAD.Boards(0).CompKeepOuts)
                    If Arg1 = 3 Then GoTo BuildFinished
                End If
                If objRevisions.objECAD.Boards(0).nRouteKeepOuts > 0 Then
                    Arg1 = BuildCADModels(objRevisions.objECAD.Boards(0).RouteKeepOuts)
                    If Arg1 = 3 Then GoTo BuildFinished
                End If
                If objRevisions.objECAD.Boards(0).nViaKeepOuts > 0 Then
                    Arg1 = BuildCADModels(objRevisions.objECAD.Boards(0).ViaKeepOuts)
                    If Arg1 = 3 Then GoTo BuildFinished
                End If
                If objRevisions.objECAD.Boards(0).nTraceKeepOuts > 0 Then
                    Arg1 = BuildCADModels(objRevisions.objECAD.Boards(0).TraceKeepOuts)
                    If Arg1 = 3 Then GoTo BuildFinished
                End If
                If objRevisions.objECAD.Boards(0).nTestPKeepOuts > 0 Then
                    Arg1 = BuildCADModels(objRevisions.objECAD.Boards(0).TestPKeepOuts)
                    If Arg1 = 3 Then GoTo BuildFinished
                End If
                If objRevisions.objECAD.Boards(0).nSilkKeepOuts > 0 Then
                    Arg1 = BuildCADModels(objRevisions.objECAD.Boards(0).SilkKeepOuts)
                    If Arg1 = 3 Then GoTo BuildFinished
                End If
                If objRevisions.objECAD.Boards(0).nHoleKeepOuts > 0 Then
                    Arg1 = BuildCADModels(objRevisions.objECAD.Boards(0).HoleKeepOuts)
                    If Arg1 = 3 Then GoTo BuildFinished
                End If
                If objRevisions.objECAD.Boards(0).nSoldermaskKeepOuts > 0 Then
                    Arg1 = BuildCADModels(objRevisions.objECAD.Boards(0).SoldermaskKeepOuts)
                    If Arg1 = 3 Then GoTo BuildFinished
                End If

                'Keepins
                If objRevisions.objECAD.Boards(0).nCompKeepIns > 0 Then
                    Arg1 = BuildCADModels(objRevisions.objECAD.Boards(0).CompKeepIns)
                    If Arg1 = 3 Then GoTo BuildFinished
                End If
                If objRevisions.objECAD.Boards(0).nRouteKeepIns > 0 Then
                    Arg1 = BuildCADModels(objRevisions.objECAD.Boards(0).RouteKeepIns)
                    If Arg1 = 3 Then GoTo BuildFinished
                End If

                'Outlines
                If objRevisions.objECAD.Boards(0).nOtherOutlines > 0 Then
                    Arg1 = BuildCADModels(objRevisions.objECAD.Boards(0).OtherOutlines)
                    If Arg1 = 3 Then GoTo BuildFinished
                End If
            End If

            'create a new assembly file
            ShowFeedback(cwLanguage.clsLanguage.langStr(2, False), 2)
            FormOnTop(True) 'used to keep dialog on top of SWX
            'build file name and strip out invalid chars

            If objRevisions.ECADFilePath <> "" Then
                If objRevisions.BoardName = "" Then
                    sModelName = RemoveInvalidChars(IO.Path.GetFileNameWithoutExtension(objRevisions.ECADFilePath))
                Else
                    sModelName = RemoveInvalidChars(objRevisions.BoardName)
                End If
            Else
                sModelName = RemoveInvalidChars(objRevisions.BoardName)
            End If

            If cwOPTDEF.clsOptions.Instance.IsSwXDotWorks Or cwOPTDEF.clsOptions.Instance.Is3DEXPConnector Then
                ' In platform state 1 with an engineering release assembly ID, the assembly is
                ' downloaded by originalPlmID into assyFilePath and opened instead of created.
                If cwOPTDEF.clsOptions.Instance.SW3DExperienceState = 1 AndAlso
                    Not String.IsNullOrEmpty(objRevisions.EngReleaseAssemID) Then
                    Dim assyFilePath As String = ""
                    clsSWFunc.Instance().DownloadFileFromPlatform(originalPlmID, assyFilePath)
                    Arg2 = objCADInterface.OpenAssemblyDocument(assyFilePath)
                Else
                    Arg2 = objCADInterface.CreateCADAssembly(sModelName & cwOPTDEF.clsOptions.Instance.CADAssyExt)
                End If
            Else
                Arg2 = objCADInterface.CreateCADAssembly(sModelName & cwOPTDEF.clsOptions.Instance.CADAssyExt)
            End If

            FormOnTop(False)

            'if file created add the boards and components
            'otherwise display message and exit
            If Arg2 = False Then
                ShowFeedback(cwLanguage.clsLanguage.langStr(3, False), 7)
            Else
                ' Platform state and component table name are read again before the check, so the
                ' test below uses fresh values rather than those seen at creation.
                clsSWFunc.Instance().GetSW3DExperienceState()
                clsSWFunc.Instance().GetComponentTableName()
                If (cwOPTDEF.clsOptions.Instance.IsSwXDotWorks Or cwOPTDEF.clsOptions.Instance.Is3DEXPConnector) And cwOPTDEF.clsOptions.Instance.SW3DExperienceState = 1 And objRevisions.nRevisions > 1 Then
                    ' This Return inside the Try skips BuildFinished, so the revision status,
                    ' BuildStage and the export menu are left for
                    ' UpdateEngineeringReleaseAssembly.
                    Return 2
                Else
                    ' Notes are added and the assembly is saved only when components were added
                    ' successfully.
                    Arg2 = AddComponentsToAssembly()
                    If Arg2 = True Then
                        ShowFeedback(cwLanguage.clsLanguage.langStr(60, False), 0)

                        If objRevisions.objECAD.Boards(0).nNotes > 0 Then
                            Arg2 = AddNotesToAssembly()
                            If Arg2 = True Then
                                ShowFeedback(cwLanguage.clsLanguage.langStr(61, False), 12)
                            Else
                                ShowFeedback(cwLanguage.clsLanguage.langStr(62, False), 7)
                            End If
                        End If
                        SaveBoardAssembly(sModelName & cwOPTDEF.clsOptions.Instance.CADAssyExt)
                    End If
                End If
            End If

BuildFinished:
            ' Reached by normal fall-through as well as by the jumps, so the cleanup runs even
            ' when assembly creation failed.
            If objRevisions Is Nothing = False Then
                objRevisions.BuildStage = 0
                objRevisions.Revisions(0).SetRevisionStatus(clsRevision.RevisionStatus.CADCurrent, True, False)
                ' Arg1 holds the last BuildCADModels result, and it is 0 when no build group ran.
                If Arg1 = 4 Then 'aborted from build file missing, could display here
                    ShowFeedback(cwLanguage.clsLanguage.langStr(1115, False), 37)
                Else
                    ShowFeedback(cwLanguage.clsLanguage.langStr(1115, False), 8)
                End If
            End If
            'reenable the export function
            mnuSaveText.Enabled = True

            retVal = 1

        Catch ex As Exception
            If objRevisions Is Nothing = False Then
                objRevisions.BuildStage = 0
            End If
            mnuSaveText.Enabled = True
            ShowFeedback(ex.Message, 7)
            retVal = 0
        End Try

        Return retVal
    End Function

    ''' <summary>
    ''' Finishes the platform path that ModelCADAssy left with a return of 2. When that path's
    ''' condition does not hold, it returns at once; every path returns True.
    ''' </summary>
    Public Function UpdateEngineeringReleaseAssembly() As Boolean

        clsSWFunc.Instance().GetSW3DExperienceState()
        clsSWFunc.Instance().GetComponentTableName()
        ' The same condition that ModelCADAssy tests before returning 2.
        If Not ((cwOPTDEF.clsOptions.Instance.IsSwXDotWorks Or cwOPTDEF.clsOptions.Instance.Is3DEXPConnector) And
                 cwOPTDEF.clsOptions.Instance.SW3DExperienceState = 1 And objRevisions.nRevisions > 1) Then
            Return True

        End If
        Dim success As Boolean = AddComponentsToAssembly()
        If success = True Then
            ShowFeedback(cwLanguage.clsLanguage.langStr(60, False), 0)

            If objRevisions.objECAD.Boards(0).nNotes > 0 Then
                success = AddNotesToAssembly()
                If success = True Then
                    ShowFeedback(cwLanguage.clsLanguage.langStr(61, False), 12)
                Else
                    ShowFeedback(cwLanguage.clsLanguage.langStr(62, False), 7)
                End If
            End If
            'build file name and strip out invalid chars
            Dim sModelName As String
            If objRevisions.ECADFilePath <> "" Then
                If objRevisions.BoardName = "" Then
                    sModelName = RemoveInvalidChars(IO.Path.GetFileNameWithoutExtension(objRevisions.ECADFilePath))
                Else
                    sModelName = RemoveInvalidChars(objRevisions.BoardName)
                End If
            Else
                sModelName = RemoveInvalidChars(objRevisions.BoardName)
            End If
            SaveBoardAssembly(sModelName & cwOPTDEF.clsOptions.Instance.CADAssyExt)
        End If

        ' After success with UseEDMD, a last change file without MCAD_ is synced back to ECAD.
        ' Otherwise the last revision is marked Resolved, its window is refreshed and a message is
        ' shown.
        If success = True And cwOPTDEF.clsOptions.Instance.UseEDMD = True Then
            If IsNothing(objRevisions) = False Then
                If objRevisions.Revisions(objRevisions.nRevisions - 1).EDMDChangeFile.Contains("MCAD_") = False Then
                    'if nothings changed, we don't want to re-export the last version to keep the change file  
                    SyncToECAD(True) 'Write the CWUDT back to xml and optionally send it to ECAD
                Else
                    'Update status of the revision to the latest
                    objRevisions.Revisions(objRevisions.nRevisions - 1).SetRevisionStatus(clsRevision.RevisionStatus.Resolved, False, False)
                    GetChildWindowFromBoardName(objRevisions.BoardName).DisplayData(False)
                    MessageBox.Show(cwLanguage.clsLanguage.langStr(1341), Me.Appname, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                ' In SwXDotWorks mode with platform state 1, the pending task is completed once
                ' and its flag cleared; in other states both flags are cleared.
                If (cwOPTDEF.clsOptions.Instance.IsSwXDotWorks) Then
                    If (cwOPTDEF.clsOptions.Instance.SW3DExperienceState = 1) Then
                        'Update current task state
                        If updateTaskAfterBuildModel AndAlso Not IsNothing(platformClient) Then
                            platformClient.MarkTaskAsComplete()
                            updateTaskAfterBuildModel = False
                        End If
                    Else
                        'Disable the Revert & Accept changes if 3DEXPERIENCE is disabled
                        updateTaskAfterBuildModel = False
                        changeAccepted = False
                    End If
                End If
                objChildForm.DisplayData(True)
            End If
        End If

        ' Built models are saved to the platform only when components were added.
        If success Then SaveBuiltModelsOnPlatform()

        If Not objRevisions Is Nothing Then
            ' False converts to 0, the same reset value ModelCADAssy uses after a build.
            objRevisions.BuildStage = False
            objRevisions.Revisions(0).SetRevisionStatus(clsRevision.RevisionStatus.CADCurrent, True, False)
            ShowFeedback(cwLanguage.clsLanguage.langStr(1115, False), 8)
        End If
        'reenable the export function
        mnuSaveText.Enabled = True
        Return True
    End Function

    ''' <summary>
    ''' Saves the active document under AssyModelsPath plus assemName and records the path in
    ''' cadPathList, only in platform mode; other modes save nothing here.
    ''' </summary>
    Public Function SaveBoardAssembly(ByRef assemName As String)
        'save the current assembly and add it to the array
        If (cwOPTDEF.clsOptions.Instance.IsSwXDotWorks Or cwOPTDEF.clsOptions.Instance.Is3DEXPConnector) And cwOPTDEF.clsOptions.Instance.SW3DExperienceState = 1 Then
            Dim modelname As String = cwOPTDEF.clsLocalOptions.Instance.AssyModelsPath & assemName
            If modelname.Trim <> "" Then
                objCADInterface.SaveActivePartDoc(modelname, False, "", False)
                Me.cadPathList.Add(modelname)
            End If
        End If
    End Function

    ''' <summary>
    ''' Passes the model and plmId to the database with an empty third argument.
    ''' </summary>
    Public Function AddModelTo3DXBOARDSTable(ByRef ModelIn As clsBaseComponent, ByRef plmId As String)
        objDatabase.AddBoardComponent(ModelIn, plmId, "")
    End Function

#End Region

#Region "MenuRibbon Events"
#End Region

End Class
