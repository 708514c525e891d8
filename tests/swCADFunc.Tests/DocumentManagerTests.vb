Public Class DocumentManagerTests

    ''' <summary>
    ''' The host's document manager refuses its licence key: previews and configuration lists of
    ''' a part stay empty, and nothing fails.
    ''' </summary>
    <Fact>
    Public Sub PreviewsStayEmptyWhenTheDocumentManagerRefusesItsKey()
        Using Bench As New Bench
            Dim objPart As String = Path.Combine(Bench.Folder, "Part.SLDPRT")
            Bench.CAD.CreateCADPart()
            Assert.True(Bench.CAD.SaveActivePartDoc(objPart, True, ""))

            Dim Success As Boolean
            Assert.Null(swCADFunc.clsSWDocument.Instance.GetPreviewBitmap(objPart, "", Success))
            Dim ConfigNames As New ArrayList
            Assert.False(swCADFunc.clsSWDocument.Instance.GetPartConfigNames(objPart, ConfigNames))
            Assert.Empty(ConfigNames)
        End Using
    End Sub

End Class
