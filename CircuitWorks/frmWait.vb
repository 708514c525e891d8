''' <summary>
''' Small window shown while a file is read or a long step runs: the program's name and what it
''' is doing, with a running bar.
''' </summary>
Public Class frmWait
    Inherits System.Windows.Forms.Form

    Public Sub New()
        Me.New(cwOPTDEF.clsOptions.Instance.ShortAppName, "")
    End Sub

    Public Sub New(ByVal Caption As String, ByVal Message As String)
        Text = Caption
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        ControlBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(300, 70)
        Controls.Add(New ProgressBar With {.Style = ProgressBarStyle.Marquee, .Dock = DockStyle.Bottom, .Height = 18})
        Controls.Add(New Label With {.Text = Message, .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter})
    End Sub

End Class
