''' <summary>
''' The mailboxes of the EDMD message table (column MailBox).
''' </summary>
Public Class clsEDMDMessage
    ''' <summary>Messages found in the shared folder.</summary>
    Public Const Inbox As Integer = 0
    ''' <summary>Messages this program wrote.</summary>
    Public Const Sent As Integer = 1
End Class
