''' <summary>
''' Plays a whole Spades game through the form's menus with automatic bids. After every hand it
''' recomputes Spades scoring from each partnership's bids and tricks, and checks the engine's hand
''' score, bag count and running total against that result. When the game ends it checks that the
''' winner reached 500, holds the higher total and is named in the status bar.
''' </summary>
Public Class SpadesTests

    ''' <summary>
    ''' Preferences that make Spades the current game and set both the card-play and bid speeds to
    ''' 10.
    ''' </summary>
    Private Const FastPrefs As String = "<CurrentGameId>Spades</CurrentGameId><Speed cardplay='10' bid='10'/>"

    <Fact>
    Public Sub SpadesPlaysToItsWinnerWithSpadesScoring()
        Dim frm As MainForm = StartMainForm(FastPrefs)
        Try
            Dim ce As CardEngine = Engine(frm)
            Assert.Equal("Spades", ce.GameId)
            ClickMenu(frm, "mnuActNewGame")
            ' These are indexed by team 1 and 2, so slot 0 stays unused. total and bags carry
            ' across hands just as the engine's Score and ScoreOther do.
            Dim total(2), bags(2), hands As Integer
            PlayGame(frm, Function(links)
                              ' Each bid page must offer exactly 14 links, and the engine's own
                              ' suggested bid is returned as the answer.
                              Assert.Equal(14, links.Count)
                              Return ce.SpecificGame.GetBid(True)
                          End Function,
                     Sub()
                         hands += 1
                         ' The end-of-hand page has its $ placeholders filled.
                         Assert.DoesNotContain("$", PageText(frm))
                         Assert.Contains("End of hand", PageText(frm))
                         For team As Short = 1 To 2
                             ' Team 1 is seats 1 and 3 and team 2 is seats 2 and 4. LastBid is
                             ' text, so it is converted before adding.
                             Dim bid As Integer = CInt(ce.Player(team).LastBid) + CInt(ce.Player(team + 2S).LastBid)
                             Dim won As Integer = ce.Player(team).TricksWon + ce.Player(team + 2S).TricksWon
                             Dim entry As Integer = -10 * bid
                             If won >= bid Then
                                 ' Making the bid scores 10 per trick plus 1 per overtrick, which
                                 ' also counts as a bag. For example, bid 4 and won 6 gives 62 and
                                 ' 2 bags, while bid 5 and won 3 gives -50.
                                 entry = 10 * won + won - bid
                                 bags(team) += won - bid
                                 ' Every tenth bag costs 100, and only the remainder carries over.
                                 ' Bags of 8+3 give 11, so the entry loses 100 and 1 bag is kept.
                                 If bags(team) >= 10 Then
                                     entry -= 100
                                     bags(team) -= 10
                                 End If
                             End If
                             For Each seat As Short In {team, team + 2S}
                                 ' A nil bid adds 100 if that seat took no tricks and subtracts
                                 ' 100 otherwise, whether or not the team made its bid.
                                 If ce.Player(seat).LastBid = "0" Then entry += If(ce.Player(seat).TricksWon = 0, 100, -100)
                             Next
                             total(team) += entry
                             Assert.Equal(entry, CInt(ce.Player(team).ScoreThisHand))
                             Assert.Equal(bags(team), CInt(ce.Player(team).ScoreOther))
                             Assert.Equal(total(team), CInt(ce.Player(team).Score))
                         Next
                     End Sub)
            Assert.True(hands > 0)
            Assert.True(ce.Player(ce.Winner).Score >= 500)
            ' The winner's score must equal the higher of the two totals recomputed here.
            Assert.Equal(Math.Max(total(1), total(2)), CInt(ce.Player(ce.Winner).Score))
            Assert.StartsWith("End of game -  winner is " & ce.Player(ce.Winner).Id, Status(frm))
        Finally
            frm.Close()
        End Try
    End Sub
End Class
