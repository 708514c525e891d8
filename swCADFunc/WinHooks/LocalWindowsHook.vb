Namespace WinHooks

''' <summary>
''' The kinds of hook a LocalWindowsHook can follow.
''' </summary>
Public Enum HookType As Integer
    WH_KEYBOARD = 2
End Enum

''' <summary>
''' A keyboard hook local to the program's thread. It watches the messages of the thread's own
''' message loop through a message filter and raises HookInvoked for each key message, which
''' it never consumes: wParam holds the virtual key and lParam the key's repeat count, scan code
''' and flags.
''' </summary>
Public Class LocalWindowsHook
    Implements IMessageFilter

    Private Const HC_ACTION As Integer = 0
    Private Const WM_KEYFIRST As Integer = &H100
    Private Const WM_KEYLAST As Integer = &H109

    Private ReadOnly mHookType As HookType
    Private mInstalled As Boolean = False

    Public Event HookInvoked(ByVal sender As Object, ByVal e As HookEventArgs)

    Public Sub New(ByVal hook As HookType)
        mHookType = hook
    End Sub

    ''' <summary>
    ''' Starts watching the message loop of the calling thread. A second call does nothing.
    ''' </summary>
    Public Sub Install()
        If mInstalled Then Exit Sub
        Application.AddMessageFilter(Me)
        mInstalled = True
    End Sub

    Public Sub Uninstall()
        If Not mInstalled Then Exit Sub
        Application.RemoveMessageFilter(Me)
        mInstalled = False
    End Sub

    Public Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
        If mHookType = HookType.WH_KEYBOARD AndAlso m.Msg >= WM_KEYFIRST AndAlso m.Msg <= WM_KEYLAST Then
            Dim e As New HookEventArgs
            e.HookCode = HC_ACTION
            e.wParam = m.WParam
            e.lParam = m.LParam
            RaiseEvent HookInvoked(Me, e)
        End If
        Return False
    End Function

End Class

End Namespace
