Imports System.Runtime.InteropServices

''' <summary>
''' Sends a mail through the system's mail program (Simple MAPI): the mail program opens the
''' message, addressed and with the files attached, for the person to send.
''' </summary>
Public Class MAPI

    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)>
    Private Class MapiMessage
        Public Reserved As Integer
        Public Subject As String
        Public NoteText As String
        Public MessageType As String
        Public DateReceived As String
        Public ConversationID As String
        Public Flags As Integer
        Public Originator As IntPtr
        Public RecipCount As Integer
        Public Recips As IntPtr
        Public FileCount As Integer
        Public Files As IntPtr
    End Class

    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)>
    Private Structure MapiRecipDesc
        Public Reserved As Integer
        Public RecipClass As Integer
        Public Name As String
        Public Address As String
        Public EIDSize As Integer
        Public EntryID As IntPtr
    End Structure

    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)>
    Private Structure MapiFileDesc
        Public Reserved As Integer
        Public Flags As Integer
        Public Position As Integer
        Public PathName As String
        Public FileName As String
        Public FileType As IntPtr
    End Structure

    Private Declare Ansi Function MAPISendMail Lib "mapi32.dll" (ByVal session As IntPtr, ByVal hwnd As IntPtr, ByVal message As MapiMessage, ByVal flags As Integer, ByVal reserved As Integer) As Integer

    Private Const MAPI_TO As Integer = 1
    Private Const MAPI_LOGON_UI As Integer = 1
    Private Const MAPI_DIALOG As Integer = 8

    ''' <summary>Files are given as full paths joined with ";". True when the mail program took the message.</summary>
    Public Shared Function SendMail(ByVal ToAddress As String, ByVal Subject As String, ByVal Body As String, ByVal Files As String) As Boolean
        Dim msg As New MapiMessage With {.Subject = Subject, .NoteText = Body}
        Dim recip As New MapiRecipDesc With {.RecipClass = MAPI_TO, .Name = ToAddress, .Address = "SMTP:" & ToAddress}
        Dim paths() As String = If(String.IsNullOrEmpty(Files), New String() {}, Files.Split(";"c))
        Dim recipSize As Integer = Marshal.SizeOf(GetType(MapiRecipDesc))
        Dim fileSize As Integer = Marshal.SizeOf(GetType(MapiFileDesc))
        msg.Recips = Marshal.AllocHGlobal(recipSize)
        msg.Files = If(paths.Length = 0, IntPtr.Zero, Marshal.AllocHGlobal(fileSize * paths.Length))
        Try
            Marshal.StructureToPtr(recip, msg.Recips, False)
            msg.RecipCount = 1
            For i As Integer = 0 To paths.Length - 1
                Dim f As New MapiFileDesc With {.Position = -1, .PathName = paths(i), .FileName = IO.Path.GetFileName(paths(i))}
                Marshal.StructureToPtr(f, msg.Files + i * fileSize, False)
            Next
            msg.FileCount = paths.Length
            Return MAPISendMail(IntPtr.Zero, IntPtr.Zero, msg, MAPI_LOGON_UI Or MAPI_DIALOG, 0) = 0
        Finally
            Marshal.FreeHGlobal(msg.Recips)
            If msg.Files <> IntPtr.Zero Then Marshal.FreeHGlobal(msg.Files)
        End Try
    End Function

End Class
