Public Interface ISpecificGame

    Property CardEngine() As CardEngine
    Property Declarer() As Short 'stores highest bidder's id
    Property Message() As String
    Property Comment() As String

    Function GetBid(Optional ByVal hint As Boolean = False) As String
    Function GetFinalBid() As String
    Sub TellBid(ByVal bid As String) 'update game symbol from bid action
    Sub LeadRule()
    Function GetLeadCard() As PlayingCard
    Function GetFollowCard() As PlayingCard
    Sub CardPlayed()
    Sub DoAction(ByVal actionId As String)
    Sub ValidBids(ByVal bidnode As Xml.XmlElement)

End Interface

''' <summary>
''' Default ISpecificGame whose hooks do nothing or return empty values. Every rule helper reads its
''' state from ce, so the CardEngine property must be set before any helper runs.
''' </summary>
Public MustInherit Class BaseSpecificGame

    Implements ISpecificGame

    Protected ce As CardEngine

    Protected pDeclarer As Short = 0 'stores highest bidder's id
    Protected pMessage As String = ""
    Protected pComment As String = ""

    ''' <summary>
    ''' Has the same members in the same order as CardSharpEngine.Suit, so the CType conversions
    ''' below map each value to its namesake by number.
    ''' </summary>
    Public Enum Suit As Short
        None
        Diamonds
        Clubs
        Hearts
        Spades
        NoTrumps
        Trumps
        Lead
        HighTrumps
    End Enum

    Public Property CardEngine() As CardEngine Implements CardSharpEngine.ISpecificGame.CardEngine
        Get
            Return ce
        End Get
        Set(ByVal value As CardEngine)
            ce = value
        End Set
    End Property

    Public Property Message() As String Implements CardSharpEngine.ISpecificGame.Message
        Get
            Return pMessage
        End Get
        Set(ByVal value As String)
            pMessage = value
        End Set
    End Property

    Public Property Comment() As String Implements CardSharpEngine.ISpecificGame.Comment
        Get
            Return pComment
        End Get
        Set(ByVal value As String)
            pComment = value
        End Set
    End Property

    Public Property Declarer() As Short Implements CardSharpEngine.ISpecificGame.Declarer
        Get
            Return pDeclarer
        End Get
        Set(ByVal value As Short)
            pDeclarer = value
        End Set
    End Property

    Public Overridable Sub DoAction(ByVal actionId As String) Implements CardSharpEngine.ISpecificGame.DoAction

    End Sub

    Public Overridable Function GetBid(Optional ByVal hint As Boolean = False) As String Implements CardSharpEngine.ISpecificGame.GetBid
        Return ""
    End Function

    Public Overridable Function GetFinalBid() As String Implements CardSharpEngine.ISpecificGame.GetFinalBid
        Return ""
    End Function

    Public Overridable Sub ValidBids(ByVal bidnode As System.Xml.XmlElement) Implements ISpecificGame.ValidBids
    End Sub

    Public Overridable Sub TellBid(ByVal bid As String) Implements CardSharpEngine.ISpecificGame.TellBid
    End Sub

    ''' <summary>
    ''' The default lead takes whatever ce.ThisHand holds at index 1, with no strategy.
    ''' GetFollowCard does the same with ce.ValidCards.
    ''' </summary>
    Public Overridable Function GetLeadCard() As CardSharpEngine.PlayingCard Implements CardSharpEngine.ISpecificGame.GetLeadCard
        GetLeadCard = ce.ThisHand(1)
    End Function

    Public Overridable Function GetFollowCard() As CardSharpEngine.PlayingCard Implements CardSharpEngine.ISpecificGame.GetFollowCard
        GetFollowCard = ce.ValidCards(1)
    End Function

    Public Overridable Sub CardPlayed() Implements CardSharpEngine.ISpecificGame.CardPlayed

    End Sub

#Region "Game Rules"

    Public Overridable Sub LeadRule() Implements CardSharpEngine.ISpecificGame.LeadRule

    End Sub

    ''' <summary>
    ''' Builds the key from "A" plus the deck's letter for the suit and looks it up in ce.ThisHand
    ''' by that name.
    ''' </summary>
    Public Function Ace(ByVal suit As Suit) As PlayingCard
        Ace = ce.ThisHand("A" & ce.Deck.GetSuitLetter(suit))
    End Function

    Public Function AlreadyPlayed(ByVal card As PlayingCard) As Boolean

        ' Compares by reference, so the card must be the deck's own object, which the string
        ' overload gets through ce.Deck.GetCard.
        For Each c As PlayingCard In ce.CardsPlayed
            If c Is card Then
                Return True
            End If
        Next

        Return False

    End Function

    Public Function AlreadyPlayed(ByVal name As String) As Boolean
        ' Each T becomes the first letter of the trump suit's name and each L becomes the first
        ' letter of the lead suit's name. With Hearts as trumps, "AT" becomes "AH".
        name = name.Replace("T", ce.TrumpSuit.ToString.Substring(0, 1))
        name = name.Replace("L", ce.LeadSuit.ToString.Substring(0, 1))
        AlreadyPlayed = AlreadyPlayed(ce.Deck.GetCard(name))
    End Function

    Public Function CardsLeft(ByVal playno As Short) As Short
        Return ce.Player(playno).CardsInHand.Count
    End Function

    Public Function GetCard(ByVal face As String, ByVal suit As Suit) As PlayingCard
        ' Unlike Ace, takes the first character of the nested Suit name instead of calling
        ' Deck.GetSuitLetter, so "K" with Suit.Clubs asks the deck for "KC".
        Return ce.Deck.GetCard(face & suit.ToString.Substring(0, 1))
    End Function

    Public Function GetCard(ByVal name As String) As CardSharpEngine.PlayingCard
        name = name.Replace("T", ce.TrumpSuit.ToString.Substring(0, 1))
        name = name.Replace("L", ce.LeadSuit.ToString.Substring(0, 1))
        Return ce.Deck.GetCard(name)
    End Function

    Public Function HaveAce() As PlayingCard
        HaveAce = ce.HaveAce(ce.ValidCards)
    End Function

    Public Function WinCard(ByVal suit As Suit) As PlayingCard
        WinCard = ce.HaveHigh(CType(suit, CardSharpEngine.Suit), ce.ValidCards)
    End Function

    Public Function HighCard(ByVal suit As Suit) As PlayingCard
        HighCard = ce.GetHighCard(CType(suit, CardSharpEngine.Suit), ce.ValidCards)
    End Function

    ''' <summary>
    ''' Each valid card that beats the trick's cards overwrites the result, so the last such card in
    ''' ValidCards order is returned. Nothing is returned when no card beats them.
    ''' </summary>
    Public Function HighestWinner() As PlayingCard

        Dim card As PlayingCard
        For Each card In ce.ValidCards
            If ce.CardBeats(card, ce.CardsThisTrick) Then
                HighestWinner = card
            End If
        Next

    End Function

    ''' <summary>
    ''' Walks the trick history back from TrickCnt - 1 to 1 and returns the suit of this player's
    ''' card in the latest trick they led. Returns Suit.None if they led none of these, and index 0
    ''' is never read.
    ''' </summary>
    Public Function LastSuitLed(ByVal player As Short) As Suit

        LastSuitLed = Suit.None

        Dim trk As CardSharpEngine.Trick
        For i As Short = ce.TrickCnt - 1 To 1 Step -1
            trk = ce.TrickHistory(i)
            If trk.LeadPlayer = player Then
                LastSuitLed = CType(trk.Cards(player).Suit, Suit)
                Exit For
            End If
        Next

    End Function

    Public Function LongestSuit() As Suit
        LongestSuit = ce.LongestSuit(ce.ValidCards)
    End Function

    Public Function LowCard(ByVal suit As Suit) As PlayingCard
        LowCard = ce.GetLowCard(CType(suit, CardSharpEngine.Suit), ce.ValidCards)
    End Function

    Public Function LowestCard() As PlayingCard

        Dim card As PlayingCard
        Dim c, low As Short

        ' 100 is the starting bar, so only a card valued below it can be picked. The strict <
        ' keeps the first of cards with equal value, and an empty ValidCards returns Nothing.
        low = 100
        For Each card In ce.ValidCards
            c = ce.GetCardVal(card)
            If c < low Then
                LowestCard = card
                low = c
            End If
        Next

    End Function

    ''' <summary>
    ''' Stops at the first beating card in ValidCards order, where HighestWinner keeps the last.
    ''' Returns Nothing if no card beats the trick.
    ''' </summary>
    Public Function LowestWinner() As PlayingCard

        Dim card As PlayingCard
        For Each card In ce.ValidCards
            If ce.CardBeats(card, ce.CardsThisTrick) Then
                LowestWinner = card
                Exit For
            End If
        Next

    End Function

    Public Function LowestWinningTrump() As PlayingCard

        Dim card As PlayingCard
        For Each card In ce.ValidCards
            If card.Suit = ce.TrumpSuit Then
                If ce.CardBeats(card, ce.CardsThisTrick) Then
                    LowestWinningTrump = card
                    Exit For
                End If
            End If
        Next

    End Function

    ''' <summary>
    ''' Counts cards of the suit back from the end of ValidCards. If matching cards sit at indexes
    ''' 2, 5 and 7, number 1 returns index 7 and number 2 returns index 5. Fewer matches than number
    ''' gives Nothing.
    ''' </summary>
    Public Function nHighCard(ByVal suit As Suit, ByVal number As Short) As PlayingCard

        Dim i As Short = 0
        Dim j As Short
        For j = ce.ValidCards.Count - 1 To 0 Step -1
            If ce.ValidCards(j).Suit = suit Then
                i = i + 1
                If i = number Then
                    nHighCard = ce.ValidCards(j)
                    Exit For
                End If
            End If
        Next

    End Function

    ''' <summary>
    ''' Mirrors nHighCard but counts from the front, so number 1 returns the first card of the suit
    ''' in ValidCards.
    ''' </summary>
    Public Function nLowCard(ByVal suit As Suit, ByVal number As Short) As PlayingCard

        Dim card As PlayingCard
        Dim i As Short = 0

        For Each card In ce.ValidCards
            If card.Suit = suit Then
                i = i + 1
                If i = number Then
                    nLowCard = card
                    Exit For
                End If
            End If
        Next

    End Function

    Public Function PartnerCard() As PlayingCard
        ' Reads Partner as a player number and looks that player up, giving the partner of the
        ' player whose turn it is. CardThisTrick may be Nothing, which PartnerWinningTrick checks
        ' before comparing.
        Dim pl As CardPlayer = ce.Player(ce.Player(ce.PlayerUp).Partner)
        Return pl.CardThisTrick
    End Function

    Public Function PartnerWinningTrick() As Boolean
        Dim pl As CardPlayer = ce.Player(ce.Player(ce.PlayerUp).Partner)
        If pl.CardThisTrick Is Nothing Then Return False
        Return ce.CardBeats(pl.CardThisTrick, ce.CardsThisTrick)
    End Function

    Public Function PlayerToLeft() As Short
        ' Seats run from 1 to NumberPlayers and wrap, so with four players the left of player 4 is
        ' player 1.
        PlayerToLeft = ce.PlayerUp + 1
        If PlayerToLeft > ce.NumberPlayers Then PlayerToLeft = 1
    End Function

    Public Function PlayerToRight() As Short
        ' Wraps the other way, so the right of player 1 is NumberPlayers, which is 4 with four
        ' players.
        PlayerToRight = ce.PlayerUp - 1
        If PlayerToRight < 1 Then PlayerToRight = ce.NumberPlayers
    End Function

    Public Function Singleton() As PlayingCard
        Dim s As Suit = ce.HaveSingleton(ce.ValidCards)
        ' Suit.None is 0, so the If is false when HaveSingleton returns None and the function
        ' returns Nothing. Otherwise it takes the low card of that suit.
        If s Then
            Singleton = ce.GetLowCard(CType(s, CardSharpEngine.Suit), ce.ValidCards)
        End If
    End Function

    Public Function VoidInSuit(ByVal suit As Suit) As Boolean
        VoidInSuit = ce.NumberInSuit(CType(suit, CardSharpEngine.Suit), Nothing) = 0
    End Function

    ''' <summary>
    ''' Tests any card against the trick, not only the valid ones.
    ''' </summary>
    Public Function WinnerInTrick(ByVal card As PlayingCard) As Boolean
        Return ce.CardBeats(card, ce.CardsThisTrick)
    End Function

#End Region

End Class
