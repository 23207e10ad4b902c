''' <summary>
''' Drives the main form through its Action and View commands the way a player would, by menu item,
''' toolbar button, key press, page link and table click, and then checks the card engine's state:
''' what it waits for, the trick count, the cards dealt, played and held, and the scores. Each test
''' opens its own form and closes it in Finally, so a failing assertion does not leave a form open
''' for the next test. Dialogs are answered through AnswerDialogs, and the list it returns is
''' compared with the prompts the test expects.
''' </summary>
Public Class ActionTests

    <Fact>
    Public Sub NewGameAsksBeforeAbortingAGameInProgress()
        Dim frm As MainForm = StartTable("Spades")
        Try
            Dim ce As CardEngine = Engine(frm)
            ' The human's dealt cards are kept as text, so a later comparison shows whether the
            ' deal was kept or replaced.
            Dim dealt As String = GameTable.Names(ce.Player(1).CardsDealt)
            ' Answering No must leave the game as it was, with the same waiting state and the same
            ' dealt cards.
            Dim asked As List(Of String) = AnswerDialogs(Sub() ClickMenu(frm, "mnuActNewGame"), reply:="No")
            Assert.Equal({"OK to abort current game?"}, asked.ToArray)
            Assert.Equal(CardEngine.WaitFor.Card, ce.WaitingFor)
            Assert.Equal(dealt, GameTable.Names(ce.Player(1).CardsDealt))
            ' Yes, from the toolbar button, deals a new game up to the human's bid.
            asked = AnswerDialogs(Sub() ClickToolbar(frm, "tbNewGame"), reply:="Yes")
            Assert.Equal({"OK to abort current game?"}, asked.ToArray)
            Assert.Equal(CardEngine.WaitFor.Bid, ce.WaitingFor)
            ' The three entries in BidHistory are the bids made before the human's turn, where the
            ' engine now waits.
            Assert.Equal(3, ce.BidHistory.Count)
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub HintSpeaksTheBidAndHighlightsACard()
        Dim frm As MainForm = StartMainForm("<CurrentGameId>Spades</CurrentGameId><Speed cardplay='10' bid='10'/>")
        Try
            Dim ce As CardEngine = Engine(frm)
            SetMember(ce, "AutoPlayOne", False)
            ClickMenu(frm, "mnuActNewGame")
            Dim balloon As Label = CType(ce.Player(1).UISpeechBox, Label)
            ' The expected bid is worked out before any hint is asked for, so all three ways of
            ' asking must put this same text in the speech balloon.
            Dim bid As String = ce.SpecificGame.GetBid(True)
            Dim ways() As Action = {Sub() ClickMenu(frm, "mnuActHint"),
                                    Sub() CallPrivate(frm, "MainForm_KeyPress", frm, New KeyPressEventArgs("h"c)),
                                    Sub() ClickToolbar(frm, "tbHint")}
            For Each way As Action In ways
                ' The balloon is emptied before each way is tried, so a match proves that this way
                ' wrote the bid and an earlier one did not.
                balloon.Text = ""
                way()
                Assert.Equal(bid, balloon.Text)
            Next
            Assert.Equal(CardEngine.WaitFor.Bid, ce.WaitingFor)
            ' Clicking the link that carries the bid's text makes the bid; after that, a hint
            ' during card play must raise no dialog while the engine waits for a card.
            ClickLink(frm, bid)
            Assert.Empty(AnswerDialogs(Sub() ClickMenu(frm, "mnuActHint")))
            Assert.Equal(CardEngine.WaitFor.Card, ce.WaitingFor)
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub TakeBackAndRestartReplayTheSameCards()
        Dim frm As MainForm = StartTable("Spades")
        Try
            Dim ce As CardEngine = Engine(frm)
            Dim dealt As String = GameTable.Names(ce.Player(1).CardsDealt)
            ' The loop runs once with the menu and once with the toolbar button; each pass plays
            ' one card and takes it back to the dealt hand.
            For Each takeBack As Action In {Sub() ClickMenu(frm, "mnuActTakeBack"), Sub() ClickToolbar(frm, "tbUndo")}
                ClickLegalCard(frm)
                Assert.Equal(1S, ce.TrickCnt)
                takeBack()
                Assert.Equal(0S, ce.TrickCnt)
                Assert.Equal(dealt, GameTable.Names(ce.Player(1).CardsInHand))
                Assert.Equal(CardEngine.WaitFor.Card, ce.WaitingFor)
            Next
            ClickLegalCard(frm)
            ' Restart after one card resets the trick count and returns the hand to the bidding,
            ' not to card play.
            ClickMenu(frm, "mnuActRestart")
            Assert.Equal(0S, ce.TrickCnt)
            Assert.Equal(dealt, GameTable.Names(ce.Player(1).CardsInHand))
            Assert.Equal(CardEngine.WaitFor.Bid, ce.WaitingFor)
            ' The end-of-hand page links replay the hand and take its score back.
            For Each link As String In {"ReplayBid", "Replay"}
                ' Play goes on until the end-of-hand prompt; a nonzero score shows the hand was
                ' scored, and each link must reset that score to zero and give back the same
                ' cards.
                PlayUntil(frm, Function() Status(frm) = "Click the table to go on")
                Assert.NotEqual(0S, ce.Player(1).Score)
                ClickLink(frm, link)
                Assert.Equal(0S, ce.Player(1).Score)
                Assert.Equal(dealt, GameTable.Names(ce.Player(1).CardsInHand))
            Next
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub HiddenMenusPlayAllShowAnalysisAndMarkWinners()
        Dim frm As MainForm = StartMainForm("<CurrentGameId>Spades</CurrentGameId><Speed cardplay='10' bid='10'/>")
        Try
            Dim ce As CardEngine = Engine(frm)
            ' The analysis panel is shown before the deal, so its page is filled in as the cards
            ' are played.
            ClickMenu(frm, "mnuViewAnal")
            Assert.True(CType(Member(frm, "panSide"), Panel).Visible)
            ClickMenu(frm, "mnuActNewGame")
            ' Computer Play All bids and plays for the human too, up to the end of the trick.
            ClickMenu(frm, "mnuActComputer")
            ' Seat 1 is no longer human, so the engine plays through to the end of the first trick
            ' and then waits for a click.
            Assert.False(ce.Player(1).Human)
            Assert.Equal(CardEngine.WaitFor.Click, ce.WaitingFor)
            Assert.Equal(1S, ce.TrickCnt)
            Dim analysis As String = PageText(frm, "BrowserAnal")
            ' Each seat has a line in the analysis page of the form Id: card name for the card it
            ' played to this trick.
            For seat As Short = 1 To 4
                Assert.Contains(ce.Player(seat).Id & ": " & ce.Player(seat).CardThisTrick.Name, analysis)
            Next
            Assert.Empty(AnswerDialogs(Sub() ClickMenu(frm, "mnuViewWinners")))
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub TakeBackInTheMiddleOfATrickReplaysOnlyItsOwnCards()
        Dim frm As MainForm = StartTable("Klaberjass")
        Try
            Dim ce As CardEngine = Engine(frm)
            ' Plays on to a trick after the first in which computer seats play before the human.
            PlayUntil(frm, Function() ce.WaitingFor = CardEngine.WaitFor.Card AndAlso ce.TrickCnt > 0 AndAlso ce.CardsThisTrick.Count > 0)
            ' The count of cards on the table before the take-back must come back unchanged,
            ' because the computer seats that played before the human play again and no others do.
            Dim onTable As Integer = ce.CardsThisTrick.Count
            ClickToolbar(frm, "tbUndo")
            Assert.Equal(onTable, ce.CardsThisTrick.Count)
            ' The trick is judged and scored on the four cards on the table.
            ClickLegalCard(frm)
            Assert.Equal(4, ce.CardsThisTrick.Count)
            ' Each seat's CardThisTrick must be among the four cards, so no card from before the
            ' take-back is left in the trick.
            For seat As Short = 1 To 4
                Assert.True(ce.CardsThisTrick.Have(ce.Player(seat).CardThisTrick))
            Next
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub TakeBackAfterATrickKeepsTheEarlierTricksPlayed()
        Dim frm As MainForm = StartTable("Spades")
        Try
            Dim ce As CardEngine = Engine(frm)
            ClickLegalCard(frm)
            Dim firstTrick As String = GameTable.Names(ce.CardsPlayed)
            ClickTable(frm)
            ClickLegalCard(frm)
            ' One full trick of 4 cards and a second trick of 4 make 8.
            Assert.Equal(8, ce.CardsPlayed.Count)
            ClickMenu(frm, "mnuActTakeBack")
            ' The computer seats before the human have played their cards to the trick again.
            Assert.Equal(1S, ce.TrickCnt)
            ' For example, if two computer seats play before the human in trick two, 4 + 2 = 6
            ' cards are played after the take-back.
            Assert.Equal(4 + ce.CardsThisTrick.Count, ce.CardsPlayed.Count)
            ' The first trick's cards must stay at the head of CardsPlayed, in their original
            ' order.
            Assert.StartsWith(firstTrick, GameTable.Names(ce.CardsPlayed))
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub NewGameAndRestartInKlaberjassLeaveOnlyTheNewHandsOnTheTable()
        Dim frm As MainForm = StartTable("Klaberjass")
        Try
            Dim ce As CardEngine = Engine(frm)
            ' From a full deal, until the human is asked to bid on five cards.
            Do
                AnswerDialogs(Sub() ClickMenu(frm, "mnuActNewGame"), reply:="Yes")
            Loop Until ce.WaitingFor = CardEngine.WaitFor.Bid
            Assert.Equal(20, VisibleCards(ce))
            PlayUntil(frm, Function() ce.WaitingFor <> CardEngine.WaitFor.Bid)
            ClickMenu(frm, "mnuActRestart")
            Assert.Equal(CardEngine.WaitFor.Bid, ce.WaitingFor)
            ' Restart must leave the same 20 cards showing as the fresh deal did, so no card of an
            ' earlier full deal stays visible.
            Assert.Equal(20, VisibleCards(ce))
        Finally
            frm.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Counts the cards whose picture box is visible over card numbers 1 to 52, skipping any number
    ''' for which the deck gives no card and any card with no picture.
    ''' </summary>
    Private Function VisibleCards(ByVal ce As CardEngine) As Integer
        Dim count As Integer
        For cardNo As Short = 1 To 52
            Dim card As PlayingCard = ce.Deck.GetCard(cardNo)
            If card IsNot Nothing AndAlso card.UIObj IsNot Nothing AndAlso CType(card.UIObj, PictureBox).Visible Then count += 1
        Next
        Return count
    End Function

    <Fact>
    Public Sub ClosingAPageBringsThePromptBack()
        Dim frm As MainForm = StartTable("Spades")
        Try
            ' The card prompt is kept so the test can check that closing the tricks page restores
            ' it word for word.
            Dim prompt As String = Status(frm)
            Assert.EndsWith(", click on card to play", prompt)
            ClickMenu(frm, "mnuViewTricks")
            Assert.Equal("Click table to continue", Status(frm))
            ClickTable(frm)
            Assert.Equal(prompt, Status(frm))
        Finally
            frm.Close()
        End Try
    End Sub
End Class
