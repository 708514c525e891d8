Imports CWEdmLib
''' <summary>
''' This Class is a wrapper for certian pdm functions that are required for working with data.
''' </summary>
''' <remarks></remarks>
Public Class clsEnterprisePDMAPI
    Implements IPdm
    ''' <summary>
    ''' Instance of the Pdm Vault to work against
    ''' </summary>
    ''' <remarks></remarks>
    Private mVault As EdmVault5

    Private Function AddPath(path As String) As IEdmFolder5
        '------------------------------------------------------------
        ' Loop though the path trying to get the folder object.
        ' If the folder is missing then create it.
        '-------------------------------------------------------------

        Dim rootPath As String = mVault.RootFolderPath
        Dim splitPath() As String = If(Strings.Replace(path, rootPath, "", 1, -1, CompareMethod.Text), "").Split(New Char() {Chr(92)})
        Dim curFolder As IEdmFolder5
        Dim subFolder As IEdmFolder5

        curFolder = mVault.RootFolder

        '----- Try getting the entire path from the root
        Try
            subFolder = mVault.GetFolderFromPath(path & "\")
            If Not (subFolder Is Nothing) Then
                Return subFolder
            End If
        Catch ex As Exception
        End Try

        '---- Loop through the path
        For Each sFolderName As String In splitPath
            If sFolderName <> "" Then
                Try
                    '--------- Locate the folder
                    subFolder = curFolder.GetSubFolder(sFolderName)

                Catch ex As Exception
                    subFolder = Nothing
                End Try

                If subFolder Is Nothing Then
                    '----------------- if not found then create it
                    subFolder = curFolder.AddFolder(0, sFolderName, Nothing)
                End If
                '--------------- set the cur folder to the one located
                '----------------- and loop again for the next one
                curFolder = subFolder
            End If
        Next

        Return curFolder
    End Function

    Private Function GetFolder(ByVal Filename As String) As IEdmFolder5
        If mVault.IsLoggedIn = False Then Return Nothing
        If System.IO.File.Exists(Filename) Then
            Return mVault.GetFolderFromPath(System.IO.Path.GetDirectoryName(Filename) & "\")
        Else
            Return mVault.GetFolderFromPath(System.IO.Path.GetDirectoryName(Filename.Trim("\"c) & "\"))
        End If
    End Function



    Private Function AddFile2(filename As String) As IEdmFile5
        Dim file As IEdmFile5
        Dim folder As IEdmFolder5

        '-------------------- If file is in the vault then return it
        Try
            folder = Nothing
            file = mVault.GetFileFromPath(filename, folder)
            If Not (file Is Nothing) Then
                Return (file)
            End If

        Catch ex As Exception

        End Try

        '---------------- If file is not in the vault then try to add it
        Try
            Dim ebah As IEdmBatchAdd = CType(mVault.CreateUtility(EdmUtility.EdmUtil_BatchAdd), IEdmBatchAdd)
            Dim created() As EdmFileInfo = Nothing
            Dim fFolder As IEdmFolder5 = GetFolder(filename)
            If fFolder Is Nothing Then
                '--------------- Could be that Vault view does not have the folder in view
                '--------------- if that is the case then we need to add it using the folder path
                '-------------- from the filename
                fFolder = AddPath(System.IO.Path.GetDirectoryName(filename))
            End If

            If Not fFolder Is Nothing Then
                If System.IO.File.Exists(filename) Then
                    ebah.AddFileFromPath(filename, fFolder.ID, 0, "", 0)
                    ebah.CommitAdd(0, created, 0, Nothing)
                Else
                    Return (Nothing)
                End If

            End If
            '----------------------


        Catch ex As Exception

        End Try
        folder = Nothing
        Return mVault.GetFileFromPath(filename, folder)
    End Function

    Private Function GetCurrentUser() As IEdmUser5
        If mVault Is Nothing Then Return Nothing
        If mVault.IsLoggedIn = False Then Return Nothing
        Return CType(mVault, IEdmUserMgr5).GetLoggedInUser()
    End Function

    Private Function IsCheckedOutOnThisMachine(ByVal file As IEdmFile5) As Boolean
        If file Is Nothing Then Return False
        If Not file.LockedOnComputer = "" Then
            Return file.LockedOnComputer.ToUpper = Environment.MachineName.ToUpper
        Else
            Return False
        End If
    End Function

    Private Function IsCheckedOutToMe(ByVal file As IEdmFile5) As Boolean
        If Not file Is Nothing Then
            Dim usr As IEdmUser5
            usr = GetCurrentUser()
            If Not usr Is Nothing Then
                Return file.LockedByUserID = usr.ID
            End If
        End If
        Return False
    End Function


    Private Function GetVaultView(Optional ByVal index As Integer = 0) As String
        Dim vault8 As IEdmVault8

        Dim views() As EdmViewInfo = Nothing
        If Not mVault Is Nothing Then
            vault8 = CType(mVault, IEdmVault8)
            vault8.GetVaultViews(views, False)
        End If
        If Not views Is Nothing Then
            If views.Length > index Then
                Return views(index).mbsVaultName
            Else
                Return ""
            End If
        End If
        Return ""
    End Function

    Private Function GetVaultViews() As String()
        Dim vault8 As IEdmVault8

        Dim views() As EdmViewInfo = Nothing
        Dim view() As String = Nothing
        Dim idx As Integer
        If Not mVault Is Nothing Then
            vault8 = CType(mVault, IEdmVault8)
            vault8.GetVaultViews(views, False)
            If Not views Is Nothing Then
                For Each v As EdmViewInfo In views
                    ReDim Preserve view(idx)
                    view(idx) = v.mbsVaultName
                    idx += 1
                Next
            End If
        End If
        Return view
    End Function

    Private Function FindFileInPDMWE(Filename As String) As String
        If Not mVault Is Nothing Then
            If mVault.IsLoggedIn = False Then Return ""
            If Filename = "" Then Return ""
            Dim s As IEdmSearch5
            Dim result As IEdmSearchResult5
            Dim ret As String = ""

            s = mVault.CreateSearch()
            s.FileName = Filename
            s.FindFiles = True
            s.FindFolders = False

            result = s.GetFirstResult()
            Do While Not result Is Nothing
                ret = result.Path
                result = s.GetNextResult()
            Loop

            Return ret


        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Checks for the existance of a file in the PDM.  
    ''' </summary>
    ''' <param name="Filename">The filename (including path) to check for</param>
    ''' <param name="Revision">(optional) The revision to check for.  If this is a string then the PDM CurrentRevision is checked.  If this is an integer then the PDM version is checked</param>
    ''' <returns>True if in the PDM, False if the File is not in the PDM</returns>
    ''' <remarks></remarks>
    Public Function ExistsInPDM(ByVal Filename As String, Optional ByVal Revision As Object = Nothing, Optional ByRef IsPDMConnectionError As Boolean = False) As Boolean
        If Filename = "" Then Return False
        Dim file As IEdmFile5
        Dim newfile As String
        Dim folder As IEdmFolder5
        '----------Try to login
        Try
            If Not Connect(mUserName, mPassword, mVaultName) Then
                MsgBox(cwLanguage.clsLanguage.langStr(2404, mVaultName), MsgBoxStyle.Critical, "CircuitWorks")
                IsPDMConnectionError = True
                Return False
            End If

        Catch ex As Exception
            '-------- could not login.  show a message and exit function
            MsgBox(cwLanguage.clsLanguage.langStr(2404, mVaultName), MsgBoxStyle.Critical, "CircuitWorks")
            IsPDMConnectionError = True
            Return False
        End Try
        file = Nothing
        Try
            folder = Nothing
            file = mVault.GetFileFromPath(Filename, folder)
        Catch ex As Exception
        End Try
        '------ First check the selected file - we expect this to be in the PDM
        '------- so if this information is not in the pdm then something is out of sync (file removed?)
        If Not file Is Nothing Then
            '------ Found the file
            If Revision Is Nothing Then Return True
            If TypeOf (Revision) Is Integer Then
                Return file.CurrentVersion = Revision
            ElseIf TypeOf (Revision) Is String Then
                Return file.CurrentRevision = Revision
            End If
        End If

        '---------- Check for a file with the same name but located elsewhere in the vault
        newfile = FindFileInPDMWE(System.IO.Path.GetFileName(Filename))
        '------- The file will be replaced if there is any file found that can work
        If newfile <> "" Then
            If Revision Is Nothing Then Return True
            folder = Nothing
            file = mVault.GetFileFromPath(newfile, folder)
            If Not file Is Nothing Then
                '------ subsitute for proceeding functions
                If TypeOf Revision Is Integer Then
                    Return file.CurrentVersion = Revision
                ElseIf TypeOf Revision Is String Then
                    Return file.CurrentRevision = Revision
                Else
                    '------- unknown datatype passed.
                    Return True
                End If
            End If
        End If

        Return False
    End Function

    Private Function ExistsInVault(ByVal Filename As String, Optional ByVal Revision As Object = Nothing) As Boolean Implements IPdm.ExistsInPDM
        Return ExistsInPDM(Filename, Revision)
    End Function

    'Retrieve the file from the vault
    Public Function GetFile(ByVal Filename As String, ByVal destFolder As String, Optional Revision As Object = Nothing) As Boolean Implements IPdm.GetFile

        Dim file As IEdmFile5
        file = Nothing
        Connect(mUserName, mPassword, mVaultName)

        If Not mVault Is Nothing Then
            If mVault.IsLoggedIn = True Then
                Dim folder As IEdmFolder5 = Nothing
                file = mVault.GetFileFromPath(Filename, folder)
                If Not file Is Nothing Then
                    Dim version As Integer = file.GetLocalVersionNo(Filename)
                    '------- Check if we already have the latest (or requested version) or are working on it
                    Dim wanted As Integer = file.CurrentVersion
                    If TypeOf Revision Is Integer AndAlso CInt(Revision) > 0 Then wanted = CInt(Revision)
                    If (version = wanted And Not TypeOf Revision Is String) Or (IsCheckedOutToMe(file) And IsCheckedOutOnThisMachine(file)) Then
                        Return True
                    End If
                    file.GetFileCopy(0, Revision, destFolder, 1, "")

                    version = file.GetLocalVersionNo(Filename)
                    If TypeOf Revision Is String Then Return version > 0
                    Return version = wanted
                End If
            End If
        End If

        Return False
    End Function

    Public Function GetVaultRoot() As String Implements IPdm.GetVaultRoot
        Connect(mUserName, mPassword, mVaultName)
        If Not mVault Is Nothing Then
            Return mVault.RootFolderPath
        Else
            Return ""
        End If
    End Function

    Public Function Connect(ByVal Username As String, ByVal Password As String, ByVal VaultServername As String) As Boolean Implements IPdm.Connect
        '--------- This function will setup a connection to the enterprise PDM vault using 
        '--------- The username and password provided.  If these are blank then the function will attempt
        '-------- an automatic login
        Dim found As Boolean

        mUserName = Username
        mPassword = Password
        mVaultName = VaultServername

        Try
            If mVault Is Nothing Then
                mVault = New EdmVault5
            End If
            Dim views() As EdmViewInfo = Nothing
            If Not mVault Is Nothing Then
                If mVault.IsLoggedIn = False Then
                    '---- Handle the case where no vault has been selected
                    '------ get the list of vaults and default to the first vault
                    CType(mVault, IEdmVault8).GetVaultViews(views, False)
                    If Not views Is Nothing Then
                        For Each V As EdmViewInfo In views
                            If VaultServername.ToUpper = V.mbsVaultName.ToUpper Then
                                found = True
                            End If
                        Next
                        If found = True Then
                            '-------- Found a match
                        Else
                            '------ Did not find a match, get the first vault and connect to it
                            VaultServername = GetVaultView()
                            If VaultServername = "" Then
                                '------- Something failed, there are no views
                                Return False
                            End If
                        End If
                    Else
                        Return False
                    End If
                End If
            End If

            If mVault.IsLoggedIn = False Then
                '--------- Check that we have a username and password
                If Not Username = "" Then
                    mVault.Login(Username, Password, VaultServername)
                Else
                    mVault.LoginAuto(VaultServername, 0)
                End If
            End If
        Catch ex As Exception
            Return False
        End Try
        If Not mVault Is Nothing Then
            Return mVault.IsLoggedIn
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Returns the pdm product name
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property PDMSystem() As String Implements IPdm.PDMSystem
        Get
            Return "EnterprisePDM"
        End Get
    End Property

    Dim mVaultName As String
    Dim mUserName As String
    Dim mPassword As String

    'Checks a file into and out of the Database.  Used to update the data files stored on the server
    Public Function CheckIn(ByVal Filename As String, ByVal KeepCheckedOut As Boolean, ByVal RemoveLocalCopy As Boolean) As Boolean Implements IPdm.CheckIn
        Dim file As IEdmFile5
        Dim ret As Boolean
        Dim flags As EdmUnlockFlag
        file = Nothing
        Connect(mUserName, mPassword, mVaultName)

        If KeepCheckedOut = True Then flags = EdmUnlockFlag.EdmUnlock_KeepLocked Else flags = EdmUnlockFlag.EdmUnlock_Simple
        If RemoveLocalCopy = True Then flags = flags Or EdmUnlockFlag.EdmUnlock_RemoveLocalCopy
        Try
            Dim folder As IEdmFolder5 = Nothing
            file = mVault.GetFileFromPath(Filename, folder)
        Catch ex As Exception
            '----------- This can be an error - if the file is not in the vault then this code shoudl trigger
        End Try
        '---- Make sure that we have a file object - we do not want to try and add 
        '-------- any file that IS in the vault.  A second version of the file is not
        '-------- what we are looking for.
        If (file Is Nothing) And (System.IO.File.Exists(Filename)) AndAlso (Filename.ToUpper.Contains(mVault.RootFolderPath.ToUpper)) Then
            file = AddFile2(Filename)
        End If
        If Not file Is Nothing Then
            If IsCheckedOutToMe(file) And IsCheckedOutOnThisMachine(file) Then
                file.UnlockFile(0, "", flags, Nothing)
                ret = True
            End If
        End If
        Return ret

    End Function
End Class
