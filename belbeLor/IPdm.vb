''' <summary>
''' The document management vault the library's parts are kept in: log in, find, get and check in files.
''' </summary>
Public Interface IPdm
    ReadOnly Property PDMSystem As String
    Function Connect(Username As String, Password As String, VaultServername As String) As Boolean
    Function ExistsInPDM(Filename As String, Optional Revision As Object = Nothing) As Boolean
    Function GetFile(Filename As String, destFolder As String, Optional Revision As Object = Nothing) As Boolean
    Function CheckIn(Filename As String, KeepCheckedOut As Boolean, RemoveLocalCopy As Boolean) As Boolean
    Function GetVaultRoot() As String
End Interface
