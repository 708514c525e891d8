Imports System.IO
Imports belbeLor
Imports cwOPTDEF

''' <summary>
''' The first-use setup wizard: where the component library's files and its database lie, a copy of
''' an existing library to a new place, and a start on adding parts (the component wizard). Also
''' holds the add to the library that both wizards and the copy results share.
''' </summary>
Public Class wizForm
    Inherits System.Windows.Forms.Form

    ''' <summary>The outcome of adding one component to the library.</summary>
    Public Enum ComponentCopyStatus
        Success
        Ignored
    End Enum

    Public sFirstUse As String = "This wizard sets up the folder of your component library and the library database, and can copy an existing library or add parts to it."
    Public sFirstUse2 As String = "Do you want to run the setup wizard now?"
    Public sSW2018OptionsUpgrade As String = "Options of an earlier version were found. They will be checked and taken over."
    Dim sBrowseTitle As String = "Select a folder"

    ''' <summary>True once Finish has saved the settings.</summary>
    Public isFinished As Boolean = False

    Friend WithEvents lblComponentPath As System.Windows.Forms.Label
    Friend WithEvents txtComponentPath As System.Windows.Forms.TextBox
    Friend WithEvents btnBrowseComponents As System.Windows.Forms.Button
    Friend WithEvents lblDatabasePath As System.Windows.Forms.Label
    Friend WithEvents txtDatabasePath As System.Windows.Forms.TextBox
    Friend WithEvents btnBrowseDatabase As System.Windows.Forms.Button
    Friend WithEvents btnAddComponents As System.Windows.Forms.Button
    Friend WithEvents btnFinish As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    Public Sub New()
        InitializeComponent()
        If clsOptions.HasInstance = False Then clsOptions.Instance.Load()
        txtComponentPath.Text = clsLocalOptions.Instance.ComponentPath
        txtDatabasePath.Text = clsLocalOptions.Instance.DatabasePath
    End Sub

    Private Sub InitializeComponent()
        Me.lblComponentPath = New System.Windows.Forms.Label()
        Me.txtComponentPath = New System.Windows.Forms.TextBox()
        Me.btnBrowseComponents = New System.Windows.Forms.Button()
        Me.lblDatabasePath = New System.Windows.Forms.Label()
        Me.txtDatabasePath = New System.Windows.Forms.TextBox()
        Me.btnBrowseDatabase = New System.Windows.Forms.Button()
        Me.btnAddComponents = New System.Windows.Forms.Button()
        Me.btnFinish = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.lblComponentPath.AutoSize = True
        Me.lblComponentPath.Location = New System.Drawing.Point(12, 12)
        Me.lblComponentPath.Text = "Library components folder:"
        Me.txtComponentPath.Location = New System.Drawing.Point(12, 32)
        Me.txtComponentPath.Size = New System.Drawing.Size(380, 20)
        Me.btnBrowseComponents.Location = New System.Drawing.Point(398, 30)
        Me.btnBrowseComponents.Size = New System.Drawing.Size(30, 24)
        Me.btnBrowseComponents.Text = "..."
        Me.lblDatabasePath.AutoSize = True
        Me.lblDatabasePath.Location = New System.Drawing.Point(12, 64)
        Me.lblDatabasePath.Text = "Library database folder:"
        Me.txtDatabasePath.Location = New System.Drawing.Point(12, 84)
        Me.txtDatabasePath.Size = New System.Drawing.Size(380, 20)
        Me.btnBrowseDatabase.Location = New System.Drawing.Point(398, 82)
        Me.btnBrowseDatabase.Size = New System.Drawing.Size(30, 24)
        Me.btnBrowseDatabase.Text = "..."
        Me.btnAddComponents.Location = New System.Drawing.Point(12, 120)
        Me.btnAddComponents.Size = New System.Drawing.Size(140, 26)
        Me.btnAddComponents.Text = "Add components..."
        Me.btnFinish.Location = New System.Drawing.Point(266, 160)
        Me.btnFinish.Size = New System.Drawing.Size(80, 26)
        Me.btnFinish.Text = "Finish"
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(352, 160)
        Me.btnCancel.Size = New System.Drawing.Size(80, 26)
        Me.btnCancel.Text = "Cancel"
        Me.AcceptButton = Me.btnFinish
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(444, 198)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblComponentPath, Me.txtComponentPath, Me.btnBrowseComponents, Me.lblDatabasePath, Me.txtDatabasePath, Me.btnBrowseDatabase, Me.btnAddComponents, Me.btnFinish, Me.btnCancel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "wizForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Setup Wizard"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Private Sub BrowseInto(ByVal box As System.Windows.Forms.TextBox)
        Using dlg As New System.Windows.Forms.FolderBrowserDialog
            dlg.Description = sBrowseTitle
            dlg.SelectedPath = box.Text
            If dlg.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then box.Text = dlg.SelectedPath
        End Using
    End Sub

    Private Sub btnBrowseComponents_Click(sender As Object, e As EventArgs) Handles btnBrowseComponents.Click
        BrowseInto(txtComponentPath)
    End Sub

    Private Sub btnBrowseDatabase_Click(sender As Object, e As EventArgs) Handles btnBrowseDatabase.Click
        BrowseInto(txtDatabasePath)
    End Sub

    ''' <summary>The component wizard adds parts to the library of the locations chosen here.</summary>
    Private Sub btnAddComponents_Click(sender As Object, e As EventArgs) Handles btnAddComponents.Click
        If Not ApplyLocations() Then Exit Sub
        Using frm As New compWizForm
            frm.ShowDialog(Me)
        End Using
    End Sub

    Private Sub btnFinish_Click(sender As Object, e As EventArgs) Handles btnFinish.Click
        If Not ApplyLocations() Then Exit Sub
        clsOptions.Instance.Save()
        clsLocalOptions.Instance.Save()
        isFinished = True
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Takes the chosen locations into the options. When the components folder moves away from a
    ''' library that holds components, the user chooses whether they are copied to the new place;
    ''' False when that choice is cancelled.
    ''' </summary>
    Private Function ApplyLocations() As Boolean
        Dim oldComponentPath As String = clsLocalOptions.Instance.ComponentPath
        Dim oldDatabasePath As String = clsLocalOptions.Instance.DatabasePath
        Dim newComponentPath As String = txtComponentPath.Text.Trim
        Dim newDatabasePath As String = txtDatabasePath.Text.Trim
        ' Stored as the options dialog stores them, ending with the separator.
        If newComponentPath <> "" AndAlso Not newComponentPath.EndsWith(Path.DirectorySeparatorChar) Then newComponentPath &= Path.DirectorySeparatorChar
        If newDatabasePath <> "" AndAlso Not newDatabasePath.EndsWith(Path.DirectorySeparatorChar) Then newDatabasePath &= Path.DirectorySeparatorChar
        Dim found As Boolean = False
        Dim components() As cwUDTDEF.clsComponent = Nothing

        If oldComponentPath <> "" AndAlso Not String.Equals(oldComponentPath.TrimEnd("\"c), newComponentPath.TrimEnd("\"c), StringComparison.OrdinalIgnoreCase) Then
            components = clsLibrary.CreateInstance(oldDatabasePath, False).GetAllComponents(found)
        End If
        Dim copy As Boolean = False
        If found AndAlso components IsNot Nothing AndAlso components.Length > 0 Then
            Using frm As New frmCopyLibrary(oldComponentPath)
                If frm.ShowDialog(Me) <> System.Windows.Forms.DialogResult.OK Then Return False
                copy = frm.CopyLibrary
            End Using
        End If

        If newComponentPath <> "" Then Directory.CreateDirectory(newComponentPath)
        If newDatabasePath <> "" Then Directory.CreateDirectory(newDatabasePath)
        clsLocalOptions.Instance.ComponentPath = newComponentPath
        clsLocalOptions.Instance.DatabasePath = newDatabasePath
        If copy Then CopyComponents(components, oldComponentPath, newComponentPath, newDatabasePath)
        Return True
    End Function

    ''' <summary>Copies the components of the old library into the library at the new place and shows what was copied.</summary>
    Private Sub CopyComponents(ByVal components() As cwUDTDEF.clsComponent, ByVal oldComponentPath As String, ByVal newComponentPath As String, ByVal newDatabasePath As String)
        Dim library As clsLibrary = clsLibrary.CreateInstance(newDatabasePath, True)
        Dim results As New Hashtable(components.Length)
        Dim isDuplicate, applyToAll, overwriteComp, applyToAllEmptyComp, addEmptyComponents As Boolean
        For Each comp As cwUDTDEF.clsComponent In components
            results.Add(comp, AddToLibrary(comp, library, newComponentPath, isDuplicate, applyToAll, overwriteComp, applyToAllEmptyComp, addEmptyComponents))
        Next
        Using frm As New frmCopyResults(results, library, oldComponentPath, newComponentPath, False, True)
            frm.ShowDialog(Me)
        End Using
    End Sub

    ''' <summary>
    ''' Adds a component to the library, its part file copied first into destPath (empty: the file
    ''' stays where it is). A part file that doesn't exist is added only when the user agrees
    ''' (addEmptyComponents, asked again unless applyToAllEmptyComp). A component that the library
    ''' already holds under its name and part number, or whose file already lies in destPath, is a
    ''' duplicate: it replaces the existing one only when the user chooses the copy (overwriteComp,
    ''' asked again unless applyToAll). The ByRef choices carry over from one part to the next.
    ''' </summary>
    Public Shared Function AddToLibrary(ByVal comp As cwUDTDEF.clsComponent, ByVal cwlib As clsLibrary, ByVal destPath As String, ByRef isDuplicate As Boolean, ByRef applyToAll As Boolean, ByRef overwriteComp As Boolean, ByRef applyToAllEmptyComp As Boolean, ByRef addEmptyComponents As Boolean) As ComponentCopyStatus
        Dim sourceExists As Boolean = File.Exists(comp.CADPath)
        If Not sourceExists Then
            If Not applyToAllEmptyComp Then
                Using frm As New frmFileNotFound(comp.CADPath, comp.Name)
                    addEmptyComponents = (frm.ShowDialog() = System.Windows.Forms.DialogResult.Yes)
                    applyToAllEmptyComp = frm.ApplyToAll
                End Using
            End If
            If Not addEmptyComponents Then Return ComponentCopyStatus.Ignored
        End If

        Dim target As String = comp.CADPath
        ' The name after the last separator of either kind: the wizard builds paths with "\".
        If destPath <> "" AndAlso sourceExists Then target = Path.Combine(destPath, comp.CADPath.Substring(comp.CADPath.LastIndexOfAny({"\"c, "/"c}) + 1))
        Dim copyFile As Boolean = Not String.Equals(Path.GetFullPath(target), Path.GetFullPath(comp.CADPath), StringComparison.OrdinalIgnoreCase)

        Dim id As Integer = 0
        Dim foundHeight As Double
        Dim vaultID As String = "", vaultFolderID As String = ""
        Dim inLibrary As Boolean = cwlib.FindComponent(comp.Name, comp.PartNumber, comp.Height, comp.CADSystem, id, foundHeight, vaultID, vaultFolderID)
        isDuplicate = inLibrary OrElse (copyFile AndAlso File.Exists(target))

        If isDuplicate Then
            If Not applyToAll Then
                Dim existing As cwUDTDEF.clsComponent = Nothing
                If inLibrary Then existing = cwlib.GetComponent(id, inLibrary)
                If existing Is Nothing Then
                    existing = New cwUDTDEF.clsComponent
                    existing.Name = comp.Name
                    existing.PartNumber = comp.PartNumber
                    existing.CADPath = target
                End If
                Using frm As New frmOverwrite(existing, comp)
                    overwriteComp = (frm.ShowDialog() = System.Windows.Forms.DialogResult.Yes)
                    applyToAll = frm.ApplyToAll
                End Using
            End If
            If Not overwriteComp Then Return ComponentCopyStatus.Ignored
        End If

        If copyFile Then
            File.Copy(comp.CADPath, target, True)
            comp.CADPath = target
        End If
        Dim written As Boolean
        If id <> 0 Then
            written = cwlib.UpdateComponent(id, comp)
        Else
            written = cwlib.AddComponent(comp)
        End If
        Return If(written, ComponentCopyStatus.Success, ComponentCopyStatus.Ignored)
    End Function

    ''' <summary>A time span as hours, minutes and seconds, e.g. "1:05:09", or "5:09" under an hour.</summary>
    Public Shared Function GetTimespanString(ByVal span As TimeSpan) As String
        If span < TimeSpan.Zero Then span = TimeSpan.Zero
        If span.TotalHours >= 1 Then Return String.Format("{0}:{1:00}:{2:00}", Math.Floor(span.TotalHours), span.Minutes, span.Seconds)
        Return String.Format("{0}:{1:00}", span.Minutes, span.Seconds)
    End Function

End Class
