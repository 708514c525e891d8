' The OEM file: a partner's installation names the program and the CAD system it runs in.
Partial Public Class clsOptions

    ''' <summary>Name of the OEM file in the installation folder.</summary>
    Public Shared ReadOnly Property OEMRegFileName As String = "oem.ini"

    ''' <summary>Name of the CAD system's maker, as used in its registry keys and texts.</summary>
    Public Shared Property OEMName As String = "SolidWorks"

    ''' <summary>ProgId of the CAD application object.</summary>
    Public Shared Property OEMProgId As String = "SldWorks.Application"

    ''' <summary>CLSID of the CAD application; empty means it is looked up from OEMProgId.</summary>
    Public Shared Property OEMClsId As String = ""

    Private Shared m_OEMEulaFile As String = ""

    ''' <summary>
    ''' Reads an OEM file: lines "Key=Value" with the keys Name, ProgId, ClsId, AppName,
    ''' ShortAppName, CADSystemName and Eula (a text file beside it). An empty FileName means the
    ''' OEM file in the folder of this program. The names found replace the shared OEM values and,
    ''' when Options is given, its program and CAD system names. Returns True when an OEM file was
    ''' read; without one the program keeps its own name and the default ProgId. The file only
    ''' names things: it grants nothing.
    ''' </summary>
    Public Shared Function ReadOEMFile(ByVal FileName As String, ByVal Options As clsOptions) As Boolean
        Try
            If String.IsNullOrEmpty(FileName) Then
                FileName = Path.Combine(Path.GetDirectoryName(GetType(clsOptions).Assembly.Location), OEMRegFileName)
            End If
            If Not File.Exists(FileName) Then Return False
            For Each line As String In File.ReadAllLines(FileName)
                Dim pos As Integer = line.IndexOf("="c)
                If pos <= 0 OrElse line.TrimStart.StartsWith(";") Then Continue For
                Dim key As String = line.Substring(0, pos).Trim.ToLower
                Dim value As String = line.Substring(pos + 1).Trim
                If value = "" Then Continue For
                Select Case key
                    Case "name"
                        OEMName = value
                        cwLanguage.clsLanguage.OEMName = value
                    Case "progid"
                        OEMProgId = value
                    Case "clsid"
                        OEMClsId = value
                    Case "eula"
                        m_OEMEulaFile = Path.Combine(Path.GetDirectoryName(Path.GetFullPath(FileName)), value)
                    Case "appname"
                        If Options IsNot Nothing Then Options.AppName = value
                    Case "shortappname"
                        If Options IsNot Nothing Then Options.ShortAppName = value
                    Case "cadsystemname"
                        If Options IsNot Nothing Then Options.CADSystemName = value
                End Select
            Next
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>The text of the OEM's licence agreement, or "" when the OEM file names none.</summary>
    Public Function GetOEMEula() As String
        Try
            If m_OEMEulaFile <> "" AndAlso File.Exists(m_OEMEulaFile) Then Return File.ReadAllText(m_OEMEulaFile)
        Catch
        End Try
        Return ""
    End Function

End Class
