' Wraps a PDMWorks vault connection behind IPdm so callers can check whether a document exists,
' save a copy to a local folder, or list document names. Each of these calls first runs Connect
' again with the user name, password and server stored by the previous Connect call. Because
' Connect throws when the user name is empty, a caller must call Connect with a nonempty user name
' before using any other operation. One connection object is shared: the first Connect logs in,
' and later calls only refresh it.
Imports PDMWorks.Interop

Public Class clsPDMWAPI
    Implements IPdm
    Private mUserName As String
    Private mPassword As String
    Private mServerName As String


    ''' <summary>
    ''' Stays Nothing until the Connection property or Connect first needs it. Connect uses this
    ''' Nothing state to choose between logging in and refreshing.
    ''' </summary>
    Private mConn As PDMWorks.Interop.pdmworks.PDMWConnection
    Public ReadOnly Property Connection As PDMWorks.Interop.pdmworks.PDMWConnection
        Get
            If mConn Is Nothing Then
                mConn = New PDMWorks.Interop.pdmworks.PDMWConnectionClass
            End If
            Return mConn
        End Get
    End Property

    Public Function GetAllDocNames(Optional ByVal ProjectName As String = "") As String()
        Connect(mUserName, mPassword, mServerName)
        Dim docs As PDMWorks.Interop.pdmworks.IPDMWDocuments
        ' A nonempty project name lists only that project's documents. An empty name asks the
        ' connection for documents with an empty filter string.
        If ProjectName <> "" Then
            Dim proj As PDMWorks.Interop.pdmworks.PDMWProject = CType(DirectCast(Connection, PDMWorks.Interop.pdmworks.IPDMWConnection).Projects.Item(ProjectName), PDMWorks.Interop.pdmworks.PDMWProject)
            docs = DirectCast(proj, PDMWorks.Interop.pdmworks.IPDMWProject).Documents
        Else
            docs = DirectCast(Connection, PDMWorks.Interop.pdmworks.IPDMWConnection).Documents("")
        End If
        ' Returns Nothing rather than an empty array when there are no documents.
        If docs Is Nothing Then Return Nothing
        If docs.Count = 0 Then Return Nothing
        Dim names(docs.Count - 1) As String
        For i = 0 To docs.Count - 1
            names(i) = CStr(docs(i).Name)
        Next
        Return names
    End Function

    ''' <summary>
    ''' The lookup matches on the bare file name, so any directory in Filename is ignored. A
    ''' Revision of Nothing is passed through unchanged.
    ''' </summary>
    Public Function ExistsInPDM(Filename As String, Optional Revision As Object = Nothing) As Boolean Implements IPdm.ExistsInPDM
        Connect(mUserName, mPassword, mServerName)
        Dim ver = DirectCast(Connection, PDMWorks.Interop.pdmworks.IPDMWConnection).GetSpecificDocument(IO.Path.GetFileName(Filename), Revision)
        If ver Is Nothing Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Returns False in each of these cases: the lookup throws, no document is found, the save
    ''' throws, or the file is missing afterward.
    ''' </summary>
    Public Function GetFile(Filename As String, destFolder As String, Optional Revision As Object = Nothing) As Boolean Implements IPdm.GetFile
        Dim filenameonly As String = IO.Path.GetFileName(Filename)
        If mUserName = "" Then Throw New Exception("No Username set in PDMWAPI Class")
        Connect(mUserName, mPassword, mServerName)

        Dim myver As PDMWorks.Interop.pdmworks.PDMWDocument
        Try
            myver = DirectCast(Connection, PDMWorks.Interop.pdmworks.IPDMWConnection).GetSpecificDocument(filenameonly, Revision)
        Catch ex As Exception
            Return False
        End Try
        If Not myver Is Nothing Then


            Try
                DirectCast(myver, PDMWorks.Interop.pdmworks.IPDMWDocument).Save(destFolder)
            Catch
                Return False
            End Try
            ' Success is judged by the file existing at destFolder, then a separator, then the
            ' bare name. For example, saving "C:\a\b.sldprt" into "D:\out" checks
            ' "D:\out\b.sldprt".
            If IO.File.Exists(destFolder & IO.Path.DirectorySeparatorChar & filenameonly) Then Return True
            Return False

        Else
            Return False
        End If
    End Function

    Public Function Connect(Username As String, Password As String, VaultServername As String) As Boolean Implements IPdm.Connect
        ' An empty server name defaults to localhost before the value is stored for later
        ' reconnects.
        If VaultServername = "" Then VaultServername = "localhost"
        mServerName = VaultServername
        mUserName = Username
        mPassword = Password

        If mUserName = "" Then Throw New Exception("No Username set in PDMWAPI Class")

        Dim x As Integer
        If mConn Is Nothing Then
            x = DirectCast(Connection, PDMWorks.Interop.pdmworks.IPDMWConnection).Login(Username, Password, VaultServername, 40000, 30000)
        Else
            DirectCast(Connection, PDMWorks.Interop.pdmworks.IPDMWConnection).Refresh()
        End If

        ' The Integer result converts to the Boolean return value. On the refresh path x keeps its
        ' default of 0, so that path returns False.
        Return x

    End Function

    Public ReadOnly Property PDMSystem As String Implements IPdm.PDMSystem
        Get
            Return "PDMWorks"
        End Get
    End Property
    Public Function CheckIn(Filename As String, KeepCheckedOut As Boolean, RemoveLocalCopy As Boolean) As Boolean Implements IPdm.CheckIn

        Dim newversion As PDMWorks.Interop.pdmworks.PDMWDocument = Nothing

        Dim filenameonly As String = IO.Path.GetFileName(Filename)

    End Function


    ''' <summary>
    ''' Always returns an empty string.
    ''' </summary>
    Public Function GetVaultRoot() As String Implements IPdm.GetVaultRoot

        Return ""
    End Function
End Class
