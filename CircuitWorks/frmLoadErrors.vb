Imports cwUDTDEF

''' <summary>
''' The problems met while reading a design: one line each, with the board and library files
''' read. A fatal one makes the read unusable (CriticalError).
''' </summary>
Public Class frmLoadErrors
    Inherits DevComponents.DotNetBar.Office2007Form

    ''' <summary>
    ''' Set before SetMessage is called, because SetMessage copies it into the file label.
    ''' </summary>
    Public BoardFileName As String = ""
    Public LibraryFileName As String = ""
    ''' <summary>
    ''' Reset to False by each SetMessage call and set to True when any listed error is FATAL.
    ''' </summary>
    Public CriticalError As Boolean
    Protected ReadOnly lvErrors As New ListView With {.View = View.Details, .Dock = DockStyle.Fill, .FullRowSelect = True}
    Protected ReadOnly lblFiles As New Label With {.Dock = DockStyle.Top, .Height = 36}

    Public Sub New()
        Text = cwOPTDEF.clsOptions.Instance.ShortAppName
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(600, 300)
        ' The columns are severity, line and message text, the order in which SetMessage fills
        ' each row.
        lvErrors.Columns.Add("", 80)
        lvErrors.Columns.Add("", 60)
        lvErrors.Columns.Add("", 440)
        Dim btnOK As New Button With {.Text = "OK", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}
        ' The list is added first so its Fill docking takes only the space that the top label and
        ' bottom button leave.
        Controls.Add(lvErrors)
        Controls.Add(lblFiles)
        Controls.Add(btnOK)
        AcceptButton = btnOK
    End Sub

    Public Sub SetMessage(ByVal ErrorsIn() As clsImportError)
        ' The library name gets its own line only when it is set: "a.brd" with "" shows just
        ' "a.brd".
        lblFiles.Text = BoardFileName & If(LibraryFileName = "", "", vbCrLf & LibraryFileName)
        lvErrors.Items.Clear()
        CriticalError = False
        ' With no errors the list stays empty and CriticalError stays False.
        If ErrorsIn Is Nothing Then Exit Sub
        For Each e As clsImportError In ErrorsIn
            If e Is Nothing Then Continue For
            If e.ErrorSeverity = clsImportError.enumSeverity.FATAL Then CriticalError = True
            lvErrors.Items.Add(New ListViewItem(New String() {e.ErrorSeverity.ToString(), CStr(e.ErrorLine), e.ToString()}))
        Next
    End Sub

End Class
