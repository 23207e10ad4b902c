''' <summary>
''' Tests Klaberjass rules directly on the shared engine from the KlaberjassTable fixture, calling
''' the game's actions and private methods instead of playing through the form. The constructor
''' resets the hand before each test, with InitNewHand, hearts as trumps, seat 1 as dealer and zero
''' hand scores. With that in place, tests deal fixed hands through table.Deal and check bids, card
''' points and ranks, leads, sequences, tricks and end-of-hand scoring.
''' </summary>
Public Class KlaberjassRuleTests
    Implements IClassFixture(Of KlaberjassTable)

    Private table As KlaberjassTable
    Private ce As CardEngine
    Private game As ISpecificGame

    ''' <summary>
    ''' xUnit builds a new instance for each test, so this reset runs before every test even though
    ''' the fixture and its engine are shared.
    ''' </summary>
    Public Sub New(ByVal table As KlaberjassTable)
        Me.table = table
        ce = table.CE
        game = ce.SpecificGame
        game.DoAction("InitNewHand")
        ce.TrumpSuit = Suit.Hearts
        ce.CurrentDealer = 1
        For seat As Short = 1 To 4
            ce.Player(seat).ScoreThisHand = 0
        Next
    End Sub

    <Fact>
    Public Sub ValidBidsOfferTheTurnedSuitThenTheOthers()
        Dim doc As New Xml.XmlDocument
        doc.Load(IO.Path.Combine(AppFolder, "Games/Klaberjass/Klaberjass.xml"))
        Dim bids As Xml.XmlElement = CType(doc.DocumentElement.SelectSingleNode("BidOptions"), Xml.XmlElement)
        ' With JH as the turned card and an empty history, only PASS and hearts are enabled; after
        ' four passes the other three suits open up, and after seven passes PASS is no longer
        ' offered.
        ce.LastCard = ce.Deck.GetCard("JH")
        ce.BidHistory.Clear()
        Assert.Equal("PASS,Hearts", Enabled(bids))
        For i As Integer = 1 To 4
            ce.BidHistory.Add("PASS")
        Next
        Assert.Equal("PASS,Diamonds,Clubs,Spades", Enabled(bids))
        For i As Integer = 1 To 3
            ce.BidHistory.Add("PASS")
        Next
        Assert.Equal("Diamonds,Clubs,Spades", Enabled(bids))
    End Sub

    ''' <summary>
    ''' Runs ValidBids on the options element and returns, in document order and joined by commas,
    ''' the values whose enabled attribute reads True.
    ''' </summary>
    Private Function Enabled(ByVal bids As Xml.XmlElement) As String
        game.ValidBids(bids)
        Dim list As New List(Of String)
        For Each choice As Xml.XmlElement In bids.ChildNodes
            If choice.GetAttribute("enabled") = "True" Then list.Add(choice.GetAttribute("value"))
        Next
        Return String.Join(",", list)
    End Function

    <Fact>
    Public Sub CardPointsAndRanksPutJassAndMenelOnTop()
        Dim points As Func(Of String, Short) = Function(name) CShort(CallPrivate(game, "GetCardPoints", ce.Deck.GetCard(name), CShort(Suit.Hearts)))
        ' The trump jack at 20 and the trump nine at 14 outscore the ace at 11, while in a plain
        ' suit the jack is worth 2 and the nine 0.
        Assert.Equal(New Short() {20, 14, 11, 10, 4, 3, 0, 0}, {"JH", "9H", "AH", "10H", "KH", "QH", "8H", "7H"}.Select(points).ToArray)
        Assert.Equal(New Short() {2, 0, 11, 10}, {"JS", "9S", "AS", "10S"}.Select(points).ToArray)
        Dim total As Integer
        For Each suit As String In {"D", "C", "H", "S"}
            For Each face As String In {"7", "8", "9", "10", "J", "Q", "K", "A"}
                total += points(face & suit)
            Next
        Next
        ' A plain suit gives 11 + 10 + 4 + 3 + 2 = 30, so three plain suits give 90; trumps give
        ' 20 + 14 + 11 + 10 + 4 + 3 = 62, and 90 + 62 = 152.
        Assert.Equal(152, total)
        ' The definition ranks trumps J, 9, A, 10 and plain suits A, 10, K.
        Assert.True(ce.CardBeats(ce.Deck.GetCard("JH"), ce.Deck.GetCard("9H")))
        Assert.True(ce.CardBeats(ce.Deck.GetCard("9H"), ce.Deck.GetCard("AH")))
        Assert.True(ce.Deck.GetCard("10S").Rank > ce.Deck.GetCard("KS").Rank)
    End Sub

    <Fact>
    Public Sub TheShortDeckStepsWithinItsSuitsAndShufflesEvenly()
        Dim deck As CardDeck = ce.Deck
        ' 7H is card 32 of the 52 numbers, as many as this deck holds; 7D has none below it.
        Assert.Same(deck.GetCard("8H"), deck.NextCardInSuit(deck.GetCard("7H")))
        Assert.Null(deck.NextCardInSuit(deck.GetCard("AS")))
        Assert.Null(deck.PrevCardInSuit(deck.GetCard("7D")))
        ' The second card and the last one come first in a deal about equally often.
        Dim first As New Dictionary(Of String, Integer) From {{"8D", 0}, {"AS", 0}}
        ' The first round calls Shuffle(1) and later rounds Shuffle(0); over 6400 deals of a
        ' 32-card deck each card should come first about 200 times, and the counts for 8D and AS
        ' may differ by at most 60.
        For i As Integer = 1 To 6400
            deck.Shuffle(If(i = 1, 1, 0))
            Dim name As String = deck.GetNextCard().Name
            If first.ContainsKey(name) Then first(name) += 1
        Next
        Assert.InRange(first("8D") - first("AS"), -60, 60)
    End Sub

    <Fact>
    Public Sub LeadsLowWhenNoSideSuitCanBeEstablished()
        ' The ace of spades is high, but with only two spades unseen it is kept; no suit has a
        ' low card to lead either, so the first card of the hand, 7D, goes.
        Array.Clear(CType(Member(ce, "VoidInSuit"), Array), 0, 25)
        ce.CardsPlayed.Clear()
        ce.LeadPlayer = 1
        ce.PlayerUp = 1
        ce.Player(1).CardThisTrick = Nothing
        ce.ThisHand = table.Deal(1, "7D,7H,9S,JS,QS,KS,10S,AS")
        ce.GetValidCards()
        Assert.Equal("7D", game.GetLeadCard().Name)
    End Sub

    <Fact>
    Public Sub SequencesScoreForTheBestSideOnly()
        ' Seat 1 holds 7H, 8H and 9H, three in a row, and seat 2 holds 10S, JS, QS and KS, four in
        ' a row.
        table.Deal(1, "7H,8H,9H,JC,AC,7S,9S,JD")
        table.Deal(2, "10S,JS,QS,KS,7D,9D,8C,10C")
        table.Deal(3, "8D,10D,QD,7C,9C,QC,10H,QH")
        table.Deal(4, "KD,AD,KC,JH,KH,AH,8S,AS")
        game.DoAction("BeforeFirstCard")
        ' Seat 2's fifty beats seat 1's twenty; the message waits for a click on the table.
        Assert.Equal(0S, ce.Player(1).ScoreThisHand)
        Assert.Equal(50S, ce.Player(2).ScoreThisHand)
        Assert.Equal(CardEngine.WaitFor.Keypress, ce.WaitingFor)
        ce.WaitingFor = CardEngine.WaitFor.None
    End Sub

    <Fact>
    Public Sub TrickPointsAndBellaGoToTheirPlayers()
        table.Deal(1, "7D,9D,JD,KD,7C,9C,JC,KC")
        table.Deal(2, "8D,10D,QD,AD,8C,10C,QC,AC")
        table.Deal(3, "7H,9H,QH,KH,7S,9S,JS,KS")
        table.Deal(4, "8H,10H,JH,AH,8S,10S,QS,AS")
        game.DoAction("BeforeFirstCard")
        ' Seat 3 ruffs with the king of trumps while holding the queen: 15 in cards and 20 bella.
        ce.LeadPlayer = 1
        ce.CardsThisTrick.Clear()
        ' Seat 1 leads 7D, seat 2 follows with AD, seat 3 ruffs with the trump KH and seat 4
        ' discards 8S; the cards count 0 + 11 + 4 + 0 = 15, and holding QH with KH adds 20.
        Dim played() As String = {"7D", "AD", "KH", "8S"}
        For seat As Short = 1 To 4
            Dim card As PlayingCard = ce.Deck.GetCard(played(seat - 1))
            ce.Player(seat).CardsInHand.RemoveCard(card)
            ce.Player(seat).CardThisTrick = card
            ce.CardsThisTrick.Add(card)
        Next
        ' EndOfTrick settles the winner before AfterTrick scores the trick.
        CallPrivate(ce, "EndOfTrick")
        game.DoAction("AfterTrick")
        Assert.Equal(3S, ce.TrickWinner)
        Assert.Equal(35S, ce.Player(3).ScoreThisHand)
        Assert.Equal(0S, ce.Player(1).ScoreThisHand)
    End Sub

    <Fact>
    Public Sub EndOfHandAddsLastTrickAllTricksAndBate()
        ' Seat 1 is made declarer by setting the private field.
        SetMember(ce, "pDeclarer", 1S)
        ' Declarers 70 against 82, and the opponents' last trick makes 92: they went bate.
        EndHand({40, 50, 30, 32}, {3, 1, 2, 2}, "7D,JH,8D,9D")
        Assert.Equal(0S, ce.Player(1).ScoreThisHand)
        Assert.Equal(162S, ce.Player(2).ScoreThisHand)
        Assert.Equal(ce.Player(1).Id & " and " & ce.Player(3).Id & " went bate by 22 points!", game.Message)
        ' All eight tricks and the last one to the declarers: 110 + 10 + 100.
        Dim messages As List(Of String) = AnswerDialogs(Sub() EndHand({60, 0, 50, 0}, {5, 0, 3, 0}, "JH,7D,8D,9D"))
        Assert.Equal(220S, ce.Player(1).ScoreThisHand)
        Assert.Equal(0S, ce.Player(2).ScoreThisHand)
        Assert.Contains(ce.Player(1).Id & " and " & ce.Player(3).Id & " score 100 bonus points for all tricks", messages)
    End Sub

    ''' <summary>
    ''' Sets each seat's hand score, tricks won and card in the last trick from the arrays, with
    ''' seat n taking index n - 1, and then runs EndOfHand.
    ''' </summary>
    Private Sub EndHand(ByVal scores() As Short, ByVal tricks() As Short, ByVal lastTrick As String)
        Dim cards() As String = lastTrick.Split(","c)
        For seat As Short = 1 To 4
            ce.Player(seat).ScoreThisHand = scores(seat - 1)
            ce.Player(seat).TricksWon = tricks(seat - 1)
            ce.Player(seat).CardThisTrick = ce.Deck.GetCard(cards(seat - 1))
        Next
        game.DoAction("EndOfHand")
    End Sub
End Class
