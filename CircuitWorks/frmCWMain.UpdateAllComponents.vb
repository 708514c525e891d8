Imports swCADFunc
Imports belbeLor
Imports cwOPTDEF
Imports cwLanguage
Imports cwUDTDEF

Partial Public Class frmCWMain
    Inherits DevComponents.DotNetBar.Office2007RibbonForm


#Region "Private Declarations"

#End Region

    ''' <summary>
    ''' Updates the components defined by the given revision.
    ''' </summary>
    ''' <param name="objResultsIn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function UpdateAllComponents(ByRef objResultsIn As clsRevision) As Boolean
        Dim i As Integer
        Dim j As Integer
        Dim bActiveDocAssembly As Boolean = False
        Dim ActiveDocPath As String = ""
        Dim nProgressDone As Integer
        Dim nProgressTotal As Integer
        Dim convertLineWorkOption As Byte = 1
        Dim bUpdateMassProperties As Boolean = False

        Cursor = Cursors.WaitCursor
        Try
            Call ShowProgressBar(True)
            Call ProgressBarMessage(clsLanguage.langStr(1084))

            ' START MAIN LOOP for Select and Update
            If objResultsIn.objECAD.nBoards > 0 Then
                ' The board instance is updated before any component, so if that fails the
                ' function returns False and no component is touched.
                If objResultsIn.objECAD.Boards(0).nInstances > 0 Then
                    If Not ApplyBoardUpdate(objResultsIn.objECAD.Boards(0), "") Then
                        Return False
                    End If
                End If
            End If

            ' Only the first board is processed; any later boards in the revision are ignored.
            If objResultsIn.objECAD.nBoards > 0 Then
                nProgressTotal = objResultsIn.objECAD.Boards(0).nComponents
                'cycle through components and see if assy or parts need updating/inserting
                For i = 0 To objResultsIn.objECAD.Boards(0).nComponents - 1
                    For j = 0 To objResultsIn.objECAD.Boards(0).Components(i).nInstances - 1
                        Select Case objResultsIn.objECAD.Boards(0).Components(i).Instances(j).Changed

                            Case clsInstance.InstanceChanged.ePositionChanged
                                'move an exisitng instance to a new position
                                Call objCADInterface.UpdateComponentPosition(objResultsIn.objECAD.Boards(0).Components(i), j,
                                                                             objRevisions.objECAD.Boards(0).Height, True, IsSourceProstep(objRevisions.SourceFormat))
                            ' New instances are only flagged here: their parts are built when
                            ' missing and they are placed in the second pass below.
                            Case clsInstance.InstanceChanged.eConfigurationChanged
                                'force a rebuild
                                bUpdateMassProperties = True
                            Case clsInstance.InstanceChanged.eNone
                                'unchanged
                            Case clsInstance.InstanceChanged.eComponentDeleted
                                'remove an instance from an existing component
                                Call objCADInterface.DeleteComponentByRefDes(objResultsIn.objECAD.Boards(0).Components(i).Instances(j).RefDes)
                            ' The move is the difference of the two heights, e.g. 2.5 - 1.5 gives
                            ' 1.0.
                            Case clsInstance.InstanceChanged.eIgnoreUpdate
                                'move an instance of a component which uses a different configuration of the same base file to a new position
                                Dim changeAmount As Double = objResultsIn.objECAD.Boards(0).Components(i).Instances(j).InstanceHeight - objResultsIn.objECAD.Boards(0).Components(i).Instances(j).dLocation.instanceHeight
                                'Able To move The configuration straight away
                                Call objCADInterface.ChangeConfigurationByRefDes(objResultsIn.objECAD.Boards(0).Components(i), j, changeAmount)

                        End Select
                    Next j
                    ' Progress counts components, not instances, and the second pass restarts the
                    ' bar from the same total.
                    nProgressDone = i + 1
                    Call ProgressBarValue(nProgressDone, nProgressTotal)
                Next i

                'Rebuild Desired Models
                If bUpdateMassProperties = True Then
                    ' The path is captured before the document may be closed, so that the assembly
                    ' can be reopened from it afterwards.
                    ActiveDocPath = objCADInterface.GetActiveDocPath

                    bActiveDocAssembly = False

                    For i = 0 To objResultsIn.objECAD.Boards(0).nComponents - 1
                        For j = 0 To objResultsIn.objECAD.Boards(0).Components(i).nInstances - 1
                            ' Both branches exit the instance loop, so each component is checked
                            ' or built at most once, however many of its instances changed.
                            If objResultsIn.objECAD.Boards(0).Components(i).Instances(j).Changed = clsInstance.InstanceChanged.eConfigurationChanged Then
                                'Only Open The Document Once.
                                If objDatabase.IsComponentInLibrary(objResultsIn.objECAD.Boards(0).Components(i), False, True, False, False, False) Then
                                    'Proceed

                                    Exit For
                                Else

                                    ' The assembly is saved and closed only once, before the first
                                    ' build, and only when it has a path; with no path it is
                                    ' neither closed nor reopened.
                                    If bActiveDocAssembly = False AndAlso (Not IsNothing(ActiveDocPath) AndAlso ActiveDocPath.Length > 0) Then
                                        Call objCADInterface.SaveFileOnDisk(ActiveDocPath)
                                        Call objCADInterface.CloseActiveDoc(True)
                                        bActiveDocAssembly = True
                                    End If
                                    objResultsIn.objECAD.Boards(0).Components(i).Orientation = clsOptions.Instance.Orientation

                                    Call BuildCADModel(objResultsIn.objECAD.Boards(0).Components(i), True, convertLineWorkOption, False)

                                    Call objDatabase.IsComponentInLibrary(objResultsIn.objECAD.Boards(0).Components(i), True, True, False, False, False)

                                    Exit For
                                End If

                            End If


                        Next j

                        nProgressDone = i + 1
                        Call ProgressBarValue(nProgressDone, nProgressTotal)

                        ' Any build stage other than eCompleted reopens a closed assembly, skips the
                        ' add and refresh steps, and the function returns False.
                        If objRevisions.BuildStage <> clsECADRevisions.eBuildStage.eCompleted Then
                            If bActiveDocAssembly = True Then
                                bActiveDocAssembly = False
                                Call objCADInterface.OpenAssemblyDocument(ActiveDocPath)
                            End If
                            Return False
                        End If

                    Next i

                    ' The assembly is reopened only if this function closed it.
                    If bActiveDocAssembly = True Then
                        bActiveDocAssembly = False
                        Call objCADInterface.OpenAssemblyDocument(ActiveDocPath)
                    End If

                    ' Components are added only after the assembly is open again.
                    objCADInterface.AddComponentsToAssembly(objResultsIn.objECAD.Boards(0).Components, objRevisions.SourceAppName, False, "", True, True, False)

                    Call MarkLibraryComponents(objRevisions, False, False)

                    Call RefreshChildForms(True, True, "CO", False, False)
                End If
            End If

UpdateFinished:
            'if we reach this point, then everything has gone fine 
            ' and the user has not aborted that process
            ' so the configuration of the board is just fine
            Cursor = Cursors.Default
            Return True

        Catch ex As Exception
            ' Any exception yields False; the detail is written to the debug output and a
            ' closed assembly is reopened.
            System.Diagnostics.Debug.WriteLine(ex.ToString())
            If bActiveDocAssembly = True Then
                bActiveDocAssembly = False
                Call objCADInterface.OpenAssemblyDocument(ActiveDocPath)
            End If
            Return False
        Finally
            ' This also runs on the early Return False.
            Cursor = Cursors.Default
        End Try

    End Function

End Class
