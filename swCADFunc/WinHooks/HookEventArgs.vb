' Carries a Windows hook code and its wParam and lParam values to event handlers.
Namespace WinHooks
Public Class HookEventArgs
    Inherits EventArgs
    Public HookCode As Integer
    Public wParam As IntPtr
    Public lParam As IntPtr
End Class
End Namespace
