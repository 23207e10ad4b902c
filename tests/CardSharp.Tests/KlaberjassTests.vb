''' <summary>
''' Plays a whole Klaberjass game as the human through PlayGame. At each bid it checks that the
''' offered links are exactly the legal ones for that round and then takes the hint. At each
''' end-of-hand message it checks trump against the final bid and the team names, then opens Scores
''' to compare totals. After the game it requires at least one played hand and a winning team of 500
''' points or more, announced on the page.
''' </summary>
Public Class KlaberjassTests

    <Fact>
    Public Sub KlaberjassPlaysToItsWinnerWithValidBidsOnly()
        Dim frm As MainForm = StartMainForm("<CurrentGameId>Klaberjass</CurrentGameId><Speed cardplay='10' bid='10'/>")
        Try
            Dim ce As CardEngine = Engine(frm)
            Dim cards() As Bitmap = CType(Member(frm, "bmCards"), Bitmap())
            Dim hands As Integer
            ClickMenu(frm, "mnuActNewGame")
            AnswerDialogs(Sub() PlayGame(frm,
                Function(links)
                    ' The turned-up card shows, and only the valid bids are offered: its suit in
                    ' the first round, the other suits in the second, no pass for the last bidder.
                    Assert.Same(cards(ce.LastCard.Number), CType(ce.LastCard.UIObj, PictureBox).Image)
                    ' Four seats bid each round, so the first four entries of BidHistory make up
                    ' the first round.
                    Dim firstRound As Boolean = ce.BidHistory.Count < 4
                    Dim valid As New List(Of String)
                    ' Once seven bids are made, the eighth bidder ends the second round and gets
                    ' no PASS link.
                    If ce.BidHistory.Count < 7 Then valid.Add("PASS")
                    For Each suit As String In {"Diamonds", "Clubs", "Hearts", "Spades"}
                        ' Comparing the two Booleans keeps the turned-up suit only in the first
                        ' round and the other three only in the second. For example, with Hearts
                        ' turned up and five bids made, this gives PASS, Diamonds, Clubs, Spades,
                        ' and Assert.Equal also checks that order.
                        If (suit = ce.LastCard.Suit.ToString) = firstRound Then valid.Add(suit)
                    Next
                    Assert.Equal(valid, links)
                    Return ce.SpecificGame.GetBid(True)
                End Function,
                Sub()
                    hands += 1
                    Assert.Equal(ce.FinalBid, ce.TrumpSuit.ToString)
                    Assert.Contains(ce.Player(1).Id & " and " & ce.Player(3).Id, PageText(frm))
                    ' The page's Scores link puts the totals on the scoreboard.
                    ClickLink(frm, "Scores")
                    ' Label 2 of scoreTotal holds the team of seats 2 and 4, the opponents of the
                    ' human's team.
                    Assert.Equal(CStr(ce.Player(2).Score + ce.Player(4).Score), CType(Member(frm, "scoreTotal"), Label())(2).Text)
                End Sub))
            Assert.True(hands > 0)
            Dim winner As CardPlayer = ce.Player(ce.Winner)
            Assert.True(winner.Score >= 500)
            Assert.Contains(winner.Id & " and " & ce.Player(winner.Partner).Id & " win with " & winner.Score & " points.", PageText(frm))
        Finally
            frm.Close()
        End Try
    End Sub
End Class
