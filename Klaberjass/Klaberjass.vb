Imports CardSharpEngine

''' <summary>
''' Rules and computer play for the game, reached through the BaseSpecificGame overrides. The engine
''' drives bidding through GetBid, GetFinalBid and ValidBids, and play through GetLeadCard and
''' GetFollowCard, and it reports hand events through DoAction. Scores build up in each seat's
''' ScoreThisHand during play and are merged by team in EndOfHand.
''' </summary>
Public Class Klaberjass
    Inherits BaseSpecificGame

    ''' <summary>
    ''' Suit of the card held in ce.LastCard when bidding begins. It is read on the first GetBid or
    ''' GetFinalBid call of a hand and cleared by InitNewHand, so Suit.None means it has not been read
    ''' yet.
    ''' </summary>
    Dim InitialSuit As Suit
    ''' <summary>
    ''' References to the trump jack, trump nine, trump king and trump queen. BeforeFirstCard sets
    ''' them each hand, and AfterTrick and GetFollowCard compare played cards to them with Is, so
    ''' they must be the deck's own card objects.
    ''' </summary>
    Dim Jass, Menel, KingTrumps, QueenTrumps As PlayingCard
    ''' <summary>
    ''' First character of the trump suit's name, used as the suit part of card names passed to
    ''' Deck.GetCard.
    ''' </summary>
    Dim TrumpName As String

    ''' <summary>
    ''' Sends engine event codes to the private handlers and ignores unknown codes. BeforeFirstCard
    ''' reads TrumpSuit, so it only works once bidding has fixed trumps.
    ''' </summary>
    Public Overrides Sub DoAction(ByVal code As String)

        Select Case code
            Case "InitNewHand"
                Me.InitNewHand()
            Case "BeforeFirstCard"
                Me.BeforeFirstCard()
            Case "AfterTrick"
                Me.AfterTrick()
            Case "EndOfHand"
                Me.EndOfHand()
            Case "ExposeCard"
                Me.ExposeCard()
        End Select

    End Sub


    ''' <summary>
    ''' Bidding has two rounds. While fewer than four bids are recorded, only the initial suit may
    ''' be named, and only if its valuation is above 40. After that, the best other suit is named if
    ''' it scores above 40. The eighth bidder must name a suit, so GetBid never returns PASS for
    ''' that seat.
    ''' </summary>
    Public Overrides Function GetBid(Optional ByVal hint As Boolean = False) As String
        Dim pts, bestpts As Short
        Dim bestsuit As Suit
        Dim s As String

        If Me.InitialSuit = Suit.None Then
            Me.InitialSuit = ce.LastCard.Suit
        End If
        s = "PASS"
        If ce.BidHistory.Count < 4 Then
            pts = Me.GetPointsIfTrumps(Me.InitialSuit)
            If pts > 40 Then
                s = Me.InitialSuit.ToString
            End If
        Else
            ' Setting bestsuit to Nothing gives 0, which marks that no suit has been chosen yet.
            ' Because the test below uses a strict >, a suit with zero or negative points never
            ' replaces it, and ties keep the lower suit number.
            bestpts = 0
            bestsuit = Nothing
            For i As Suit = 1 To 4
                If i <> Me.InitialSuit Then
                    pts = Me.GetPointsIfTrumps(i)
                    If pts > bestpts Then
                        bestpts = pts
                        bestsuit = i
                    End If
                End If
            Next
            If bestpts > 40 Then
                s = bestsuit.ToString
            End If
            ' With seven bids already made, PASS is not allowed, which matches ValidBids. If some
            ' suit scored above zero but not above 40, that suit is forced. If none did, the
            ' player's longest suit is used, moved to the next suit number (4 wraps to 1) when it
            ' equals the banned initial suit.
            If ce.BidHistory.Count = 7 And s = "PASS" Then
                If bestsuit = Nothing Then
                    ' no one picked up initial suit
                    bestsuit = ce.LongestSuit()
                    If bestsuit = Me.InitialSuit Then
                        bestsuit += 1
                        If bestsuit > 4 Then
                            bestsuit = 1
                        End If
                    End If
                End If
                s = bestsuit.ToString
            End If
        End If

        ' Announces the bid for the player who is up before returning it.
        ce.UIProxy.Speak(ce.PlayerUp, s, False)
        Return s

    End Function

    ''' <summary>
    ''' Takes Item(Count) of BidHistory as the latest bid. It returns that bid, "Invalid" when seat
    ''' 1 names a suit other than the initial suit in the first round, or an empty string when the
    ''' latest bid is PASS.
    ''' </summary>
    Public Overrides Function GetFinalBid() As String

        Dim index, player As Short
        Dim bid, finalbid As String

        If Me.InitialSuit = Suit.None Then
            Me.InitialSuit = ce.LastCard.Suit
        End If

        ' grap the last bid
        index = ce.BidHistory.Count
        bid = CType(ce.BidHistory.Item(index), String)
        If bid <> "PASS" Then
            ' value to return if they get a valid bid in first round
            finalbid = bid
            If index <= 4 And ce.PlayerUp = 1 Then
                ' force initial dealer to take on in suit
                If bid.ToUpper <> Me.InitialSuit.ToString.ToUpper Then
                    ce.UIProxy.ShowMessageBox("Must select suit of card shown in first round or pass")
                    finalbid = "Invalid"
                End If
            End If
            If finalbid = bid Then
                ' we have a bid, show who picked it up
                player = ce.CurrentDealer + (index Mod 4)
                If player > 4 Then
                    player = player - 4
                End If
                Me.Message = ce.Player(player).Id & " taking on in " & finalbid
                ' expose the card if dealer wants to
                If ce.Player(ce.CurrentDealer).ExposeCards Then
                    ce.UIProxy.NudgeCard(ce.LastCard, "y", 10)
                Else
                    ce.UIProxy.ShowCardBack(ce.LastCard)
                End If
            End If
        Else
            finalbid = ""
        End If

        Return finalbid

    End Function

    ''' <summary>
    ''' Marks each bid choice in the XML node by setting its "enabled" attribute to the string form
    ''' of ok. PASS is allowed until seven bids are recorded. During the first four bids only the
    ''' turned-up suit is allowed, and after that every suit except it. Suits are compared as
    ''' Suit.ToString text, so a choice's value must match the enum name exactly.
    ''' </summary>
    Public Overrides Sub ValidBids(ByVal bidnode As System.Xml.XmlElement)
        Dim firstbid As String, ok As Boolean, choice As System.Xml.XmlElement, value As String

        firstbid = ce.LastCard.Suit.ToString
        For Each choice In bidnode.ChildNodes
            value = choice.GetAttribute("value")
            If value = "PASS" Then
                ok = (ce.BidHistory.Count < 7)
            ElseIf ce.BidHistory.Count < 4 Then
                ok = (value = firstbid)
            Else
                ok = (value <> firstbid)
            End If

            choice.SetAttribute("enabled", ok.ToString)

        Next

    End Sub

    ''' <summary>
    ''' Clearing InitialSuit makes the next bidding call read the new hand's turned-up card.
    ''' </summary>
    Private Sub InitNewHand()

        Me.InitialSuit = Nothing
        Me.Message = ""

    End Sub

    ''' <summary>
    ''' Builds card names from a rank letter plus the trump letter, then scores sequences once
    ''' before any card is played. This must run before AfterTrick, which depends on KingTrumps and
    ''' QueenTrumps.
    ''' </summary>
    Private Sub BeforeFirstCard()

        Me.TrumpName = ce.TrumpSuit.ToString.Substring(0, 1)
        Me.Jass = ce.Deck.GetCard("J" & Me.TrumpName)
        Me.Menel = ce.Deck.GetCard("9" & Me.TrumpName)
        Me.KingTrumps = ce.Deck.GetCard("K" & Me.TrumpName)
        Me.QueenTrumps = ce.Deck.GetCard("Q" & Me.TrumpName)
        Me.CheckCardSequences()

    End Sub

    Private Sub AfterTrick()
        Dim i As Short, card As PlayingCard, bella As Boolean, score As Short
        Dim p As CardPlayer

        ' Bella is worth 20 to a player who plays the trump king or queen while still holding the
        ' other card. Only the first card of the pair can pass this check, so each pair scores
        ' once.
        For i = 1 To 4
            card = ce.Player(i).CardThisTrick
            bella = False
            If card Is Me.KingTrumps Then
                If ce.Player(i).CardsInHand.Have(QueenTrumps) Then
                    bella = True
                End If
            ElseIf card Is Me.QueenTrumps Then
                If ce.Player(i).CardsInHand.Have(KingTrumps) Then
                    bella = True
                End If
            End If
            If bella Then
                ce.UIProxy.Speak(i, "bella", True)
                p = ce.Player(i)
                p.ScoreThisHand = p.ScoreThisHand + 20
            End If
        Next

        ' Adds the GetCardPoints value of every card in the trick to the trick winner's running
        ' ScoreThisHand.
        score = 0
        For Each card In ce.CardsThisTrick
            score = score + Me.GetCardPoints(card, ce.TrumpSuit)
        Next
        p = ce.Player(ce.TrickWinner)
        p.ScoreThisHand = p.ScoreThisHand + score

    End Sub

    ''' <summary>
    ''' Tries leads in a fixed order: drawing trumps, giving partner a ruff, leading a high card in
    ''' a suit with enough cards still unseen, and finally a low card. If nothing is found, it falls
    ''' back to the first card in the hand.
    ''' </summary>
    Public Overrides Function GetLeadCard() As PlayingCard

        Dim c As PlayingCard = Nothing
        Dim trumpsleft, trumpsout As Short
        Dim partner, i, j As Short
        Dim ok As Boolean

        ' The test below uses trumpsout as a number inside And. Any nonzero count makes it true,
        ' and zero makes it false.
        trumpsleft = ce.NumberInSuit(CardSharpEngine.Suit.Trumps)
        trumpsout = ce.StillOut(CardSharpEngine.Suit.Trumps)

        ' should i lead trumps?
        If trumpsleft > 1 And trumpsout Then
            ' i need to draw trumps
            c = ce.HaveHigh(CardSharpEngine.Suit.Trumps)
            ' A high trump is led first. Otherwise a low trump is led when holding more than two
            ' trumps, or at least as many as are still out.
            If Not c Is Nothing Then
                ' i have high trumps but save to lead in this draw
                Return c

            ElseIf trumpsleft > 2 Or trumpsleft >= trumpsout Then
                ' lead low trumps, either i have enough low trumps
                ' that they can't draw me out, or i am down to a master
                Return ce.GetLowCard(CardSharpEngine.Suit.Trumps)
            End If
        End If

        partner = ce.Player(ce.PlayerUp).Partner

        ' try to lead ruff spots///////////////////////////////////////
        i = 1
        ' Finds the first non-trump suit where partner is void but still holds trumps, and leads
        ' the lowest card there so partner can ruff.
        Do While i <= 4
            ok = False
            If i <> ce.TrumpSuit Then
                If ce.IsVoid(partner, i) Then
                    If Not ce.IsVoid(partner, CardSharpEngine.Suit.Trumps) Then
                        c = ce.GetLowCard(i)
                        ok = (Not c Is Nothing)
                    End If
                End If
            Else
                ok = False
            End If
            If ok Then
                Exit Do
            Else
                i += 1
            End If
        Loop
        If Not c Is Nothing Then Return c

        'try to lead an establishing suit///////////////////////////////////////
        i = 1
        ' j counts the cards of the suit that are neither played nor in this hand, out of 8 per
        ' suit. For example, with 3 played and 2 held, j = 3, which passes the j > 2 test.
        Do While i <= 4
            ok = True
            If i <> ce.TrumpSuit Then
                j = 8 - ce.NumberInSuitPlayed(i) - ce.NumberInSuit(i)
                c = ce.HaveHigh(i)
                ok = ((Not c Is Nothing) And (j > 2 Or trumpsout = 0))
            Else
                ok = False
            End If
            If ok Then
                Exit Do
            Else
                i += 1
            End If
        Loop
        ' Only a suit that passed is led; c may still hold the high card of one that failed.
        If ok Then Return c

        ' i need to lead a low card somewhere and hope partner does something ////////////
        i = 1
        ' Prefers a low card in a suit with none still out. Failing that, it takes a low card in a
        ' suit where IsVoid(0, i) holds.
        Do While i <= 4
            ok = True
            If i <> ce.TrumpSuit Then
                j = ce.StillOut(i)
                c = ce.GetLowCard(i)

                ok = ((Not c Is Nothing) And (j = 0))
                If ok Then
                    Exit Do
                Else
                    ok = ((Not c Is Nothing) And ce.IsVoid(0, i))
                    If ok Then
                        Exit Do
                    End If
                End If
            Else
                ok = False
            End If
            If ok Then
                Exit Do
            Else
                i += 1
            End If
        Loop
        If Not ok Then c = ce.ThisHand.Item(0)

        Return c

    End Function

    ''' <summary>
    ''' Works from ce.ValidCards, treating Item(0) as the card to play when trying to win and Last
    ''' as the low card to throw.
    ''' </summary>
    Public Overrides Function GetFollowCard() As PlayingCard

        Dim c As PlayingCard
        Dim myCards As CardCollection
        Dim partner, trumpsout As Short, partnerwinning As Boolean

        myCards = ce.ValidCards

        partner = ce.Player(ce.PlayerUp).Partner
        partnerwinning = False
        ' The partner check needs at least two cards on the table. Partner is winning when their
        ' card beats the whole trick so far.
        If ce.CardsThisTrick.Count > 1 Then
            If ce.CardBeats(ce.Player(partner).CardThisTrick, ce.CardsThisTrick) Then
                ' partner is winning trick
                partnerwinning = True
            End If
        End If
        trumpsout = ce.StillOut(CardSharpEngine.Suit.Trumps)

        ' When the first valid card is of the lead suit, the player is following suit rather than
        ' trumping or discarding.
        If myCards(0).Suit = ce.LeadSuit Then


            Dim higher As Short

            higher = ce.StillOut(CardSharpEngine.Suit.HighTrumps)

            ' i can follow suit//////////////////////////////
            c = ce.HaveHigh(ce.LeadSuit, myCards)
            ' The high card is kept only if it beats every card already played. It is then played
            ' when no trumps are out, or when more than two high trumps are still out.
            If Not c Is Nothing Then
                If Not ce.CardBeats(c, ce.CardsThisTrick) Then
                    c = Nothing
                End If
            End If
            If Not c Is Nothing And trumpsout = 0 Then
                Return c
            ElseIf Not c Is Nothing And higher > 2 Then
                'leave 3 high trumps
                Return c
            End If

            If partnerwinning Then
                ' play low card
                c = myCards.Last
                ' When partner is winning, the low card goes on. The exception is when that card
                ' is the trump nine and partner played the trump jack, in which case the top valid
                ' card is played instead.
                If c Is Menel And ce.Player(partner).CardThisTrick Is Jass Then c = myCards.Item(0)
            Else
                ' no need to trump, win the trick, if i am last player
                ' put on high card to try and win
                c = myCards.Item(0)
            End If

        Else

            ' When the player cannot follow suit, a non-Nothing result from LowestWinner is played
            ' at once.
            c = Me.LowestWinner
            If Not c Is Nothing Then Return c

            ' A count of three cards means this player plays last. A winning partner then gets the
            ' lowest card, and any other case gets the top valid card.
            If partnerwinning And ce.CardsThisTrick.Count = 3 Then
                c = myCards.Last
            Else
                c = myCards.Item(0)
            End If

        End If

        Return c

    End Function

    ''' <summary>
    ''' Reverses the display change made in GetFinalBid for the turned-up card.
    ''' </summary>
    Private Sub ExposeCard()
        ' dealer is exposing card, players match their bids
        If ce.Player(ce.CurrentDealer).ExposeCards Then
            ce.UIProxy.NudgeCard(ce.LastCard, "y", -10)
        Else
            ce.UIProxy.ShowCardFace(ce.LastCard)
        End If
    End Sub

    ''' <summary>
    ''' Totals seats 1 and 3 against seats 2 and 4. The team bonus for the last trick goes to the
    ''' seat whose final card has the highest GetCardVal. The test is a strict &gt;, so a tie goes
    ''' to the lower seat.
    ''' </summary>
    Private Sub EndOfHand()
        Dim pts, high, i As Short, highplayer As Short
        Dim ptsthis, ptsother As Short

        Me.Message = ""

        ptsthis = ce.Player(1).ScoreThisHand + _
                  ce.Player(3).ScoreThisHand
        ptsother = ce.Player(2).ScoreThisHand + _
                   ce.Player(4).ScoreThisHand

        ' last trick 10 ekke

        high = 0
        For i = 1 To 4
            pts = ce.GetCardVal(ce.Player(i).CardThisTrick)
            If pts > high Then
                high = pts
                highplayer = i
            End If
        Next

        If highplayer = 1 Or highplayer = 3 Then
            ptsthis += 10
        Else
            ptsother += 10
        End If

        ' Winning all 8 tricks, or none, gives 100 bonus points to the team that took every trick.
        i = ce.Player(1).TricksWon + ce.Player(3).TricksWon
        If i = 8 Then
            ptsthis += 100
            ce.UIProxy.ShowMessageBox(ce.Player(1).Id & " and " & ce.Player(3).Id & " score 100 bonus points for all tricks")
        ElseIf i = 0 Then
            ptsother += 100
            ce.UIProxy.ShowMessageBox(ce.Player(2).Id & " and " & ce.Player(4).Id & " score 100 bonus points for all tricks")
        End If

        ' Team totals are stored on seats 1 and 2 and seats 3 and 4 are zeroed, so each team's
        ' hand score sits in one place.
        ce.Player(1).ScoreThisHand = ptsthis
        ce.Player(2).ScoreThisHand = ptsother

        ce.Player(3).ScoreThisHand = 0
        ce.Player(4).ScoreThisHand = 0

        ' Equal totals leave both teams with their own points. If the declaring team scores lower,
        ' the other team takes the whole pot. For example, 70 against 92 with declarer seat 1
        ' gives i = -22, so seat 2 gets 162, seat 1 gets 0, and the message reports 22 points.
        i = ptsthis - ptsother
        If i = 0 Then
            Exit Sub
        End If
        If ce.Declarer = 1 Or ce.Declarer = 3 Then
            If i < 0 Then
                ' team 2 won hand
                ce.Player(2).ScoreThisHand = ptsthis + ptsother
                ce.Player(1).ScoreThisHand = 0
                Me.Message = ce.Player(1).Id & " and " & ce.Player(3).Id & " went bate by " & Math.Abs(i) & " points!"
            End If
        Else
            ' team 1 won hand
            If i > 0 Then
                ce.Player(1).ScoreThisHand = ptsthis + ptsother
                ce.Player(2).ScoreThisHand = 0
                Me.Message = ce.Player(2).Id & " and " & ce.Player(4).Id & " went bate by " & i & " points!"
            End If
        End If

    End Sub

#Region "Private implementation"


    ''' <summary>
    ''' Scores a card by the first character of its name: ace 11, a name starting with "1" 10, king
    ''' 4, queen 3. A jack scores 20 in trumps and 2 otherwise, a nine 14 in trumps and 0 otherwise,
    ''' and everything else 0.
    ''' </summary>
    Private Function GetCardPoints(ByVal card As PlayingCard, ByVal trumps As Short) As Short
        Dim suit As Short, firstchar As String

        suit = card.Suit
        firstchar = Strings.Left(card.Name, 1)
        If firstchar = "A" Then
            Return 11
        ElseIf firstchar = "1" Then
            Return 10
        ElseIf firstchar = "J" Then
            If suit = trumps Then
                Return 20
            Else
                Return 2
            End If
        ElseIf firstchar = "Q" Then
            Return 3
        ElseIf firstchar = "K" Then
            Return 4
        ElseIf firstchar = "9" Then
            If suit = trumps Then
                Return 14
            Else
                Return 0
            End If
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Values a suit as trumps: the points of this hand's cards in that suit, plus 5 for each ace
    ''' of another suit, plus 10 for each card over three (minus 10 for each card under three). For
    ''' example, J, 9 and A of the suit plus one other ace gives 20 + 14 + 11 + 5 = 50.
    ''' </summary>
    Private Function GetPointsIfTrumps(ByVal suit As Suit) As Short
        Dim c As PlayingCard, pts, numinsuit As Short

        numinsuit = ce.NumberInSuit(suit)

        pts = 0
        For Each c In ce.ThisHand
            If c.Suit = suit Then
                pts = pts + Me.GetCardPoints(c, suit)
            ElseIf c.IsAce Then
                pts = pts + 5
            End If
        Next

        pts = pts + (numinsuit - 3) * 10

        Return pts

    End Function

    ''' <summary>
    ''' For each player, reads the 8 hand Numbers into numbers(1..8) and appends a 0 so the last run
    ''' is closed. Runs are found only between neighbouring entries of the same suit. A run of 4 or
    ''' more sets fifties(pl) to a fifty value. A run of 3 sets twenties(pl), and a second such run
    ''' is stored negated to mark it.
    ''' </summary>
    Private Sub CheckCardSequences()
        ' padding to keep 1 rel indexing
        Dim fifties(4), bestValue, cardno, lastcardno, numbers() As Short
        Dim runLength, twenties(4), bestSeat As Short
        Dim i, val As Short
        Dim pl As Short, tot As Short

        ReDim numbers(9)
        For pl = 1 To ce.NumberPlayers

            runLength = 1
            lastcardno = 0
            fifties(pl) = 0
            twenties(pl) = 0

            For i = 1 To 8
                numbers(i) = ce.Player(pl).CardsInHand.Item(i - 1).Number
            Next i
            numbers(9) = 0


            For i = 1 To 9
                cardno = numbers(i)
                ' The first card has no previous card to extend, so comparison starts with the
                ' second card.
                If lastcardno <> 0 Then
                    If cardno = lastcardno + 1 And ce.GetSuit(cardno) = ce.GetSuit(lastcardno) Then
                        runLength += 1
                    Else
                        If runLength >= 4 Then
                            fifties(pl) = GetSeqVal(lastcardno)
                            ce.UIProxy.Speak(pl, "Got a fifty", True)
                        ElseIf runLength = 3 Then
                            If twenties(pl) = 0 Then
                                twenties(pl) = GetSeqVal(lastcardno)
                                ce.UIProxy.Speak(pl, "Got a twenty", True)
                            Else
                                val = GetSeqVal(lastcardno)
                                If val > twenties(pl) Then
                                    twenties(pl) = val
                                End If
                                twenties(pl) = -twenties(pl)
                                ce.UIProxy.Speak(pl, "Got a second twenty", True)
                            End If
                        End If
                        runLength = 1
                    End If
                End If
                lastcardno = cardno

            Next
        Next

        ' The highest fifty value picks the scoring seat. Only when no one has a fifty are
        ' twenties compared, by absolute value.
        bestSeat = 0
        bestValue = 0
        For pl = 1 To 4
            If fifties(pl) <> 0 Then
                If fifties(pl) > bestValue Then
                    bestSeat = pl
                    bestValue = fifties(pl)
                End If
            End If
        Next

        If bestSeat = 0 Then
            For pl = 1 To 4
                If twenties(pl) <> 0 Then
                    If Math.Abs(twenties(pl)) > bestValue Then
                        bestSeat = pl
                        bestValue = Math.Abs(twenties(pl))
                    End If
                End If
            Next
        End If

        ' That seat and its partner add 50 per fifty and 20 per twenty, with another 20 when the
        ' value is negative. The total replaces the seat's ScoreThisHand, and the engine then
        ' waits for a keypress.
        If bestSeat = 0 Then Exit Sub
        tot = 0
        If fifties(bestSeat) <> 0 Then tot += 50
        If twenties(bestSeat) <> 0 Then
            tot += 20
            If twenties(bestSeat) < 0 Then tot += 20
        End If
        pl = ce.Player(bestSeat).Partner
        If fifties(pl) <> 0 Then tot += 50
        If twenties(pl) <> 0 Then
            tot += 20
            If twenties(pl) < 0 Then tot += 20
        End If
        ce.Player(bestSeat).ScoreThisHand = tot
        ce.UIProxy.ShowText(ce.Player(bestSeat).Id & " and " & ce.Player(pl).Id & " score " & tot & " bonus points", True, "center")
        ce.WaitingFor = CardEngine.WaitFor.Keypress

    End Sub

    ''' <summary>
    ''' Ranks a sequence by its top card's position within 13, so number 20 gives 7. It adds 0.5 for
    ''' trumps and the dealer seat divided by 10, and the conversion to Short rounds to nearest. For
    ''' example, 7 + 0.5 + 0.2 becomes 8, while 7 + 0.2 becomes 7.
    ''' </summary>
    Private Function GetSeqVal(ByVal cardno As Short) As Short
        Dim x As Double

        x = ((cardno - 1) Mod 13) + 1
        If ce.GetSuit(cardno) = ce.TrumpSuit Then
            x = x + 0.5
        End If
        Dim dealer As Short = ce.CurrentDealer
        If dealer < 0 Then dealer += 4

        Return CType(x + (dealer / 10), Short)

    End Function

#End Region


End Class
