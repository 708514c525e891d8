''' <summary>
''' Asks whether a component that is already in the library takes the part file being added.
''' retval: 0 yes, 1 no, 3 yes to all, 4 no to all (from 3 on the caller keeps the answer for the
''' files that follow).
''' </summary>
Public Class frmUpdate
    Inherits DevComponents.DotNetBar.Office2007Form

    ''' <summary>
    ''' Starts at 1, so closing the window without clicking an answer reads as No.
    ''' </summary>
    Public retval As Integer = 1

    Private WithEvents lblQuestion As System.Windows.Forms.Label
    Private WithEvents btnYes As System.Windows.Forms.Button
    Private WithEvents btnNo As System.Windows.Forms.Button
    Private WithEvents btnYesAll As System.Windows.Forms.Button
    Private WithEvents btnNoAll As System.Windows.Forms.Button

    ''' <summary>
    ''' ShortName and Subtype only fill the question text. The four buttons sit 84 pixels apart (12,
    ''' 96, 180, 264), so the last one ends at 344, inside the 360-wide client area.
    ''' </summary>
    Public Sub New(ByVal ShortName As String, ByVal Subtype As String)
        lblQuestion = New System.Windows.Forms.Label() With {.Location = New System.Drawing.Point(12, 12), .Size = New System.Drawing.Size(336, 40),
            .Text = "The library already holds " & ShortName & " (" & Subtype & "). Update it with this part file?"}
        btnYes = NewButton("&Yes", 12)
        btnNo = NewButton("&No", 96)
        btnYesAll = NewButton("Yes to &all", 180)
        btnNoAll = NewButton("N&o to all", 264)
        Controls.AddRange(New System.Windows.Forms.Control() {lblQuestion, btnYes, btnNo, btnYesAll, btnNoAll})
        ClientSize = New System.Drawing.Size(360, 92)
        FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ShowIcon = False
        StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Text = cwOPTDEF.clsOptions.Instance.AppName
    End Sub

    ''' <summary>
    ''' Every answer button shares the row at y=60 and an 80×23 size; only the caption and the left
    ''' edge differ.
    ''' </summary>
    Private Function NewButton(ByVal Caption As String, ByVal Left As Integer) As System.Windows.Forms.Button
        Return New System.Windows.Forms.Button() With {.Text = Caption, .Location = New System.Drawing.Point(Left, 60), .Size = New System.Drawing.Size(80, 23)}
    End Function

    ''' <summary>
    ''' One handler serves all four buttons, and any sender that isn't Yes, No or Yes to all falls
    ''' through to 4. The buttons set no DialogResult, so the caller reads retval rather than the
    ''' dialog result.
    ''' </summary>
    Private Sub Answer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnYes.Click, btnNo.Click, btnYesAll.Click, btnNoAll.Click
        If sender Is btnYes Then
            retval = 0
        ElseIf sender Is btnNo Then
            retval = 1
        ElseIf sender Is btnYesAll Then
            retval = 3
        Else
            retval = 4
        End If
        Close()
    End Sub

End Class
