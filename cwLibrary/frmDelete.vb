' Confirmation dialog for deleting one or more items: a caller sets the question with SetCaption,
' shows the form, then reads DeleteStatus and DeleteParts after it closes. Yes and No record their
' choice and close; closing any other way leaves DeleteStatus at its previous value, initially 0.
Imports DevComponents.DotNetBar
Imports cwLanguage
Imports cwOPTDEF
Public Class frmDelete : Inherits Office2007Form

    Private lDeleteStatus As Byte
    Private lDeleteParts As Boolean

    Public Sub New()

        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        TranslateForm()

    End Sub

    Private Sub TranslateForm()
        ' Sets the language first so every following string lookup uses the current option.
        clsLanguage.CurrentLanguage = clsOptions.Instance.CurrentLanguage
        Me.Text = clsLanguage.langStr(786)
        chkDeleteParts2.Text = clsLanguage.langStr(328, clsOptions.Instance.CADSystemName)
        btnYes.Text = clsLanguage.langStr(732)
        btnNo.Text = clsLanguage.langStr(734)
    End Sub

    Private Sub btnYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnYes.Click

        lDeleteStatus = 2
        ' The parts choice is taken only on Yes; after No, DeleteParts keeps its earlier value.
        lDeleteParts = chkDeleteParts2.Checked
        Me.Close()

    End Sub

    Private Sub btnNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNo.Click

        lDeleteStatus = 1
        Me.Close()

    End Sub

    Public Function SetCaption(ByVal cCnt As Integer) As Boolean

        Try
            ' A count of 1 gets the singular text; otherwise the count fills the message, e.g. 3
            ' passes "3".
            If cCnt = 1 Then
                lblDelete.Text = clsLanguage.langStr(1245)
            Else
                lblDelete.Text = clsLanguage.langStr(1246, cCnt.ToString)
            End If
            Return True
        Catch
            Return False
        End Try

    End Function

    ''' <summary>The values of DeleteStatus after a button is pressed.</summary>
    Public Enum DeleteCodes As Byte
        No = 1
        Yes = 2
    End Enum

    ''' <summary>The question for one component, named with its CAD file.</summary>
    Public Function SetCaption(ByVal NameIn As String, ByVal FileIn As String) As Boolean
        If Not SetCaption(1) Then Return False
        ' Appends the name and file on a new line, e.g. "Bolt (bolt.prt)".
        lblDelete.Text &= vbCrLf & NameIn & " (" & FileIn & ")"
        Return True
    End Function

    Public Property DeleteStatus() As Byte
        Get
            Return lDeleteStatus
        End Get
        Set(ByVal Value As Byte)
            lDeleteStatus = Value
        End Set
    End Property

    Public Property DeleteParts() As Boolean
        Get
            Return lDeleteParts
        End Get
        Set(ByVal Value As Boolean)
            lDeleteParts = Value
        End Set
    End Property
End Class
