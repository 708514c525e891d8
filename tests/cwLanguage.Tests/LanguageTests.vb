Imports cwLanguage
Imports Xunit

Public Class LanguageTests

    <Fact>
    Public Sub UnknownLanguageFallsBackToEnglish()
        clsLanguage.CurrentLanguage = "klingon"
        Assert.Equal("english", clsLanguage.CurrentLanguage)
    End Sub

    <Fact>
    Public Sub IdWithoutStringGivesNothingOrErrorText()
        clsLanguage.CurrentLanguage = "english"
        clsLanguage.OEMName = ""
        Assert.Null(clsLanguage.langStr(999999))
        clsLanguage.OEMName = "OtherCAD"
        Try
            Assert.Equal("Language Resource Error: 999999", clsLanguage.langStr(999999))
        Finally
            clsLanguage.OEMName = ""
        End Try
    End Sub
End Class
