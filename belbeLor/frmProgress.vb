' Shows the progress of a long task in a window titled with the application name from the options
' singleton. Callers append status lines with ShowFeedback and move a counted progress bar with
' ShowProgress. ShowFeedback pumps the message loop, so lines appear while work runs on the UI
' thread.
Imports cwOPTDEF
Public Class frmProgress
    Inherits DevComponents.DotNetBar.Office2007Form


    Dim UseNewIcons As Boolean = True
    Private AppName As String
    Public Property FormStatus() As Byte
        Get
            FormStatus = lFormStatus
        End Get
        Set(ByVal Value As Byte)
            lFormStatus = Value
        End Set
    End Property

    Private lFormStatus As Byte = 0
    Public CanClose As Boolean = False


#Region "Constructor/Destructor"

    Public Sub New()
        MyBase.New()

        InitializeComponent()
        AppName = clsOptions.Instance.AppName
        Me.Text = AppName

        ClearProgress()


    End Sub


#End Region

    Public Sub ClearProgress()
        ' Sets the bar to zero of zero and the label to "0/0".
        ShowProgress(0, 0)
    End Sub

    Public Function ShowFeedback(ByVal MessageIn As String, ByVal ImageNo As Integer) As Boolean
        Dim lItem As System.Windows.Forms.ListViewItem

        MessageIn = " " & MessageIn
        ' A negative ImageNo adds the line without an image.
        If ImageNo < 0 Then
            lItem = lvProgress.Items.Add(MessageIn)
        Else
            lItem = lvProgress.Items.Add(MessageIn, ImageNo)
        End If

        lItem.EnsureVisible()
        ' DoEvents lets the form repaint before the caller's work continues.
        System.Windows.Forms.Application.DoEvents()
        lItem = Nothing

    End Function

    Public Sub ShowProgress(ByVal NoIn As Integer, ByVal OutOf As Integer)
        ' Maximum is set before Value so the new value is checked against the new range.
        ProgressBar.Maximum = OutOf
        ' Counts above the total are clamped, so ShowProgress(7, 5) shows 5/5.
        If NoIn > OutOf Then NoIn = OutOf
        ProgressBar.Value = NoIn
        lblCount.Text = NoIn & "/" & OutOf

        barStatus.Refresh()
    End Sub


    Private Sub frmProgress_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd
        ' The column and bar widths follow the form width, less fixed margins.
        lvProgress.Columns(0).Width = Me.Width - 14
        ProgressBar.Width = Me.Width - 80
        barStatus.Refresh()
    End Sub
End Class
