''' <summary>
''' The four most recently opened files, newest first, kept in My.Settings MRU1Name…MRU4Path
''' (the file's name and its full path).
''' </summary>
Public Class clsMRU

    Private Const MaxItems As Integer = 4
    ''' <summary>
    ''' Full paths, newest first. The constructor does not remove duplicates; only AddItem and
    ''' RemoveItem do that.
    ''' </summary>
    Private ReadOnly Paths As New List(Of String)

    Public Sub New()
        ' Empty slots are skipped, so later entries move up. If MRU2Path is empty, MRU3Path
        ' becomes index 1, and the next Save writes it to the MRU2 slot.
        For Each p As String In New String() {My.Settings.MRU1Path, My.Settings.MRU2Path, My.Settings.MRU3Path, My.Settings.MRU4Path}
            If Not String.IsNullOrEmpty(p) Then Paths.Add(p)
        Next
    End Sub

    ''' <summary>Puts the file at the top of the list; it is kept only once.</summary>
    Public Sub AddItem(ByVal PathIn As String)
        If String.IsNullOrEmpty(PathIn) Then Exit Sub
        ' The match ignores case, so re-adding "c:\a.idf" while "C:\A.idf" is stored moves the
        ' entry to the top with the new casing.
        Paths.RemoveAll(Function(p) String.Equals(p, PathIn, StringComparison.OrdinalIgnoreCase))
        Paths.Insert(0, PathIn)
        ' With four entries stored, adding a fifth new path leaves five, and RemoveRange(4, 1)
        ' drops the oldest.
        If Paths.Count > MaxItems Then Paths.RemoveRange(MaxItems, Paths.Count - MaxItems)
        Save()
    End Sub

    Public Sub RemoveItem(ByVal PathIn As String)
        Paths.RemoveAll(Function(p) String.Equals(p, PathIn, StringComparison.OrdinalIgnoreCase))
        Save()
    End Sub

    ''' <summary>The full path of the entry shown under the name given; "" when there is none.</summary>
    Public Function GetPath(ByVal NameIn As String) As String
        ' The first match wins, so when two folders hold files with the same name, the newer
        ' entry's path is returned.
        For Each p As String In Paths
            If String.Equals(IO.Path.GetFileName(p), NameIn, StringComparison.OrdinalIgnoreCase) Then Return p
        Next
        Return ""
    End Function

    Public ReadOnly Property MRU1Name As String
        Get
            Return Name(0)
        End Get
    End Property
    Public ReadOnly Property MRU2Name As String
        Get
            Return Name(1)
        End Get
    End Property
    Public ReadOnly Property MRU3Name As String
        Get
            Return Name(2)
        End Get
    End Property
    Public ReadOnly Property MRU4Name As String
        Get
            Return Name(3)
        End Get
    End Property
    Public ReadOnly Property MRU1Path As String
        Get
            Return Item(0)
        End Get
    End Property
    Public ReadOnly Property MRU2Path As String
        Get
            Return Item(1)
        End Get
    End Property
    Public ReadOnly Property MRU3Path As String
        Get
            Return Item(2)
        End Get
    End Property
    Public ReadOnly Property MRU4Path As String
        Get
            Return Item(3)
        End Get
    End Property

    Private Function Item(ByVal Index As Integer) As String
        ' An index past the list end gives "", so unused slots read as empty names and paths.
        Return If(Index < Paths.Count, Paths(Index), "")
    End Function

    Private Function Name(ByVal Index As Integer) As String
        Return IO.Path.GetFileName(Item(Index))
    End Function

    Private Sub Save()
        ' All four slots are always written, so slots beyond the list are cleared to "".
        My.Settings.MRU1Name = MRU1Name : My.Settings.MRU1Path = MRU1Path
        My.Settings.MRU2Name = MRU2Name : My.Settings.MRU2Path = MRU2Path
        My.Settings.MRU3Name = MRU3Name : My.Settings.MRU3Path = MRU3Path
        My.Settings.MRU4Name = MRU4Name : My.Settings.MRU4Path = MRU4Path
        My.Settings.Save()
    End Sub

End Class
