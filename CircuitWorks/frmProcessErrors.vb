''' <summary>
''' Tells that errors were met while the last run went on; they stand in the progress window.
''' </summary>
Public Class frmProcessErrors
    Inherits DevComponents.DotNetBar.Office2007Form

    Public Sub New()
        Text = cwOPTDEF.clsOptions.Instance.ShortAppName
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(360, 90)
        Dim btnOK As New Button With {.Text = "OK", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}
        Controls.Add(New Label With {.Text = "Errors were met. They are listed in the progress window.", .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter})
        Controls.Add(btnOK)
        AcceptButton = btnOK
    End Sub

End Class
