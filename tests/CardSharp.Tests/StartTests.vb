Public Class StartTests

    <Fact>
    Public Sub FirstStartBuildsTheDeckAndRecordsTheTrialDate()
        Dim frm As MainForm = StartMainForm()
        Try
            Dim cards() As Bitmap = CType(Member(frm, "bmCards"), Bitmap())
            For i As Integer = 0 To 52
                Assert.NotNull(cards(i))
            Next
            Assert.NotEmpty(CType(Member(frm, "bmBack"), Bitmap()))
            Assert.Equal(100, Engine(frm).Deck.CardWidth)
            Assert.Equal(Today, New Licencing().GetLoadDate("GALDEVIO CardSharp", "cs"))
            ' A trial under 14 days enables New Game and Select Card Game.
            Assert.True(CType(Member(frm, "mnuFileOpen"), MenuItem).Enabled)
            ' A click on the status bar leaves the started program as it is.
            Dim browser As Object = Member(frm, "webForm")
            CallPrivate(Member(frm, "StatusBar"), "OnClick", EventArgs.Empty)
            Assert.Same(browser, Member(frm, "webForm"))
        Finally
            frm.Close()
        End Try
    End Sub
End Class
