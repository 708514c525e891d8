Imports System.IO
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports cwLanguage
Imports Xunit

Public Class LanguageTests

    <Fact>
    Public Sub UnknownLanguageFallsBackToEnglish()
        clsLanguage.CurrentLanguage = "klingon"
        ' Setting a language with no strings leaves the property at english.
        Assert.Equal("english", clsLanguage.CurrentLanguage)
    End Sub

    <Fact>
    Public Sub IdWithoutStringGivesNothingOrErrorText()
        clsLanguage.CurrentLanguage = "english"
        clsLanguage.OEMName = ""
        ' With no OEM name an id that has no string gives Nothing; once an OEM name is set, the
        ' same id gives an error text that holds the id.
        Assert.Null(clsLanguage.langStr(999999))
        clsLanguage.OEMName = "OtherCAD"
        Try
            Assert.Equal("Language Resource Error: 999999", clsLanguage.langStr(999999))
        Finally
            ' The language settings are shared by every test, so the OEM name is always cleared
            ' again.
            clsLanguage.OEMName = ""
        End Try
    End Sub

    <Fact>
    Public Sub ScreenIdGivesItsEnglishText()
        clsLanguage.CurrentLanguage = "english"
        clsLanguage.OEMName = ""
        Assert.Equal("Options", clsLanguage.langStr(713))
        ' The argument fills the text's placeholder.
        Assert.Equal("File not found: board.emn", clsLanguage.langStr(341, "board.emn"))
    End Sub

    <Fact>
    Public Sub PlaceholdersAreFilledInOrder()
        clsLanguage.CurrentLanguage = "english"
        clsLanguage.OEMName = ""
        ' Arguments fill the placeholders in order, the first into %1.
        Assert.Equal("Update A from B", clsLanguage.langStr(196, "A", "B"))
        Assert.Equal("10 records read: 4 new, 6 already in the library.", clsLanguage.langStr(351, "10", "4", "6"))
        ' Texts whose callers fill them through Replace keep the placeholder.
        Assert.Contains("'C:\Lib'", clsLanguage.langStr(1872, "C:\Lib"))
        Assert.Equal("Size: 10 bytes", clsLanguage.langStr(1888, "10 bytes"))
        Assert.Contains("'QFN16.sldprt'", clsLanguage.langStr(1893, "QFN16.sldprt"))
        ' The compare list's hole rows name their kind and read added or deleted as the view swaps them.
        Assert.Equal({"Non-plated holes", "Plated holes"}, {clsLanguage.langStr(1220), clsLanguage.langStr(1221)})
        Assert.Equal({"3 added in B", "3 deleted in B", "1 added in A", "1 deleted in A"},
                     {clsLanguage.langStr(1223, "3", "B"), clsLanguage.langStr(1224, "3", "B"), clsLanguage.langStr(1225, "1", "A"), clsLanguage.langStr(1226, "1", "A")})
    End Sub

    <Fact>
    Public Sub QuestionsAndTreeLabelsSayWhatTheirCallsDo()
        clsLanguage.CurrentLanguage = "english"
        clsLanguage.OEMName = ""
        Assert.Contains("library file", clsLanguage.langStr(15))
        Assert.Contains("Stop the build", clsLanguage.langStr(240))
        Assert.Equal("Save the changes to QFN16?", clsLanguage.langStr(362, "QFN16"))
        Assert.Equal("Component keepouts", clsLanguage.langStr(582))
        Assert.Equal("Route keepins", clsLanguage.langStr(590))
        ' The mailbox's fourth and fifth columns head the file and time cells.
        Assert.Equal("File", clsLanguage.langStr(1382))
        Assert.Equal("Time", clsLanguage.langStr(1383))
    End Sub

    ''' <summary>
    ''' Passing False as the brand flag keeps the default brand name even while an OEM name is set,
    ''' and with no OEM name nothing is swapped.
    ''' </summary>
    <Fact>
    Public Sub BrandNameIsSwappedOnlyWhenOEMNameIsSet()
        clsLanguage.CurrentLanguage = "english"
        Try
            clsLanguage.OEMName = "OtherCAD"
            Assert.Equal("Same as OtherCAD", clsLanguage.langStr(1244))
            Assert.Equal("Same as SolidWorks", clsLanguage.langStr(1244, False))
            clsLanguage.OEMName = ""
            Assert.Equal("Same as SolidWorks", clsLanguage.langStr(1244))
        Finally
            clsLanguage.OEMName = ""
        End Try
    End Sub

    <Fact>
    Public Sub EveryIdUsedInTheSourcesHasAnEnglishString()
        clsLanguage.CurrentLanguage = "english"
        Dim root As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        ' Climbs from the test binaries' folder to the one holding Board.sln; if none is found,
        ' root ends as Nothing and the next assert fails.
        While root IsNot Nothing AndAlso Not File.Exists(Path.Combine(root.FullName, "Board.sln"))
            root = root.Parent
        End While
        Assert.NotNull(root)

        ' Named ids resolve through the constants and enum that the callers use.
        Dim named As New Dictionary(Of String, Integer)
        ' Maps "importedLanguage.Name" to its value, the form in which sources write the enum
        ' member.
        For Each v As importedLanguage In [Enum].GetValues(GetType(importedLanguage))
            named("importedLanguage." & v.ToString()) = CInt(v)
        Next
        ' Public static fields cover both constants and enum members, so every such member is
        ' mapped as "Type.Name" to its integer.
        For Each t As Type In {GetType(clsLanguage.EnuActionStrings), GetType(clsLanguage.StringID)}
            For Each f In t.GetFields(BindingFlags.Public Or BindingFlags.Static)
                named(t.Name & "." & f.Name) = CInt(f.GetValue(Nothing))
            Next
        Next

        ' Takes a decimal or VB hex literal as the first argument, followed by a comma or ")":
        ' &H2C9 is converted to 713.
        Dim literal As New Regex("langStr\(\s*(&H[0-9A-Fa-f]+|\d+)\s*[,)]")
        ' Skips any qualifier before the type, so clsLanguage.StringID.X and StringID.X both
        ' capture "StringID.X".
        Dim symbolic As New Regex("langStr\(\s*(?:[\w.]*\.)?((?:importedLanguage|EnuActionStrings|StringID)\.\w+)")
        ' Both numbers of AddTooltip(control, a, b) are collected as ids.
        Dim tooltip As New Regex("AddTooltip\(\w+,\s*(\d+),\s*(\d+)\)")
        ' A call that passes a value besides the brand flag fills %1.
        Dim filled As New Regex("langStr\(\s*(\d+)\s*,(?!\s*(?:True|False|true|false)\s*\))")
        Dim missing As New SortedSet(Of String)
        Dim unfilled As New SortedSet(Of String)
        ' Scans only the top folders whose names start with "0" and that hold a src folder,
        ' reading each .vb and .cs file beneath it.
        For Each part In root.GetDirectories("0*")
            Dim src = Path.Combine(part.FullName, "src")
            If Not Directory.Exists(src) Then Continue For
            For Each srcFile In Directory.EnumerateFiles(src, "*.*", SearchOption.AllDirectories)
                If Not (srcFile.EndsWith(".vb") OrElse srcFile.EndsWith(".cs")) Then Continue For
                Dim text = File.ReadAllText(srcFile)
                Dim ids As New List(Of String)
                For Each m As Match In literal.Matches(text)
                    Dim s = m.Groups(1).Value
                    ids.Add(If(s.StartsWith("&H"), Convert.ToInt32(s.Substring(2), 16), CInt(s)).ToString())
                Next
                For Each m As Match In symbolic.Matches(text)
                    ' A name that is not in the map is kept as text, fails TryParse below and is
                    ' reported as missing.
                    ids.Add(If(named.ContainsKey(m.Groups(1).Value), named(m.Groups(1).Value).ToString(), m.Groups(1).Value))
                Next
                For Each m As Match In filled.Matches(text)
                    ' Read with the brand flag False, so OEM swapping cannot change the text; an
                    ' id with no string is left to the missing check.
                    Dim t = clsLanguage.langStr(CInt(m.Groups(1).Value), False)
                    If t IsNot Nothing AndAlso Not t.Contains("%1") Then unfilled.Add(m.Groups(1).Value)
                Next
                For Each m As Match In tooltip.Matches(text)
                    ids.Add(m.Groups(1).Value)
                    ids.Add(m.Groups(2).Value)
                Next
                For Each id In ids
                    Dim n As Integer
                    ' An id counts as missing if it is not an integer or has no english string.
                    If Not Integer.TryParse(id, n) OrElse clsLanguage.langStr(n, False) Is Nothing Then missing.Add(id)
                Next
            Next
        Next
        ' Sorted sets, so a failure lists each offending id once and in order.
        Assert.Empty(missing)
        Assert.Empty(unfilled)
    End Sub
End Class
