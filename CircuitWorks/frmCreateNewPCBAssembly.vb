' Dialog that collects a title, enterprise item number and description for a new PCB assembly.
' Create copies the trimmed entries into the public fields, requires the first two, and closes
' with DialogResult OK, so the caller should check that result before reading the fields.
Imports cwLanguage

Public Class frmCreateNewPCBAssembly

    ''' <summary>
    ''' Set on every Create click, even when validation then keeps the dialog open.
    ''' </summary>
    Public title As String = ""
    Public enterpriseItemNum As String = ""
    Public description As String = ""

    Public Sub New()
        InitializeComponent()
        Me.Text = clsLanguage.langStr(2911)
        TranslateForm()
    End Sub

    Private Sub TranslateForm()
        Me.lblTitle.Text = clsLanguage.langStr(2913) & " * : "
        Me.lblEnterpriseItemNumber.Text = clsLanguage.langStr(2914) & " * : "
        Me.lblDescription.Text = clsLanguage.langStr(2915) & ": "

    End Sub

    Private Sub btnCreate_Click(sender As Object, e As EventArgs) Handles btnCreate.Click

        title = Me.txtERReleaseAssembly.Text.Trim
        enterpriseItemNum = Me.txtEnterpriseItemNumber.Text.Trim
        description = Me.txtDescription.Text.Trim

        ' Whitespace-only input is empty after Trim, so it counts as missing.
        If String.IsNullOrEmpty(title) Or String.IsNullOrEmpty(enterpriseItemNum) Then
            MessageBox.Show(clsLanguage.langStr(2917, clsLanguage.langStr(2913), clsLanguage.langStr(2914)), clsLanguage.langStr(2911), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' Closing a modal form without setting DialogResult returns Cancel.
        Me.Close()
    End Sub

    Private Sub frmCreateNewPCBAssembly_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        ' BeginInvoke moves focusing until after Shown finishes, when the text box can take focus.
        Me.BeginInvoke(New Action(Sub()
                                      Dim ctl = Me.txtERReleaseAssembly
                                      If ctl IsNot Nothing AndAlso ctl.Visible AndAlso ctl.Enabled Then ctl.Focus()
                                  End Sub))
    End Sub
End Class
