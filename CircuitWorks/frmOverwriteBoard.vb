Imports cwOPTDEF.clsOptions

''' <summary>The choice for a file that exists; below Use_Existing the file is built again.</summary>
Public Enum enumOverwrite
    Not_Asked = 0
    Overwrite = 1
    Overwrite_All = 2
    Use_Existing = 3
    Cancel_Operation = 4
End Enum

Public Class frmOverwriteBoard

    ''' <summary>
    ''' Set as a field initializer so it exists before InitializeComponent, which loads the warning
    ''' icon through it.
    ''' </summary>
    Dim objDPIHelper As cwDPIHelper.clsCWDPIHelper = cwDPIHelper.clsCWDPIHelper.Instance()
    ''' <summary>
    ''' 0 for Cancel or closing the window any other way, 1 for Overwrite, 2 for Use Existing.
    ''' </summary>
    Public formReturnVal As Byte = 0
    ''' <summary>The last choice made (enumOverwrite); callers also set it when no prompt is shown.</summary>
    Public OverwriteStatus As Integer = enumOverwrite.Not_Asked

    ''' <summary>Names the existing file the prompt is about.</summary>
    Public Sub SetCaption(ByVal fileName As String)
        Me.lblCaption.Text = cwLanguage.clsLanguage.langStr(1660, fileName)
    End Sub

    Public Sub New(ByVal fileName As String)

        InitializeComponent()

        Me.Text = cwLanguage.clsLanguage.langStr(1659) 'CircuitWorks
        Me.lblCaption.Text = cwLanguage.clsLanguage.langStr(1660, fileName) 'Board model "XXX" already exists.
        Me.lblCaption2.Text = cwLanguage.clsLanguage.langStr(1661)  'Do you want CircuitWorks to use this existing file in the assembly
        chkDontRemind.Text = cwLanguage.clsLanguage.langStr(1228)
        btnOverwrite.Text = cwLanguage.clsLanguage.langStr(1663)
        btnUseExisting.Text = cwLanguage.clsLanguage.langStr(1664)
        btnCancel.Text = cwLanguage.clsLanguage.langStr(719)


    End Sub

    Private Sub btnOverwrite_Click(sender As Object, e As EventArgs) Handles btnOverwrite.Click
        ' The choice is stored and saved only when the box is ticked.
        If chkDontRemind.Checked Then
            Instance.PromptBoardSave = False
            Instance.LastOverwriteStatusForBoard = eOverwriteStatus.eSelectToOverwriteBoard
            Instance.Save()
        End If
        formReturnVal = 1
        OverwriteStatus = enumOverwrite.Overwrite
        Me.Close()

    End Sub

    Private Sub btnUseExisting_Click(sender As Object, e As EventArgs) Handles btnUseExisting.Click
        If chkDontRemind.Checked Then
            Instance.PromptBoardSave = False
            Instance.LastOverwriteStatusForBoard = eOverwriteStatus.eSelectToUseExistingBoard
            Instance.Save()
        End If
        formReturnVal = 2
        OverwriteStatus = enumOverwrite.Use_Existing
        Me.Close()

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click

        chkDontRemind.Checked = False
        ' Cancel saves its status but never clears PromptBoardSave, so a ticked box is ignored.
        Instance.LastOverwriteStatusForBoard = eOverwriteStatus.eCancelToOverwrite
        Instance.Save()
        formReturnVal = 0
        OverwriteStatus = enumOverwrite.Cancel_Operation
        Me.Close()

    End Sub


End Class
