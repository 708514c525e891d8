Imports System.IO.Compression

''' <summary>
''' Helpers shared by the EDMD readers and writers and the parts that handle zipped collaboration
''' files (.idz) and zipped part libraries.
''' </summary>
Public Class clsEdmdUDT

    ''' <summary>
    ''' Zip archives: list, test, extract and write entries. Entry names are compared without case.
    ''' </summary>
    Public Class Zip

        ''' <summary>
        ''' True when the archive holds an entry whose file name equals the file name of fileName.
        ''' A missing or unreadable archive gives False.
        ''' </summary>
        Public Shared Function FileExistsInZip(ByVal zipFileName As String, ByVal fileName As String) As Boolean
            If Not File.Exists(zipFileName) Then Return False
            Dim name As String = Path.GetFileName(fileName)
            Try
                Using archive As ZipArchive = ZipFile.OpenRead(zipFileName)
                    For Each entry As ZipArchiveEntry In archive.Entries
                        If String.Equals(entry.Name, name, StringComparison.OrdinalIgnoreCase) Then Return True
                    Next
                End Using
            Catch ex As InvalidDataException
            End Try
            Return False
        End Function

        ''' <summary>
        ''' The file names (without folder) of the entries that match the wildcard pattern, e.g. "*.sldprt".
        ''' Nothing when the archive is missing or no entry matches.
        ''' </summary>
        Public Shared Function GetFilesInZip(ByVal zipFileName As String, ByVal pattern As String) As String()
            Dim rv As New List(Of String)
            If Not File.Exists(zipFileName) Then Return Nothing
            Using archive As ZipArchive = ZipFile.OpenRead(zipFileName)
                For Each entry As ZipArchiveEntry In archive.Entries
                    If entry.Name <> "" AndAlso entry.Name.ToUpperInvariant Like pattern.ToUpperInvariant Then rv.Add(entry.Name)
                Next
            End Using
            If rv.Count = 0 Then Return Nothing
            Return rv.ToArray()
        End Function

        ''' <summary>
        ''' Extracts every entry into folder. With keepFolders False all files land in folder itself; an
        ''' existing file is replaced only when overwrite is True.
        ''' </summary>
        Public Shared Sub ExtractZip(ByVal zipFileName As String, ByVal folder As String, ByVal keepFolders As Boolean, ByVal overwrite As Boolean)
            Directory.CreateDirectory(folder)
            Using archive As ZipArchive = ZipFile.OpenRead(zipFileName)
                For Each entry As ZipArchiveEntry In archive.Entries
                    If entry.Name = "" Then Continue For
                    Dim target As String
                    If keepFolders Then
                        target = Path.Combine(folder, entry.FullName.Replace("/"c, Path.DirectorySeparatorChar).Replace("\"c, Path.DirectorySeparatorChar))
                        Directory.CreateDirectory(Path.GetDirectoryName(target))
                    Else
                        target = Path.Combine(folder, entry.Name)
                    End If
                    If File.Exists(target) AndAlso Not overwrite Then Continue For
                    entry.ExtractToFile(target, True)
                Next
            End Using
        End Sub

        ''' <summary>
        ''' Reads the entries whose extension is extension (e.g. "idx") into memory streams, oldest first.
        ''' fileDates and fileNames receive each entry's time and path (the entry's name in the archive's
        ''' folder, where the readers look for its sibling files) in the same order. With
        ''' includeFolders False only entries at the top of the archive count. Nothing when no entry fits
        ''' or the file is not an archive.
        ''' </summary>
        Public Shared Function ExtractZipToStreams(ByVal zipFileName As String, ByVal extension As String, ByVal includeFolders As Boolean,
                                                   ByRef fileDates() As DateTime, ByRef fileNames() As String) As Stream()
            Dim found As New List(Of ZipArchiveEntry)
            Dim ext As String = "." & extension.TrimStart("."c)
            fileDates = Nothing
            fileNames = Nothing
            If Not File.Exists(zipFileName) Then Return Nothing

            Dim archive As ZipArchive
            Try
                archive = ZipFile.OpenRead(zipFileName)
            Catch ex As InvalidDataException
                Return Nothing
            End Try
            Using archive
                For Each entry As ZipArchiveEntry In archive.Entries
                    If entry.Name = "" Then Continue For
                    If Not includeFolders AndAlso entry.FullName <> entry.Name Then Continue For
                    If entry.Name.EndsWith(ext, StringComparison.OrdinalIgnoreCase) Then found.Add(entry)
                Next
                If found.Count = 0 Then Return Nothing
                found = found.OrderBy(Function(e) e.LastWriteTime).ToList()

                Dim streams(found.Count - 1) As Stream
                ReDim fileDates(found.Count - 1)
                ReDim fileNames(found.Count - 1)
                For i As Integer = 0 To found.Count - 1
                    Dim ms As New MemoryStream()
                    Using es As Stream = found(i).Open()
                        es.CopyTo(ms)
                    End Using
                    ms.Position = 0
                    streams(i) = ms
                    fileDates(i) = found(i).LastWriteTime.LocalDateTime
                    fileNames(i) = Path.Combine(Path.GetDirectoryName(zipFileName), found(i).FullName)
                Next
                Return streams
            End Using
        End Function

        ''' <summary>
        ''' Writes the whole of data as entry entryName of the archive zipFileName, creating the archive
        ''' when it does not exist. An entry of the same name is replaced when replace is True, otherwise
        ''' the new entry is added beside it. An entry rewritten in place keeps its time when it is given
        ''' (entryTime), so the entries stay in the order they were written.
        ''' </summary>
        Public Shared Sub CreateZipFromStream(ByVal entryName As String, ByVal zipFileName As String, ByVal replace As Boolean, ByVal data As Stream, Optional ByVal entryTime As DateTime? = Nothing)
            Dim mode As ZipArchiveMode = If(File.Exists(zipFileName), ZipArchiveMode.Update, ZipArchiveMode.Create)
            Dim name As String = Path.GetFileName(entryName)
            Using fs As New FileStream(zipFileName, If(mode = ZipArchiveMode.Update, FileMode.Open, FileMode.Create))
                Using archive As New ZipArchive(fs, mode)
                    If replace AndAlso mode = ZipArchiveMode.Update Then
                        For Each old As ZipArchiveEntry In archive.Entries.Where(Function(e) String.Equals(e.FullName, name, StringComparison.OrdinalIgnoreCase)).ToList()
                            old.Delete()
                        Next
                    End If
                    Dim entry As ZipArchiveEntry = archive.CreateEntry(name)
                    If entryTime.HasValue Then entry.LastWriteTime = entryTime.Value
                    Using es As Stream = entry.Open()
                        data.Flush()
                        If data.CanSeek Then data.Position = 0
                        data.CopyTo(es)
                    End Using
                End Using
            End Using
        End Sub

    End Class

End Class
