''' <summary>
''' Opens the game chooser from the menu, collects its list, picks Spades and reads its description,
''' then plays. The test then checks that Spades is running with three computer bids made and the
''' human asked to bid. A restart with Nothing keeps Prefs.xml and must reopen Spades.
''' </summary>
Public Class SelectGameTests

    <Fact>
    Public Sub SelectCardGameListsGamesStartsTheChoiceAndReopensIt()
        Dim frm As MainForm = StartMainForm("<Speed cardplay='10' bid='10'/>")
        Dim games As New List(Of String)
        Dim description As String = ""
        Try
            AnswerDialogs(Sub() ClickMenu(frm, "mnuFileOpen"),
                          Sub(dialog)
                              Dim list As ListBox = CType(Member(dialog, "lstGames"), ListBox)
                              For Each game As String In list.Items
                                  games.Add(game)
                              Next
                              list.SelectedItem = "Spades"
                              description = CType(Member(dialog, "labDescrip"), Label).Text
                              CType(Member(dialog, "btnPlay"), Button).PerformClick()
                          End Sub)
            ' Sorting makes the comparison independent of the order the list uses.
            games.Sort()
            Assert.Equal({"Klaberjass", "Spades"}, games.ToArray)
            Assert.StartsWith("Spades: four players", description)
            ' The game is started: the three computer seats have bid and the human is asked.
            Dim ce As CardEngine = Engine(frm)
            Assert.Equal("Spades", ce.GameId)
            Assert.Equal(CardEngine.WaitFor.Bid, ce.WaitingFor)
            Assert.Equal(3, ce.BidHistory.Count)
            ' The human's own name is replaced with "You", so the team label can be checked
            ' whatever that name is.
            Assert.Equal("You + North", CType(Member(frm, "panScores"), Panel).Controls(0).Text.Replace(ce.Player(1).Id, "You"))
        Finally
            frm.Close()
        End Try
        frm = StartMainForm(Nothing)
        Try
            Assert.Equal("Spades", Engine(frm).GameId)
        Finally
            frm.Close()
        End Try
    End Sub
End Class
