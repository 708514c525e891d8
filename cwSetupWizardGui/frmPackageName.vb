Imports System.Windows.Forms
Imports System.Drawing

Public Class frmPackageName

#Region "Variables"
    ''' <summary>
    ''' Defaults used until TranslateForm replaces them. The caption keeps the %1 placeholder for
    ''' the file name.
    ''' </summary>
    Private sCaption As String = "CircuitWorks cannot obtain the 'Package Name' or 'Part Number' properties from the file '%1'. You can enter the property values below, or click cancel to ignore this file."
    Private sPreview As String = "Preview:"
    Private sPackageName As String = "Package name:"
    Private sPartNo As String = "Part number:"
    Private sOK As String = "&OK"
    Private sCancel As String = "&Cancel"
    Private sMoreInfoRequired As String = "More information is required"
    Private sNotEntered1 As String = "'Package name' is a required field. Please enter a value and try again."
    Private sNotEntered2 As String = "'Part number' is a required field. Please enter a value and try again."
    Public PartNumber As String
    Public PackageName As String
#End Region

    ''' <summary>
    '''     This function checks if the package name is selected as the match name property
    ''' </summary>
    Public Shared Function PackageNameRequired() As Boolean
        ' MatchNameBy 1 and 5 appear in both this list and PartNumberRequired's, so those settings
        ' require both fields.
        Select Case cwOPTDEF.clsOptions.Instance.MatchNameBy
            Case 0, 1, 3, 5
                Return True
        End Select

        Return False
    End Function

    ''' <summary>
    '''     This function checks if the part number is selected as the match name property
    ''' </summary>
    Public Shared Function PartNumberRequired() As Boolean
        Select Case cwOPTDEF.clsOptions.Instance.MatchNameBy
            Case 1, 2, 4, 5
                Return True
        End Select

        Return False
    End Function

    ''' <summary>
    '''     Translate Form
    ''' </summary>
    Private Sub TranslateForm()
        'Load Text strings
        sCaption = cwLanguage.clsLanguage.langStr(1893)
        sPreview = cwLanguage.clsLanguage.langStr(1894)     'Preview:
        sPackageName = cwLanguage.clsLanguage.langStr(1869) + ":"   'Package name:
        sPartNo = cwLanguage.clsLanguage.langStr(1870) + ":"        'Part number:
        sOK = cwLanguage.clsLanguage.langStr(724)                   '&OK
        sCancel = cwLanguage.clsLanguage.langStr(719)               '&Cancel
        sMoreInfoRequired = cwLanguage.clsLanguage.langStr(1895)    'More information is required
        sNotEntered1 = cwLanguage.clsLanguage.langStr(1896)         '"'Package name' is a required field. Please enter a value and try again."
        sNotEntered2 = cwLanguage.clsLanguage.langStr(1897)         '"'Part number' is a required field. Please enter a value and try again."

        'Place Text and Controls on form
        lblCaption.Text = sCaption
        lblNewFile.Text = sPreview
        lblPackageName.Text = sPackageName
        lblPartNo.Text = sPartNo
        btnOK.Text = sOK
        btnCancel.Text = sCancel
    End Sub

    Public Sub New(ByVal fullPathName As String, ByVal fileName As String, ByVal packageName As String, ByVal partNumber As String)
        Dim useMemory As Boolean = False

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Must run after InitializeComponent, because it writes control text. It must also run
        ' before the %1 replacement and the "*" marks below, or the translated text would
        ' overwrite them.
        TranslateForm()

        'Place image on form
        pictNew.Image = swDocManger.clsSWDocument.Instance.GetPreviewBitmap(fullPathName, "", useMemory)

        'Update the caption with the file name
        lblCaption.Text = lblCaption.Text.Replace("%1", System.IO.Path.GetFileName(fileName))
        txtPackageName.Text = packageName
        txtPartNo.Text = partNumber

        'Mark required fields
        If PackageNameRequired() Then
            ' The red label color reflects only the value passed in when the dialog opens. Later
            ' edits recolor the text box through TextChanged, not the label.
            lblPackageName.Text += "*"
            If txtPackageName.Text = "" Then lblPackageName.ForeColor = Color.Red
        End If

        If PartNumberRequired() Then
            lblPartNo.Text += "*"
            If txtPartNo.Text = "" Then lblPartNo.ForeColor = Color.Red
        End If

    End Sub

    ''' <summary>
    ''' Designer-only constructor: it skips translation, the preview and the required marks, so the
    ''' English defaults above stay in effect.
    ''' </summary>
    Public Sub New()
        'This is required for the designer
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        'Close selected form
        Me.Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' These are copied before validation, so a rejected OK leaves them filled. Callers should
        ' read them only when DialogResult is OK.
        PartNumber = txtPartNo.Text
        PackageName = txtPackageName.Text

        ' Only an exactly empty string fails, so whitespace passes. Package name is checked first,
        ' so only one warning shows per click.
        If PackageNameRequired() And txtPackageName.Text = "" Then
            MessageBox.Show(sNotEntered1, sMoreInfoRequired, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        If PartNumberRequired() And txtPartNo.Text = "" Then
            MessageBox.Show(sNotEntered2, sMoreInfoRequired, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        'Close selected form
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub txtPackageName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPackageName.TextChanged
        ' Fields that are not required keep their default text color, whatever they contain.
        If PackageNameRequired() Then
            If txtPackageName.Text = "" Then
                txtPackageName.ForeColor = Color.Red
            Else
                txtPackageName.ForeColor = Color.Black
            End If
        End If
    End Sub

    Private Sub txtPartNo_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPartNo.TextChanged
        If PartNumberRequired() Then
            If txtPartNo.Text = "" Then
                txtPartNo.ForeColor = Color.Red
            Else
                txtPartNo.ForeColor = Color.Black
            End If
        End If
    End Sub


    Private Sub frmPackageName_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
