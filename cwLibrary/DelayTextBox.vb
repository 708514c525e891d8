''' <summary>
''' A text box that raises TextChanged only once its text has stayed unchanged for Delay
''' milliseconds, so a search runs after the user pauses typing rather than on every key.
''' </summary>
Public Class DelayTextBox
    Inherits System.Windows.Forms.TextBox

    Private WithEvents tmrDelay As New System.Windows.Forms.Timer()

    ''' <summary>
    ''' The pause, in milliseconds, after the last change before TextChanged is raised.
    ''' </summary>
    Public Property Delay() As Integer
        Get
            Return tmrDelay.Interval
        End Get
        Set(ByVal value As Integer)
            tmrDelay.Interval = value
        End Set
    End Property

    Protected Overrides Sub OnTextChanged(ByVal e As System.EventArgs)
        ' Each change starts the pause again.
        tmrDelay.Stop()
        tmrDelay.Start()
    End Sub

    Private Sub tmrDelay_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrDelay.Tick
        tmrDelay.Stop()
        MyBase.OnTextChanged(System.EventArgs.Empty)
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then tmrDelay.Dispose()
        MyBase.Dispose(disposing)
    End Sub

End Class
