''' <summary>
''' Two setup-wizard dialogs: one asks whether to copy a component whose file is missing, and one
''' asks how to handle an existing library at a new location. Each constructor builds the controls
''' first and then calls TranslateForm, which swaps the English defaults for language-table strings.
''' Only after that does it fill the %1/%2 placeholders in the label, because translation overwrites
''' the label text. Callers show the form modally and then read the public fields ApplyToAll or
''' CopyLibrary.
''' </summary>
Public Class frmFileNotFound
    ''' <summary>
    ''' Set from the checkbox by either button; stays False if the form is closed any other way.
    ''' </summary>
    Public ApplyToAll As Boolean
    Private sFileNotFound As String = "File not found"
    ''' <summary>
    ''' %1 takes the file name and %2 the component name, filled by the two-argument constructor.
    ''' </summary>
    Private sCaption As String = "The file '%1' for the component '%2' does not exist.  Do you want to copy the component anyway?"
    Private sApplyToAll As String = "Apply to all"
    Private sYes As String = "&Yes"
    Private sNo As String = "&No"
    Public Sub TranslateForm()
        sFileNotFound = cwLanguage.clsLanguage.langStr(1908)
        sCaption = cwLanguage.clsLanguage.langStr(1909)
        sApplyToAll = cwLanguage.clsLanguage.langStr(1892)
        sYes = cwLanguage.clsLanguage.langStr(1122)
        sNo = cwLanguage.clsLanguage.langStr(1123)
        lblCaption.Text = sCaption
        Me.Text = sFileNotFound
        btnYes.Text = sYes
        btnNo.Text = sNo
        chkDontAskAgain.Text = sApplyToAll
    End Sub
    Public Sub New(ByVal fileName As String, ByVal compName As String)
        ' Runs InitializeComponent and TranslateForm first, so the replacements act on the
        ' translated caption; a translation lacking %1 or %2 simply omits that value.
        Me.New()
        Me.lblCaption.Text = Me.lblCaption.Text.Replace("%1", fileName)
        Me.lblCaption.Text = Me.lblCaption.Text.Replace("%2", compName)
    End Sub
    Public Sub New()
        InitializeComponent()
        TranslateForm()
    End Sub

    Private Sub btnYes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnYes.Click
        ' Example: box checked and No clicked gives ApplyToAll True with DialogResult No.
        ApplyToAll = chkDontAskAgain.Checked
        Me.DialogResult = Windows.Forms.DialogResult.Yes
    End Sub

    Private Sub btnNo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNo.Click
        ApplyToAll = chkDontAskAgain.Checked
        Me.DialogResult = Windows.Forms.DialogResult.No
    End Sub
End Class

Public Class frmCopyLibrary
    ''' <summary>
    ''' Becomes True only when OK is accepted with the copy option selected; Cancel leaves it False.
    ''' </summary>
    Public CopyLibrary As Boolean = False
    Private sExistingLibrary As String = "You already have a CircuitWorks libarary located here:  '%1'. Select one of the following options:"
    Private sCopyOverwrite As String = "Copy components to the new library location."
    Private sChangeLocation As String = "Change the library location without copying components."
    Private sOK As String = "&OK"
    Private sCancel As String = "&Cancel"

    Public Sub New(ByVal libLocation As String)
        InitializeComponent()
        TranslateForm()
        ' Must follow TranslateForm, which resets the label to the raw string.
        lblExistingLibrary.Text = lblExistingLibrary.Text.Replace("%1", libLocation)
    End Sub
    Public Sub TranslateForm()
        sExistingLibrary = cwLanguage.clsLanguage.langStr(1872)
        sCopyOverwrite = cwLanguage.clsLanguage.langStr(1873)
        sChangeLocation = cwLanguage.clsLanguage.langStr(1874)
        sOK = cwLanguage.clsLanguage.langStr(724)
        sCancel = cwLanguage.clsLanguage.langStr(719)
        lblExistingLibrary.Text = sExistingLibrary
        rdoCopyOverwrite.Text = sCopyOverwrite
        rdoChangeLocation.Text = sChangeLocation
        btnOK.Text = sOK
        btnCancel.Text = sCancel
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Neither option starts checked, so OK without a choice keeps the dialog open after
        ' the message.
        If rdoChangeLocation.Checked = False And rdoCopyOverwrite.Checked = False Then
            MsgBox("Please select a copy option for your previous library. The wizard cannot proceed without this.", MsgBoxStyle.Exclamation, Me.Text)
            Me.DialogResult = System.Windows.Forms.DialogResult.None
        Else
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            CopyLibrary = rdoCopyOverwrite.Checked
            Me.Close()
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
