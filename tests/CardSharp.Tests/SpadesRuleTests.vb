Public Class SpadesRuleTests
    Implements IClassFixture(Of SpadesTable)

    Private table As SpadesTable
    Private ce As CardEngine

    Public Sub New(ByVal table As SpadesTable)
        Me.table = table
        ce = table.CE
        ce.SpecificGame.DoAction("InitNewHand")
    End Sub

    <Fact>
    Public Sub BidCountsWinnersRuffsAndLongSpades()
        ce.PlayerUp = 2
        ' Six sure spades and three side aces, plus two for spades past four.
        ce.ThisHand = table.Deal(2, "AS,KS,QS,JS,10S,9S,AH,2H,3H,AD,4D,AC,5C")
        Assert.Equal("11", ce.SpecificGame.GetBid(False))
        ' A void with three or more spades counts one ruff and spends a spade.
        ce.ThisHand = table.Deal(2, "AS,KS,QS,5S,4S,AH,2H,3H,4H,AD,4D,5D,6D")
        Assert.Equal("6", ce.SpecificGame.GetBid(False))
    End Sub

    <Fact>
    Public Sub SpadesCannotBeLedUntilBroken()
        ce.LeadPlayer = 1
        ce.PlayerUp = 1
        ce.Player(1).CardThisTrick = Nothing
        ce.ThisHand = table.Deal(1, "2S,AS,3H,KD")
        Assert.Equal("KD,3H", GameTable.Names(ce.GetValidCards()))
        ' A hand of only spades may lead them.
        ce.ThisHand = table.Deal(1, "2S,AS")
        Assert.Equal("2S,AS", GameTable.Names(ce.GetValidCards()))
        ' Once a spade has been played to a trick, spades may be led.
        For seat As Short = 1 To 4
            ce.Player(seat).CardThisTrick = ce.Deck.GetCard(If(seat = 3, "4S", seat + 4 & "H"))
        Next
        ce.SpecificGame.DoAction("AfterTrick")
        ce.Player(1).CardThisTrick = Nothing
        ce.ThisHand = table.Deal(1, "2S,AS,3H,KD")
        Assert.Equal("KD,3H,2S,AS", GameTable.Names(ce.GetValidCards()))
    End Sub

    <Fact>
    Public Sub FollowersFollowSuitOrPlayAnything()
        ce.LeadPlayer = 2
        ce.Player(2).CardThisTrick = ce.Deck.GetCard("KH")
        ce.PlayerUp = 3
        ce.ThisHand = table.Deal(3, "2H,9H,AS,3C")
        Assert.Equal("2H,9H", GameTable.Names(ce.GetValidCards()))
        ce.ThisHand = table.Deal(3, "AS,3C")
        Assert.Equal("3C,AS", GameTable.Names(ce.GetValidCards()))
    End Sub

    <Fact>
    Public Sub LeadsASingletonWhileHoldingSpades()
        ' Two spades and a singleton diamond: the diamond goes first, to ruff that suit later.
        ce.LeadPlayer = 1
        ce.PlayerUp = 1
        ce.Player(1).CardThisTrick = Nothing
        For Each seat As Short In {1S, 3S}
            ce.Player(seat).Bid.Clear()
            ce.Player(seat).Bid.Add("3")
            ce.Player(seat).TricksWon = 0
        Next
        ce.ThisHand = table.Deal(1, "7D,2S,3S,2H,4H,6H,8H,9H,3C,5C,6C,8C,9C")
        SetMember(ce, "pValidCards", ce.GetValidCards())
        Assert.Equal("7D", ce.SpecificGame.GetLeadCard().Name)
    End Sub

    <Fact>
    Public Sub HandScoresBagsAndNil()
        ' Team 1 bids 6 and takes 8: 82, and its tenth bag costs 100. Team 2 bids 4 and takes 5.
        ce.Player(1).ScoreOther = 8
        ce.Player(2).ScoreOther = 0
        EndHand({"4", "3", "2", "1"}, {5, 4, 3, 1})
        Assert.Equal(-18S, ce.Player(1).ScoreThisHand)
        Assert.Equal(0S, ce.Player(1).ScoreOther)
        Assert.Equal(51S, ce.Player(2).ScoreThisHand)
        Assert.Equal(1S, ce.Player(2).ScoreOther)
        Assert.Contains("We lose 100 for ten bags", ce.SpecificGame.Message)
        ' Team 1 falls short of 5 (-50) but its Nil bidder takes nothing (+100); team 2's Nil
        ' bidder takes four tricks, costing 100 on its 95.
        EndHand({"0", "4", "5", "0"}, {0, 5, 4, 4})
        Assert.Equal(50S, ce.Player(1).ScoreThisHand)
        Assert.Equal(-5S, ce.Player(2).ScoreThisHand)
        Assert.Equal(6S, ce.Player(2).ScoreOther)
        Assert.Contains(ce.Player(4).Id & " gets -100 for Nil bid", ce.SpecificGame.Message)
    End Sub

    Private Sub EndHand(ByVal bids() As String, ByVal tricks() As Short)
        For seat As Short = 1 To 4
            ce.Player(seat).Bid.Clear()
            ce.Player(seat).Bid.Add(bids(seat - 1))
            ce.Player(seat).TricksWon = tricks(seat - 1)
        Next
        ce.SpecificGame.DoAction("EndOfHand")
    End Sub
End Class
