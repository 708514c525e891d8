''' <summary>
''' Asked when a settings file being loaded names other library folders than this machine's:
''' UpdateStatus is 1 to take the file's folders, 2 to keep this machine's, 0 to cancel the load.
''' </summary>
Public Class frmUpdateLibraryLocation
    Inherits System.Windows.Forms.Form

    Public Property UpdateStatus As Byte = 0

    Public Sub New()
        Text = "Load Settings"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        ClientSize = New Size(420, 120)
        Controls.Add(New Label With {.Text = "The settings file names other library folders than the ones this computer uses." & vbCrLf & "Which folders do you want to use?", .Location = New Point(12, 12), .Size = New Size(396, 50)})
        Dim x As Integer = 12
        For Each choice In {New With {.Text = "Use the file's folders", .Status = CByte(1)}, New With {.Text = "Keep my folders", .Status = CByte(2)}, New With {.Text = "Cancel", .Status = CByte(0)}}
            Dim status As Byte = choice.Status
            Dim btn As New Button With {.Text = choice.Text, .Location = New Point(x, 80), .Size = New Size(126, 26)}
            AddHandler btn.Click, Sub()
                                      UpdateStatus = status
                                      DialogResult = If(status = 0, DialogResult.Cancel, DialogResult.OK)
                                  End Sub
            Controls.Add(btn)
            If status = 0 Then CancelButton = btn
            x += 134
        Next
    End Sub

End Class
