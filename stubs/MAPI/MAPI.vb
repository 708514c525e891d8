''' <summary>
''' Stand-in for the system's mail client (Simple MAPI), which is a host program that isn't here. A sent
''' message is written, with its attachments copied beside it, into a folder of its own under the outbox
''' folder named in the environment variable MAPI_OUTBOX: "message.txt" holds the receiver, the subject,
''' the attachment names and the body.
''' </summary>
Public Class MAPI

    ''' <summary>Files are given as full paths joined with ";". True when the message was written.</summary>
    Public Shared Function SendMail(ByVal ToAddress As String, ByVal Subject As String, ByVal Body As String, ByVal Files As String) As Boolean
        Dim outbox As String = Environment.GetEnvironmentVariable("MAPI_OUTBOX")
        If String.IsNullOrEmpty(outbox) Then Return False
        Dim folder As String = Path.Combine(outbox, DateTime.Now.ToString("yyyyMMdd-HHmmss-fff"))
        Directory.CreateDirectory(folder)
        Dim paths() As String = If(String.IsNullOrEmpty(Files), New String() {}, Files.Split(";"c))
        For Each f As String In paths
            File.Copy(f, Path.Combine(folder, Path.GetFileName(f)), True)
        Next
        File.WriteAllText(Path.Combine(folder, "message.txt"), "To: " & ToAddress & vbLf & "Subject: " & Subject & vbLf &
                          "Attachments: " & String.Join(";", paths.Select(Function(f) Path.GetFileName(f))) & vbLf & vbLf & Body)
        Return True
    End Function

End Class
