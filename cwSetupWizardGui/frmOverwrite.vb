' Shows two colliding components side by side and returns the user's choice as a DialogResult. The
' parameterized constructor fills each column's labels from that component's file on disk through
' TranslateForm. It loads a preview bitmap into each picture box and stores the file path in the
' box's Tag. Clicking the picture, copy panel or any detail label on the side of the constructor's
' second component returns Yes. Clicking the other side or Cancel returns No, and every one of
' these handlers copies the Apply to all checkbox into ApplyToAll before closing. The preview menu
' items find an eDrawings executable in the registry and open the tagged file with it.
Imports cwDatabase.clsBlobHelper
Imports cwUDTDEF.clsBaseComponent
Imports Microsoft.Win32
Imports System.IO
Imports cwUDTDEF
Imports System.Windows.Forms


Public Class frmOverwrite
    ''' <summary>
    ''' Highlight image taken from pnlCopy's designer background at load; the hover handlers move it
    ''' between pnlCopy and pnlDontCopy to mark the choice under the pointer.
    ''' </summary>
    Private mSelectedImage As Image
    Private mClosed As Boolean
    ''' <summary>
    ''' Set from chkDontAskAgain only by the click handlers that close the form; closing any other
    ''' way leaves it at its previous value, False for a new form.
    ''' </summary>
    Public ApplyToAll As Boolean
    ''' <summary>
    ''' English defaults that TranslateForm overwrites from the language table; %1 in sSize,
    ''' sDateModified and sCWX is a placeholder filled with String.Replace.
    ''' </summary>
    Dim sCaption As String = "There is already a file with the same name in this location."
    Dim sClickFile As String = "Click the file you want to keep"
    Dim sCopy As String = "Copy and Replace"
    Dim sReplace As String = "Replace the file in the destination folder with the file you are copying:"
    Dim sDontCopy As String = "Don't Copy"
    Dim sNoFilesChanged As String = "No files will be changed. Leave this file in the destination folder:"
    Dim sApplyToAll As String = "Apply to all"
    Dim sSize As String = "Size: %1"
    Dim sDateModified As String = "Date modified: %1"
    Dim sCWX As String = "Has CWX coordinate system: %1"
    Dim sPreviewInEdrawings As String = "Preview in eDrawings"
    Dim sYes As String = "&Yes"
    Dim sCancel As String = "&Cancel"

    ''' <summary>
    ''' oldComp feeds the 1-suffixed labels and lblSize, newComp the 2-suffixed ones. If no FileInfo
    ''' can be built for a path, only size and date are set, so that column's CWX and directory
    ''' labels keep their designer text. A path to a missing file shows False, an empty directory
    ''' and 0 bytes instead.
    ''' </summary>
    Private Sub TranslateForm(ByVal oldComp As clsComponent, ByVal newComp As clsComponent)
        Dim aFileInfo As FileInfo = Nothing
        Dim aFileInfo2 As FileInfo = Nothing
        ' FileInfo throws for malformed paths; the failure is swallowed so the dialog still opens
        ' with placeholder values for that side.
        Try
            aFileInfo = New FileInfo(oldComp.CADPath)
        Catch Ex As Exception

        End Try
        Try
            aFileInfo2 = New FileInfo(newComp.CADPath)
        Catch Ex As Exception

        End Try

        ' Both the fields and the labels take the translated text, so the Replace calls below work
        ' on translated templates.
        sCaption = cwLanguage.clsLanguage.langStr(1882)
        sClickFile = cwLanguage.clsLanguage.langStr(1883)
        sCopy = cwLanguage.clsLanguage.langStr(1884)
        sReplace = cwLanguage.clsLanguage.langStr(1885)
        sDontCopy = cwLanguage.clsLanguage.langStr(1886)
        sNoFilesChanged = cwLanguage.clsLanguage.langStr(1887)
        sApplyToAll = cwLanguage.clsLanguage.langStr(1892)
        sSize = cwLanguage.clsLanguage.langStr(1888)
        sDateModified = cwLanguage.clsLanguage.langStr(1889)
        sCWX = cwLanguage.clsLanguage.langStr(1890)
        sPreviewInEdrawings = cwLanguage.clsLanguage.langStr(1891)
        sYes = cwLanguage.clsLanguage.langStr(1122)
        sCancel = cwLanguage.clsLanguage.langStr(719)

        lblCaption.Text = sCaption
        lblClickFile.Text = sClickFile
        lblCopy.Text = sCopy
        lblReplace.Text = sReplace
        lblDontCopy.Text = sDontCopy
        lblNoFilesChanged.Text = sNoFilesChanged
        lblFilename1.Text = oldComp.Name
        ' The part number is appended in brackets only when non-empty, e.g. name Bracket with part
        ' number 100 shows "Bracket [100]".
        If Not oldComp.PartNumber = "" Then
            lblFilename1.Text &= " [" & oldComp.PartNumber & "]"
        End If

        lblFilename2.Text = newComp.Name
        If Not newComp.PartNumber = "" Then
            lblFilename2.Text &= " [" & newComp.PartNumber & "]"
        End If

        If aFileInfo IsNot Nothing Then
            If aFileInfo.Exists Then
                ' HasCWX is rendered with Boolean.ToString, so the placeholder becomes True or
                ' False after the translated prefix.
                lblCWX1.Text = sCWX.Replace("%1", compWizForm.HasCWX(oldComp.CADPath).ToString)
                lblDirectory1.Text = aFileInfo.DirectoryName & "\" & aFileInfo.Name
                ' Example: template "Size: %1" and a 2048-byte file give "Size: 2048 bytes".
                lblSize.Text = sSize.Replace("%1", aFileInfo.Length.ToString & " bytes")
                ' Date and time use the current culture's short formats, joined by one space.
                lblDate1.Text = sDateModified.Replace("%1", aFileInfo.LastWriteTime.ToShortDateString & " " &
                                                aFileInfo.LastWriteTime.ToShortTimeString)
            Else
                lblCWX1.Text = sCWX.Replace("%1", False.ToString)
                lblDirectory1.Text = ""
                lblSize.Text = sSize.Replace("%1", "0 bytes")
                lblDate1.Text = sDateModified.Replace("%1", "")
            End If
        Else
            lblSize.Text = sSize.Replace("%1", "0 bytes")
            lblDate1.Text = sDateModified.Replace("%1", "")
        End If
        If aFileInfo2 IsNot Nothing Then
            If aFileInfo2.Exists Then
                lblCWX2.Text = sCWX.Replace("%1", compWizForm.HasCWX(newComp.CADPath).ToString)
                lblDirectory2.Text = aFileInfo2.DirectoryName & "\" & aFileInfo2.Name
                lblSize2.Text = sSize.Replace("%1", aFileInfo2.Length.ToString & " bytes")
                lbldate2.Text = sDateModified.Replace("%1", aFileInfo2.LastWriteTime.ToShortDateString & " " &
                                                      aFileInfo2.LastWriteTime.ToShortTimeString)
            Else
                lblCWX2.Text = sCWX.Replace("%1", False.ToString)
                lblDirectory2.Text = ""
                lblSize2.Text = sSize.Replace("%1", "0 bytes")
                lbldate2.Text = sDateModified.Replace("%1", "")
            End If
        Else
            lblSize2.Text = sSize.Replace("%1", "0 bytes")
            lbldate2.Text = sDateModified.Replace("%1", "")
        End If

        btnCancel.Text = sCancel
        chkDontAskAgain.Text = sApplyToAll

    End Sub

    ''' <summary>
    ''' The arguments are swapped when passed to TranslateForm, so comp fills the 1-suffixed labels
    ''' and newComp the 2-suffixed ones. The picture boxes use the same pairing: pictNew shows comp
    ''' and pictExisting shows newComp. As a result, each label group's click gives the same result
    ''' as the picture of the same file.
    ''' </summary>
    Public Sub New(ByVal newComp As clsComponent, ByVal comp As clsComponent)
        Dim sTitle As String = ""
        Dim bIsOutdated = False
        ' This call is required by the designer.
        InitializeComponent()
        TranslateForm(comp, newComp)
        pictExisting.Image = swDocManger.clsSWDocument.Instance.GetPreviewBitmap(newComp.CADPath, "", bIsOutdated)
        ' The Tag keeps the path so the eDrawings menu handlers know which file to open.
        pictExisting.Tag = newComp.CADPath
        pictNew.Image = swDocManger.clsSWDocument.Instance.GetPreviewBitmap(comp.CADPath, "", bIsOutdated)
        pictNew.Tag = comp.CADPath
        ' The title fills %1 in the translated caption; if the caption has no %1, Replace leaves
        ' it unchanged. Here no space precedes the bracket, e.g. "Bracket[100]".
        sTitle = comp.Name
        If Not comp.PartNumber = "" Then
            sTitle &= "[" & comp.PartNumber & "]"
        End If
        '"There is already a file with the same name in this location."
        lblCaption.Text = lblCaption.Text.Replace("%1", sTitle)
    End Sub

    ''' <summary>
    ''' Designer-only constructor: TranslateForm does not run, so labels keep designer text and the
    ''' picture boxes stay empty.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    ''' <summary>
    ''' Cancel gives the same No result as choosing the pictExisting side.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ApplyToAll = chkDontAskAgain.Checked
        DialogResult = Windows.Forms.DialogResult.No
        Me.Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    Private Sub pictExisting_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pictExisting.Click
        ApplyToAll = chkDontAskAgain.Checked
        DialogResult = Windows.Forms.DialogResult.No
        Me.Close()
    End Sub

    ''' <summary>
    ''' The only route to Yes; pnlCopy and every 1-suffixed label forward here.
    ''' </summary>
    Private Sub pictNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pictNew.Click
        ApplyToAll = chkDontAskAgain.Checked
        DialogResult = Windows.Forms.DialogResult.Yes
        Me.Close()
    End Sub

    Private Sub PreviewInEDrawingsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PreviewInEDrawingsToolStripMenuItem.Click
        ' Prefers the COM server executable registered for the highest-versioned eDrawings ProgID.
        ' Otherwise it falls back to the open command registered for .3dxml files, stripping the
        ' trailing " %1" placeholder to leave the command.
        Dim sPath As String = GetPathFromClassId()
        Dim oKey As RegistryKey = Registry.ClassesRoot.OpenSubKey("eDrawings.3dxml\shell\open\command")
        If sPath = "" AndAlso oKey IsNot Nothing Then
            sPath = oKey.GetValue("").ToString.Replace(" %1", "")
        End If
        ' Close does not set oKey to Nothing, so the test below still shows whether the .3dxml
        ' command key existed. Without that key the preview is refused even when a COM server path
        ' was found.
        If oKey IsNot Nothing Then oKey.Close()

        If oKey IsNot Nothing Then
            Dim myProcess As New Process()
            ' The path is wrapped in double quotes so a path with spaces reaches the viewer as one
            ' argument; pictNew.Tag holds comp's path.
            myProcess.StartInfo = New ProcessStartInfo(sPath, """" & CStr(pictNew.Tag) & """")
            myProcess.Start()
        Else
            MessageBox.Show("Cannot find eDrawings installation on this machine. Preview not possible", "eDrawings error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If

    End Sub

    ''' <summary>
    ''' Scans every HKEY_CLASSES_ROOT subkey name for the viewer ProgID prefix, with "64" appended
    ''' on a 64-bit OS. It keeps the match whose third dot-separated segment is the largest number.
    ''' A name without exactly three segments, or with a non-numeric third one, counts as version 0.
    ''' It returns an empty string when nothing matches.
    ''' </summary>
    Private Function GetProgIdOfEdrawings() As String
        Dim myKeyList() As String = Registry.ClassesRoot.GetSubKeyNames
        Dim sProgID As String = "EModelViewer.EDrwViewer"
        Dim sHighestProgID As String = ""
        Dim ipos As Integer = 0
        Dim ihighest As Integer = 0
        Dim s() As String = Nothing
        Dim iVersion As Integer = 0
        If Environment.Is64BitOperatingSystem Then
            sProgID &= "64"
        End If

        ' Example: if the matches come in the order "…EDrwViewer64", "…EDrwViewer64.12",
        ' "…EDrwViewer64.15", the first is taken at version 0, then 12 > 0 replaces it, then 15 >
        ' 12. A tie keeps the earlier key.
        For Each sKey As String In myKeyList
            iVersion = 0
            If sKey.StartsWith(sProgID) Then
                If sHighestProgID = "" Then
                    sHighestProgID = sKey
                    s = sHighestProgID.Split(".")
                    If s.Length = 3 Then
                        If IsNumeric(s(2)) Then
                            ihighest = CInt(s(2))
                        End If
                    End If
                Else
                    s = sKey.Split(".")
                    If s.Length = 3 Then
                        If IsNumeric(s(2)) Then
                            iVersion = CInt(s(2))
                        End If
                    End If
                    If iVersion > ihighest Then
                        sHighestProgID = sKey
                        ihighest = iVersion
                    End If

                End If
            End If
        Next

        Return sHighestProgID
    End Function

    ''' <summary>
    ''' Reads the default value of the ProgID's CLSID subkey. The result is empty when no ProgID was
    ''' found or the subkey is missing. A missing value yields Nothing, which VB string comparison
    ''' in the caller treats as equal to "".
    ''' </summary>
    Private Function GetClassIdOfEdrawings() As String
        Dim sPath As String = GetProgIdOfEdrawings()
        Dim sClassId As String = ""

        If sPath <> "" Then
            Dim oKey As RegistryKey = Registry.ClassesRoot.OpenSubKey(sPath & "\CLSID")
            If oKey IsNot Nothing Then
                sClassId = oKey.GetValue("")
                oKey.Close()
            End If
        Else
            Return ""
        End If

        Return sClassId
    End Function
    ''' <summary>
    ''' Walks HKEY_CLASSES_ROOT\CLSID\{class id}\LocalServer32 and returns its default value, the
    ''' registered server command. Any missing step returns an empty string, which makes the preview
    ''' handlers use the .3dxml fallback.
    ''' </summary>
    Private Function GetPathFromClassId() As String
        Dim sClassId As String = GetClassIdOfEdrawings()
        Dim oKey As RegistryKey = Nothing
        Dim sPath As String = ""
        If sClassId <> "" Then
            oKey = Registry.ClassesRoot.OpenSubKey("CLSID", False)
            If oKey IsNot Nothing Then
                ' Each parent key is closed right after its child is opened, so only the innermost
                ' key stays open, and it is closed before returning.
                Dim oParent As RegistryKey = oKey
                oKey = oKey.OpenSubKey(sClassId, False)
                oParent.Close()
                If oKey IsNot Nothing Then
                    oParent = oKey
                    oKey = oKey.OpenSubKey("LocalServer32")
                    oParent.Close()
                    If oKey IsNot Nothing Then
                        sPath = oKey.GetValue("")
                        oKey.Close()
                        Return sPath
                    End If
                End If
            End If
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Same lookup as the other preview item, but it opens pictExisting.Tag, newComp's path.
    ''' </summary>
    Private Sub PreviewToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PreviewToolStripMenuItem2.Click
        Dim sPath As String = GetPathFromClassId()
        Dim oKey As RegistryKey = Registry.ClassesRoot.OpenSubKey("eDrawings.3dxml\shell\open\command")
        If sPath = "" AndAlso oKey IsNot Nothing Then
            sPath = oKey.GetValue("").ToString.Replace(" %1", "")
        End If
        If oKey IsNot Nothing Then oKey.Close()

        If oKey IsNot Nothing Then
            Dim myProcess As New Process()
            myProcess.StartInfo = New ProcessStartInfo(sPath, """" & CStr(pictExisting.Tag) & """")
            myProcess.Start()
        Else
            MessageBox.Show("Cannot find eDrawings installation on this machine. Preview not possible", "eDrawings error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub
    ''' <summary>
    ''' Moving from a choice panel onto the surrounding panel removes both highlights.
    ''' </summary>
    Private Sub PanelEx1_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles PanelEx1.MouseEnter
        pnlCopy.BackgroundImage = Nothing
        pnlDontCopy.BackgroundImage = Nothing
    End Sub

    Private Sub pnlDontCopy_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles pnlDontCopy.MouseEnter
        pnlDontCopy.BackgroundImage = mSelectedImage
        pnlCopy.BackgroundImage = Nothing
    End Sub

    Private Sub pnlCopy_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles pnlCopy.MouseEnter

        pnlDontCopy.BackgroundImage = Nothing
        pnlCopy.BackgroundImage = mSelectedImage
    End Sub

    ''' <summary>
    ''' Load runs before the form is shown, so the highlight is captured before any hover event.
    ''' pnlCopy then starts without a highlight.
    ''' </summary>
    Private Sub frmOverwrite_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        mSelectedImage = pnlCopy.BackgroundImage
        pnlCopy.BackgroundImage = Nothing
    End Sub

    ''' <summary>
    ''' Hovering a picture highlights the panel whose click gives the same result.
    ''' </summary>
    Private Sub pictNew_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles pictNew.MouseEnter
        pnlCopy_MouseEnter(sender, e)
    End Sub

    Private Sub pictExisting_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles pictExisting.MouseEnter
        pnlDontCopy_MouseEnter(sender, e)
    End Sub

    Private Sub pnlCopy_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pnlCopy.Click
        pictNew_Click(sender, e)
    End Sub

    Private Sub pnlDontCopy_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pnlDontCopy.Click
        pictExisting_Click(sender, e)
    End Sub

    ''' <summary>
    ''' The 1-suffixed labels describe comp, the file shown in pictNew, so clicking them chooses
    ''' Yes.
    ''' </summary>
    Private Sub lblCWX1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lblCWX1.Click
        pictNew_Click(sender, e)
    End Sub

    Private Sub lblDate1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lblDate1.Click
        pictNew_Click(sender, e)
    End Sub

    Private Sub lblSize_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lblSize.Click
        pictNew_Click(sender, e)
    End Sub

    Private Sub lblDirectory1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lblDirectory1.Click
        pictNew_Click(sender, e)
    End Sub

    Private Sub lblFilename1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lblFilename1.Click
        pictNew_Click(sender, e)
    End Sub

    ''' <summary>
    ''' The 2-suffixed labels describe newComp, the file shown in pictExisting, so clicking them
    ''' chooses No.
    ''' </summary>
    Private Sub lblFilename2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lblFilename2.Click
        pictExisting_Click(sender, e)
    End Sub

    Private Sub lblDirectory2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lblDirectory2.Click
        pictExisting_Click(sender, e)
    End Sub

    Private Sub lblSize2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lblSize2.Click
        pictExisting_Click(sender, e)
    End Sub

    Private Sub lbldate2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lbldate2.Click
        pictExisting_Click(sender, e)
    End Sub

    Private Sub lblCWX2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lblCWX2.Click
        pictExisting_Click(sender, e)
    End Sub
End Class
