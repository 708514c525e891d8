' Collects the loaded ECAD data's boards, components and keep-in/keep-out outlines whose model
' files exist on disk into one array and hands it to the CAD interface for insertion into the
' assembly, and separately adds board notes as annotations. When the 3DEXPERIENCE options are on,
' each board, component and some keep-in/keep-out kinds first have their CADPath resolved through
' the document database and, where needed, downloaded from the platform. Path resolution must run
' before the existence test, because it can rewrite CADPath. A shared counter k advances once per
' examined item against maxcount to drive the progress bar and the count label.
Imports System.IO
Imports cwOPTDEF
Imports cwLanguage
Imports swCADFunc

Partial Public Class frmCWMain
    Inherits DevComponents.DotNetBar.Office2007RibbonForm

#Region "should be called iff a file board is loaded"
    ''' <summary>
    ''' Returns True when nothing could be collected, otherwise whatever
    ''' objCADInterface.AddComponentsToAssembly returns. Each candidate goes through three outcomes:
    ''' its file exists and it is added to comps, its CADPath is empty and a message is shown, or
    ''' its file is missing and a different message naming it is shown.
    ''' </summary>
    Private Function AddComponentsToAssembly() As Boolean
        Dim i As Integer
        ' Stays Nothing until the first item is accepted, which is how the end of the method tells
        ' "nothing to insert" apart from a real set.
        Dim comps() As cwUDTDEF.clsBaseComponent = Nothing
        ' Number of entries collected so far, and so the index the next accepted item is written
        ' to.
        Dim j As Integer = 0
        ' Progress position; it advances for every item looked at, including filtered-out or
        ' skipped ones, so it tracks items examined rather than items added.
        Dim k As Integer = 0
        Dim maxcount As Integer = 0

        ' Adds the board count to the item counts of board 0 only. For example, 1 board, 20
        ' components and 3 route keep-outs with all other counts zero gives 24, so the label
        ' starts as " 0/24".
        maxcount = objRevisions.objECAD.nBoards + _
                   objRevisions.objECAD.Boards(0).nComponents + _
                   objRevisions.objECAD.Boards(0).nCompKeepOuts + _
                   objRevisions.objECAD.Boards(0).nRouteKeepOuts + _
                   objRevisions.objECAD.Boards(0).nRouteKeepIns + _
                   objRevisions.objECAD.Boards(0).nCompKeepIns + _
                   objRevisions.objECAD.Boards(0).nViaKeepOuts + _
                   objRevisions.objECAD.Boards(0).nTraceKeepOuts + _
                   objRevisions.objECAD.Boards(0).nTestPKeepOuts + _
                   objRevisions.objECAD.Boards(0).nSilkKeepOuts + _
                   objRevisions.objECAD.Boards(0).nHoleKeepOuts + _
                   objRevisions.objECAD.Boards(0).nOtherOutlines + _
                   objRevisions.objECAD.Boards(0).nSoldermaskKeepOuts


        lblCount.Text = " 0/" & (maxcount)
        'add boards
        For i = 0 To objRevisions.objECAD.nBoards - 1
            ' Filtered-out boards are not added and produce no message, but k still advances below
            ' so the progress bar stays in step.
            If Not objRevisions.objECAD.Boards(i).IsFilteredOut Then
                'Get new file path if using 3DExperience
                If (clsOptions.Instance.IsSwXDotWorks = True) Or (clsOptions.Instance.Is3DEXPConnector = True) Then
                    Dim strFilePath As String = ""
                    Dim strPLMID As String = ""
                    ' Boards are queried by their file name without extension and with True as the
                    ' last argument, while components below keep the extension and pass False.
                    Dim strDocName As String = System.IO.Path.GetFileNameWithoutExtension(objRevisions.objECAD.Boards(i).CADPath) 'remove file extension for database query

                    ' Both strings start empty and are read afterwards as the document's PLMID and
                    ' cache path; if they stay empty, no download or path change happens.
                    objDatabase.GetPLMIDForDocument(strDocName, strPLMID, True)
                    objDatabase.GetCachePathForDocument(strDocName, strFilePath, True)
                    ' Only in the State3DX state is anything downloaded; in other states the
                    ' lookups run but CADPath is left as loaded.
                    If clsOptions.Instance.SW3DExperienceState = eCWSW3DExperienceState.State3DX Then
                        ' An empty PLMID or the value "Temp" means the cached local file is used
                        ' as is.
                        If (strPLMID <> "") And (strPLMID <> "Temp") Then
                            'Only download files if PLMID is valid for board - if PLMID of Board is empty or Temp, use local file stored in cache
                            'Download the latest version of the file from the server
                            clsSWFunc.Instance.DownloadFileFromPlatform(strPLMID, strFilePath)
                            ' CADPath is replaced only by a non-blank path, so a blank result
                            ' keeps the original path for the existence test below.
                            If strFilePath.Trim <> "" Then
                                objRevisions.objECAD.Boards(i).CADPath = strFilePath
                                'Update the path of the board in the table
                                objCADInterface.AddNewPathTo3DXTable(strPLMID, strFilePath, True)
                            End If
                        End If
                    End If
                End If


                ' Tests the path after any 3DEXPERIENCE rewrite, so a freshly downloaded file
                ' counts as existing.
                If My.Computer.FileSystem.FileExists(objRevisions.objECAD.Boards(i).CADPath) Then
                    ' Grows the array by one slot per accepted item while keeping earlier entries;
                    ' after the loops comps holds exactly j items.
                    ReDim Preserve comps(j)
                    comps(j) = objRevisions.objECAD.Boards(i)
                    j += 1

                    'add only existing components
                ElseIf (objRevisions.objECAD.Boards(i).CADPath) = "" Then
                    ShowFeedback(clsLanguage.langStr(138, False), 0)
                Else
                    ShowFeedback(clsLanguage.langStr(139, objRevisions.objECAD.Boards(i).CADPath, False), 7)
                End If
            End If
            ' Runs whether or not the board was filtered out or accepted.
            k += 1
            ProgressBarValue(k, maxcount)
        Next

        'add components
        'UPGRADE_WARNING: Lower bound of collection objRevisions.objECAD.Boards(0).Components has changed from 1 to 0. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="0F1C9BE9-D664-4B23-A3F5-C36FB58169AF"'
        For i = 0 To objRevisions.objECAD.Boards(0).nComponents - 1
            ' Components of zero height are skipped unless the ZeroHeightComponents option is on;
            ' skipped ones still advance the progress count below.
            If (objRevisions.objECAD.Boards(0).Components(i).Height <> 0) Or (clsOptions.Instance.ZeroHeightComponents = True) Then
                If Not objRevisions.objECAD.Boards(0).Components(i).IsFilteredOut Then
                    'Get new file path if using 3DExperience
                    If (clsOptions.Instance.IsSwXDotWorks = True) Or (clsOptions.Instance.Is3DEXPConnector = True) Then
                        Dim strFilePath As String = ""
                        Dim strPLMID As String = ""
                        ' Components keep the file extension for the database query and pass False
                        ' where boards pass True.
                        Dim strDocName As String = System.IO.Path.GetFileName(objRevisions.objECAD.Boards(0).Components(i).CADPath)

                        objDatabase.GetPLMIDForDocument(strDocName, strPLMID, False)
                        objDatabase.GetCachePathForDocument(strDocName, strFilePath, False)
                        If clsOptions.Instance.SW3DExperienceState = eCWSW3DExperienceState.State3DX Then
                            If (strPLMID <> "") And (strPLMID <> "Temp") Then
                                'Only download files if PLMID is valid for board - if PLMID of Board is empty or Temp, use local file stored in cache
                                'Download the latest version of the file from the server
                                clsSWFunc.Instance.DownloadFileFromPlatform(strPLMID, strFilePath)
                                If strFilePath.Trim <> "" Then
                                    objRevisions.objECAD.Boards(0).Components(i).CADPath = strFilePath
                                    'Update the path of the component in the table 
                                    objCADInterface.AddNewPathTo3DXTable(strPLMID, strFilePath, False)
                                End If
                            End If
                        End If
                    End If

                    ' Same three-way outcome as for boards: accepted, empty-path message, or
                    ' missing-file message.
                    If My.Computer.FileSystem.FileExists(objRevisions.objECAD.Boards(0).Components(i).CADPath) Then
                        ReDim Preserve comps(j)
                        comps(j) = objRevisions.objECAD.Boards(0).Components(i)
                        j += 1

                        'add only existing components
                    ElseIf objRevisions.objECAD.Boards(0).Components(i).CADPath = "" Then
                        ShowFeedback(clsLanguage.langStr(140, objRevisions.objECAD.Boards(0).Components(i).Name, False), 0)
                    Else
                        ' In 3DEXPERIENCE modes only the file name is shown in the message, e.g. a
                        ' path ending in "\Parts\R1.SLDPRT" is reported as "R1.SLDPRT"; otherwise
                        ' the full path is shown.
                        Dim msg As String = objRevisions.objECAD.Boards(0).Components(i).CADPath

                        If clsOptions.Instance.IsSwXDotWorks Or clsOptions.Instance.Is3DEXPConnector Then
                            msg = System.IO.Path.GetFileName(msg)
                        End If

                        ShowFeedback(clsLanguage.langStr(141, objRevisions.objECAD.Boards(0).Components(i).Name, msg, False), 7)
                    End If
                End If
            End If

            ' Advances for every component, including zero-height and filtered-out ones.
            k += 1
            ProgressBarValue(k, maxcount)
        Next
        'add keepOuts

        'UPGRADE_WARNING: Lower bound of collection objRevisions.objECAD.Boards(0).KeepOuts has changed from 1 to 0. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="0F1C9BE9-D664-4B23-A3F5-C36FB58169AF"'
        If clsOptions.Instance.KeepoutsAsFeatures = False Then
            ' None of the keep-in/keep-out loops run when KeepoutsAsFeatures is on; k then stops
            ' short of maxcount and the call after the loops completes the bar.
            For i = 0 To objRevisions.objECAD.Boards(0).nRouteKeepIns - 1
                ' Route keep-ins get no 3DEXPERIENCE path resolution; their CADPath is tested as
                ' loaded.
                If Not objRevisions.objECAD.Boards(0).RouteKeepIns(i).IsFilteredOut Then
                    If My.Computer.FileSystem.FileExists(objRevisions.objECAD.Boards(0).RouteKeepIns(i).CADPath) Then
                        ReDim Preserve comps(j)
                        comps(j) = objRevisions.objECAD.Boards(0).RouteKeepIns(i)
                        j += 1

                        'add only existing components
                    ElseIf objRevisions.objECAD.Boards(0).RouteKeepIns(i).CADPath = "" Then
                        ShowFeedback(clsLanguage.langStr(140, objRevisions.objECAD.Boards(0).RouteKeepIns(i).Name, False), 0)
                    Else
                        ShowFeedback(clsLanguage.langStr(142, objRevisions.objECAD.Boards(0).RouteKeepIns(i).Name, objRevisions.objECAD.Boards(0).RouteKeepIns(i).CADPath, False), 7)
                    End If
                End If
                k += 1
                ProgressBarValue(k, maxcount)
            Next

            ' Component keep-ins, route keep-outs and component keep-outs are the keep-in/keep-out
            ' kinds that go through database path resolution.
            For i = 0 To objRevisions.objECAD.Boards(0).nCompKeepIns - 1
                If Not objRevisions.objECAD.Boards(0).CompKeepIns(i).IsFilteredOut Then
                    'Get new file path if using 3DExperience
                    If (clsOptions.Instance.IsSwXDotWorks = True) Or (clsOptions.Instance.Is3DEXPConnector = True) Then
                        Dim strFilePath As String = ""
                        Dim strPLMID As String = ""
                        ' These are looked up by Name rather than by CADPath, with True as the
                        ' last argument as for boards.
                        Dim strDocName As String = System.IO.Path.GetFileNameWithoutExtension(objRevisions.objECAD.Boards(0).CompKeepIns(i).Name) 'remove file extension for database query since we are calling a component, SW.SLDPRT is stored as SW

                        objDatabase.GetPLMIDForDocument(strDocName, strPLMID, True)
                        objDatabase.GetCachePathForDocument(strDocName, strFilePath, True)

                        ' Unlike boards and components, this download does not depend on the
                        ' State3DX state or on the PLMID value; it happens whenever a cache path
                        ' came back and no file is at it yet.
                        If strFilePath IsNot Nothing Then
                            If Not My.Computer.FileSystem.FileExists(strFilePath) Then
                                clsSWFunc.Instance.DownloadFileFromPlatform(strPLMID, strFilePath)
                                ' CADPath is set to the cache path even if the download left no
                                ' file there, so the existence test below then reports it as
                                ' missing rather than using the old path.
                                objRevisions.objECAD.Boards(0).CompKeepIns(i).CADPath = strFilePath
                            End If
                        End If
                    End If

                    If My.Computer.FileSystem.FileExists(objRevisions.objECAD.Boards(0).CompKeepIns(i).CADPath) Then
                        ReDim Preserve comps(j)
                        comps(j) = objRevisions.objECAD.Boards(0).CompKeepIns(i)
                        j += 1

                        'add only existing components
                    ElseIf objRevisions.objECAD.Boards(0).CompKeepIns(i).CADPath = "" Then
                        ShowFeedback(clsLanguage.langStr(140, objRevisions.objECAD.Boards(0).CompKeepIns(i).Name, False), 0)
                    Else
                        ShowFeedback(clsLanguage.langStr(143, objRevisions.objECAD.Boards(0).CompKeepIns(i).Name, objRevisions.objECAD.Boards(0).CompKeepIns(i).CADPath, False), 7)
                    End If
                End If
                k += 1
                ProgressBarValue(k, maxcount)
            Next

            ' Same resolution pattern as component keep-ins: query by Name without extension,
            ' download when the cached file is absent, then test the rewritten path.
            For i = 0 To objRevisions.objECAD.Boards(0).nRouteKeepOuts - 1
                If Not objRevisions.objECAD.Boards(0).RouteKeepOuts(i).IsFilteredOut Then
                    'Get new file path if using 3DExperience
                    If (clsOptions.Instance.IsSwXDotWorks = True) Or (clsOptions.Instance.Is3DEXPConnector = True) Then
                        Dim strFilePath As String = ""
                        Dim strPLMID As String = ""
                        Dim strDocName As String = System.IO.Path.GetFileNameWithoutExtension(objRevisions.objECAD.Boards(0).RouteKeepOuts(i).Name) 'remove file extension for database query since we are calling a component, SW.SLDPRT is stored as SW


                        objDatabase.GetPLMIDForDocument(strDocName, strPLMID, True)
                        objDatabase.GetCachePathForDocument(strDocName, strFilePath, True)

                        ' Download and path rewrite happen only when the cached file does not
                        ' already exist; an existing cached file leaves CADPath unchanged.
                        If strFilePath IsNot Nothing Then
                            If Not My.Computer.FileSystem.FileExists(strFilePath) Then
                                clsSWFunc.Instance.DownloadFileFromPlatform(strPLMID, strFilePath)
                                objRevisions.objECAD.Boards(0).RouteKeepOuts(i).CADPath = strFilePath
                            End If
                        End If
                    End If


                    If My.Computer.FileSystem.FileExists(objRevisions.objECAD.Boards(0).RouteKeepOuts(i).CADPath) Then
                        ReDim Preserve comps(j)
                        comps(j) = objRevisions.objECAD.Boards(0).RouteKeepOuts(i)
                        j += 1

                        'add only existing components
                    ElseIf objRevisions.objECAD.Boards(0).RouteKeepOuts(i).CADPath = "" Then
                        ShowFeedback(clsLanguage.langStr(140, objRevisions.objECAD.Boards(0).RouteKeepOuts(i).Name, False), 0)
                    Else
                        ShowFeedback(clsLanguage.langStr(144, objRevisions.objECAD.Boards(0).RouteKeepOuts(i).Name, objRevisions.objECAD.Boards(0).RouteKeepOuts(i).CADPath, False), 7)
                    End If
                End If
                k += 1
                ProgressBarValue(k, maxcount)
            Next

            ' Same resolution pattern as the two loops above, applied to component keep-outs.
            For i = 0 To objRevisions.objECAD.Boards(0).nCompKeepOuts - 1
                If Not objRevisions.objECAD.Boards(0).CompKeepOuts(i).IsFilteredOut Then
                    'Get new file path if using 3DExperience
                    If (clsOptions.Instance.IsSwXDotWorks = True) Or (clsOptions.Instance.Is3DEXPConnector = True) Then
                        Dim strFilePath As String = ""
                        Dim strPLMID As String = ""
                        Dim strDocName As String = System.IO.Path.GetFileNameWithoutExtension(objRevisions.objECAD.Boards(0).CompKeepOuts(i).Name) 'remove file extension for database query since we are calling a component, SW.SLDPRT is stored as SW

                        objDatabase.GetPLMIDForDocument(strDocName, strPLMID, True)
                        objDatabase.GetCachePathForDocument(strDocName, strFilePath, True)

                        ' As above, CADPath is overwritten with the cache path only when the file
                        ' was absent before the download.
                        If strFilePath IsNot Nothing Then
                            If Not My.Computer.FileSystem.FileExists(strFilePath) Then
                                clsSWFunc.Instance.DownloadFileFromPlatform(strPLMID, strFilePath)
                                objRevisions.objECAD.Boards(0).CompKeepOuts(i).CADPath = strFilePath
                            End If
                        End If
                    End If

                    If My.Computer.FileSystem.FileExists(objRevisions.objECAD.Boards(0).CompKeepOuts(i).CADPath) Then
                        ReDim Preserve comps(j)
                        comps(j) = objRevisions.objECAD.Boards(0).CompKeepOuts(i)
                        j += 1

                        'add only existing components
                    ElseIf objRevisions.objECAD.Boards(0).CompKeepOuts(i).CADPath = "" Then
                        ShowFeedback(clsLanguage.langStr(140, objRevisions.objECAD.Boards(0).CompKeepOuts(i).Name, False), 0)
                    Else
                        ShowFeedback(clsLanguage.langStr(145, objRevisions.objECAD.Boards(0).CompKeepOuts(i).Name, objRevisions.objECAD.Boards(0).CompKeepOuts(i).CADPath, False), 7)
                    End If
                End If
                k += 1
                ProgressBarValue(k, maxcount)
            Next

            ' Via keep-outs and the loops after it (trace, test point, silk, hole, other outlines,
            ' soldermask) use CADPath as loaded, with no database lookup or download.
            For i = 0 To objRevisions.objECAD.Boards(0).nViaKeepOuts - 1
                If Not objRevisions.objECAD.Boards(0).ViaKeepOuts(i).IsFilteredOut Then
                    ' Only an existing file is accepted; an empty path and a missing file each
                    ' give their own message.
                    If My.Computer.FileSystem.FileExists(objRevisions.objECAD.Boards(0).ViaKeepOuts(i).CADPath) Then
                        ReDim Preserve comps(j)
                        comps(j) = objRevisions.objECAD.Boards(0).ViaKeepOuts(i)
                        j += 1

                        'add only existing components
                    ElseIf objRevisions.objECAD.Boards(0).ViaKeepOuts(i).CADPath = "" Then
                        ShowFeedback(clsLanguage.langStr(140, objRevisions.objECAD.Boards(0).ViaKeepOuts(i).Name, False), 0)
                    Else
                        ShowFeedback(clsLanguage.langStr(146, objRevisions.objECAD.Boards(0).ViaKeepOuts(i).Name, objRevisions.objECAD.Boards(0).ViaKeepOuts(i).CADPath, False), 7)
                    End If
                End If
                k += 1
                ProgressBarValue(k, maxcount)
            Next

            ' Trace keep-outs follow the plain pattern: filter check, existence test, message,
            ' progress step.
            For i = 0 To objRevisions.objECAD.Boards(0).nTraceKeepOuts - 1
                If Not objRevisions.objECAD.Boards(0).TraceKeepOuts(i).IsFilteredOut Then
                    If My.Computer.FileSystem.FileExists(objRevisions.objECAD.Boards(0).TraceKeepOuts(i).CADPath) Then
                        ReDim Preserve comps(j)
                        comps(j) = objRevisions.objECAD.Boards(0).TraceKeepOuts(i)
                        j += 1

                        'add only existing components
                    ElseIf objRevisions.objECAD.Boards(0).TraceKeepOuts(i).CADPath = "" Then
                        ShowFeedback(clsLanguage.langStr(140, objRevisions.objECAD.Boards(0).TraceKeepOuts(i).Name, False), 0)
                    Else
                        ShowFeedback(clsLanguage.langStr(147, objRevisions.objECAD.Boards(0).TraceKeepOuts(i).Name, objRevisions.objECAD.Boards(0).TraceKeepOuts(i).CADPath, False), 7)
                    End If
                End If
                k += 1
                ProgressBarValue(k, maxcount)
            Next

            ' Test-point keep-outs follow the same plain pattern.
            For i = 0 To objRevisions.objECAD.Boards(0).nTestPKeepOuts - 1
                If Not objRevisions.objECAD.Boards(0).TestPKeepOuts(i).IsFilteredOut Then
                    If My.Computer.FileSystem.FileExists(objRevisions.objECAD.Boards(0).TestPKeepOuts(i).CADPath) Then
                        ReDim Preserve comps(j)
                        comps(j) = objRevisions.objECAD.Boards(0).TestPKeepOuts(i)
                        j += 1

                        'add only existing components
                    ElseIf objRevisions.objECAD.Boards(0).TestPKeepOuts(i).CADPath = "" Then
                        ShowFeedback(clsLanguage.langStr(140, objRevisions.objECAD.Boards(0).TestPKeepOuts(i).Name, False), 0)
                    Else
                        ShowFeedback(clsLanguage.langStr(148, objRevisions.objECAD.Boards(0).TestPKeepOuts(i).Name, objRevisions.objECAD.Boards(0).TestPKeepOuts(i).CADPath, False), 7)
                    End If
                End If
                k += 1
                ProgressBarValue(k, maxcount)
            Next

            ' Silk keep-outs follow the same plain pattern.
            For i = 0 To objRevisions.objECAD.Boards(0).nSilkKeepOuts - 1
                If Not objRevisions.objECAD.Boards(0).SilkKeepOuts(i).IsFilteredOut Then
                    If My.Computer.FileSystem.FileExists(objRevisions.objECAD.Boards(0).SilkKeepOuts(i).CADPath) Then
                        ReDim Preserve comps(j)
                        comps(j) = objRevisions.objECAD.Boards(0).SilkKeepOuts(i)
                        j += 1

                        'add only existing components
                    ElseIf objRevisions.objECAD.Boards(0).SilkKeepOuts(i).CADPath = "" Then
                        ShowFeedback(clsLanguage.langStr(140, objRevisions.objECAD.Boards(0).SilkKeepOuts(i).Name, False), 0)
                    Else
                        ShowFeedback(clsLanguage.langStr(149, objRevisions.objECAD.Boards(0).SilkKeepOuts(i).Name, objRevisions.objECAD.Boards(0).SilkKeepOuts(i).CADPath, False), 7)
                    End If
                End If
                k += 1
                ProgressBarValue(k, maxcount)
            Next

            ' Hole keep-outs follow the same plain pattern.
            For i = 0 To objRevisions.objECAD.Boards(0).nHoleKeepOuts - 1
                If Not objRevisions.objECAD.Boards(0).HoleKeepOuts(i).IsFilteredOut Then
                    If My.Computer.FileSystem.FileExists(objRevisions.objECAD.Boards(0).HoleKeepOuts(i).CADPath) Then
                        ReDim Preserve comps(j)
                        comps(j) = objRevisions.objECAD.Boards(0).HoleKeepOuts(i)
                        j += 1

                        'add only existing components
                    ElseIf objRevisions.objECAD.Boards(0).HoleKeepOuts(i).CADPath = "" Then
                        ShowFeedback(clsLanguage.langStr(140, objRevisions.objECAD.Boards(0).HoleKeepOuts(i).Name, False), 0)
                    Else
                        ShowFeedback(clsLanguage.langStr(150, objRevisions.objECAD.Boards(0).HoleKeepOuts(i).Name, objRevisions.objECAD.Boards(0).HoleKeepOuts(i).CADPath, False), 7)
                    End If
                End If
                k += 1
                ProgressBarValue(k, maxcount)
            Next

            ' Other outlines follow the same plain pattern.
            For i = 0 To objRevisions.objECAD.Boards(0).nOtherOutlines - 1
                If Not objRevisions.objECAD.Boards(0).OtherOutlines(i).IsFilteredOut Then
                    If My.Computer.FileSystem.FileExists(objRevisions.objECAD.Boards(0).OtherOutlines(i).CADPath) Then
                        ReDim Preserve comps(j)
                        comps(j) = objRevisions.objECAD.Boards(0).OtherOutlines(i)
                        j += 1

                        'add only existing components
                    ElseIf objRevisions.objECAD.Boards(0).OtherOutlines(i).CADPath = "" Then
                        ShowFeedback(clsLanguage.langStr(140, objRevisions.objECAD.Boards(0).OtherOutlines(i).Name, False), 0)
                    Else
                        ShowFeedback(clsLanguage.langStr(151, objRevisions.objECAD.Boards(0).OtherOutlines(i).Name, objRevisions.objECAD.Boards(0).OtherOutlines(i).CADPath, False), 7)
                    End If
                End If
                k += 1
                ProgressBarValue(k, maxcount)
            Next

            ' Soldermask keep-outs follow the same plain pattern and are the last kind counted in
            ' maxcount.
            For i = 0 To objRevisions.objECAD.Boards(0).nSoldermaskKeepOuts - 1
                If Not objRevisions.objECAD.Boards(0).SoldermaskKeepOuts(i).IsFilteredOut Then
                    If My.Computer.FileSystem.FileExists(objRevisions.objECAD.Boards(0).SoldermaskKeepOuts(i).CADPath) Then
                        ReDim Preserve comps(j)
                        comps(j) = objRevisions.objECAD.Boards(0).SoldermaskKeepOuts(i)
                        j += 1

                        'add only existing components
                    ElseIf objRevisions.objECAD.Boards(0).SoldermaskKeepOuts(i).CADPath = "" Then
                        ShowFeedback(clsLanguage.langStr(140, objRevisions.objECAD.Boards(0).SoldermaskKeepOuts(i).Name, False), 0)
                    Else
                        ShowFeedback(clsLanguage.langStr(148, objRevisions.objECAD.Boards(0).SoldermaskKeepOuts(i).Name, objRevisions.objECAD.Boards(0).SoldermaskKeepOuts(i).CADPath, False), 7)
                    End If
                End If
                k += 1
                ProgressBarValue(k, maxcount)
            Next
        End If
        ' Forces the bar to full, which matters when keep-outs were skipped or when maxcount
        ' counts items that no loop stepped through.
        ProgressBarValue(maxcount, maxcount)

        If comps IsNot Nothing Then
            ' Picks the status message from two options: FixComponents with a positive
            ' FeatureTreeName, not FixComponents with a positive FeatureTreeName, FixComponents
            ' with a negative FeatureTreeName (positive values are already taken), and every other
            ' case, such as FeatureTreeName 0.
            If clsOptions.Instance.FixComponents = True And clsOptions.Instance.FeatureTreeName > 0 Then
                ShowFeedback(clsLanguage.langStr(40, False), 1)
            ElseIf clsOptions.Instance.FixComponents = False And clsOptions.Instance.FeatureTreeName > 0 Then
                ShowFeedback(clsLanguage.langStr(41, False), 1)
            ElseIf clsOptions.Instance.FixComponents = True And clsOptions.Instance.FeatureTreeName <> 0 Then
                ShowFeedback(clsLanguage.langStr(42, False), 1)
            Else
                ShowFeedback(clsLanguage.langStr(6, False), 1)
            End If

            ' Brings the form to the front before the CAD interface starts inserting.
            Call FormOnTop(True)

            ' Treated as imported CAD only when the ECAD file path ends in ".idx" in any letter
            ' case, e.g. "board.IDX".
            Dim isUsingImportedCAD As Boolean = False
            If objRevisions.ECADFilePath.EndsWith(".idx", StringComparison.InvariantCultureIgnoreCase) Then isUsingImportedCAD = True
            ' Passes the collected array with the source application name and ECAD file path; the
            ' result is stored in the function's own name and returned below.
            AddComponentsToAssembly = objCADInterface.AddComponentsToAssembly(comps, objRevisions.SourceAppName, True, objRevisions.ECADFilePath, False, False, isUsingImportedCAD)
        Else
            ' With nothing collected the method reports this and still returns True, so a caller
            ' does not treat an empty set as a failure.
            ShowFeedback(clsLanguage.langStr(43, False), 8)
            Return True
        End If
        Return AddComponentsToAssembly
    End Function

#Region "should be called iff a max 3 file board is loaded"
    ''' <summary>
    ''' Adds each note of board 0 that is not filtered out as an annotation, passing False each
    ''' time, and returns True whatever the individual calls do.
    ''' </summary>
    Private Function AddNotesToAssembly() As Boolean
        Dim i As Integer
        'add notes
        'UPGRADE_WARNING: Lower bound of collection objRevisions.objECAD.Boards(0).Notes has changed from 1 to 0. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="0F1C9BE9-D664-4B23-A3F5-C36FB58169AF"'
        For i = 0 To objRevisions.objECAD.Boards(0).nNotes - 1
            ' Filtered-out notes are skipped; there is no progress update in this loop.
            If Not objRevisions.objECAD.Boards(0).Notes(i).IsFilteredOut Then
                objCADInterface.AddAnnotation(objRevisions.objECAD.Boards(0).Notes(i), False)
            End If
        Next
        Return True
    End Function
#End Region
#End Region


#Region "should not be called while a file board is loaded"

#End Region

#Region "should be called iff a format board is loaded"

#End Region
End Class
