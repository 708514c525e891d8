''' <summary>
''' Notice that the ECAD side has sent an update of this board to the platform; shown at the
''' bottom of the main window until closed.
''' </summary>
Public Class frmECADUpdateNotification
    Inherits System.Windows.Forms.Form

    Public Sub New()
        Text = cwOPTDEF.clsOptions.Instance.ShortAppName
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        ShowInTaskbar = False
        ClientSize = New Size(320, 80)
        Dim btnOK As New Button With {.Text = "OK", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}
        Controls.Add(New Label With {.Text = cwLanguage.clsLanguage.langStr(2930), .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter})
        Controls.Add(btnOK)
        AcceptButton = btnOK
    End Sub

    Public Sub setLocation(ByVal Position As Point)
        StartPosition = FormStartPosition.Manual
        Location = Position
    End Sub

End Class
