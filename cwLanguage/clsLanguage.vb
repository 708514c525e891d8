' Looks up localized strings by numeric ID from per-language resource sets embedded in this
' assembly, and can fill in placeholders and swap a fixed product name for OEMName. All state
' lives in one shared instance: setting CurrentLanguage picks the language and builds its
' ResourceManager, and every langStr overload then reads through that manager. Until
' CurrentLanguage has been set once, objResources is Nothing, so each langStr call lands in its
' Catch and returns an error text. Overloads without replaceSWName forward with True.
Imports System.Resources
Imports System.Reflection
Public Class clsLanguage
    ''' <summary>
    ''' Shared singleton that holds the selected language and resource manager; the shared members
    ''' only ever use this instance.
    ''' </summary>
    Private Shared mInstance As New clsLanguage

    ''' <summary>
    ''' While unset (Nothing) it equals "" under VB string comparison, so ReplaceOEMName leaves text
    ''' unchanged.
    ''' </summary>
    Private Shared mOEMName As String
    Public Shared Property OEMName() As String
        Get
            Return mOEMName
        End Get
        Set(ByVal Value As String)
            mOEMName = Value

        End Set
    End Property
    Public Shared Property CurrentLanguage() As String
        Get
            Return mInstance.Language
        End Get

        Set(ByVal Value As String)
            ' Any name outside this list falls back to "english", so the Language field always
            ' ends up naming one of these resource sets.
            If Value = "chinese-simplified" Or _
                Value = "chinese" Or _
                Value = "czech" Or _
                Value = "english" Or _
                Value = "french" Or _
                Value = "german" Or _
                Value = "italian" Or _
                Value = "japanese" Or _
                Value = "korean" Or _
                Value = "polish" Or _
                Value = "portuguese-brazilian" Or _
                Value = "russian" Or _
                Value = "turkish" Or _
                Value = "spanish" Then
                mInstance.Language = Value
            Else
                mInstance.Language = "english"
            End If

            'Re-set the localized resources 
            mInstance.objResources = New ResourceManager("cwLanguage." & mInstance.Language, Assembly.GetExecutingAssembly())
            If mInstance.objResources Is Nothing Then
                mInstance.Language = "english"
                mInstance.objResources = New ResourceManager("cwLanguage." & mInstance.Language, Assembly.GetExecutingAssembly())
            End If

        End Set
    End Property
    ''' <summary>
    ''' Writing this field directly does not rebuild objResources; only the CurrentLanguage setter
    ''' does.
    ''' </summary>
    Public Language As String
    Private objResources As ResourceManager

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Substitution is case-sensitive and replaces every occurrence; it is skipped when OEMName is
    ''' empty or already equals the fixed name.
    ''' </summary>
    Private Shared Function ReplaceOEMName(ByVal cResource As String) As String
        If OEMName <> "" And OEMName <> "SolidWorks" Then
            Return cResource.Replace("SolidWorks", OEMName)
        Else
            Return cResource
        End If
    End Function

    ''' <summary>
    ''' Resource keys are "r" followed by the ID, so resID 42 reads key "r42".
    ''' </summary>
    Public Shared Function langStr(ByVal resID As Integer) As String
        Return langStr(resID, True)
    End Function

    Public Shared Function langStr(ByVal resID As Integer, replaceSWName As Boolean) As String
        Try
            Dim lang As String = mInstance.objResources.GetString("r" & resID)
            If replaceSWName Then
                Return ReplaceOEMName(lang)
            Else
                Return lang
            End If
        Catch ex As Exception
            ' This fallback text differs from the "Error getting Language Resource" text that the
            ' other overloads return.
            Return "Language Resource Error: " & resID
        End Try
    End Function

    ''' <summary>
    ''' The ByRef arguments in these overloads are only read, never assigned.
    ''' </summary>
    Public Shared Function langStr(ByVal resID As Integer, ByRef StringIn As String) As String
        Return langStr(resID, StringIn, True)
    End Function

    Public Shared Function langStr(ByVal resID As Integer, ByRef StringIn As String, replaceSWName As Boolean) As String
        Dim langString As String

        Try
            langString = mInstance.objResources.GetString("r" & resID)
            ' Count -1 replaces every "%1" in the resource text, not just the first.
            langString = Replace(langString, "%1", StringIn, 1, -1, CompareMethod.Text)
            If replaceSWName Then
                Return ReplaceOEMName(langString)
            Else
                Return langString
            End If
        Catch ex As Exception
            Return "Error getting Language Resource " & resID
        End Try
    End Function

    Public Shared Function langStr(ByVal resID As Integer, ByRef IntIn As Integer) As String
        Return langStr(resID, IntIn, True)
    End Function

    Public Shared Function langStr(ByVal resID As Integer, ByRef IntIn As Integer, replaceSWName As Boolean) As String
        Dim langString As String

        Try
            langString = mInstance.objResources.GetString("r" & resID)
            ' CStr formats with the current culture, which only matters for the Double overload
            ' below, where 1.5 becomes "1,5" under a comma-decimal culture.
            langString = Replace(langString, "%1", CStr(IntIn), 1, -1, CompareMethod.Text)
            If replaceSWName Then
                Return ReplaceOEMName(langString)
            Else
                Return langString
            End If
        Catch ex As Exception
            Return "Error getting Language Resource " & resID
        End Try
    End Function

    Public Shared Function langStr(ByVal resID As Integer, ByRef DoubleIn As Double) As String
        Return langStr(resID, DoubleIn, True)
    End Function

    Public Shared Function langStr(ByVal resID As Integer, ByRef DoubleIn As Double, replaceSWName As Boolean) As String
        Dim langString As String

        Try
            langString = mInstance.objResources.GetString("r" & resID)
            langString = Replace(langString, "%1", CStr(DoubleIn), 1, -1, CompareMethod.Text)
            If replaceSWName Then
                Return ReplaceOEMName(langString)
            Else
                Return langString
            End If
        Catch ex As Exception
            Return "Error getting Language Resource " & resID
        End Try
    End Function

    Public Shared Function langStr(ByVal resID As Integer, ByRef StringAIn As String, ByRef StringBIn As String) As String
        Return langStr(resID, StringAIn, StringBIn, True)
    End Function

    Public Shared Function langStr(ByVal resID As Integer, ByRef StringAIn As String, ByRef StringBIn As String, replaceSWName As Boolean) As String
        Dim langString As String

        Try
            langString = mInstance.objResources.GetString("r" & resID)
            ' Substitution runs in order, so if StringAIn itself contains "%2", that text is also
            ' replaced by StringBIn on the next line.
            langString = Replace(langString, "%1", StringAIn, 1, -1, CompareMethod.Text)
            langString = Replace(langString, "%2", StringBIn, 1, -1, CompareMethod.Text)
            If replaceSWName Then
                Return ReplaceOEMName(langString)
            Else
                Return langString
            End If
        Catch
            Return "Error getting Language Resource " & resID
        End Try
    End Function

    Public Shared Function langStr(ByVal resID As Integer, ByRef StringAIn As String, ByRef StringBIn As String, ByRef StringCIn As String) As String
        Return langStr(resID, StringAIn, StringBIn, StringCIn, True)
    End Function

    Public Shared Function langStr(ByVal resID As Integer, ByRef StringAIn As String, ByRef StringBIn As String, ByRef StringCIn As String, replaceSWName As Boolean) As String
        Dim langString As String

        Try
            langString = mInstance.objResources.GetString("r" & resID)
            langString = Replace(langString, "%1", StringAIn, 1, -1, CompareMethod.Text)
            langString = Replace(langString, "%2", StringBIn, 1, -1, CompareMethod.Text)
            langString = Replace(langString, "%3", StringCIn, 1, -1, CompareMethod.Text)
            If replaceSWName Then
                Return ReplaceOEMName(langString)
            Else
                Return langString
            End If
        Catch
            Return "Error getting Language Resource " & resID
        End Try
    End Function

    Public Shared Function langStr(ByVal resID As Integer, ByRef ArrayIn() As String) As String
        Return langStr(resID, ArrayIn, True)
    End Function

    Public Shared Function langStr(ByVal resID As Integer, ByRef ArrayIn() As String, replaceSWName As Boolean) As String
        Dim langString As String

        Try
            langString = mInstance.objResources.GetString("r" & resID)
            ' Placeholder filling is done by the instance helper ReplaceStrings, which replaces
            ' only the first occurrence of each token, unlike the fixed-argument overloads.
            langString = mInstance.ReplaceStrings(langString, ArrayIn)
            If replaceSWName Then
                Return ReplaceOEMName(langString)
            Else
                Return langString
            End If
        Catch ex As Exception
            Return "Error getting Language Resource " & resID
        End Try
    End Function

    ''' <summary>
    ''' Maps ArrayIn(0) to "%1", ArrayIn(1) to "%2", and so on; for example, {"a","b"} on "%1 of %2"
    ''' loops i = 1 to 2 and yields "a of b".
    ''' </summary>
    Private Function ReplaceStrings(ByVal StringIn As String, ByRef ArrayIn() As String) As String
        Dim i As Integer
        Dim cString As String
        cString = StringIn
        ' For an empty array UBound is -1, so the loop runs from 1 to 0 and the text is returned
        ' unchanged.
        For i = 1 To UBound(ArrayIn) + 1
            ' Count 1 means a token repeated in the text is filled only at its first occurrence.
            cString = Replace(cString, "%" & i, ArrayIn(i - 1), 1, 1, CompareMethod.Text)
        Next
        ReplaceStrings = cString
    End Function
End Class
