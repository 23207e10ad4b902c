''' <summary>
''' Builds a 1-based table of PlayingCard objects from four per-suit face lists, copies it into a
''' second table that Shuffle reorders, and deals from that second table through a pointer that
''' GetNextCard advances. DefineCards must run before Shuffle or SetShuffledDeck, because both rely
''' on the card count and the lookups it sets up. GetShuffledDeck and SetShuffledDeck turn the
''' dealing order into a comma list and back, so a deal can be stored and replayed. Card numbers run
''' by suit in the order D, C, H, S in blocks of 13, with 2 to 10 as 1 to 9 within a block, then J,
''' Q, K and A as 10 to 13.
''' </summary>
Public Class CardDeck

    Private Const COMMA As Char = ","c
    Private Const MAXCARDS As Short = 52

    Private pCardWidth As Short = 71
    Private pCardHeight As Short = 96
    ''' <summary>
    ''' Both arrays are used from index 1 to maxThisGame, and index 0 is never filled.
    ''' </summary>
    Private sortedCards(MAXCARDS) As PlayingCard
    Private shuffledCards(MAXCARDS) As PlayingCard
    ''' <summary>
    ''' Count of cards already dealt, so the next card dealt is at currCardNo + 1.
    ''' </summary>
    Private currCardNo As Short
    Private maxThisGame As Short = 0
    Private pCardsPerSuit As Short
    ''' <summary>
    ''' True when a card's position in sortedCards equals its number, which lets GetCard(Short)
    ''' index directly instead of searching.
    ''' </summary>
    Private indexIsCardNo As Boolean
   

    Public ReadOnly Property CardsPerSuit() As Short
        Get
            Return pCardsPerSuit
        End Get
    End Property
    Public Property CardHeight() As Short
        Get
            Return Me.pCardHeight
        End Get
        Set(ByVal Value As Short)
            Me.pCardHeight = Value
        End Set
    End Property

    Public Property CardWidth() As Short
        Get
            Return Me.pCardWidth
        End Get
        Set(ByVal Value As Short)
            Me.pCardWidth = Value
        End Set
    End Property

    Public ReadOnly Property UndealtCards() As Short
        Get
            ' Slot 1 is empty until Shuffle or SetShuffledDeck has filled the dealing order.
            If shuffledCards(1) Is Nothing Then
                Return 0
            Else
                ' Calls of GetNextCard past the end move the pointer on, so the count stops at 0.
                Return CShort(Math.Max(maxThisGame - currCardNo, 0))
            End If
        End Get
    End Property

    ''' <summary>
    ''' Items 1 to 4 of allcards are each a comma list of faces such as "2,3,J,Q,K,A". Item 1 fills
    ''' the D block and item 4 fills the S block.
    ''' </summary>
    Public Sub DefineCards(ByVal allcards As Collection)
        Dim card As Short
        Dim x As Short
        Dim texts() As String
        Dim y As Short
        Dim k As Short

        'Initialize sorted cards
        For x = 1 To maxThisGame
            sortedCards(x) = Nothing
        Next

        k = 0
        For suitNo As Short = 1 To 4
            texts = Split(CStr(allcards(suitNo)), COMMA)
            y = CShort(UBound(texts))
            For x = 0 To y
                If IsNumeric(texts(x)) Then
                    ' Numeric faces map to one less than their value, so "2" becomes 1 and
                    ' "10" becomes 9.
                    card = CShort(CShort(texts(x)) - 1)
                Else
                    Select Case texts(x)
                        Case "A"
                            card = 13
                        Case "K"
                            card = 12
                        Case "Q"
                            card = 11
                        Case Else
                            ' Any other non-numeric text, such as "J", becomes 10.
                            card = 10
                    End Select
                End If
                ' Shifts the face into its suit's block of 13, so "K" in the third list gives 12 +
                ' 26 = 38.
                card += (suitNo - 1) * 13
                k += 1
                sortedCards(k) = New PlayingCard(card)
            Next
        Next
        Me.maxThisGame = k
        ' Taken from the fourth list only, since y still holds that list's last index.
        Me.pCardsPerSuit = CShort(y + 1)
        ' Compares the count with the last card number only. With all 52 cards and each list
        ' ending in "A", both are 52.
        Me.indexIsCardNo = (k = card)
    End Sub

    Public Function GetCardNo(ByVal CardName As String) As Short
        Dim face As String
        Dim i As Short
        Dim CardNo As Short

        ' The last character is the suit letter and the rest is the face, so "10H" splits into
        ' "10" and "H" and yields 9 + 26 = 35.
        Dim strSuitLetter As String = UCase(Right(CardName, 1))
        face = UCase(Left(CardName, Len(CardName) - 1))
        If IsNumeric(face) Then
            i = CShort(CShort(face) - 1)
        Else
            Select Case face
                Case "A"
                    i = 13
                Case "K"
                    i = 12
                Case "Q"
                    i = 11
                Case Else
                    i = 10
            End Select
        End If

        ' An unrecognized suit letter leaves CardNo at 0.
        Select Case strSuitLetter
            Case "D"
                CardNo = i
            Case "C"
                CardNo = CShort(13 + i)
            Case "H"
                CardNo = CShort(26 + i)
            Case "S"
                CardNo = CShort(39 + i)
        End Select

        Return CardNo

    End Function

    Public Function GetCard(ByVal CardNo As Short) As PlayingCard
        Dim i As Short
        If indexIsCardNo Then
            Return sortedCards(CardNo)
        Else
            ' Linear search by Number, used when positions and numbers differ.
            For i = 1 To maxThisGame
                If sortedCards(i).Number = CardNo Then
                    Return sortedCards(i)
                End If
            Next
        End If
        Return Nothing
    End Function

    Public Function GetCard(ByVal CardName As String) As PlayingCard
        Dim i As Short
        Dim CardNo As Short

        CardNo = GetCardNo(CardName)

        For i = 1 To maxThisGame
            If sortedCards(i).Number = CardNo Then
                Return sortedCards(i)
            End If
        Next
        Return Nothing
    End Function

    Public Function GetSuitLetter(ByRef suit As Suit) As String
        If suit = suit.None Then
            Return ""
        Else
            ' Uses the first letter of the enum name, which gives the same letters that GetCardNo
            ' reads.
            Return suit.ToString.Substring(0, 1)
        End If
    End Function
    Public Function GetSuitName(ByRef suit As Suit) As String
        Return suit.ToString
    End Function
    Public Function GetNextCard() As PlayingCard
        ' The pointer is advanced before the bounds check, so every call moves it, including calls
        ' past the end.
        currCardNo += 1
        If currCardNo > maxThisGame Then
            Return Nothing
        Else
            Return shuffledCards(currCardNo)
        End If

    End Function

    Public Function GetCardStock() As CardCollection
        Dim cards As New CardCollection
        ' Copies the undealt tail into a new collection without moving the pointer. The entries
        ' are the same card objects the deck holds.
        For i As Short = CShort(currCardNo + 1) To maxThisGame
            cards.Add(shuffledCards(i))
        Next
        Return cards
    End Function

    Public Function GetShuffledDeck() As String
        Dim x As Short
        ' Produces names in dealing order, such as "7H,AS,2D", which SetShuffledDeck can read
        ' back; "" until there is a dealing order.
        If shuffledCards(1) Is Nothing Then Return ""
        GetShuffledDeck = shuffledCards(1).Name
        For x = 2 To maxThisGame
            GetShuffledDeck = GetShuffledDeck & COMMA & shuffledCards(x).Name
        Next
    End Function

    Public Sub SetShuffledDeck(ByVal list As String)
        Dim listarray() As String
        Dim i As Short

        ' Each name is resolved through GetCard(String), so the names must match cards from the
        ' current DefineCards call. The list fills slots from 1 and does not change the card
        ' count.
        listarray = list.Split(COMMA)
        For i = 0 To CShort(listarray.GetUpperBound(0))
            shuffledCards(i + 1) = GetCard(listarray(i))
        Next i
        ' Restarts dealing from the first card of the loaded order.
        currCardNo = 0
    End Sub

    Public Function FirstCardInSuit(ByVal suit As Suit) As PlayingCard
        ' Treats the suit's numeric value as its 1-based block, so a value of 2 gives card 14 here
        ' and card 26 in LastCardInSuit.
        Dim firstCardNo As Short = CShort((suit - 1) * 13 + 1)
        Return GetCard(firstCardNo)
    End Function

    Public Function LastCardInSuit(ByVal suit As Suit) As PlayingCard
        Dim lastCardNo As Short = CShort(suit * 13)
        Return GetCard(lastCardNo)
    End Function

    Public Function NextCardInSuit(ByVal card As PlayingCard) As PlayingCard
        Dim followingCard As PlayingCard
        ' The highest card number, the ace of spades, ends the set, so no card follows it.
        If card.Number = MAXCARDS Then
            Return Nothing
        Else
            followingCard = GetCard(CShort(card.Number + 1))
            If followingCard Is Nothing Then
                Exit Function 'Cant have wrapped around because an ace is 1 before a 2
            End If
            ' Crossing a block of 13 changes suit: after AD (13) comes 2C (14), so an ace has no
            ' next card.
            If followingCard.Suit <> card.Suit Then
                Return Nothing
            End If
        End If
        Return followingCard
    End Function

    Public Function PrevCardInSuit(ByVal card As PlayingCard) As PlayingCard
        Dim precedingCard As PlayingCard
        If card.Number = 1 Then 'first card
            Return Nothing
        Else
            precedingCard = GetCard(CShort(card.Number - 1))
            If precedingCard Is Nothing Then
                Exit Function 'Below the lowest face the deck defines
            End If
            ' Stepping back into the previous block, such as from 2C (14) to AD (13), gives
            ' Nothing.
            If precedingCard.Suit <> card.Suit Then
                Return Nothing
            End If
        End If
        Return precedingCard
    End Function


    ''' <summary>
    ''' index is the count of cards treated as already dealt, and GetNextCard then returns slot
    ''' index + 1.
    ''' </summary>
    Public Sub ResetCardPointer(Optional ByVal index As Short = 0)
        currCardNo = index
    End Sub
    ''' <summary>
    ''' Kept between calls, so unseeded shuffles draw further values from the same generator instead
    ''' of reseeding.
    ''' </summary>
    Private numgen As Random

    Public Sub Shuffle(Optional ByVal seed As Integer = 0)

        Dim x, y As Short
        Dim temp As PlayingCard

        ' A nonzero seed makes the deal repeatable. Seed 0 reuses the existing generator or, on
        ' first use, creates a time-seeded one.
        If seed <> 0 Then
            numgen = New Random(seed)
        ElseIf numgen Is Nothing Then
            numgen = New Random
        End If

        currCardNo = 0

        ' Each shuffle starts from the defined order, so the same seed gives the same deal for the
        ' same card set.
        For x = 1 To maxThisGame
            shuffledCards(x) = sortedCards(x)
        Next x


        For x = 1 To maxThisGame
            ' Next(x, maxThisGame + 1) returns x to maxThisGame, so each card swaps with itself or
            ' a card not yet placed, and every order is equally likely.
            y = CShort(numgen.Next(x, maxThisGame + 1))
            'Swap
            temp = shuffledCards(x)
            shuffledCards(x) = shuffledCards(y)
            shuffledCards(y) = temp
        Next x
    End Sub
End Class
