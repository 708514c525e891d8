' Builds the CAD side of an ECAD import from the data held in objRevisions. ModelCADAssyFromAPI
' hands each data list of the first board, in a fixed order, to BuildCADModelsFromAPI. That method
' filters entries by build status, filter flag and height, and calls BuildCADModelFromAPI to
' create, model and save one part per entry. The assembly is then created and filled with
' components and notes. The three methods share objRevisions.BuildStage: it is set to
' CreateCADAssy, parts are built only while it holds that value, a Cancelled stage makes the list
' builder return 3 to end the run, and the run resets it to None.
Imports System.IO
Imports System.Runtime.CompilerServices
Imports cwUDTDEF
Imports cwUDTDEF.clsBaseComponent
Imports cwUDTDEF.clsECADRevisions
Imports cwOPTDEF
Imports belbeLor
Imports swCADFunc

Partial Public Class frmCWMain
    Inherits DevComponents.DotNetBar.Office2007RibbonForm

#Region "Private Variables"

    ' component, status and revision structures

#End Region

    ''' <summary>
    ''' Returns True whenever no exception escapes, including when a list build returns 3 and the
    ''' jump skips assembly creation. Only an exception gives False, and that path leaves BuildStage
    ''' and the revision status untouched.
    ''' </summary>
    Private Function ModelCADAssyFromAPI() As Boolean

        Try

            ' The stage must be CreateCADAssy before any list is built, because
            ' BuildCADModelsFromAPI builds entries only in that stage and otherwise returns the
            ' stage value.
            objOverwriteForm.OverwriteStatus = 0
            'Create the CAD assembly.
            objRevisions.BuildStage = eBuildStage.CreateCADAssy

            'Build Boards, components, types and keepouts
            Dim sCADAssy As String
            ' The board parts are built first. The component and keepout lists below read only
            ' Boards(0), so only the first board's contents are modelled. Every list is skipped
            ' when its count is zero, because the list builder reads element 0 of its array.
            If objRevisions.objECAD.nBoards > 0 Then
                Select Case BuildCADModelsFromAPI(objRevisions.objECAD.Boards)
                    Case 3
                        GoTo Exit_Function
                End Select
            End If

            'Build Boards, components, types and keepouts
            If objRevisions.objECAD.Boards(0).nComponents > 0 Then
                ' Only the value 3 ends the run early. Any other return, such as a stage value
                ' returned because the stage was no longer CreateCADAssy, lets the next list
                ' start.
                Select Case BuildCADModelsFromAPI(objRevisions.objECAD.Boards(0).Components)
                    Case 3
                        GoTo Exit_Function
                End Select
            End If

            ' When keepouts are built as features elsewhere, none of the keepout, keepin or
            ' other-outline lists get parts of their own here.
            If Not clsOptions.Instance.KeepoutsAsFeatures Then
                'Build keepouts
                If objRevisions.objECAD.Boards(0).nCompKeepOuts > 0 Then
                    Select Case BuildCADModelsFromAPI(objRevisions.objECAD.Boards(0).CompKeepOuts)
                        Case 3
                            GoTo Exit_Function
                    End Select
                End If
                If objRevisions.objECAD.Boards(0).nRouteKeepOuts > 0 Then
                    Select Case BuildCADModelsFromAPI(objRevisions.objECAD.Boards(0).RouteKeepOuts)
                        Case 3
                            GoTo Exit_Function
                    End Select
                End If
                If objRevisions.objECAD.Boards(0).nViaKeepOuts > 0 Then
                    Select Case BuildCADModelsFromAPI(objRevisions.objECAD.Boards(0).ViaKeepOuts)
                        Case 3
                            GoTo Exit_Function
                    End Select
                End If
                If objRevisions.objECAD.Boards(0).nTraceKeepOuts > 0 Then
                    Select Case BuildCADModelsFromAPI(objRevisions.objECAD.Boards(0).TraceKeepOuts)
                        Case 3
                            GoTo Exit_Function
                    End Select
                End If
                If objRevisions.objECAD.Boards(0).nTestPKeepOuts > 0 Then
                    Select Case BuildCADModelsFromAPI(objRevisions.objECAD.Boards(0).TestPKeepOuts)
                        Case 3
                            GoTo Exit_Function
                    End Select
                End If
                If objRevisions.objECAD.Boards(0).nSilkKeepOuts > 0 Then
                    Select Case BuildCADModelsFromAPI(objRevisions.objECAD.Boards(0).SilkKeepOuts)
                        Case 3
                            GoTo Exit_Function
                    End Select
                End If
                If objRevisions.objECAD.Boards(0).nHoleKeepOuts > 0 Then
                    Select Case BuildCADModelsFromAPI(objRevisions.objECAD.Boards(0).HoleKeepOuts)
                        Case 3
                            GoTo Exit_Function
                    End Select
                End If
                If objRevisions.objECAD.Boards(0).nSoldermaskKeepOuts > 0 Then
                    Select Case BuildCADModelsFromAPI(objRevisions.objECAD.Boards(0).SoldermaskKeepOuts)
                        Case 3
                            GoTo Exit_Function
                    End Select
                End If
                If objRevisions.objECAD.Boards(0).nCompKeepIns > 0 Then
                    Select Case BuildCADModelsFromAPI(objRevisions.objECAD.Boards(0).CompKeepIns)
                        Case 3
                            GoTo Exit_Function
                    End Select
                End If
                If objRevisions.objECAD.Boards(0).nRouteKeepIns > 0 Then
                    Select Case BuildCADModelsFromAPI(objRevisions.objECAD.Boards(0).RouteKeepIns)
                        Case 3
                            GoTo Exit_Function
                    End Select
                End If
                If objRevisions.objECAD.Boards(0).nOtherOutlines > 0 Then
                    Select Case BuildCADModelsFromAPI(objRevisions.objECAD.Boards(0).OtherOutlines)
                        Case 3
                            GoTo Exit_Function
                    End Select
                End If
            End If

            ' The assembly name comes from the board name. When a board name is empty but an ECAD
            ' file path is set, the file name without its extension is used instead. Either way,
            ' RemoveInvalidChars cleans the text before it becomes a file name.
            If objRevisions.ECADFilePath <> "" Then
                If objRevisions.BoardName = "" Then
                    sCADAssy = RemoveInvalidChars(Path.GetFileNameWithoutExtension(objRevisions.ECADFilePath))
                Else
                    sCADAssy = RemoveInvalidChars(objRevisions.BoardName)
                End If
            Else
                sCADAssy = RemoveInvalidChars(objRevisions.BoardName)
            End If


            ' Each step runs only if the one before it succeeded. Notes are added only when the
            ' components were added and the board has notes.
            If objCADInterface.CreateCADAssembly(sCADAssy & clsOptions.Instance.CADAssyExt) Then
                If AddComponentsToAssemblyFromAPI() Then
                    If objRevisions.objECAD.Boards(0).nNotes > 0 Then
                        AddNotesToAssembly()
                    End If
                End If
            End If
' Reached both by falling through and by the cancel jumps. The Nothing check is there because the
' list builder treats a Nothing objRevisions as a cancel.
Exit_Function:
            'this code will reset the build stage back to its default - ie. nothing is happening
            If Not objRevisions Is Nothing Then
                objRevisions.BuildStage = eBuildStage.None
                objRevisions.Revisions(0).SetRevisionStatus(clsRevision.RevisionStatus.L_OK, True, False)
            End If

            ' The first revision is marked L_OK even after a cancel, since the jumps land above
            ' this line.
            Return True

        Catch ex As System.Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Returns 1 when the whole list has been walked, 3 when objRevisions is Nothing or the stage
    ''' is Cancelled, and the BuildStage value as a Byte when the stage is not CreateCADAssy.
    ''' ComponentsIn must have at least one element, because its first entry's Type picks the count.
    ''' </summary>
    Private Function BuildCADModelsFromAPI(ByRef ComponentsIn() As clsBaseComponent) As Byte

        Dim TempComp As clsBaseComponent
        Dim sCompName As String
        Dim bRet As Boolean = False
        Dim nStart As Integer = 0
        Dim nProcessed As Integer = 0
        ' The loop bound comes from the board's count of entries of the first entry's type. nStart
        ' is handed to that call, but the loop below still starts at index 0.
        Dim nEnd As Integer = objRevisions.objECAD.Boards(0).nComponentsOfType(ComponentsIn(0).Type, nStart)
        Dim nTotal As Integer = nEnd - nStart
        For i As Integer = 0 To nEnd - 1
            TempComp = ComponentsIn(i)
            ' The Do loop runs a second pass only for an entry marked Exists that is missing from
            ' the library. For example, such an entry is set to NotExists on the first pass, then
            ' built on the second pass, and then leaves through Continue For.
            Do
                If TempComp.Buildstatus = enmBuildStatus.NotExists And Not TempComp.IsFilteredOut Then
                    ' With the ZeroHeightComponents option at 0, entries of zero height are
                    ' skipped and not counted in nProcessed.
                    If TempComp.Height = 0 And clsOptions.Instance.ZeroHeightComponents = 0 Then
                        'don't create zero height
                    Else
                        ' Newly built parts are closed after saving, because CloseFile is True.
                        Select Case objRevisions.BuildStage
                            Case eBuildStage.CreateCADAssy
                                'This block builds the piece of 3D geometry that represents the component.
                                sCompName = TempComp.Name
                                bRet = BuildCADModelFromAPI(TempComp, True)
                            ' This branch is reached after BuildCADModelFromAPI's catch resets the
                            ' stage to None. The next entry to be built then ends the list with
                            ' that stage value, which is not 3, so the caller moves on to the next
                            ' list.
                            Case Else
                                Return objRevisions.BuildStage
                        End Select
                        ' These checks run after every build, so a cancel raised during one part
                        ' stops the list before the next part starts.
                        If objRevisions Is Nothing Then 'if a prior step (like CAD Assy) bailed for some reason
                            Return 3 'cancelled
                        End If
                        If objRevisions.BuildStage = eBuildStage.Cancelled Then
                            Return 3
                        End If
                        ' Only a successfully built SMT or Through part is passed to the library
                        ' call. Its result overwrites bRet, but bRet is not read again before the
                        ' next build.
                        If bRet = True Then
                            If TempComp.Type = ComponentType.SMT Or TempComp.Type = ComponentType.Through Then
                                'Write the component to the library
                                bRet = objDatabase.IsComponentInLibrary(TempComp, True, False, False, False, False)
                            End If
                        End If
                        ' The count includes failed builds, because it is incremented whatever
                        ' bRet holds.
                        nProcessed = nProcessed + 1
                    End If
                    ' Newly built entries skip the configuration check at the bottom of the loop.
                    Continue For
                ElseIf TempComp.Buildstatus = enmBuildStatus.Exists And Not TempComp.IsFilteredOut Then
                    'Add to library if not already there.

                    If objDatabase.IsComponentInLibrary(TempComp, True, True, False, False, False) Then
                        ' Only entries that already exist and are found in the library reach
                        ' CheckAndAddComponentConfigurations.
                        Exit Do
                    Else
                        ' Marking the entry NotExists makes the next pass of the Do loop build it.
                        TempComp.Buildstatus = enmBuildStatus.NotExists 'set to not exists 
                    End If
                Else
                    ' Filtered-out entries, and statuses other than NotExists and Exists, are
                    ' passed over with no CAD or library work.
                    Continue For
                End If
            Loop
            objCADInterface.CheckAndAddComponentConfigurations(TempComp)
        Next

        ' The list was walked to its end without a cancel or a stage change.
        Return 1

    End Function

    ''' <summary>
    ''' NoInlining and NoOptimization keep the JIT from inlining or optimizing this method, so it
    ''' always runs as its own stack frame. It returns True only when the part was created, modelled
    ''' and saved. On any failure before the save, the active document is closed without being
    ''' saved.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining Or MethodImplOptions.NoOptimization)>
    Private Function BuildCADModelFromAPI(ByRef ModelIn As clsBaseComponent, ByVal CloseFile As Boolean) As Boolean

        Try

            Dim bRet As Boolean
            ' The stage is set again for each part, so every part starts in CreateCADAssy.
            objRevisions.BuildStage = eBuildStage.CreateCADAssy

            ' The new part becomes the active document that the modelling, coordinate-system and
            ' save calls below all work on.
            bRet = objCADInterface.CreateCADPart()
            If bRet Then
                ' The global orientation default is stored back on the entry, so the coordinate
                ' system below and later users see the same value.
                If ModelIn.Orientation = cwUDTDEF.clsComponent.enmOrientation.NotSpecified Then
                    ModelIn.Orientation = clsOptions.Instance.Orientation
                End If
                ' The target file path is named from the entry and the name of the first board,
                ' read through its base-class Name.
                ModelIn.CADPath = GenerateCADName(ModelIn, DirectCast(objRevisions.objECAD.Boards(0), clsBaseComponent).Name, False)

                Select Case ModelIn.Type
                    'case "Board" is on it's own
                    Case ComponentType.Board
                        bRet = ModelBoard(False)
                        ' The output folder is created only after a successful model, and only
                        ' when Dir finds no directory of that name.
                        If bRet AndAlso Dir(clsOptions.Instance.BoardPath, vbDirectory) = "" Then
                            My.Computer.FileSystem.CreateDirectory(clsOptions.Instance.BoardPath)
                        End If
                        'ComponentTypes Keepouts explicitly listed
                    Case ComponentType.SMT, ComponentType.Through, eCWComponentTypes.CW_FOOTPRINT, eCWComponentTypes.CW_GENERIC
                        bRet = ModelComponent(ModelIn)
                        ' Component parts go to the local-options component path rather than a
                        ' global path.
                        If bRet And Dir(clsLocalOptions.Instance.ComponentPath, vbDirectory) = "" Then
                            My.Computer.FileSystem.CreateDirectory(clsLocalOptions.Instance.ComponentPath)
                        End If
                    Case ComponentType.CompKeepOut
                        bRet = ModelKeepoutPart(ModelIn)
                        ' Every keepout, keepin and other-outline type is modelled the same way
                        ' and stored under OutlinePath.
                        If bRet AndAlso Dir(clsOptions.Instance.OutlinePath, vbDirectory) = "" Then
                            My.Computer.FileSystem.CreateDirectory(clsOptions.Instance.OutlinePath)
                        End If
                    Case ComponentType.RouteKeepOut
                        bRet = ModelKeepoutPart(ModelIn)
                        If bRet AndAlso Dir(clsOptions.Instance.OutlinePath, vbDirectory) = "" Then
                            My.Computer.FileSystem.CreateDirectory(clsOptions.Instance.OutlinePath)
                        End If
                    Case ComponentType.ViaKeepOut
                        bRet = ModelKeepoutPart(ModelIn)
                        If bRet AndAlso Dir(clsOptions.Instance.OutlinePath, vbDirectory) = "" Then
                            My.Computer.FileSystem.CreateDirectory(clsOptions.Instance.OutlinePath)
                        End If
                    Case ComponentType.TraceKeepOut
                        bRet = ModelKeepoutPart(ModelIn)
                        If bRet AndAlso Dir(clsOptions.Instance.OutlinePath, vbDirectory) = "" Then
                            My.Computer.FileSystem.CreateDirectory(clsOptions.Instance.OutlinePath)
                        End If
                    Case ComponentType.TestPKeepOut
                        bRet = ModelKeepoutPart(ModelIn)
                        If bRet AndAlso Dir(clsOptions.Instance.OutlinePath, vbDirectory) = "" Then
                            My.Computer.FileSystem.CreateDirectory(clsOptions.Instance.OutlinePath)
                        End If
                    Case ComponentType.SilkKeepOut
                        bRet = ModelKeepoutPart(ModelIn)
                        If bRet AndAlso Dir(clsOptions.Instance.OutlinePath, vbDirectory) = "" Then
                            My.Computer.FileSystem.CreateDirectory(clsOptions.Instance.OutlinePath)
                        End If
                    Case ComponentType.HoleKeepOut
                        bRet = ModelKeepoutPart(ModelIn)
                        If bRet AndAlso Dir(clsOptions.Instance.OutlinePath, vbDirectory) = "" Then
                            My.Computer.FileSystem.CreateDirectory(clsOptions.Instance.OutlinePath)
                        End If
                    Case ComponentType.SoldermaskKeepOut
                        bRet = ModelKeepoutPart(ModelIn)
                        If bRet AndAlso Dir(clsOptions.Instance.OutlinePath, vbDirectory) = "" Then
                            My.Computer.FileSystem.CreateDirectory(clsOptions.Instance.OutlinePath)
                        End If
                    Case ComponentType.CompKeepIn
                        bRet = ModelKeepoutPart(ModelIn)
                        If bRet AndAlso Dir(clsOptions.Instance.OutlinePath, vbDirectory) = "" Then
                            My.Computer.FileSystem.CreateDirectory(clsOptions.Instance.OutlinePath)
                        End If
                    Case ComponentType.RouteKeepIn
                        bRet = ModelKeepoutPart(ModelIn)
                        If bRet AndAlso Dir(clsOptions.Instance.OutlinePath, vbDirectory) = "" Then
                            My.Computer.FileSystem.CreateDirectory(clsOptions.Instance.OutlinePath)
                        End If
                    ' Any type not listed above also ends up here as an outline part.
                    Case Else 'null Type or ComponentType.OtherOutline
                        bRet = ModelKeepoutPart(ModelIn)
                        If bRet AndAlso Dir(clsOptions.Instance.OutlinePath, vbDirectory) = "" Then
                            My.Computer.FileSystem.CreateDirectory(clsOptions.Instance.OutlinePath)
                        End If
                End Select

                'Object correctly built
                If bRet Then

                    ' The named coordinate system, set to the entry's orientation, is added only
                    ' to SMT and Through parts, and only when the option is on.
                    If clsOptions.Instance.AddCWXtoComponent And (ModelIn.Type = ComponentType.SMT Or ModelIn.Type = ComponentType.Through) Then
                        objCADInterface.CreateCoOrdinateSystem(ModelIn.Orientation, clsOptions.Instance.UCSName)
                    End If

                    ' Board paths never overwrite an existing file. For example, if Board.sldprt
                    ' exists, Board_1.sldprt is tried next, then Board_2.sldprt, until a free name
                    ' is found.
                    If ModelIn.Type = ComponentType.Board Then   'the board path gets a version number affixed to the name when the file already exists.
                        Dim workingstring As String = ModelIn.CADPath
                        Dim dotIdx As Char = "."c
                        ' The version suffix goes before the last dot. A path with no dot makes
                        ' Substring throw, and the catch then returns False.
                        Dim endIndex As Integer = workingstring.LastIndexOf(dotIdx)
                        Dim subString As String = workingstring.Substring(0, endIndex)
                        Dim keepSwitch As Boolean = True
                        Dim versionNumber As Integer = 1
                        ' The first test is on the unchanged path. Every name tried after it is
                        ' given the .sldprt extension, whatever the original extension was.
                        While keepSwitch
                            If File.Exists(workingstring) Then
                                workingstring = subString & "_" & versionNumber.ToString & ".sldprt"
                                versionNumber = versionNumber + 1
                            Else
                                keepSwitch = False
                                ModelIn.CADPath = workingstring
                            End If
                        End While
                    End If
                    ' A check-in to PDM is attempted only after the save succeeds.
                    bRet = objCADInterface.SaveActivePartDoc(ModelIn.CADPath, CloseFile, "", False)
                    If bRet Then
                        objDatabase.CheckInToPDM(ModelIn.CADPath, True, False)
                    Else
                        ' A failed save returns without the CloseActiveDoc call that the other
                        ' failure paths make.
                        Return False
                    End If
                Else
                    ' A failed model closes the unsaved part, so the next CreateCADPart starts
                    ' from a clean active document.
                    objCADInterface.CloseActiveDoc(True)
                    Return False
                End If
            Else
                objCADInterface.CloseActiveDoc(True)
                Return False
            End If

            Return True

        Catch ex As Exception
            ' Resetting the stage to None here is what makes BuildCADModelsFromAPI stop building
            ' at its next entry that needs a part.
            objRevisions.BuildStage = eBuildStage.None
            objCADInterface.CloseActiveDoc(True)
            Return False
        End Try
    End Function

End Class
