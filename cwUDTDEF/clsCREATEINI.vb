''' <summary>
''' A settings file in ini form ([section] lines followed by key=value lines). Values are read
''' from and written to the file at each call; writing keeps every other line of the file.
''' </summary>
Public Class clsCREATEINI

    ''' <summary>
    ''' The file's path, fixed at construction; every read and write opens this file again.
    ''' </summary>
    Private ReadOnly strPath As String

    Public Sub New(ByVal PathIn As String)
        strPath = PathIn
    End Sub

    Public Sub IniWriteBooleanValue(ByVal Section As String, ByVal Key As String, ByVal Value As Boolean)
        ' "True" and "False" are the forms Boolean.TryParse reads back in IniReadBooleanValue.
        IniWriteValue(Section, Key, If(Value, "True", "False"))
    End Sub

    ''' <summary>The value of a key as a Boolean; False when the key or the file is missing.</summary>
    Public Function IniReadBooleanValue(ByVal Section As String, ByVal Key As String) As Boolean
        Dim result As Boolean
        ' TryParse fails on "" and on words such as "yes", so a missing key or an unreadable value
        ' gives False.
        Return Boolean.TryParse(IniReadValue(Section, Key), result) AndAlso result
    End Function

    Public Sub IniWriteValue(ByVal Section As String, ByVal Key As String, ByVal Value As String)
        Dim lines As New List(Of String)
        If File.Exists(strPath) Then lines.AddRange(File.ReadAllLines(strPath))
        ' sectionStart is the first header matching Section; sectionEnd is the next header after
        ' it, or the end of the file, so a repeated section after it is never written to.
        Dim sectionStart As Integer = -1
        Dim sectionEnd As Integer = lines.Count
        For i As Integer = 0 To lines.Count - 1
            Dim t As String = lines(i).Trim()
            If t.StartsWith("[") AndAlso t.EndsWith("]") Then
                If sectionStart >= 0 Then
                    sectionEnd = i
                    Exit For
                End If
                ' Only the whole line is trimmed, so "[ A ]" names " A " and does not match "A";
                ' names match regardless of case.
                If String.Equals(t.Substring(1, t.Length - 2), Section, StringComparison.OrdinalIgnoreCase) Then sectionStart = i
            End If
        Next
        If sectionStart < 0 Then
            lines.Add("[" & Section & "]")
            lines.Add(Key & "=" & Value)
        Else
            Dim keyLine As Integer = FindKey(lines, sectionStart + 1, sectionEnd, Key)
            If keyLine >= 0 Then
                lines(keyLine) = Key & "=" & Value
            Else
                ' A new key goes just before the next header: "[A]","x=1","[B]" gives sectionEnd 2
                ' and becomes "[A]","x=1","k=v","[B]".
                lines.Insert(sectionEnd, Key & "=" & Value)
            End If
        End If
        Dim folder As String = Path.GetDirectoryName(strPath)
        ' GetDirectoryName gives "" for a bare file name; the folder is made only when one is
        ' named.
        If folder <> "" AndAlso Not Directory.Exists(folder) Then Directory.CreateDirectory(folder)
        File.WriteAllLines(strPath, lines.ToArray())
    End Sub

    ''' <summary>The value of a key; "" when the key or the file is missing.</summary>
    Public Function IniReadValue(ByVal Section As String, ByVal Key As String) As String
        If Not File.Exists(strPath) Then Return ""
        Dim lines As New List(Of String)(File.ReadAllLines(strPath))
        Dim inSection As Boolean = False
        For i As Integer = 0 To lines.Count - 1
            Dim t As String = lines(i).Trim()
            If t.StartsWith("[") AndAlso t.EndsWith("]") Then
                ' Each header resets inSection, so keys before any header never match. Keys in a
                ' repeated section are read too, and the first match in the file wins.
                inSection = String.Equals(t.Substring(1, t.Length - 2), Section, StringComparison.OrdinalIgnoreCase)
            ElseIf inSection Then
                Dim eq As Integer = t.IndexOf("="c)
                ' eq > 0 skips lines with no "=" and lines that start with it. Only the first "="
                ' splits, so "Path = a=b" gives "a=b".
                If eq > 0 AndAlso String.Equals(t.Substring(0, eq).Trim(), Key, StringComparison.OrdinalIgnoreCase) Then Return t.Substring(eq + 1).Trim()
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Searches lines FromLine to ToLine - 1 for the first key matching regardless of case, with
    ''' the same split as IniReadValue; returns -1 when there is none.
    ''' </summary>
    Private Shared Function FindKey(ByVal Lines As List(Of String), ByVal FromLine As Integer, ByVal ToLine As Integer, ByVal Key As String) As Integer
        For i As Integer = FromLine To ToLine - 1
            Dim t As String = Lines(i).Trim()
            Dim eq As Integer = t.IndexOf("="c)
            If eq > 0 AndAlso String.Equals(t.Substring(0, eq).Trim(), Key, StringComparison.OrdinalIgnoreCase) Then Return i
        Next
        Return -1
    End Function

End Class
