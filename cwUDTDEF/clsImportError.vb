''' <summary>
''' One problem met while reading a design file: what it is (code), how bad it is (severity),
''' the line it was met on and the text it concerns.
''' </summary>
Public Class clsImportError

    Public Enum enumSeverity
        Warning = 0
        [Error] = 1
        FATAL = 2
    End Enum

    Public Enum enumCodes
        Unknown = 0
        FileNotFound = 1
        InvalidBoardFileFormat = 2
        ExtrusionHeightMissing = 3
        PlaceNameIDMissing = 4
        MissingPartNumber = 5
        NoPartStringFound = 6
        IDFLibraryFileNotFound = 7
        IDFLibraryNotExisting = 8
        IDFPartInLibraryMissing = 9
        EDMDImportFailed = 10
        NO_BASELINE = 11
        NOBASELINE_ORIGINAL_NOT_FOUND = 12
        BadEDMDFile = 13
        toast = 14
    End Enum

    Public ErrorCode As enumCodes = enumCodes.Unknown
    Public ErrorSeverity As enumSeverity = enumSeverity.Warning
    ''' <summary>Line of the file the problem was met on (0 when it concerns no line).</summary>
    Public ErrorLine As Integer
    ''' <summary>The text (name, value) the problem concerns.</summary>
    Public ErrorString As String = ""
    ''' <summary>The file the problem was met in.</summary>
    Public ErrorFile As String = ""

    Public Sub New()
    End Sub

    Public Sub New(ByVal CodeIn As enumCodes, ByVal LineIn As Integer, ByVal StringIn As String, ByVal FileIn As String, ByVal SeverityIn As enumSeverity)
        ErrorCode = CodeIn
        ErrorLine = LineIn
        ErrorString = StringIn
        ErrorFile = FileIn
        ErrorSeverity = SeverityIn
    End Sub

    ''' <summary>The error for an EDMD file that could not be read. A bad first file (the
    ''' baseline) leaves nothing to open and is fatal; a bad later file is an error.</summary>
    Public Shared Function GetBadEDMDFileError(ByVal FileNameIn As String, ByVal IsFirstFile As Boolean) As clsImportError
        Return New clsImportError(enumCodes.BadEDMDFile, 0, FileNameIn, FileNameIn,
                                  If(IsFirstFile, enumSeverity.FATAL, enumSeverity.Error))
    End Function

    ''' <summary>The problem as one line of text: severity, code, line and the text concerned.</summary>
    Public Overrides Function ToString() As String
        Dim sb As New StringBuilder
        sb.Append(ErrorSeverity.ToString()).Append(": ").Append(ErrorCode.ToString())
        If ErrorLine > 0 Then sb.Append(" (line ").Append(ErrorLine).Append(")")
        If ErrorString <> "" Then sb.Append(" ").Append(ErrorString)
        Return sb.ToString()
    End Function

End Class
