Imports DevComponents.DotNetBar

''' <summary>The controls, tree nodes and ribbon items under a window, at every depth; the IDF files the tests open.</summary>
Friend Module WindowParts

    ''' <summary>Writes the IDF 3.0 pair Name.emp and Name.emn in Folder, each its header and then the given lines;
    ''' returns the board file's path.</summary>
    Friend Function WriteIdf(ByVal Folder As String, ByVal Name As String, ByVal Library As IEnumerable(Of String), ByVal Board As IEnumerable(Of String)) As String
        File.WriteAllText(Path.Combine(Folder, Name & ".emp"), String.Join(vbLf, {".HEADER", "LIBRARY_FILE 3.0 ""Tester 1"" 2026/12/15.01:00:00 1", ".END_HEADER"}.Concat(Library)))
        File.WriteAllText(Path.Combine(Folder, Name & ".emn"), String.Join(vbLf, {".HEADER", "BOARD_FILE 3.0 ""Tester 1"" 2026/12/15.01:00:00 1", Name & " MM", ".END_HEADER"}.Concat(Board)))
        Return Path.Combine(Folder, Name & ".emn")
    End Function

    Friend Function Descendants(ByVal c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control)().SelectMany(Function(x) {x}.Concat(Descendants(x)))
    End Function

    Friend Function AllNodes(ByVal Nodes As TreeNodeCollection) As IEnumerable(Of TreeNode)
        Return Nodes.Cast(Of TreeNode)().SelectMany(Function(n) {n}.Concat(AllNodes(n.Nodes)))
    End Function

    Friend Function AllItems(ByVal Items As SubItemsCollection) As IEnumerable(Of BaseItem)
        Return Items.Cast(Of BaseItem)().SelectMany(Function(i) {i}.Concat(AllItems(i.SubItems)))
    End Function

    ''' <summary>The item of that name on the ribbon's bars.</summary>
    Friend Function RibbonItem(ByVal Ribbon As Control, ByVal Name As String) As BaseItem
        Return Descendants(Ribbon).OfType(Of RibbonBar)().SelectMany(Function(b) AllItems(b.Items)).Single(Function(i) i.Name = Name)
    End Function

    ''' <summary>When f is Mono's file dialog, chooses the file type numbered FilterIndex (0 keeps the shown one),
    ''' types FileName and presses its Save button; returns False for any other form.</summary>
    Friend Function SaveInFileDialog(ByVal f As Form, ByVal FileName As String, Optional ByVal FilterIndex As Integer = 0) As Boolean
        Dim owner As Reflection.FieldInfo = f.GetType().GetField("owner", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        If owner Is Nothing Then Return False
        Dim Part = Function(name As String) GetType(FileDialog).GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(owner.GetValue(f))
        If FilterIndex > 0 Then CType(Part("fileTypeComboBox"), ComboBox).SelectedIndex = FilterIndex - 1
        CType(Part("fileNameComboBox"), ComboBox).Text = FileName
        CType(Part("openSaveButton"), Button).PerformClick()
        Return True
    End Function

End Module
