' Asks the user whether to save and update now or later, and reports the answer to the caller
' through formReturnVal once the form closes. The constructor titles the window and fills every
' label from language strings. Ticking the "don't show" box disables the don't-save button and,
' when a button is then clicked, switches on automatic saving in the shared options and saves
' them.
#Region "Imports"
#End Region ' Imports

Public Class frmSaveTo3DExperience

    ''' <summary>
    ''' Read by the caller after Close: 0 if the form closed without a button, 1 for save, 2 for
    ''' don't save.
    ''' </summary>
    Public formReturnVal As Byte = 0

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Me.Text = cwOPTDEF.clsOptions.Instance.ShortAppName
        ' Must follow InitializeComponent, because the controls it sets only exist afterwards.
        Call TranslateForm()
    End Sub

    Private Sub TranslateForm()
        Me.lblSaveAndUpdateCwDb.Text = cwLanguage.clsLanguage.langStr(2901)
        Me.lblRecomendSave.Text = cwLanguage.clsLanguage.langStr(2902)
        Me.btnSaveTo3dexperince.Text = cwLanguage.clsLanguage.langStr(2903)
        Me.lblSaveComponents.Text = cwLanguage.clsLanguage.langStr(2904)
        Me.btnDontSave.Text = cwLanguage.clsLanguage.langStr(2905)
        Me.lblSaveLater.Text = cwLanguage.clsLanguage.langStr(2906)
        Me.chkDontShow.Text = cwLanguage.clsLanguage.langStr(2907)
    End Sub

    Private Sub btnSaveTo3dexperince_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveTo3dexperince.Click
        If Me.chkDontShow.Checked Then
            'Save Options That show
            cwOPTDEF.clsOptions.Instance.AutoSaveTo3dexperience = True
            cwOPTDEF.clsOptions.Instance.Save()
        End If
        Me.formReturnVal = 1
        Me.Close()
    End Sub

    Private Sub btnDontSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDontSave.Click
        If Me.chkDontShow.Checked Then
            'Save Options That show
            cwOPTDEF.clsOptions.Instance.AutoSaveTo3dexperience = True
            cwOPTDEF.clsOptions.Instance.Save()
        End If
        Me.formReturnVal = 2
        Me.Close()
    End Sub

    Private Sub chkDontShow_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDontShow.CheckedChanged
        ' While the box is ticked, only the save button can be clicked, so the remembered choice
        ' can only be saving.
        If Me.chkDontShow.Checked Then
            Me.btnDontSave.Enabled = False
        Else
            Me.btnDontSave.Enabled = True
        End If
    End Sub
End Class
