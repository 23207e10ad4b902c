Imports CardSharpEngine

''' <summary>
''' Plays one seat of a four-player partnership spades game on top of the engine object ce: it bids,
''' chooses leads and follow cards, applies the spades-not-broken lead rule, and scores each hand.
''' The engine drives it through DoAction codes, which reset per-hand state, record team bids,
''' re-mark every seat's winning cards before each trick and note when a spade has been played.
''' MarkWinningCards sets the card Status values that GetBid, LeadCard and FollowCard read; GetBid
''' calls it directly and BeforeTrick refreshes it for all seats. LeadCard and FollowCard hand their
''' choice back through the ThisCard field, and some helpers pass results through the singletonSuit
''' and winningCard fields rather than return values. Seats 1 and 3 form one team and seats 2 and 4
''' the other, with team scores and bag counts kept on players 1 and 2.
''' </summary>
Public Class Spades
    Inherits CardSharpEngine.BaseSpecificGame

    Const COMMA As Char = ","
    ''' <summary>
    ''' Card chosen by LeadCard or FollowCard; those subs return nothing, and GetLeadCard and
    ''' GetFollowCard read this field right after calling them.
    ''' </summary>
    Private ThisCard As PlayingCard
    ''' <summary>
    ''' Suit found by HaveSingleton, kept here so LeadCard can lead from it right after the check.
    ''' </summary>
    Private singletonSuit As Suit
    ''' <summary>
    ''' Loop variable of HaveWinner, left pointing at the winning card it found; LeadCard and
    ''' FollowCard read it straight after a True result, so no other HaveWinner call may come
    ''' between.
    ''' </summary>
    Private winningCard As PlayingCard
    ''' <summary>
    ''' False from InitNewHand until AfterTrick sees a spade played; LeadRule and the spade leads in
    ''' LeadCard depend on it.
    ''' </summary>
    Private SpadesBroken As Boolean

    ''' <summary>Handles all code calls so that derived classes do not have to override base class' SpecificAction.</summary>
    ''' <param name="code">String</param>
    ''' <remarks>Codes are InitNewGame, InitNewHand, BeforeFirstCard, BeforeTrick, AfterTrick, EndOfHand</remarks>
    Public Overrides Sub DoAction(ByVal code As String)

        Select Case code
            Case "InitNewGame"
                ' Unknown codes are ignored. ScoreOther on players 1 and 2 holds each team's
                ' running count of overtricks (bags), which EndOfHand adds to and reduces, so only
                ' a new game clears it.
                ce.Player(1).ScoreOther = 0
                ce.Player(2).ScoreOther = 0
            Case "InitNewHand"
                Call InitNewHand()
            Case "BeforeFirstCard"
                Call BeforeFirstCard()
            Case "BeforeTrick"
                Call BeforeTrick()
            Case "AfterTrick"
                Call AfterTrick()
            Case "EndOfHand"
                Call EndOfHand()
        End Select
    End Sub


    Public Overrides Function GetBid(Optional ByVal hint As Boolean = False) As String

        Dim TricksWon As Int16 = 0
        Dim NumSpades As Int16
        Dim suit As Suit

        ' Refreshes Status on the bidder's cards so the count below uses current winner marks.
        Call MarkWinningCards(ce.PlayerUp)
        For Each Card As PlayingCard In ce.ThisHand
            ' Each card marked SureWin, PartnerMayHaveWinner or Winner counts as one trick.
            If Card.Status = CardStatus.SureWinner Or Card.Status = CardStatus.PartnerMayHaveWinner Or Card.Status = CardStatus.Winner Then
                TricksWon += 1
            End If
        Next
        ' Count in voids with 3 or more spades
        NumSpades = ce.NumberInSuit(ce.TrumpSuit, Nothing)
        ' With at least three spades, each void side suit counts one ruffing trick and uses up one
        ' spade, so that spade is not counted again for length. Example: six spades and one void
        ' give one trick here and leave five.
        If NumSpades >= 3 Then
            For suit = 1 To 4
                If suit <> ce.TrumpSuit AndAlso ce.NumberInSuit(suit, Nothing) = 0 Then
                    TricksWon += 1
                    NumSpades -= 1
                End If
            Next
        End If
        ' Count in Singleton with Spades
        If ce.HaveSingleton(Nothing) And (NumSpades >= 3) Then
            ' A singleton also counts one ruff while at least three spades remain, again spending
            ' a spade.
            TricksWon += 1
            NumSpades -= 1
        End If
        ' Count in length of spades 
        If NumSpades > 4 Then
            ' Spades beyond four count as length tricks; in the example above, five remaining
            ' spades add one more.
            TricksWon += CShort(NumSpades - 4)
        End If
        GetBid = TricksWon.ToString
        ' The bid is announced through the UI before being returned as text.
        ce.UIProxy.Speak(ce.PlayerUp, GetBid, False)

    End Function


    Public Overrides Function GetFinalBid() As String

        Dim val As String

        ' A final bid is returned only once BidHistory holds one entry per player, taken from the
        ' entry at index NumberPlayers; before that the result is the empty string.
        If ce.BidHistory.Count = ce.NumberPlayers Then
            Declarer = -1
            val = CStr(ce.BidHistory.Item(ce.NumberPlayers))
        Else
            val = ""
        End If

        Return val
    End Function


    Public Overrides Sub LeadRule()

        ' Until a spade has been played, and as long as the hand holds at least one non-spade,
        ' every spade in the hand gets Selected set; a hand of only spades is left untouched.
        If Not SpadesBroken Then
            If ce.NumberInSuit(Suit.Spades, Nothing) <> ce.ThisHand.Count Then
                For Each C As PlayingCard In ce.ThisHand
                    If C.Suit = Suit.Spades Then
                        C.Selected = True
                    End If
                Next
            End If
        End If
    End Sub


    Private Sub InitNewHand()

        ' Spades are trumps for every hand; the broken flag and the message start over for each
        ' new hand.
        ce.TrumpSuit = Suit.Spades
        SpadesBroken = False
        Message = ""
    End Sub


    Private Sub BeforeFirstCard()

        ' Each team's combined bid is stored as text in the Tag of players 1 and 2; CShort
        ' requires every LastBid to be numeric text. Example: bids of 3 and 4 store "7".
        ce.Player(1).Tag = CStr( _
          CShort(ce.Player(1).LastBid()) + _
          CShort(ce.Player(3).LastBid()))
        ce.Player(2).Tag = CStr(CShort(ce.Player(2).LastBid()) + _
           CShort(ce.Player(4).LastBid()))

    End Sub


    Private Sub BeforeTrick()

        Dim i As Short

        ' Re-marks winning cards for every seat before each trick, since the cards played in the
        ' last trick change which cards are highest outstanding.
        For i = 1 To ce.NumberPlayers
            Call MarkWinningCards(i)
        Next

    End Sub


    Private Sub AfterTrick()

        Dim i As Short

        For i = 1 To ce.NumberPlayers
            ' Check if SpadesBroken
            If Not SpadesBroken Then
                ' Once any spade appears in a trick, SpadesBroken stays True for the rest of the
                ' hand.
                If ce.Player(i).CardThisTrick.Suit = Suit.Spades Then
                    SpadesBroken = True
                End If
            End If
        Next

    End Sub


    Public Overrides Function GetLeadCard() As PlayingCard

        ' LeadCard leaves its choice in ThisCard.
        Call LeadCard()
        Return ThisCard
    End Function


    Public Overrides Function GetFollowCard() As PlayingCard

        Call FollowCard()
        Return ThisCard
    End Function


    Private Sub EndOfHand()


        ' Message is rebuilt from empty each hand and collects the bag and Nil notes.
        Message = ""

        ' Team tricks and bids combine seats 1 and 3, and seats 2 and 4; a Nil bidder's tricks
        ' still count toward the team total.
        Dim tricks1 As Short = ce.Player(1).TricksWon + ce.Player(3).TricksWon
        Dim tricks2 As Short = ce.Player(2).TricksWon + ce.Player(4).TricksWon
        Dim bid1 As Short = CShort(ce.Player(1).LastBid()) + _
          CShort(ce.Player(3).LastBid())
        Dim bid2 As Short = CShort(ce.Player(2).LastBid()) + _
           CShort(ce.Player(4).LastBid())
        Dim diff As Short = tricks1 - bid1
        Dim team As Short
        Dim player As Short
        Dim Entry As Short

        ' Player 1
        If diff < 0 Then
            ' Falling short scores minus ten per trick bid; example: bid 6, won 4 gives -60.
            Entry = CShort(-10 * bid1)
        Else
            ' Making the bid scores ten per trick won plus one point per overtrick, and each
            ' overtrick is added to the team's bag count. Example: bid 5, won 7 gives 70 + 2 = 72
            ' and two bags.
            Entry = CShort(10 * tricks1)
            If diff > 0 Then
                Entry += diff
                ce.Player(1).ScoreOther += diff
                ' Reaching ten bags costs 100 and removes ten from the count, so extra bags carry
                ' over: eight bags plus three make eleven, minus 100 points, leaving one bag.
                If ce.Player(1).ScoreOther >= 10 Then
                    Entry -= 100
                    ce.Player(1).ScoreOther -= 10
                    Message &= "We lose 100 for ten bags. "
                End If
            End If
        End If
        ce.Player(1).ScoreThisHand = Entry
        ' Player 2
        diff = tricks2 - bid2
        ' Same scoring rules for the team of seats 2 and 4.
        If diff < 0 Then
            Entry = CShort(-10 * bid2)
        Else
            Entry = CShort(10 * tricks2)
            If diff > 0 Then
                Entry += diff
                ce.Player(2).ScoreOther += diff
                If ce.Player(2).ScoreOther >= 10 Then
                    Entry -= 100
                    ce.Player(2).ScoreOther -= 10
                    Message &= "They lose 100 for ten bags. "
                End If
            End If
        End If
        ce.Player(2).ScoreThisHand = Entry
        ' To handle Nil bids
        For player = 1 To 4
            ' Each Nil bid adds 100 to the team's hand score if that player took no tricks, or
            ' subtracts 100 otherwise, on top of the team score worked out above.
            If ce.Player(player).LastBid() = "0" Then
                If ce.Player(player).TricksWon = 0 Then
                    diff = 100
                Else
                    diff = -100
                End If
                ' Seats 3 and 4 map onto the team scores kept on players 1 and 2.
                If player > 2 Then
                    team = CShort(player - 2)
                Else
                    team = player
                End If
                ce.Player(team).ScoreThisHand += diff
                Message &= ce.Player(player).Id & " gets " & CStr(diff) & " for Nil bid. "
            End If
        Next

    End Sub


    ''' <summary>
    ''' Sets Status on the given player's cards that are expected to take tricks, by comparing each
    ''' suit held against the highest card neither in this hand nor in CardsPlayed.
    ''' </summary>
    Private Sub MarkWinningCards(ByVal playNo As Short)


        Dim card As PlayingCard
        Dim highestOut As Short
        Dim num As Short
        Dim otherSeat As Short
        Dim hand As CardCollection = ce.Player(playNo).CardsInHand
        Dim pile As CardCollection = ce.CardsPlayed
        Dim thisSuit As Suit
        Dim suitCards As CardCollection
        Dim numTrumpsNotHeld As Short

        If ce.TrumpSuit = Suit.None Then
            numTrumpsNotHeld = 0
        Else
            ' Spades held by other players: thirteen minus those already played and those in this
            ' hand. When this is zero, side-suit winners cannot be ruffed.
            numTrumpsNotHeld = _
              CShort(13 - ce.NumberInSuit(ce.TrumpSuit, pile) _
              - ce.NumberInSuit(ce.TrumpSuit, hand))
        End If

        ' --- Check for SureWinners in each suit
        For thisSuit = 1 To 4
            suitCards = ce.GetCardsInSuit(thisSuit, hand, False)
            If suitCards.Count > 0 Then
                ' --- go thru the deck from top down to the 1st card the hand does not have 
                ' --- nor has been played on this trick
                highestOut = 0
                ' Walks the deck from the top of the suit downward; highestOut becomes the rank of
                ' the highest card neither in this hand nor in CardsPlayed, or stays 0 if every
                ' card is accounted for.
                card = ce.Deck.LastCardInSuit(thisSuit)
                While Not (card Is Nothing)
                    If Not suitCards.Have(card) And Not pile.Have(card) Then
                        highestOut = card.Rank
                        Exit While
                    End If
                    card = ce.Deck.PrevCardInSuit(card)
                End While

                ' --- run thru all other hands to check if someone is out of this suit
                For otherSeat = 1 To ce.NumberPlayers
                    ' Stops at the first other seat not known to be void in the suit; only when
                    ' the loop runs to completion does otherSeat end at NumberPlayers + 1.
                    If otherSeat <> playNo Then
                        If Not ce.IsVoid(otherSeat, thisSuit) Then
                            Exit For    ' --- but not void in this suit, finish with it
                        End If
                    End If
                Next

                ' --- if all others are void in this suit, every card in it wins
                If otherSeat > ce.NumberPlayers Then
                    ' No other seat can follow, so every card held in the suit is treated as
                    ' highest.
                    highestOut = 0
                End If

                ' do this loop if there are cards in the suit
                While suitCards.Count > 0

                    ' If last card in the suit is not below the highest outstanding card,
                    ' mark it as a winner
                    If suitCards.Last.Rank >= highestOut Then
                        ' While the highest remaining card (Last) is at least highestOut it is a
                        ' winner: trump-suit winners, or any winner when no spades are out
                        ' elsewhere, are SureWin; otherwise another seat could ruff, so
                        ' PartnerMayHaveWinner.
                        If thisSuit = ce.TrumpSuit Or numTrumpsNotHeld = 0 Then
                            suitCards.Last.Status = CardStatus.SureWinner
                        Else
                            suitCards.Last.Status = CardStatus.PartnerMayHaveWinner
                        End If
                        ' Removing it from suitCards exposes the next highest card to the same
                        ' test.
                        suitCards.RemoveLast()
                    Else
                        Exit While
                    End If
                End While

                ' now just set those suits where we have the ace as safe territory
                If suitCards.Count > 0 Then
                    ' For the top remaining card below highestOut, num is how many ranks it sits
                    ' below the outstanding card; if more cards are held in the suit than that
                    ' gap, it is marked Winner. Example: gap 2 with three cards left marks Winner;
                    ' gap 3 with three cards does not.
                    num = highestOut - suitCards.Last.Rank
                    If suitCards.Count > num Then
                        suitCards.Last.Status = CardStatus.Winner
                    End If
                End If
            End If
        Next

    End Sub


    Private Function CanTrump() As Boolean

        ' --- check whether able to trump
        If ce.LeadSuit <> ce.TrumpSuit Then
            ' True only when a non-trump suit was led and a spade is among ValidCards; a spade
            ' lead always gives False.
            For Each card As PlayingCard In ce.ValidCards
                If card.Suit = ce.TrumpSuit Then
                    Return True
                End If
            Next
        End If

        Return False
    End Function


    Private Function HaveWinner(ByVal suit As Suit) As Boolean

        ' --- is the highest card we have in the suit enough to win
        For Each winningCard In ce.ThisHand
            ' Uses the winningCard field as loop variable so the caller can read the card found;
            ' the plain Winner mark set for length does not count here.
            If winningCard.Suit = suit Then
                If winningCard.Status = CardStatus.PartnerMayHaveWinner Or winningCard.Status = CardStatus.SureWinner Then
                    Return True
                End If
            End If
        Next
        Return False

    End Function


    Private Function HonorSequenceOfThree() As PlayingCard

        ' --- look for AKQ,KQJ
        ' --- QJ,10

        ' --- not alternate matches for JQ9 allowed 
        Dim pattern As String
        Dim suitChar As Char


        For suit As Suit = 1 To 4
            ' Pattern gives the suit's held ranks as a string, and suitChar is the first letter of
            ' the suit name, used to build card keys such as the ace of that suit.
            pattern = ce.ThisHand.Pattern(suit)
            suitChar = CChar(suit.ToString.Substring(0, 1))
            ' Each Matches call tests a single substring, since none contains a comma; the first
            ' suit in loop order with a match supplies the top card of its sequence. When no suit
            ' matches, the function ends without a Return and yields Nothing.
            If Matches("QKA", pattern) Then Return ce.ThisHand.Item("A" & suitChar)
            If Matches("JQK", pattern) Then Return ce.ThisHand.Item("K" & suitChar)
            If Matches("JQ", pattern) And ce.ThisHand.Have("10" & suitChar) Then Return ce.ThisHand.Item("Q" & suitChar)
        Next

    End Function


    Private Function HonorsTouching(ByVal suit As Suit) As Boolean

        ' --- look for AK,KQ,QJ
        ' --- QJ,10

        Dim pattern As String = ce.ThisHand.Pattern(suit)
        ' Substring searches on the suit's pattern; the last test accepts any jack together with
        ' the ten of the suit, whose key is built from GetSuitLetter.
        If pattern.IndexOf("AK") >= 0 Then Return True
        If pattern.IndexOf("KQ") >= 0 Then Return True
        If pattern.IndexOf("QJ") >= 0 Then Return True
        If (pattern.IndexOf("J") >= 0) And ce.ThisHand.Have("10" & ce.Deck.GetSuitLetter(suit)) Then Return True
        Return False

    End Function


    Private Function TricksToWin(Optional ByVal playNo As Short = 0) As Short

        ' --- calculate tricks still needed to be won
        Dim partner As Short
        Dim playerBid, won, need As Short

        ' --- 0 means current player
        If playNo = 0 Then playNo = ce.PlayerUp

        ' --- bid
        partner = ce.Player(playNo).Partner
        ' Team target is this player's bid plus the partner's bid, and subtracting the tricks both
        ' have won gives what is still needed; negative means overtricks. Example: bids 3 and 4
        ' with 8 won returns -1.
        playerBid = CShort(ce.Player(playNo).LastBid()) + CShort(ce.Player(partner).LastBid())

        ' --- won
        won = ce.Player(playNo).TricksWon + ce.Player(partner).TricksWon

        ' --- need
        need = playerBid - won
        Return need

    End Function


    Private Function HaveSingleton() As Suit

        ' --- return suit if have a singleton

        singletonSuit = ce.HaveSingleton(Nothing)
        Return singletonSuit
    End Function


    Private Function SureWinners() As Short

        ' --- how many sure winners are in hand
        Dim count As Short

        count = 0
        ' Counts only SureWin marks among the cards the engine currently allows.
        For Each card As PlayingCard In ce.ValidCards
            If card.Status = CardStatus.SureWinner Then
                count += 1
            End If
        Next
        SureWinners = count
    End Function


    Private Function SureWinCard() As PlayingCard

        ' --- return sure winner

        For Each card As PlayingCard In ce.ValidCards
            ' First SureWin card in ValidCards order, or Nothing.
            If card.Status = CardStatus.SureWinner Then
                Return card
            End If
        Next

        Return Nothing
    End Function


    Private Function DiscardWinner() As PlayingCard

        ' --- return another sure winner
        For Each C As PlayingCard In ce.ValidCards
            ' The first off-lead, non-trump card marked SureWin or PartnerMayHaveWinner is
            ' returned in ValidCards order; Nothing when none exists, including when every valid
            ' card is of the lead suit.
            If C.Suit <> ce.LeadSuit Then
                If C.Status = CardStatus.SureWinner And C.Suit <> ce.TrumpSuit Then Return C
                If C.Status = CardStatus.PartnerMayHaveWinner And C.Suit <> ce.TrumpSuit Then Return C
            End If
        Next
        Return Nothing
    End Function


    Private Function DiscardSingleton() As PlayingCard

        ' --- discard low not trump

        Dim suit As Suit
        Dim card As PlayingCard

        ' If the first valid card is of the lead suit, the player is treated as having to follow
        ' and nothing is discarded. At least one spade must be held so the emptied suit can later
        ' be ruffed.
        If ce.ValidCards(0).Suit = ce.LeadSuit Then Return Nothing
        ' --- no trump
        If ce.NumberInSuit(ce.TrumpSuit, Nothing) = 0 Then Return Nothing

        For suit = 1 To 4
            If suit <> ce.LeadSuit And suit <> ce.TrumpSuit Then
                ' A side suit with exactly one valid card is discarded unless IsWinner says that
                ' card wins.
                If ce.NumberInSuit(suit, ce.ValidCards) = 1 Then
                    card = ce.GetLowCard(suit, ce.ValidCards)
                    ' --- but not winner
                    If Not ce.IsWinner(card) Then Return card
                End If
            End If
        Next
        Return Nothing
    End Function


    Private Function DiscardHighest() As PlayingCard

        ' --- get an opponent trumped and use high card to overtrump
        Dim card As PlayingCard
        Dim bestCard As PlayingCard
        Dim high As Short

        ' high starts at 0, so any off-lead card beats it, and spades are not excluded; the result
        ' is Nothing when every valid card is of the lead suit.
        For Each card In ce.ValidCards
            If card.Suit <> ce.LeadSuit Then
                If card.Rank > high Then
                    bestCard = card
                    high = card.Rank
                End If
            End If
        Next
        DiscardHighest = bestCard

    End Function

    Private Function DiscardLowest() As PlayingCard

        ' --- discard absolute lowest card not a trump
        Dim suitCards As CardCollection
        Dim suit As Suit

        ' --- if have to follow suit, play the first valid card
        If ce.ValidCards(0).Suit = ce.LeadSuit Then
            Return ce.ValidCards(0)
        End If

        ' --- look for lowest non trump card
        Dim card As PlayingCard
        ' For each side suit, the first card of its collection is returned unless it is a winner;
        ' if side suits exist but all are winners, card keeps the last one tried, and only when
        ' none exist does it fall back to ValidCards(0).
        For suit = 1 To 4
            If suit <> ce.LeadSuit And suit <> ce.TrumpSuit Then
                suitCards = ce.GetCardsInSuit(suit, ce.ValidCards, False)
                If suitCards.Count > 0 Then
                    card = suitCards.Item(0)
                    ' --- but not winner
                    If Not ce.IsWinner(card) Then Return card
                End If
            End If
        Next
        If card Is Nothing Then card = ce.ValidCards(0)

        Return card
    End Function


    Private Function Winner(ByVal suit As Suit) As PlayingCard

        ' --- return a winning card

        For Each card As PlayingCard In ce.ThisHand
            If card.Suit = suit Then
                If card.Status = CardStatus.SureWinner Or card.Status = CardStatus.PartnerMayHaveWinner Then
                    Return card
                End If
            End If
        Next
        Return Nothing
    End Function


    Private Function TryUpsetOpponent() As PlayingCard

        Dim i As Int16
        Dim trying As Boolean
        Dim tricksNeeded As Int16

        ' Looks at every seat other than the one to play; if any of their teams has exactly
        ' reached its bid, the lowest card is played, otherwise Nothing is returned so the caller
        ' moves on.
        For i = 1 To ce.NumberPlayers
            If i <> ce.PlayerUp Then
                tricksNeeded = TricksToWin(i)
                If tricksNeeded = 0 Then
                    ' --- we have 1 of their tricks
                    trying = True
                    Exit For
                End If
            End If
        Next
        If trying Then
            Return LowestCard()
        End If

        Return Nothing
    End Function

    Private Function Matches(ByVal val As String, ByVal pattern As String) As Boolean

        Dim num As Short
        ' val may list several alternatives separated by commas; the result is True if any of them
        ' appears anywhere in pattern.
        Dim valList() As String = val.Split(COMMA)

        For num = 0 To CType(valList.GetUpperBound(0), Short)
            If pattern.IndexOf(valList(num)) >= 0 Then
                Return True
            End If
        Next

        Return False
    End Function


    Private Sub LeadCard()


        ' All trick-seeking leads apply only while the team still needs tricks; otherwise control
        ' drops straight to the low lead at the end. Each step sets ThisCard and exits on success,
        ' so the order of the steps is their priority.
        If TricksToWin() > 0 Then
            Comment = "Want to win tricks"
            Dim suit As Suit

            ' --- determines whether can pull trumps

            ' --- if no trump outstanding (ie zero StillOut or .Have)
            ' --- look for sure winners
            If ce.StillOut(ce.TrumpSuit, Nothing) = 0 Then
                For suit = 1 To 4
                    If suit <> ce.TrumpSuit Then
                        Comment = "Play winner"
                        ThisCard = Winner(suit)
                        If Not (ThisCard Is Nothing) Then
                            Exit Sub
                        End If
                    End If
                Next
            End If

            ' --- no more suits to test for sure winners, what about trump?

            ' --- if all trump left, can trump then lead highest
            If ce.NumberInSuit(ce.TrumpSuit, Nothing) = ce.ThisHand.Count And SpadesBroken Then
                ' A hand of only spades leads its highest once spades are broken.
                ThisCard = HighCard(ce.TrumpSuit)
                If Not (ThisCard Is Nothing) Then
                    Exit Sub
                End If
            End If

            ' --- do we have a singleton
            If HaveSingleton() And ce.NumberInSuit(ce.TrumpSuit, Nothing) > 0 Then
                Comment = "Lead singleton to trump later"
                ThisCard = LowCard(singletonSuit)
                If Not (ThisCard Is Nothing) Then
                    Exit Sub
                End If
            End If

            ' --- will have 1 trump before cashing first winner
            If ce.NumberInSuit(ce.TrumpSuit, Nothing) >= 5 And SpadesBroken Then
                ' With five or more spades and spades broken, the top spade is led to draw trumps.
                ThisCard = HighCard(ce.TrumpSuit)
                If Not (ThisCard Is Nothing) Then
                    Exit Sub
                End If
            End If

            ' --- lead from 3 card honor sequence
            Comment = "Lead from 3 card honor sequence"
            ThisCard = HonorSequenceOfThree()
            If Not (ThisCard Is Nothing) Then
                ' A sequence found in spades is led only once spades are broken; otherwise the
                ' search moves on to touching honors.
                If (ThisCard.Suit <> ce.TrumpSuit) Or SpadesBroken Then
                    Exit Sub
                End If
            End If

            ' --- lead from touching honors
            For suit = 1 To 4
                If suit <> ce.TrumpSuit Then
                    If HonorsTouching(suit) Then
                        Comment = "Lead from touching honors"
                        ThisCard = HighCard(suit)
                        If Not (ThisCard Is Nothing) Then
                            Exit Sub
                        End If
                    End If
                End If
            Next

            ' --- lead ace from suits of less than 3 cards
            For suit = 1 To 4
                If suit <> ce.TrumpSuit Then
                    If ce.NumberInSuit(suit, Nothing) < 3 Then
                        Comment = "Lead ace"
                        ' Ace from a side suit of one or two cards.
                        ThisCard = Ace(suit)
                        If Not (ThisCard Is Nothing) Then
                            Exit Sub
                        End If
                    End If
                End If
            Next

            ' --- lead 4th card from longest
            For suit = 1 To 4
                If suit <> ce.TrumpSuit Then
                    Comment = "Lead 4th card from longest suit"
                    ThisCard = nHighCard(LongestSuit(), 4)
                    If Not (ThisCard Is Nothing) Then
                        Exit Sub
                    End If
                End If
            Next

            ' --- return partner's suit
            If LastSuitLed(ce.Player(ce.PlayerUp).Partner) And ce.StillOut(ce.TrumpSuit, Nothing) > 3 Then
                ' LastSuitLed for the partner serves both as the condition and as the suit to
                ' lead, and this step needs more than three spades still out.
                Comment = "Return suit led by partner (if more than 3 trumps outstanding)"
                ThisCard = HighCard(LastSuitLed(ce.Player(ce.PlayerUp).Partner))
                If Not (ThisCard Is Nothing) Then
                    Exit Sub
                End If
            End If


            ' --- partner out of suit and may still have trump
            For suit = 1 To 4
                If suit <> ce.TrumpSuit Then
                    ' Leads low in a suit the partner has shown out of, when the partner is not
                    ' known to be void in spades, giving the partner a chance to ruff.
                    If ce.IsVoid(ce.Player(ce.PlayerUp).Partner, suit) And _
                       Not ce.IsVoid(ce.Player(ce.PlayerUp).Partner, ce.TrumpSuit) Then
                        Comment = "Partner shown out of a suit and may still have trumps"
                        ThisCard = LowCard(suit)
                        If Not (ThisCard Is Nothing) Then
                            Exit Sub
                        End If
                    End If
                End If
            Next

            ' --- play an established winner
            For suit = 1 To 4
                If suit <> ce.TrumpSuit Then
                    ' HaveWinner leaves the card in winningCard; it is cashed if no spades are out
                    ' or StillOut reports at least two cards of the suit.
                    If HaveWinner(suit) And ((ce.StillOut(ce.TrumpSuit, Nothing) = 0) Or ce.StillOut(suit, Nothing) >= 2) Then
                        Comment = "Play winner if trumps out or more than 2 cards in suit left"
                        ThisCard = winningCard
                        If Not (ThisCard Is Nothing) Then
                            Exit Sub
                        End If
                    End If
                End If
            Next
        End If

        ' --- anything left
        Comment = "Lead low"
        ' Reached when no earlier step picked a card, or when the team needs no more tricks.
        ThisCard = LowestCard()
        Exit Sub
    End Sub


    Private Sub FollowCard()

        ' --- code to follow a card

        If TricksToWin() < 0 Then
            ' Already over the bid, so play low to avoid more bags; TryUpsetOpponent is consulted
            ' only if LowestCard returns Nothing.
            Comment = "Won too many - try screw another"
            ThisCard = LowestCard()
            If Not (ThisCard Is Nothing) Then
                Exit Sub
            End If
            ' --- try and get one back
            ThisCard = TryUpsetOpponent()
            If Not (ThisCard Is Nothing) Then
                Exit Sub
            End If
        End If

        ' --- if need no more, get rid of tricks
        If TricksToWin() = 0 Then
            ' Exactly at the bid: shed non-trump winners first, then the highest off-lead card,
            ' then the lowest card.
            Comment = "Won enough - get rid of winners"

            ' --- have a card that is winner that is not trump
            ' --- if have non trump winners then don't play trump
            Comment = "Get rid of winners"
            ThisCard = DiscardWinner()
            If Not (ThisCard Is Nothing) Then
                Exit Sub
            End If

            ThisCard = DiscardHighest()
            If Not (ThisCard Is Nothing) Then
                Exit Sub
            End If

            ' --- shed losers
            ThisCard = LowestCard()
            If Not (ThisCard Is Nothing) Then
                Exit Sub
            End If
        End If

        ' --- if last to play
        If ce.CardsThisTrick.Count = 3 Then

            ' --- if partner is master
            If PartnerWinningTrick() Then
                ' Last to play, with three cards on the trick: while the partner is winning, throw
                ' off rather than overtake. A branch that finds no card falls through to the next
                ' one and finally to the general steps at the end.
                Comment = "Discard singleton to trump later"
                ThisCard = DiscardSingleton()
                If Not (ThisCard Is Nothing) Then
                    Exit Sub
                End If
                Comment = "Partner winning - discard lowest"
                ThisCard = DiscardLowest()
                If Not (ThisCard Is Nothing) Then
                    Exit Sub
                End If
            End If

            ' --- play lowest winner
            Comment = "Last to play - play lowest winner"
            ' Otherwise the cheapest card that wins is preferred, then the lowest spade that wins,
            ' then the lowest card.
            ThisCard = LowestWinner()
            If Not (ThisCard Is Nothing) Then
                Exit Sub
            End If

            ' --- trump with low card
            If CanTrump() Then
                Comment = "Trump with lowest"
                ThisCard = LowestWinningTrump()
                If Not (ThisCard Is Nothing) Then
                    Exit Sub
                End If
            End If

            ' --- play lowest card
            Comment = "Cant win - play lowest"
            ThisCard = LowestCard()
            If Not (ThisCard Is Nothing) Then
                Exit Sub
            End If

        End If

        ' --- if third to play
        If ce.CardsThisTrick.Count = 2 Then

            ' --- partner plays a winner, then 3rd is an overtrump
            If PartnerWinningTrick() Then
                ' --- discard singleton to trump
                Comment = "Discard singleton to trump later"
                ThisCard = DiscardSingleton()
                If Not (ThisCard Is Nothing) Then
                    Exit Sub
                End If
                ' --- discard a low card
                Comment = "Partner winning - discard lowest"
                ThisCard = DiscardLowest()
                If Not (ThisCard Is Nothing) Then
                    Exit Sub
                End If
            End If

            ' --- trump with low card
            ' --- may want to play lowest (while developing a trump trick)
            If CanTrump() Then
                ' Third to play tries the lowest winning spade before the highest winner, the
                ' reverse of the last-to-play order, since the fourth player has yet to play.
                Comment = "Trump with lowest"
                ThisCard = LowestWinningTrump()
                If Not (ThisCard Is Nothing) Then
                    Exit Sub
                End If
            End If

            ' --- play highest winning card
            ' --- try and get something on next.
            Comment = "Play highest winner"
            ThisCard = HighestWinner()
            If Not (ThisCard Is Nothing) Then
                Exit Sub
            End If

            ' --- play lowest card
            Comment = "Cant win - play lowest"
            ThisCard = LowestCard()
            If Not (ThisCard Is Nothing) Then
                Exit Sub
            End If
        End If

        ' --- if second to play
        If ce.CardsThisTrick.Count = 1 Then

            ' --- play a winning card 
            ' --- which could prove to be the master card
            If HaveWinner(ce.LeadSuit) AndAlso WinnerInTrick(winningCard) Then
                ' HaveWinner set winningCard to a winner in the lead suit, and AndAlso ensures
                ' WinnerInTrick only sees it when one was found.
                ThisCard = winningCard
                If Not (ThisCard Is Nothing) Then
                    Exit Sub
                End If
            End If

            ' --- trump with low card
            If CanTrump() Then
                Comment = "Trump with lowest"
                ThisCard = LowestWinningTrump()
                If Not (ThisCard Is Nothing) Then
                    Exit Sub
                End If
            End If

            ThisCard = LowestCard()
            If Not (ThisCard Is Nothing) Then
                Exit Sub
            End If
        End If

        ' --- play lowest winner
        Comment = "Play lowest winner"
        ' Reached only when no branch above produced a card.
        ThisCard = LowestWinner()
        If Not (ThisCard Is Nothing) Then
            Exit Sub
        End If

        ' --- play lowest
        Comment = "Cant win - play lowest"
        ThisCard = LowestCard()
        Exit Sub

    End Sub

End Class
