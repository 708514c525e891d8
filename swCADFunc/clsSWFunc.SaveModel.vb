' Saves SolidWorks part documents to the 3DEXPERIENCE platform, copies parts into the library
' folders, and places assembly components. SaveModelTo3DExperience tries up to three ways to save.
' Method A calls SaveTo3DExperience on the active document. Method B calls
' UploadModelTo3dExperiecne. Method C reopens the newest .sldprt found under uploadedfilePath. The
' methodAFailing and methodBFailing flags are set but never cleared here, so once a method fails,
' later calls skip it. SaveOfflineDesktopComponentToPlatform chains CopyPartToLibraryFolder,
' OpenCADPart and that save, then writes the cache path and PLM ID back to the component. All
' methods share the class-level objSWApp and objSWModel.
Imports System.IO
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Partial Public Class clsSWFunc
    ''' <summary>
    ''' MoveComponents3 raises both events once per UDT component: SendFeedback carries a localized
    ''' status text, and SendProgress carries the current index and the total.
    ''' </summary>
    Public Event SendFeedback As SendFeedbackEventHandler
    Public Event SendProgress As SendProgressEventHandler

    ''' <summary>
    ''' Works on whatever document is active, so the caller must have opened or activated the part
    ''' first. It returns True only when a PLM ID was obtained. With the default finalClose, it also
    ''' needs a non-empty cachePath after the download.
    ''' </summary>
    Public Function SaveModelTo3DExperience(ByRef documentName As String, ByRef plmIDOut As String, ByVal IsBoard As Boolean, ByRef cachePath As String, Optional ByVal intermediateClose As Boolean = False, Optional ByVal finalClose As Boolean = True) As Boolean
        Dim saveErrors As Integer
        Dim saveWarnings As Integer
        objSWModel = objSWApp.ActiveDoc

        If objSWModel Is Nothing Then
            Return False
        Else

            Dim name As String = ""

            Try
                Dim namedExtensionAfter As ModelDocExtension = objSWModel.Extension
                Dim saveOptions As SaveTo3DExperienceOptions = objSWApp.GetSaveTo3DExperienceOptions()
                ' With no extension nothing is saved, and control falls to the end of the
                ' function, which returns the Boolean default False.
                If namedExtensionAfter Is Nothing Then

                Else

                    ' Example: documentName "C:\lib\R1.SLDPRT" gives the platform file name "R1"
                    ' and the table name "R1.sldprt".
                    name = Path.GetFileNameWithoutExtension(documentName)
                    saveOptions.FileName = name
                    name &= ".sldprt"

                    ' If A failed on an earlier call and B has not, this throw skips A and goes
                    ' straight to B in the Catch. If both flags are set, A is tried again.
                    If methodAFailing = True And methodBFailing = False Then
                        Throw New Exception()
                    End If
                    WriteLogFileData(" Calling SaveTo3DExperience() from Try block of SaveModelTo3DExperience() for MethodA")

                    namedExtensionAfter.SaveTo3DExperience(saveOptions, saveErrors, saveWarnings)
                    WriteLogFileData(" Finished Method A SaveTo3DExperience() from Try block of SaveModelTo3DExperience() for MethodA")
                    plmIDOut = namedExtensionAfter.GetPLMID()

                    ' An empty PLM ID means the platform did not register the save, so the user is
                    ' told and no download or table update happens.
                    If String.IsNullOrEmpty(plmIDOut) Then
                        MessageBox.Show(cwLanguage.clsLanguage.langStr(2817))
                        If finalClose = True Then
                            Call CloseActiveDoc(False)
                        End If
                        Return False
                    End If


                    ' Boards are recorded in the 3DX tables without the extension, parts with
                    ' ".sldprt".
                    If IsBoard Then
                        name = Path.GetFileNameWithoutExtension(documentName)
                    End If


                    ' The local copy is closed and deleted before downloading. Any delete failure
                    ' is swallowed so the save still counts.
                    If intermediateClose = True Then
                        CloseActiveDoc(True)
                        Try
                            Threading.Thread.Sleep(100)
                            File.Delete(documentName)
                        Catch ex As Exception

                        End Try
                    End If

                    ' An empty cachePath after this call is treated as a failed download.
                    Instance().DownloadFileFromPlatform(plmIDOut, cachePath)
                    If String.IsNullOrEmpty(cachePath) Then
                        If intermediateClose = False Then
                            CloseActiveDoc(False)
                        End If
                        Return False
                    End If
                    AddPLMIDTo3DXTables(name, plmIDOut, IsBoard)
                    ' Closes here only if intermediateClose has not already closed the document.
                    If intermediateClose = False And finalClose = True Then
                        CloseActiveDoc(False)
                    End If

                    If plmIDOut = "" Then Return False
                    Return True
                End If
            Catch ex As Exception
                ' Any exception in method A, including the deliberate one above, lands here and
                ' marks A as failed for later calls.
                methodAFailing = True
                WriteLogFileData("Inside Catch block of SaveModelTo3Dexperience()")
                Try
                    If methodBFailing = True Then
                        Throw New Exception()
                    End If
                    Dim isBoardSavingSuccessful = True
                    WriteLogFileData("Inside Try block of SaveModelTo3Dexperience(), Method B Started.")
                    isBoardSavingSuccessful = UploadModelTo3dExperiecne(documentName, plmIDOut, IsBoard, cachePath)
                    ' A failed upload marks B as failed and throws into the inner Catch, which
                    ' tries method C.
                    If isBoardSavingSuccessful = False Then
                        methodBFailing = True
                        Throw New Exception()
                    Else
                        If plmIDOut = "" Then
                            Return False
                        Else
                            WriteLogFileData("Method B Successful.")
                            Return True
                        End If
                    End If

                Catch ex1 As Exception
                    methodBFailing = True
                    WriteLogFileData("Inside second Catch block of SaveModelTo3Dexperience()")
                    ' Method C runs only when uploadedfilePath is set. Otherwise the function ends
                    ' and returns False.
                    If uploadedfilePath IsNot Nothing Then
                        WriteLogFileData("Inside Try block of SaveModelTo3Dexperience(), Method C Started.")

                        Dim dirs As String() = Directory.GetDirectories(uploadedfilePath)
                        Dim latestDir As String = ""
                        ' Picks the most recently written subfolder. Example: a folder written at
                        ' 10:00 and one at 10:05 leave latestDir on the 10:05 folder.
                        For Each dir As String In dirs
                            If latestDir.Length = 0 Then
                                latestDir = dir
                            Else
                                If (Directory.GetLastWriteTime(dir) > Directory.GetLastWriteTime(latestDir)) Then
                                    latestDir = dir
                                End If
                            End If
                        Next

                        If latestDir.Length = 0 Then
                            Return False
                        End If

                        ' Only the first matching file is opened. Which file is first follows
                        ' Directory.GetFiles ordering.
                        Dim files As String() = Directory.GetFiles(latestDir, "*.sldprt")
                        If files.Count = 0 Then
                            Return False
                        End If

                        objSWModel = objSWApp.OpenDoc(files(0), swDocumentTypes_e.swDocPART)
                        If objSWModel Is Nothing Then Return False
                        Dim namedExtensionAfter As ModelDocExtension = objSWModel.Extension

                        If namedExtensionAfter Is Nothing Then

                        Else
                            ' The PLM ID comes from the reopened part. Unlike method A, an empty
                            ' ID is only rejected at the end, after the download and table update.
                            plmIDOut = namedExtensionAfter.GetPLMID()
                            If IsBoard Then
                                name = Path.GetFileNameWithoutExtension(documentName)
                            End If

                            Instance().DownloadFileFromPlatform(plmIDOut, cachePath)
                            If String.IsNullOrEmpty(cachePath) Then
                                CloseActiveDoc(False)
                                Return False
                            End If
                            AddPLMIDTo3DXTables(name, plmIDOut, IsBoard)

                            CloseActiveDoc(False)

                            If plmIDOut = "" Then
                                Return False
                            Else
                                WriteLogFileData("Method C Successful.")
                                Return True
                            End If

                        End If

                    End If

                End Try
            End Try

        End If

    End Function

    ''' <summary>
    ''' Returns True with strCompPath set when the part needs no copy or was copied. Returns False,
    ''' and leaves strCompPath unchanged, when a file of the same name already exists in the
    ''' library.
    ''' </summary>
    Public Function CopyPartToLibraryFolder(ByRef objComponent As cwUDTDEF.clsBaseComponent, ByVal IsBoard As Boolean, ByRef strCompPath As String) As Boolean
        Dim CompPath As String = objComponent.CADPath
        Dim STARTLocation As String = ""
        If IsBoard Then
            STARTLocation = cwOPTDEF.clsOptions.Instance.BoardPath
        Else
            STARTLocation = cwOPTDEF.clsOptions.Instance.ComponentPath
        End If


        ' The match is a case-insensitive substring test, so a part anywhere under the library
        ' path is used in place.
        If CompPath.ToLower.Contains(STARTLocation.ToLower) Then
            strCompPath = objComponent.CADPath
            Return True
        End If


        Dim filename As String = System.IO.Path.GetFileNameWithoutExtension(objComponent.CADPath)
        filename &= ".sldprt"

        ' Plain concatenation with no separator, so the option path must end with one. Example:
        ' "D:\Lib\" and "C:\tmp\cap.SLDPRT" give "D:\Lib\cap.sldprt".
        STARTLocation &= filename
        If File.Exists(STARTLocation) Then
            Return False
        Else
            ' The extension is lowered to ".sldprt" in the copy's name.
            File.Copy(CompPath, STARTLocation)
            strCompPath = STARTLocation
        End If
        Return True


    End Function

    ''' <summary>
    ''' Returns False only when copying or opening fails. Once the part is open it returns True
    ''' whatever SaveModelTo3DExperience reports, and only a successful save updates the component.
    ''' </summary>
    Public Function SaveOfflineDesktopComponentToPlatform(ByRef objComponent As cwUDTDEF.clsBaseComponent, Optional ByVal IsBoard As Boolean = False, Optional ByVal intermediateClose As Boolean = False) As Boolean
        Dim objOpenDcomponent As Boolean = False
        Dim objPLMID As String = ""
        Dim cachePath As String = ""
        Dim srcFilePath As String = ""
        If CopyPartToLibraryFolder(objComponent, IsBoard, srcFilePath) = False Then
            Return False
        Else

            If cwOPTDEF.clsOptions.Instance.Is3DEXPConnector Then
                ' In connector mode the part is opened with document visibility off. Visibility is
                ' switched on for the save and then restored to the value read here.
                Dim bVisible As Boolean = objSWApp.GetDocumentVisible(1)
                objSWApp.DocumentVisible(False, 1)

                objOpenDcomponent = OpenCADPart(srcFilePath, "")
                objSWApp.DocumentVisible(True, 1)
                If objOpenDcomponent = False Then
                    objSWApp.DocumentVisible(bVisible, 1)
                    Return False
                End If
                objOpenDcomponent = SaveModelTo3DExperience(srcFilePath, objPLMID, IsBoard, cachePath, intermediateClose)
                objSWApp.DocumentVisible(bVisible, 1)

            Else
                objOpenDcomponent = OpenCADPart(srcFilePath, "")
                If objOpenDcomponent = False Then Return False
                objOpenDcomponent = SaveModelTo3DExperience(srcFilePath, objPLMID, IsBoard, cachePath, intermediateClose)
            End If

            ' Under this option the component takes the new path and ID when the save succeeded,
            ' and the database row is not updated.
            If cwOPTDEF.clsOptions.Instance.IsSwXDotWorks And objOpenDcomponent Then
                objComponent.CADPath = cachePath
                objComponent.swDocID = objPLMID
                AddNewPathTo3DXTable(objPLMID, cachePath, IsBoard)

            Else
                ' In connector mode the component also gets the new cache path and PLM ID, and its
                ' database row is rewritten with them.
                If objOpenDcomponent And cwOPTDEF.clsOptions.Instance.Is3DEXPConnector Then
                    objComponent.CADPath = cachePath
                    objComponent.swDocID = objPLMID
                    AddNewPathTo3DXTable(objPLMID, cachePath, IsBoard)
                    objDatabase.UpdateComponent(objComponent.ID, objComponent)
                End If

            End If

            Return True
        End If
    End Function
    ''' <summary>
    ''' Saves the class-level objSWModel, not the active document, silently in the current version.
    ''' An empty PathIn is replaced with the document's own path and passed back to the caller.
    ''' </summary>
    Public Function SaveActivePartDoc(ByRef PathIn As String, ByVal CloseDoc As Boolean, ByRef plmIDOut As String, Optional ByVal IsBoard As Boolean = False) As Boolean
        Dim lErrors As Long
        Dim lWarnings As Long
        Try
            If objSWModel Is Nothing Then
                Return False
            End If
            Dim bRet As Boolean
            If PathIn = "" Then PathIn = objSWModel.GetPathName()
            bRet = objSWModel.SaveAs4(PathIn, swSaveAsVersion_e.swSaveAsCurrentVersion, swSaveAsOptions_e.swSaveAsOptions_Silent, lErrors, lWarnings)
            ' Closes by the path just saved, so it targets the same document SaveAs4 wrote.
            If CloseDoc Then objSWApp.CloseDoc(PathIn)
            Return bRet
        Catch
            ' Any exception from the save or close is reported as False.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Matches full CAD paths without regard to case and returns the first match, or Nothing when
    ''' none matches.
    ''' </summary>
    Public Function GetComponentFromUDT(ByVal componentPath As String, ByVal ComponentsIn() As cwUDTDEF.clsBaseComponent) As cwUDTDEF.clsBaseComponent
        For Each component In ComponentsIn
            If component.CADPath.ToUpper = componentPath.ToUpper Then
                Return component
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' ComponentsIn must list the assembly components in the same order as the UDT instances whose
    ''' filterStatus is 0. The index i advances only for those instances.
    ''' </summary>
    Public Function MoveComponents3(ByVal AssemblyOrientation As Byte, ByVal ComponentsIn As Object, ByVal UDTComponents() As cwUDTDEF.clsBaseComponent, ByVal SystemName As String) As Boolean
        Dim dMatrix(15) As Double
        Dim mathUtils As MathUtility = objSWApp.GetMathUtility()
        Dim swComp As Component2
        Dim swUCS As Feature
        Dim i As Integer = 0
        Dim bNewName As Boolean
        Dim strMessage As String = ""
        Dim icurrentCount As Integer = 1
        Try
            ' The progress bar is ended on both the success path and the exception path.
            StartSWProgressBar(UDTComponents.Count)
            For Each component In UDTComponents
                strMessage = cwLanguage.clsLanguage.langStr(2411, icurrentCount.ToString, UDTComponents.Count.ToString)
                RaiseEvent SendFeedback(strMessage, 0)
                RaiseEvent SendProgress(icurrentCount, UDTComponents.Count)
                UpdateSWProgressBar(icurrentCount)
                icurrentCount = icurrentCount + 1
                ' Filtered instances are skipped without consuming an entry of ComponentsIn.
                For ii As Integer = 0 To component.nInstances - 1
                    If component.Instances(ii).filterStatus = 0 Then
                        Try
                            ' A failed lookup, such as i past the end of ComponentsIn, is treated
                            ' the same as a missing UCS feature.
                            swComp = ComponentsIn(i)
                            swUCS = swComp.FeatureByName(cwOPTDEF.clsOptions.Instance.UCSName)
                        Catch ex As Exception
                            swUCS = Nothing
                        End Try
                        ' With the named UCS present, the instance transform is composed onto the
                        ' component's current transform, and the component is flagged with
                        ' Orientation 1 and HasCWX.
                        If swUCS IsNot Nothing Then
                            component.Orientation = 1
                            component.HasCWX = True
                            dMatrix = component.Instances(ii).GetTransform(AssemblyOrientation, bNewName, False)
                            swComp.Transform2 = swComp.Transform2.Multiply(mathUtils.CreateTransform(dMatrix))
                            swUCS = Nothing
                        Else
                            ' Without the UCS, the transform replaces the current one outright,
                            ' except for instances whose Changed value is 2, which keep their
                            ' placement.
                            If component.Instances(ii).Changed <> 2 Then
                                dMatrix = component.Instances(ii).GetTransform(AssemblyOrientation, bNewName, False)
                                swComp.Transform2 = mathUtils.CreateTransform(dMatrix)
                            End If
                        End If
                        i = i + 1
                    End If
                Next ii
            Next component
            EndSWProgressBar()
            Return True
        Catch ex As Exception
            EndSWProgressBar()
            ' Any exception outside the per-component lookup aborts the remaining components and
            ' returns False.
            Return False
        End Try
    End Function

End Class
