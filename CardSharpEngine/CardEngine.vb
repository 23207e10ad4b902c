Imports System.Xml
Imports MSScriptControl
Imports ClassLibrary
Imports ClassLibrary.GenLib
Imports ClassLibrary.XMLFunctions
Public Class CardEngine

#Region " properties of the class "
    ''' <summary>
    ''' Separator for every comma list read from the definition: the deck suit lists, the rank
    ''' orders, the follow rules and the card lists passed to AddCardsToHand and
    ''' RemoveCardsFromHand.
    ''' </summary>
    Private Const COMMA As Char = ","c
    Private Const POCKETPC As Boolean = False
    Private Const MAXPLAYERS As Short = 4     'Maximum number of players handled by this program
    'Items being waited for
    Enum WaitFor As Short
        ''' <summary>
        ''' None lets PerformAction go on to the next node; Click, Card, Bid, CardSelect and Answer
        ''' make it return and stay stopped until the matching callback puts the value back to None.
        ''' </summary>
        None = 0
        Click = 1
        Card = 2
        Bid = 3
        CardSelect = 4
        Answer = 5
        ''' <summary>
        ''' ExitLoop also lets PerformAction continue, but makes GetNextActionNode skip the
        ''' remaining siblings and resume after the parent node; InitTrick sets it when the player
        ''' up has no cards left and CheckIfWinner sets it once there is a winner.
        ''' </summary>
        ExitLoop = 6
        Keypress = 7
    End Enum
    'Possible player positions
    Enum Position
        CENTER
        BOTTOM_RIGHT
    End Enum
    Const END_OF_TRICK As Short = 1
    Const END_OF_HAND As Short = 2
    Const END_OF_GAME As Short = 3

    ''' <summary>
    ''' Table size in pixels, used by SetPlayerPosition and ShowCardStock to place hands, played
    ''' cards, avatars and the stock; it must be set before RepositionObjects is called.
    ''' </summary>
    Public TableWidth, TableHeight As Short

    ''' <summary>
    ''' Written either directly by ShowTextInBrowser or by the generated script through the "cp"
    ''' object in ProduceFinalHTML, then passed to UI.ShowText, so it always holds the last page
    ''' shown.
    ''' </summary>
    Public FinalHTML As String      'final HTML of the table

    Public Deck As New CardDeck     'Deck being used

    Private GL As GenLib            'Generic Library object
    Private XMLLib As XMLFunctions  'generic XML functions

    ''' <summary>
    ''' Loaded by InitializeNewCardGame; every XPath lookup for action nodes, BidOptions and
    ''' PLAY/SCORE runs relative to its document element held in root.
    ''' </summary>
    Private XMLDoc As New XmlDocument        'this is where our XML definitons reside
    Private root As XmlNode                'Root of all the games

    Private UI As IUserInterfaceProxy    'Object being used to interact with the GUI
    'Object that will interpret our JavaScript code
#If VB_NET Then
    Private MSScript As MSScriptControl.ScriptControl
#Else
    Private MSScript As ScriptControl
#End If

    Private numPlayers As Short    'Number of players in the game

    Dim RedisplayHand, RevealCards As Boolean
    Private CardsPerPlayer As Short   'Number of cards per player
    Private followRules() As String
    ''' <summary>
    ''' Indexed by player number and suit value, with 1..4 used in both dimensions; EndOfTrick sets
    ''' an entry when a player does not follow the led suit, InitHand clears it and IsVoid reads it.
    ''' </summary>
    Private VoidInSuit(MAXPLAYERS, 4) As Boolean   'Specifies which player is void in which suit
    ''' <summary>
    ''' When True, PlayTrick plays a human's only legal card at once instead of stopping for a
    ''' click.
    ''' </summary>
    Private AutoPlayOne As Boolean = True    'If one card is valid, automatically play it
    ''' <summary>
    ''' Set by RestartHand so the next ShuffleDeck rewinds the deck instead of shuffling and the
    ''' next DealCards restores the recorded hands; DealCards clears it again.
    ''' </summary>
    Private ExistingHand As Boolean     'Specifies if the cards are already in hand or not

#End Region

    Private pGameId As String
    ''' <summary>
    ''' Player slots 1..numPlayers are used and slot 0 stays empty, so the five-element array holds
    ''' at most four players.
    ''' </summary>
    Private pPlayer(MAXPLAYERS) As CardPlayer
    Private pTrumpSuit As Suit
    Private pLeadSuit As Suit
    ''' <summary>
    ''' Every card played in the hand in play order; HaveHigh, HaveLow, IsWinner, StillOut and
    ''' NumberInSuitPlayed count against it, and RestartTrick removes entries from its end.
    ''' </summary>
    Private pCardsPlayed As New CardCollection
    ''' <summary>
    ''' Cards on the table in the current trick; InitTrick treats a non-empty collection as a
    ''' finished trick that has to be swept away first.
    ''' </summary>
    Private pCardsThisTrick As New CardCollection
    Private pTrickCnt As Short
    Private pTrickWinner As Short
    Private pWinner As Short
    Private pCurrentDealer As Short
    Private pThisHand As New CardCollection
    Private pValidCards As New CardCollection
    ''' <summary>
    ''' One-based player numbers; pLeadPlayer is forced to 0 by InitCardPlay for games whose type is
    ''' not "trick".
    ''' </summary>
    Private pLeadPlayer, pPlayerUp As Short
    Private pLastCard As PlayingCard
    Private pFinalBid As String
    Private pDeclarer As Short
    Private pDummy As Short
    ''' <summary>
    ''' Holds one Trick object per completed trick in a one-based Collection, so entry pTrickCnt is
    ''' always the latest trick, which RestartTrick relies on.
    ''' </summary>
    Private pTrickHistory As New Collection
    Private pBidHistory As New Collection
    Private pSpecificGame As ISpecificGame
    ''' <summary>
    ''' The node being executed; GetNextActionNode advances from it and PerformAction takes the
    ''' action name from it, so a callback that resumes play continues exactly where the previous
    ''' call stopped.
    ''' </summary>
    Private pCurrNode As XmlElement  'Current action node
    ''' <summary>
    ''' Card chosen for the player up, filled by CardClicked, ComputerPlayAll or the computer logic,
    ''' and cleared after the card has been played.
    ''' </summary>
    Private pThisCard As PlayingCard
    ''' <summary>
    ''' An empty string means the player up still has to be asked; DoBidding clears it after each
    ''' recorded bid.
    ''' </summary>
    Private pThisBid As String
    Private pWaitingFor As WaitFor
    Private pGameType As String
    Private pScoreURL As String
    Private pAnswer As String
    Private pTag As String

    Public ReadOnly Property GameId() As String
        Get
            GameId = pGameId
        End Get
    End Property

    Public Property SpecificGame() As ISpecificGame
        Get
            SpecificGame = pSpecificGame
        End Get
        Set(ByVal Value As ISpecificGame)
            pSpecificGame = Value
        End Set
    End Property
    Public Property UIProxy() As IUserInterfaceProxy
        Get
            UIProxy = UI
        End Get
        Set(ByVal Value As IUserInterfaceProxy)
            UI = Value
        End Set
    End Property


    ''' <summary>
    ''' Answer set by the UIProxy in response to a GetAnswer predefined variable
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Property Answer() As String
        Get
            Answer = pAnswer
        End Get
        Set(ByVal Value As String)
            pAnswer = Value
        End Set
    End Property

    Public Property tag() As String
        Get
            tag = pTag
        End Get
        Set(ByVal Value As String)
            pTag = Value
        End Set
    End Property


    ''' <summary>
    ''' Returns a Player object as specified by the index (1..4)
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Default Public ReadOnly Property Player(ByVal index As Short) As CardPlayer
        Get
            ' No range check: an index outside 0..4 raises an IndexOutOfRangeException, and index
            ' 0 or an unused slot returns Nothing.
            Player = pPlayer(index)
        End Get
    End Property

    Public ReadOnly Property CardsPlayed() As CardCollection
        Get
            CardsPlayed = pCardsPlayed
        End Get
    End Property

    Public ReadOnly Property CardsThisTrick() As CardCollection
        Get
            CardsThisTrick = pCardsThisTrick
        End Get
    End Property


    Public ReadOnly Property ScoreURL() As String
        Get
            ScoreURL = pScoreURL
        End Get
    End Property


    Public ReadOnly Property TrickCnt() As Short
        Get
            TrickCnt = pTrickCnt
        End Get
    End Property

    Public ReadOnly Property TrickWinner() As Short
        Get
            TrickWinner = pTrickWinner
        End Get
    End Property

    ''' <summary>
    ''' current hand of the player (whoever is playing)
    ''' </summary>
    ''' <remarks>
    ''' This property gets set by the engine, before the Specific method for that turn is called.
    ''' It also gets set by the Specific method at other times when it pops up the cards.
    ''' </remarks>
    Public Property ThisHand() As CardCollection
        Get
            ThisHand = pThisHand
        End Get
        Set(ByVal Value As CardCollection)
            ' The engine replaces this reference with the player's CardsInHand at the start of
            ' each bid and each turn, so a hand set from outside only lasts until the next turn
            ' starts.
            pThisHand = Value
        End Set
    End Property


    Public ReadOnly Property ValidCards() As CardCollection
        Get
            ' PlayTrick and PlayerTurn replace this with a new collection each turn, while
            ' DoBidding refills the existing instance with the whole hand, so callers holding an
            ' old reference may see stale cards.
            ValidCards = pValidCards
        End Get
    End Property


    Public Property CurrentDealer() As Short
        Get
            CurrentDealer = pCurrentDealer
        End Get
        Set(ByVal Value As Short)
            pCurrentDealer = Value
        End Set
    End Property

    Public Property LeadPlayer() As Short
        Get
            LeadPlayer = pLeadPlayer
        End Get
        Set(ByVal Value As Short)
            pLeadPlayer = Value
        End Set
    End Property

    Public Property PlayerUp() As Short
        Get
            PlayerUp = pPlayerUp
        End Get
        Set(ByVal Value As Short)
            pPlayerUp = Value
        End Set
    End Property

    Public Property ThisCard() As PlayingCard
        Get
            ThisCard = pThisCard
        End Get
        Set(ByVal Value As PlayingCard)
            pThisCard = Value
        End Set
    End Property

    Public Property LastCard() As PlayingCard
        Get
            LastCard = pLastCard
        End Get
        Set(ByVal Value As PlayingCard)
            pLastCard = Value
        End Set
    End Property

    Public ReadOnly Property LeadSuit() As Suit
        Get
            LeadSuit = pLeadSuit
        End Get
    End Property

    Public Property TrumpSuit() As Suit
        Get
            TrumpSuit = pTrumpSuit
        End Get
        Set(ByVal Value As Suit)
            pTrumpSuit = Value
        End Set
    End Property

    Public ReadOnly Property FinalBid() As String
        Get
            FinalBid = pFinalBid
        End Get
    End Property


    Public ReadOnly Property Declarer() As Short
        Get
            Declarer = pDeclarer
        End Get
    End Property

    Public Property Dummy() As Short
        Get
            Dummy = pDummy
        End Get
        Set(ByVal Value As Short)
            pDummy = Value
        End Set
    End Property

    Public ReadOnly Property BidHistory() As Collection
        Get
            BidHistory = pBidHistory
        End Get
    End Property

    Public ReadOnly Property TrickHistory() As Collection
        Get
            TrickHistory = pTrickHistory
        End Get
    End Property

    Public ReadOnly Property NumberPlayers() As Short
        Get
            NumberPlayers = numPlayers
        End Get
    End Property
    Public Property WaitingFor() As WaitFor
        Get
            WaitingFor = pWaitingFor
        End Get
        Set(ByVal Value As WaitFor)
            pWaitingFor = Value
        End Set
    End Property
    Public Property Winner() As Short
        Get
            Winner = pWinner
        End Get
        Set(ByVal Value As Short)
            pWinner = Value
        End Set
    End Property


#Region "misc public functions accessed via predefined values in XML and JavaScript"

    ''' <summary>
    ''' Moves execution back to the PlayHand node and runs the action loop from there; DoBidding
    ''' calls this when the specific game returns "Abort" as the final bid, and without a PlayHand
    ''' node only the info panel is hidden.
    ''' </summary>
    Public Sub AbortHand()
        UI.HideInfo()
        Dim handNode As XmlElement
        'Locate the PlayHand node
        handNode = FindActionNode("PlayHand")
        If Not handNode Is Nothing Then
            'Position by forcing the curr node to be the PlayHand node
            pCurrNode = handNode
            PerformAction()
        End If

    End Sub
    Public Sub AbortGame()
        UI.HideCard(Nothing)
        UI.HideInfo()
    End Sub

    ''' <summary>
    ''' Specify if the computer is playing all the cards
    ''' </summary>
    ''' <param name="flag">True means that the program plays any card not played by a player </param>
    ''' <remarks>
    ''' </remarks>
    Public Sub ComputerPlayAll(ByVal flag As Boolean)
        ' Turning on makes every player a computer player and, if the engine is stalled waiting
        ' for a human card or bid, supplies it at once and resumes; turning off gives player 1
        ' back to the human and also player 3 when player 1 or 3 is the dummy.
        Dim i As Short
        If flag Then
            For i = 1 To numPlayers
                If pPlayer(i).Human Then
                    pPlayer(i).Human = False
                End If
            Next i
            If pWaitingFor = WaitFor.Card Then
                pWaitingFor = WaitFor.None
                ' Relies on pThisHand and pValidCards having been set for pPlayerUp by PlayTrick
                ' or PlayerTurn before they stopped to wait.
                pThisCard = DetermineCardToPlay(pPlayerUp)
                PerformAction()
            ElseIf pWaitingFor = WaitFor.Bid Then
                pWaitingFor = WaitFor.None
                pThisBid = pSpecificGame.GetBid(True)
                PerformAction()
            End If
        Else
            pPlayer(1).Human = True
            If pDummy = 1 Or pDummy = 3 Then
                pPlayer(3).Human = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Restart all the players to the start of the bidding, with the bidding intact
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Sub RestartHand(Optional ByVal rebid As Boolean = True)
        ' Takes every card off the table and undoes this hand's addition to the totals if
        ' AccumScores already ran, then jumps back to PlayHand with ExistingHand set, so the
        ' following ShuffleDeck rewinds rather than shuffles and DealCards restores the same
        ' hands without moving the dealer.
        UI.UpdateStatusLine("", 1)
        UI.HideCard(Nothing)
        Dim i As Short
        Dim restartNode As XmlElement
        'If already did a Add Score, need to remove this
        If thisHandAdded Then
            ' Subtracting the hand score restores the earlier total; for example a total of 120
            ' that included 30 from this hand goes back to 90.
            For i = 1 To numPlayers
                pPlayer(i).Score -= pPlayer(i).ScoreThisHand
            Next i
        End If

        restartNode = FindActionNode("PlayHand")
        If Not (restartNode Is Nothing) Then
            'Position by forcing the curr node to be the PlayHand node
            pCurrNode = restartNode
            ExistingHand = True
            'This will also have shuffled the deck and changed the Lead player, so "fix" these
            If GetAttrib(restartNode, "restart") = "deck" Then
                pPlayer(1).CardsDealt.Clear()
            End If
            pWaitingFor = WaitFor.None
            PerformAction()
        End If

    End Sub


    ''' <summary>
    ''' Restarts the trick (how does bid get handled ??)
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Sub RestartTrick()
        ' Takes the cards of the current trick back into the hands, and if the trick was already
        ' scored (pTrickWinner above 0) also reverses EndOfTrick: lead player, hand scores, tricks
        ' won, history entry and trick count. It then redraws all hands and re-enters the
        ' PlayTrick node with the lead player up.
        Dim trickCard As PlayingCard
        Dim i As Short
        Dim phaseNode As XmlElement
        Dim thisTrick As Trick

        'Don't allow initial trick
        If pTrickCnt = 0 Then Exit Sub

        ' Each card still on the table goes back to its owner and one entry is dropped from the
        ' end of pCardsPlayed, which holds because trick cards are the most recent ones added
        ' there; the trick then holds no cards.
        For i = 1 To numPlayers
            trickCard = pPlayer(i).CardThisTrick
            If Not (trickCard Is Nothing) Then
                pPlayer(i).CardsInHand.Add(trickCard)
                pPlayer(i).CardThisTrick = Nothing
                pCardsPlayed.RemoveLast()
            End If
        Next i
        pCardsThisTrick.Clear()
        'need to reset the score
        If pTrickWinner > 0 Then
            ' The Trick object saved by EndOfTrick holds the lead player and each player's
            ' ScoreThisHand as recorded when that trick ended.
            thisTrick = pTrickHistory.Item(pTrickCnt)
            pLeadPlayer = thisTrick.LeadPlayer
            For i = 1 To numPlayers
                pPlayer(i).ScoreThisHand = thisTrick.Score(i)
                ' One card per player leaves the winner's CardsWon pile, matching the numPlayers
                ' cards EndOfTrick added to it.
                pPlayer(pTrickWinner).CardsWon.RemoveLast()
            Next i
            pPlayer(pTrickWinner).TricksWon -= 1
            pTrickHistory.Remove(pTrickCnt)
            pTrickCnt -= 1
        End If

        For i = 1 To numPlayers
            ' Returned cards were appended at the end of the hands, so sorting puts them back in
            ' order before the hands are redrawn.
            SortCards(pPlayer(i).CardsInHand)
            ShowPlayersHand(i)
        Next i

        pPlayerUp = pLeadPlayer
        phaseNode = FindActionNode("PlayTrick")
        If Not (phaseNode Is Nothing) Then
            pCurrNode = phaseNode
            PerformAction()
        End If


    End Sub

    ''' <summary>
    ''' Resume play after some animation
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Sub ResumePlay(Optional ByVal param As String = "")
        ' Single re-entry point after the engine stops. A Click or Keypress wait moves to the next
        ' node first, because the node that set it (ShowMessage, EndOfTrick or a Specific action)
        ' is finished; Bid, CardSelect and Answer re-run the current node, which then finds the
        ' stored value. While waiting for
        ' a card, or not waiting at all, table and message clicks do nothing.
        Select Case pWaitingFor
            Case WaitFor.Click, WaitFor.Keypress
                pWaitingFor = WaitFor.None
                PerformAction(GetNextActionNode())
            Case WaitFor.Bid
                pWaitingFor = WaitFor.None
                ' The Bidding node now sees a non-empty pThisBid and passes it to TellBid instead
                ' of prompting again.
                pThisBid = param
                PerformAction()
            Case WaitFor.CardSelect
                pWaitingFor = WaitFor.None
                PerformAction()
            Case WaitFor.Answer
                pWaitingFor = WaitFor.None
                pAnswer = param
                PerformAction()
        End Select
    End Sub

    ''' <summary>
    ''' Performed when a card is clicked
    ''' </summary>
    ''' <param name="CardNo">Card number, 1..52</param>
    ''' <remarks>
    ''' WaitFor.Card is set when the computer wants the human to play a card
    ''' CardSelect is set when the user wants the Specific code to get some cards from the UI
    ''' </remarks>
    Public Sub CardClicked(ByVal CardNo As Short)
        Dim card As PlayingCard

        ' Card validity is not checked here; PlayTrick or PlayerTurn compares the card with
        ' pValidCards when the current node runs again.
        card = Deck.GetCard(CardNo)
        Select Case pWaitingFor
            Case WaitFor.Card
                UI.UpdateStatusLine("", 1)
                pWaitingFor = WaitFor.None
                pThisCard = card
                PerformAction()
            Case WaitFor.CardSelect
                ' In selection mode a click only toggles Selected and moves the card 10 pixels up
                ' or back down; play is not resumed, so selection ends only through another
                ' callback such as ResumePlay.
                card.Selected = Not card.Selected
                If card.Selected Then
                    'they selected the card, so need to move card up
                    UI.NudgeCard(card, "y", -10)
                Else
                    'they unselected the card, so need to move card down
                    UI.NudgeCard(card, "y", 10)
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Performed when the message is clicked.  
    ''' </summary>
    ''' <remarks>If there are no other nodes, then picks up at the Click node (in the tree)</remarks>
    Public Sub MessageClicked()
        'See if they clicked on the table while we were waiting - may be resuming the game
        'Note that for the WaitFor.Card, the Click event handled by UI, but we just need to raise an error

        'If we are waiting for a click in our execution loop, then resume from there
        ResumePlay()

    End Sub

    ''' <summary>
    ''' Performed when the table is clicked
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Sub TableClicked()
        'See if they clicked on the table while we were waiting - may be resuming the game
        'Note that for the WaitFor.Card, the Click event handled by UI, but we just need to raise an error

        'If we are waiting for a click in our execution loop, then resume from there
        ResumePlay()

    End Sub

    ''' <summary>
    ''' Gives a hint, or else calls the game's hint procedure in "Specific". Used to provide a hint
    ''' </summary>
    ''' <remarks>
    ''' This is called by any Hint buttons to indicate the program wants a hint function executed
    ''' </remarks>
    Public Sub Hint()
        'Called from an HTML Hint image or button

        Dim hintCard As PlayingCard

        Dim thisbid As String
        'Depending on what the status is
        If pWaitingFor = WaitFor.Card Then
            ' Uses the same choice a computer player would make for pPlayerUp and only highlights
            ' it in yellow; pWaitingFor is left unchanged, so the human still has to click a card.
            hintCard = DetermineCardToPlay(pPlayerUp)
            UI.HilightCard(hintCard, "Yellow")
        ElseIf pWaitingFor = WaitFor.Bid Then
            ' The suggested bid is only spoken for the player up, not recorded, and the Bid wait
            ' stays active.
            thisbid = pSpecificGame.GetBid(True)
            UI.Speak(pPlayerUp, thisbid, True)
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Subroutine to initialize for a NEW game
    ''' </summary>
    ''' <param name="NameOfGame">game being played (e.g. Klondike, Spades, War)</param>
    ''' <returns>true if ok, false if NOT ok</returns>
    ''' <remarks>
    ''' </remarks>
    Public Function InitializeNewCardGame(ByVal NameOfGame As String) As Boolean
        Dim prefDoc As New XmlDocument        'this is where our XML definitons reside
        Dim playerNode As XmlElement
        Dim card As PlayingCard
        Dim prefpath As String = AppPath() & "\Prefs.xml"
        Dim cardlist As Microsoft.VisualBasic.Collection
        Dim cardarrays() As String      'list of cards in deck
        Dim lastTrump As Short
        Dim x, icnt As Short
        Dim gameFile As String
        Dim thisSuit As Suit
        Dim trumpFaces() As String
        Dim cardsuit As String
        Dim gamePath As String
        Dim playerNodes As XmlNodeList
        Dim node As XmlNode
        Dim Plyr As CardPlayer
        Dim gamenode As XmlElement

        ' Load failures are rethrown as ApplicationException, so a call that completes always
        ' returns True.
        InitializeNewCardGame = False

        ' For a game named Spades the definition is read from AppPath\Games\Spades\Spades.xml; bid
        ' files, score pages and end-of-game pages are later read from the same folder.
        gamePath = AppPath() & "\Games\" & NameOfGame
        gameFile = gamePath & "\" & NameOfGame & ".xml"

        'load document
        Try
            XMLDoc.Load(gameFile)
            'load the preference document
            'Also needs to validate
            If Not System.IO.File.Exists(prefpath) Then
                prefDoc.LoadXml("<Preferences/>")
            Else
                prefDoc.Load(prefpath)
            End If
        Catch ex As XmlException
            Throw New ApplicationException("Error loading definition: " & ex.Message)
        Catch ex As Exception
            Throw New ApplicationException("Unable to load definition of game " & NameOfGame)
        End Try

        root = XMLDoc.DocumentElement()

        'Load type of game (trick, round, none)
        pGameType = GetNodeText(root, "GAME/TYPE")

        'Set up the cards in the deck
        cardlist = New Microsoft.VisualBasic.Collection
        cardlist.Add(GetNodeText(root, "DECK/DIAMONDS"))
        cardlist.Add(GetNodeText(root, "DECK/CLUBS"))
        cardlist.Add(GetNodeText(root, "DECK/HEARTS"))
        cardlist.Add(GetNodeText(root, "DECK/SPADES"))
        ' DefineCards receives the four DECK texts in the fixed order diamonds, clubs, hearts,
        ' spades.
        Deck.DefineCards(cardlist)

        'Set up the rank values for the cards
        For thisSuit = Suit.Diamonds To Suit.Spades
            cardsuit = Deck.GetSuitLetter(thisSuit)
            cardarrays = GetNodeText(root, "RANK/" & thisSuit.ToString.ToUpper).Split(COMMA)
            For x = 0 To cardarrays.GetUpperBound(0)
                ' The face from the list plus the suit letter form the card name that is looked up
                ' in the deck.
                card = Deck.GetCard(cardarrays(x) & cardsuit)
                card.Rank = x + 1
                card.TrumpRank = card.Rank
            Next x
        Next thisSuit

        'Set specific trump rank definitions, if any (can be all, some, or none)
        trumpFaces = GetNodeText(root, "RANK/TRUMPS").Split(COMMA)
        lastTrump = CShort(trumpFaces.GetUpperBound(0))
        ' Split gives one empty entry when there is no TRUMPS list, which is skipped.
        If lastTrump >= 0 And trumpFaces(0) <> "" Then
            For thisSuit = Suit.Diamonds To Suit.Spades
                cardsuit = Deck.GetSuitLetter(thisSuit)
                For x = 0 To lastTrump
                    card = Deck.GetCard(trumpFaces(x) & cardsuit)
                    card.TrumpRank = x + 1        'System treats Ace as high card = 14
                Next x
            Next thisSuit
        End If


        'Set up number of cards to be played in the game
        CardsPerPlayer = CShort(GetNodeText(root, "DEAL/PERPLAYER"))

        pScoreURL = GetNodeValue(root, "PLAY/SCORES/@url")
        ' The follow rule text, for example "f,t,r", is split into its rule codes.
        followRules = GetNodeValue(root, "PLAY/FOLLOWCARD/@rule").Split(COMMA)

        'Initialize all the players
        For icnt = 1 To numPlayers
            pPlayer(icnt) = Nothing
        Next

        'Locate the "Game" node for this particular game (may not be present)
        gamenode = prefDoc.DocumentElement.SelectSingleNode("Game[@id='" & NameOfGame & "']")
        playerNodes = root.SelectNodes("PLAYERS/PLAYER")
        ' One CardPlayer per PLAYER element in document order; only player 1 starts as human with
        ' its cards face up, all others are computer players shown face down.
        numPlayers = CShort(playerNodes.Count)
        icnt = 0
        For Each node In playerNodes
            icnt += 1
            pPlayer(icnt) = New CardPlayer
            Plyr = pPlayer(icnt)
            If icnt = 1 Then
                Plyr.Human = True
                Plyr.ExposeCards = True
            End If
            Plyr.Id = GetAttrib(node, "name")                 'Player name
            Plyr.Partner = GetNumAttrib(node, "partner")      'Player's partner
            Plyr.CardOffset = GetNumAttrib(node, "offset")
            ' Caps the spacing at 12 pixels when the card images are narrower than 100 pixels.
            If Deck.CardWidth < 100 And Plyr.CardOffset > 12 Then
                Plyr.CardOffset = 12
            End If

            Plyr.Avatar = GetAttrib(node, "avatar")           'Avatar
            Plyr.SkillLevel = GetNumAttrib(node, "skill")     'Skill level
            Plyr.Position = GetAttrib(node, "position")       'Positions of players
            ' A non-empty position (S, N, E or W) gets a layout computed from the table size;
            ' otherwise absolute coordinates are read from the xpos, ypos, xposplayed, yposplayed,
            ' xpospic and ypospic attributes.
            If Plyr.Position.Length Then
                SetPlayerPosition(icnt)
                'Display positions
            Else
                Plyr.CardPosX = GetNumAttrib(node, "xpos")
                Plyr.CardPosY = GetNumAttrib(node, "ypos")
                Plyr.PlayPosX = GetNumAttrib(node, "xposplayed")
                Plyr.PlayPosY = GetNumAttrib(node, "yposplayed")
                Plyr.PicPosX = GetNumAttrib(node, "xpospic")
                Plyr.PicPosY = GetNumAttrib(node, "ypospic")
            End If
            'If we have a preference file then use it
            If Not gamenode Is Nothing Then
                'This is the "Player" definition of the player
                playerNode = gamenode.SelectSingleNode("Player[@number='" & icnt & "']")
                ' The preferences entry for this player number overrides the name and avatar from
                ' the definition.
                If Not playerNode Is Nothing Then
                    Plyr.Id = GetAttrib(playerNode, "name")
                    Plyr.Avatar = GetAttrib(playerNode, "avatar")
                End If
            End If
            ShowPlayer(icnt)
            Plyr = Nothing

        Next


        ' RepositionObjects does nothing until a game id has been set here.
        pGameId = NameOfGame
        'Turn off the dummy
        pDummy = 0

        'Return success code
        InitializeNewCardGame = True
    End Function

    ''' <summary>
    ''' Start a new game
    ''' </summary>
    ''' <returns>true if ok, false if it failed</returns>
    ''' <remarks>
    ''' Performs the first action in the tree
    ''' </remarks>
    Public Function StartNewGame(Optional ByVal seed As Integer = 0) As Boolean
        Dim actionNode As XmlElement
        ' Clears any pending wait and the status line, then positions pCurrNode on PlayGame and
        ' starts with its first child. The seed is kept in shuffleSeed for the next ShuffleDeck
        ' only; scores and dealer are reset by the InitNewGame action, not here.
        pWaitingFor = WaitFor.None
        UI.UpdateStatusLine("", 1)

        'Unhilight the last player hilighted
        If pPlayerUp <> 0 Then
            UI.HilightPlayer(pPlayerUp, False)
        End If

        shuffleSeed = seed
        'Start with the next node
        pCurrNode = root.SelectSingleNode("PlayGame")
        actionNode = GetNextActionNode()
        PerformAction(actionNode)

        StartNewGame = True

    End Function

    ''' <summary>
    ''' Return next action node in the tree.
    ''' </summary>
    ''' <returns> 
    ''' </returns>
    ''' <remarks>
    ''' This is called whenever the program wants to go to the next action in the XML tree for this game
    ''' The actions are taken from the Execute node of the ActionDef.
    ''' </remarks>
    Private Function GetNextActionNode() As XmlElement

        ' Depth-first walk of the action tree: first child if any, else next sibling, else the
        ' parent node itself. Returning the parent makes a container run its children again, which
        ' is how the XML expresses loops: a PlayTricks node holding InitTrick, PlayTrick and
        ' EndOfTrick yields InitTrick, PlayTrick, EndOfTrick, PlayTricks, InitTrick and so on,
        ' until InitTrick sets ExitLoop. Climbing back to PlayGame returns Nothing, which ends the
        ' game.
        Dim actionNode As XmlElement
        Dim nodetext As String

        'If waiting at a JScript, then need to skip all deeper nodes
        If pWaitingFor = WaitFor.ExitLoop Then
            'Skip past the parent too
            actionNode = pCurrNode.ParentNode.NextSibling
            pWaitingFor = WaitFor.None
        Else
            'Start with the next node
            If pCurrNode.HasChildNodes Then
                actionNode = pCurrNode.FirstChild
            Else
                actionNode = pCurrNode.NextSibling
                'If we are at the end of a list of siblings
                If actionNode Is Nothing Then
                    actionNode = pCurrNode.ParentNode
                    nodetext = actionNode.Name
                    'If at the top level of the action node, then finished
                    If nodetext = "PlayGame" Then
                        actionNode = Nothing
                    End If
                End If
            End If
        End If
        ' pCurrNode follows the returned node, including Nothing at the end of the tree, so later
        ' callbacks resume from it.
        pCurrNode = actionNode
        GetNextActionNode = actionNode
    End Function

    ''' <summary>
    ''' Performs a single action in the XML Tree, either specified by node or via pCurrNode
    ''' </summary>
    ''' <param name="node">optional node given by which action to perform (when jumping to particular One</param>
    ''' <remarks>
    ''' Performs the action, until we find a waitingfor=Click or 
    ''' </remarks>
    Private Sub PerformAction(Optional ByVal node As XmlElement = Nothing)
        ' Runs actions one after another until the tree ends or a handler leaves a wait other than
        ' None or ExitLoop; it then returns with pCurrNode still on the waiting node so a callback
        ' can re-run it. The action name is taken from pCurrNode, so a caller passing a node must
        ' already have positioned pCurrNode on it, as AbortHand and StartNewGame do.
        Dim actionname As String
        Dim playno As Short
        Dim message As String
        Dim wait As Boolean
        Dim msgPos As String

        If node Is Nothing Then node = pCurrNode

        Do While Not node Is Nothing

            actionname = pCurrNode.Name

            Select Case actionname
                Case "Specific"
                    SpecificMethod(node)
                Case "InitNewGame"
                    InitializeGame()
                Case "InitHand"
                    InitHand()
                Case "PlayHand", "PlayTricks", "PlayCards"
                    'don't actually do nothing here
                Case "ShuffleDeck"
                    ' On a restart the deck pointer is rewound to the first card instead of
                    ' shuffling, so the same sequence is dealt again.
                    If ExistingHand Then
                        Deck.ResetCardPointer(0)
                    Else
                        UI.Play("$path\Shuffle.wav")
                        ' A seed passed to StartNewGame is used for this one shuffle only; later
                        ' shuffles get 0.
                        Deck.Shuffle(shuffleSeed)
                        shuffleSeed = 0
                    End If
                Case "DealCards"
                    DealCards(node)
                Case "ShowCards"
                    ' A player attribute above 0 redraws that player's hand only; otherwise every
                    ' hand is redrawn.
                    playno = GetNumAttrib(node, "player")
                    If playno > 0 Then
                        ShowPlayersHand(playno)
                    Else
                        For playno = 1 To numPlayers
                            ShowPlayersHand(playno)
                        Next
                    End If
                Case "Bidding"
                    DoBidding(node)
                Case "InitCardPlay"
                    InitCardPlay(node)
                Case "InitTrick"
                    InitTrick()
                Case "PlayTrick"
                    PlayTrick()
                Case "EndOfTrick"
                    EndOfTrick()
                Case "Scores"
                    ShowScores(node)
                Case "AccumScores"
                    ' Adds each hand score to the totals; thisHandAdded lets RestartHand subtract
                    ' it again if the hand is replayed.
                    For playno = 1 To numPlayers
                        pPlayer(playno).Score += pPlayer(playno).ScoreThisHand
                    Next
                    thisHandAdded = True
                Case "PlayerTurn"
                    PlayerTurn(node)
                Case "CheckIfWinner"
                    CheckIfWinner(node)
                Case "EndOfGame"
                    EndOfGame(node)
                Case "ShowMessage"
                    'Can show either the passed text or a message from the underlying game
                    message = GetAttrib(node, "mess")
                    ' An empty mess attribute falls back to the specific game's Message; if both
                    ' are empty nothing is shown and no wait is set.
                    If message.Length = 0 Then
                        message = pSpecificGame.Message
                    End If
                    If message.Length Then
                        msgPos = GetAttrib(node, "pos")
                        If msgPos.Length = 0 Then msgPos = "CENTER"
                        wait = GetBoolAttrib(node, "wait")
                        'Position to a named variable
                        If msgPos = "statusline" Then
                            UI.UpdateStatusLine(message, 1)
                        Else
                            UI.ShowText(message, wait, msgPos)
                        End If
                        ' A wait stops the loop until the table or message is clicked, and
                        ' ResumePlay then moves on to the next node.
                        If wait Then pWaitingFor = WaitFor.Click
                    End If
                Case "ShowCardStock"
                    ShowCardStock(node)
                Case Else
                    ' An unknown action name only produces a message box naming it, and execution
                    ' continues with the next node.
                    MsgBox("Action asked: " & pCurrNode.Name)

            End Select
            ' ExitLoop is passed on to GetNextActionNode, which then leaves the current loop
            ' instead of taking the next sibling.
            If pWaitingFor = WaitFor.None Or pWaitingFor = WaitFor.ExitLoop Then
                node = GetNextActionNode()
            Else
                Exit Do
            End If

        Loop

    End Sub


    ''' <summary>
    ''' Carries out the specific action, specifed by away of an attribute
    ''' </summary>
    ''' <param name="node">Node being executed</param>
    ''' <remarks>
    ''' Calls the specific game to carry out the action that the UI should perform
    ''' </remarks>
    Private Sub SpecificMethod(ByVal node As XmlElement)
        ' The action attribute is passed verbatim; what it does is up to the specific game.
        pSpecificGame.DoAction(GetAttrib(node, "action"))
    End Sub

    ''' <summary>
    ''' Initializes metrics kept on the game level
    ''' </summary>
    ''' <remarks>
    ''' Initializes stats, that (in general) are function of many different hands
    ''' </remarks>
    Private Sub InitializeGame()
        ' Resets totals and score history for a new game. A dealer of 0 means the first DealCards,
        ' which moves the dealer on before dealing, makes player 1 the dealer; pWinner 0 lets
        ' CheckIfWinner look for a winner again.
        Dim i As Short

        'initialize the scores
        For i = 1 To numPlayers
            pPlayer(i).Score = 0
            While pPlayer(i).ScoreHistory.Count
                pPlayer(i).ScoreHistory.Remove(1)
            End While
        Next

        'reset dealer and winner
        pCurrentDealer = 0
        pWinner = 0

        UI.EnableGame(True)

    End Sub


    ''' <summary>
    ''' Initializes stats that are function of a single hand
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private Sub InitHand()
        ' Clears every per-hand collection and counter so a new deal starts empty; CardsDealt and
        ' the dealer are left alone because DealCards and RestartHand depend on them.
        Dim i, j As Short
        UI.HideInfo()
        UI.UpdateStatusLine("", 3)
        UI.EnableHand(True)

        'Initialize player values for each hand
        For i = 1 To numPlayers
            pPlayer(i).CardsInHand.Clear()
            pPlayer(i).CardsWon.Clear()
            pPlayer(i).TricksWon = 0
            pPlayer(i).ScoreThisHand = 0
            ' Clears all four suits for this player; index 0 of VoidInSuit is never used.
            For j = 1 To 4
                VoidInSuit(i, j) = False
            Next j
            While pPlayer(i).Bid.Count
                pPlayer(i).Bid.Remove(1)
            End While
        Next i

        pCardsPlayed.Clear()
        While pTrickHistory.Count
            pTrickHistory.Remove(1)
        End While
        While pBidHistory.Count
            pBidHistory.Remove(1)
        End While

        'Specify nothing is being waited for
        WaitingFor = WaitFor.None
        pTrickCnt = 0         'Not used for the deal cards
        pLeadSuit = Suit.None
        pTrumpSuit = Suit.None
        pThisCard = Nothing
        pThisBid = ""
        ' RestartHand will not subtract this hand's score until AccumScores runs again.
        thisHandAdded = False
    End Sub


    ''' <summary>
    ''' Deals out the cards
    ''' </summary>
    ''' <param name="node">node containing the definition of how the cards are to be ordered</param>
    ''' <remarks>
    ''' </remarks>
    Private Sub DealCards(ByVal node As XmlElement)
        ' Deals round the table one card at a time, starting with the player after the dealer,
        ' numPlayers times the cards attribute in total, then sorts each hand and keeps a copy in
        ' CardsDealt. Unless extra is set, the dealer first moves on one seat, wrapping from the
        ' last player to 1. After RestartHand the recorded CardsDealt are put back into the hands
        ' with their status reset and nothing is dealt.
        Dim i As Short
        Dim dealtCard As PlayingCard
        Dim seat As Short
        Dim cardsdealt As Short
        Dim newDeal As Boolean
        Dim thecard As PlayingCard


        'In case we had an existing hand, don't want to re-deal
        If ExistingHand Then
            ExistingHand = False
            'redeal the hand if asked for in a restart
            If pPlayer(1).CardsDealt.Count Then
                For i = 1 To numPlayers
                    pPlayer(i).CardsInHand.Clear()
                    For Each thecard In pPlayer(i).CardsDealt
                        thecard.Status = CardStatus.Undefined
                        pPlayer(i).CardsInHand.Add(thecard)
                    Next thecard
                Next i
                Exit Sub
            End If
        Else
            ' extra="true" marks an additional deal in the same hand, so the dealer stays where it
            ' is.
            newDeal = Not GetBoolAttrib(node, "extra")
            If newDeal Then
                pCurrentDealer += 1
                If pCurrentDealer > numPlayers Then pCurrentDealer = 1
            End If
        End If

        'See if we have a "Cards" value, which says how many cards to deal.  This over-rides the
        'number of cards that would normally be given to each player 
        cardsdealt = GetNumAttrib(node, "cards")
        ' A missing or zero cards attribute deals nothing and leaves the hands as they are.
        If cardsdealt < 1 Then
            Exit Sub
        End If

        seat = pCurrentDealer

        'Deal the cards out, around the table
        For i = 1 To numPlayers * cardsdealt
            seat += 1
            If seat > numPlayers Then seat = 1
            'spin down the stock
            dealtCard = Deck.GetNextCard()
            dealtCard.Status = CardStatus.Undefined
            pPlayer(seat).CardsInHand.Add(dealtCard)
        Next

        ' The last card of the round always lands with the dealer; InitCardPlay with
        ' trumps="lastcard" takes its suit as trumps.
        pLastCard = dealtCard
        'Now sort all the player hands
        For seat = 1 To numPlayers
            SortCards(pPlayer(seat).CardsInHand)
            ' CardsDealt is rebuilt from the sorted hand, so a restart reproduces the hand exactly
            ' as it was before any card was played.
            pPlayer(seat).CardsDealt.Clear()
            For Each thecard In pPlayer(seat).CardsInHand
                pPlayer(seat).CardsDealt.Add(thecard)
            Next thecard
        Next

    End Sub


    ''' <summary>
    ''' Initializes the card playing phase of the game
    ''' </summary>
    ''' <remarks>
    ''' Called at the start of the tricks
    ''' </remarks>
    Private Sub InitCardPlay(ByVal node As XmlElement)    'Set the trump suit
        Dim trumpText, firstUp As String
        Dim i As Short
        Dim trumps As String


        ' Accepted values are lastcard, none, bid and specific; anything else means no trumps.
        trumps = GetAttrib(node, "trumps")


        Select Case trumps
            Case "lastcard" : pTrumpSuit = pLastCard.Suit
            Case "none" : pTrumpSuit = Suit.None
            Case "bid"
                ' Scans the final bid left to right for the first character found in "DCHSN";
                ' IndexOf plus 1 gives 1 to 5 for those letters and 0 for anything else, so for
                ' "4H" the 4 gives 0 and the H gives 3, which is taken as the suit with that
                ' value.
                For i = 0 To pFinalBid.Length - 1
                    pTrumpSuit = CType("DCHSN".IndexOf(pFinalBid.Substring(i, 1)) + 1, Suit)
                    If pTrumpSuit Then
                        Exit For
                    End If
                Next i
            ' pTrumpSuit keeps whatever it already holds: the Suit.None set by InitHand, or a suit
            ' set through TrumpSuit by the specific game.
            Case "specific"

                'handled inside the specific procedure (probably)
            Case Else
                pTrumpSuit = Suit.None
        End Select

        'Set suit at status line
        If pDeclarer > 0 Then
            trumpText = pFinalBid & " by " & pPlayer(pDeclarer).Id
        Else
            If pTrumpSuit Then
                If pTrumpSuit = Suit.NoTrumps Then
                    trumpText = "No trumps"
                Else
                    trumpText = Deck.GetSuitName(pTrumpSuit) & " trumps"
                End If
            Else
                trumpText = ""
            End If
        End If
        UI.UpdateStatusLine(trumpText, 3)

        'get our player up
        firstUp = GetAttrib(node, "firstup")
        ' "left" means the next player number; with 4 players and dealer 4, dealerleft gives 5,
        ' which the wrap below turns into 1.
        Select Case firstUp
            Case "dealer" : pLeadPlayer = pCurrentDealer
            Case "dealerleft" : pLeadPlayer = pCurrentDealer + 1
            Case "bidder" : pLeadPlayer = pDeclarer
            Case "bidderleft" : pLeadPlayer = pDeclarer + 1
            Case Else : pLeadPlayer = pCurrentDealer + 1
        End Select
        If pLeadPlayer > numPlayers Then pLeadPlayer = 1
        pPlayerUp = pLeadPlayer

        'Don't allow a Lead player for non-trick games
        If Not (pGameType = "trick") Then pLeadPlayer = 0
        pThisCard = Nothing
        pCardsThisTrick.Clear()

        UI.EnableHand(True)

    End Sub


    ''' <summary>
    ''' Controls the bidding activity of the players.
    ''' </summary>
    ''' <remarks>
    ''' Returns when either a) a bid has to be given manually or b) the bidding completes
    ''' </remarks>
    Private Sub DoBidding(ByVal node As XmlElement)
        ' Static so the bid text and options survive between the call that stops for a human bid
        ' and the call that resumes it; they are reloaded only when pBidHistory is empty.
        Static bidsText As String
        Static pBidOptions As XmlElement
        Dim thecard As PlayingCard
        Dim firstup, bidsFile As String
        Dim winningBid As String

        ' An empty history marks the first bid of the hand; re-entries after a human bid skip this
        ' setup, so pPlayerUp is not reset to the first bidder.
        If pBidHistory.Count = 0 Then
            'Can fetch the bids from a file (built with the BuildStandardBid sub)
            bidsFile = GetAttrib(node, "url")
            If bidsFile.Length Then
                bidsText = GL.GetFile(AppPath() & "\Games\" & pGameId & "\" & bidsFile)
            Else
                pBidOptions = root.SelectSingleNode("BidOptions")
            End If
            'Determine who is first up
            firstup = GetAttrib(node, "firstup")
            If firstup = "dealer" Then
                pPlayerUp = pCurrentDealer
            Else
                pPlayerUp = pCurrentDealer + 1
            End If
        End If

        Do
            If pPlayerUp > numPlayers Then pPlayerUp = 1

            UI.HilightPlayer(pPlayerUp, True)


            'get his hand
            pThisHand = pPlayer(pPlayerUp).CardsInHand
            'specify as all valid
            pValidCards.Clear()
            ' During bidding every card in the hand counts as valid for the specific game's use.
            For Each thecard In pThisHand
                pValidCards.Add(thecard)
            Next

            'See if the person is human (get a bid from them
            If pPlayer(pPlayerUp).Human Then
                If pThisBid = "" Then
                    ' BidOptions from the definition are filtered by the specific game before
                    ' being shown; without them the text of the bid file is shown instead.
                    If Not (pBidOptions Is Nothing) Then
                        pSpecificGame.ValidBids(pBidOptions)
                        UI.ShowBidOptions(pBidOptions)
                    Else
                        ShowTextInBrowser(bidsText, False, "CENTER")
                    End If
                    UI.UpdateStatusLine(pPlayer(pPlayerUp).Id & ", what is your bid?", 1)

                    ' Stops here; ResumePlay stores the chosen bid and re-runs this node, which
                    ' then reaches TellBid for the same player.
                    WaitingFor = WaitFor.Bid
                    Exit Sub
                Else
                    pSpecificGame.TellBid(pThisBid)
                    UI.UpdateStatusLine("", 1)
                    UI.HideInfo()
                End If
            Else
                pThisBid = pSpecificGame.GetBid(False)
            End If
            'The user chose the bid, so fall through to here

            pPlayer(pPlayerUp).Bid.Add(pThisBid, Nothing, Nothing, Nothing)
            pBidHistory.Add(pThisBid, Nothing, Nothing, Nothing)
            UI.Analysis(pPlayer(pPlayerUp).Id, pThisBid, pSpecificGame.Comment)
            UI.HilightPlayer(pPlayerUp, False)
            'Check if done with bidding
            winningBid = pSpecificGame.GetFinalBid()
            If winningBid.Length Then Exit Do

            pThisBid = ""
            pPlayerUp += 1
        Loop

        'The player that won has his bid in winningBid

        pPlayerUp = 0

        UI.HideInfo()
        ' "Abort" hands control to AbortHand, which restarts from PlayHand without setting a final
        ' bid or declarer.
        If winningBid = "Abort" Then AbortHand() : Exit Sub

        pFinalBid = winningBid
        pDeclarer = pSpecificGame.Declarer
        ' Without a declarer from the specific game, the history is walked from the first bid with
        ' a seat counter starting left of the dealer, and the seat of the first bid equal to the
        ' final bid becomes declarer; with dealer 4 of 4 and bids Pass, 1S, Pass, Pass ending in
        ' 1S, the declarer is player 2. This assumes bidding started left of the dealer.
        If pDeclarer = 0 Then
            Dim bidno As Short
            pDeclarer = pCurrentDealer + 1
            bidno = 1
            Do While True
                If pDeclarer > numPlayers Then pDeclarer = 1
                If pBidHistory(bidno) = pFinalBid Then Exit Do
                bidno += 1
                pDeclarer += 1
            Loop
        End If

    End Sub

    ''' <summary>
    ''' Initialize for a trick, getting the player order right
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private Sub InitTrick()
        ' Between tricks, moves each card of the last trick to the winner's picture and hides it,
        ' and makes the winner lead. If the player up then has no cards, ExitLoop makes
        ' GetNextActionNode leave the trick loop; otherwise the per-trick state is cleared.
        Dim trickCard As PlayingCard
        Dim i, playno As Short

        ' On the first trick the collection was emptied by InitCardPlay, so the lead player chosen
        ' there is kept.
        If pCardsThisTrick.Count Then
            For playno = 1 To numPlayers
                trickCard = pPlayer(playno).CardThisTrick
                UI.MoveCardTo(trickCard, pPlayer(pTrickWinner).PicPosX, pPlayer(pTrickWinner).PicPosY, Nothing, False)
                UI.HideCard(trickCard)
            Next playno
            pLeadPlayer = pTrickWinner
            pPlayerUp = pLeadPlayer
        End If

        If pPlayer(pPlayerUp).CardsInHand.Count = 0 Then
            pWaitingFor = WaitFor.ExitLoop
            Exit Sub
        End If

        pCardsThisTrick.Clear()
        For i = 1 To numPlayers
            pPlayer(i).CardThisTrick = Nothing
        Next
        pTrickWinner = 0


    End Sub


    ''' <summary>
    ''' Gets cards played thoughout the trick
    ''' </summary>
    ''' <remarks>
    ''' Called for each trick
    ''' </remarks>
    Private Sub PlayTrick()
        ' Collects one card from each player starting at pPlayerUp and ends when the turn comes
        ' back to pLeadPlayer. For a human with no card chosen it enables only the legal cards and
        ' stops; CardClicked then sets pThisCard and re-runs this node, which resumes at the same
        ' player because pPlayerUp was not advanced. Computer cards come from DetermineCardToPlay.
        Dim crd As PlayingCard
        Dim cardno_valid_crds As Short, x As Short
        Dim crd_is_valid As Boolean

        If Not pPlayer(pPlayerUp).Human Then
            UI.UpdateStatusLine("", 1)
        End If

        'Loop to get each of the cards played
        Do
            UI.HilightPlayer(pPlayerUp, True)


            'get his hand
            pThisHand = pPlayer(pPlayerUp).CardsInHand

            'Clear out the valid cards collection and then figure out the valid cards
            pValidCards = GetValidCards(Nothing, True)
            cardno_valid_crds = pValidCards.Count

            pSpecificGame.Comment = ""
            'If a human player, get his card, if a computer player, get another card if we haven't already
            If pPlayer(pPlayerUp).Human Then
                If pThisCard Is Nothing Then
                    'AUTOPLAY ONE:  If only one card is valid, and autoplay is true,
                    If cardno_valid_crds = 1 And AutoPlayOne Then
                        'then just pick up the card that is valid
                        pThisCard = pValidCards(0)
                    Else
                        For Each crd In pThisHand
                            'pValidCards collection contains the cards that a player
                            'can legally play, make them playable for UI so that they
                            'can be clicked by the human player; all other cards are disabled
                            For x = 0 To cardno_valid_crds - 1 Step 1
                                If crd Is pValidCards.Item(x) Then
                                    Exit For
                                End If
                            Next x
                            UI.EnableCard(crd, (x < cardno_valid_crds))
                        Next crd

                        UI.UpdateStatusLine(pPlayer(pPlayerUp).Id & ", click on card to play", 1)
                        pWaitingFor = WaitFor.Card
                        Exit Do

                    End If

                Else
                    'ThisCard has already been set and is due to be played
                    'so do nothing here
                End If
            Else
                If pThisCard Is Nothing Then pThisCard = DetermineCardToPlay(pPlayerUp)
                ' If no card can be produced, the trick stops without a wait and PerformAction
                ' goes on to the next node.
                If pThisCard Is Nothing Then
                    Exit Do
                End If
            End If

            'By the time we get here we have set the variable indicating
            'what particular card the current player is wanting to play.
            'Check that it is one of the valid cards.

            crd_is_valid = False
            For Each crd In pValidCards

                If crd Is pThisCard Then
                    crd_is_valid = True
                    Exit For
                End If

            Next crd

            ' A human's illegal card leads to a message and a new wait for a click; a computer's
            ' illegal card is reported but still played.
            If Not crd_is_valid Then
                'need to prompt from them for a card
                If pPlayer(pPlayerUp).Human Then
                    UI.ShowMessageBox("Invalid card")
                    pWaitingFor = WaitFor.Card
                    Exit Do
                Else
                    UI.ShowMessageBox("Invalid card played by computer player " & pPlayerUp)

                End If
            End If

            'card is valid, accept it
            UI.Play("PlayCard.wav")

            UI.ShowCardFace(pThisCard)

            UI.MoveCardTo(pThisCard, pPlayer(pPlayerUp).PlayPosX, pPlayer(pPlayerUp).PlayPosY, Nothing, True)
            'Add to the "this trick" collection
            pPlayer(pPlayerUp).CardThisTrick = pThisCard
            pCardsThisTrick.Add(pThisCard)
            'Also add it to the big collection of all played cards
            pCardsPlayed.Add(pThisCard)
            'set his hand to exclude the card
            pPlayer(pPlayerUp).CardsInHand.RemoveCard(pThisCard)
            UI.HilightPlayer(pPlayerUp, False)

            UI.Analysis(pPlayer(pPlayerUp).Id, pThisCard.Name, pSpecificGame.Comment)
            pSpecificGame.CardPlayed()
            pPlayerUp += 1
            If pPlayerUp > numPlayers Then pPlayerUp = 1
            ' Cleared so the next player's turn starts with no card chosen; with lead 3 of 4 the
            ' order is 3, 4, 1, 2 before the loop ends.
            pThisCard = Nothing

        Loop Until pPlayerUp = pLeadPlayer

    End Sub


    ''' <summary>
    ''' Ran after each trick to figure out and display who won the trick
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private Sub EndOfTrick()
        ' Picks the winner by GetCardVal, with the lead suit taken from the lead player's card;
        ' with spades trumps and hearts led, KH with Rank 12 scores 12 while 2S with TrumpRank 1
        ' scores 14, so the trumped trick goes to the 2S.
        Dim trickCard As PlayingCard
        Dim playno, cardVal, bigval As Short
        Dim thistrick As New Trick

        'get the suit for the round - always the lead
        pLeadSuit = pPlayer(pLeadPlayer).CardThisTrick.Suit
        bigval = 0
        'loop through players, figuring out who won the trick
        For playno = 1 To numPlayers
            cardVal = GetCardVal(pPlayer(playno).CardThisTrick)
            ' Strict comparison keeps the lower player number on equal values; the lead card
            ' always scores at least 1, so a winner is always found.
            If cardVal > bigval Then
                bigval = cardVal
                pTrickWinner = playno
            End If

        Next playno
        UI.UpdateStatusLine("Trick won by " & pPlayer(pTrickWinner).Id & ". Click on table to continue..", 1)

        ' All trick cards go to the winner's pile, the Trick object keeps the cards and each
        ' player's hand score for RestartTrick, and any player who did not follow the led suit is
        ' marked void in it.
        For playno = 1 To numPlayers
            trickCard = pPlayer(playno).CardThisTrick
            pPlayer(pTrickWinner).CardsWon.Add(trickCard)
            thistrick.Cards(playno) = trickCard
            thistrick.Score(playno) = pPlayer(playno).ScoreThisHand
            If Not trickCard.Suit = pLeadSuit Then VoidInSuit(playno, pLeadSuit) = True

        Next
        pPlayer(pTrickWinner).TricksWon += 1

        thistrick.winner = pTrickWinner
        thistrick.LeadPlayer = pLeadPlayer
        pTrickHistory.Add(thistrick, Nothing, Nothing, Nothing)
        pTrickCnt += 1

        'end of trick - wait for them to click
        pWaitingFor = WaitFor.Click

    End Sub

    ''' <summary>
    ''' Used to control the players turn.
    ''' </summary>
    ''' <param name="node">node containing the message to display when the player moves</param>
    ''' <remarks>
    ''' </remarks>
    Private Sub PlayerTurn(ByVal node As XmlElement)
        ' Single-card turn for games not played in tricks: one player plays one card, which leaves
        ' the hand and joins pCardsPlayed but not the trick collections. The turn then passes to
        ' the next player unless the specific game set ExitLoop during CardPlayed.
        Dim handCard As PlayingCard
        Dim i As Short
        Dim message As String
        UI.HilightPlayer(pPlayerUp, True)


        'get his hand
        pThisHand = pPlayer(pPlayerUp).CardsInHand

        pValidCards = GetValidCards(Nothing, True)

        'If he is a human, then enable his cards
        If pPlayer(pPlayerUp).Human Then
            ' A human whose card is already chosen, after CardClicked re-ran this node, skips the
            ' prompt and goes straight to playing it.
            If pThisCard Is Nothing Then
                For Each handCard In pThisHand
                    For i = 0 To pValidCards.Count - 1
                        If handCard Is pValidCards(i) Then Exit For
                    Next i
                    UI.EnableCard(handCard, (i < pValidCards.Count))
                Next handCard

                message = GetAttrib(node, "mess")
                UI.UpdateStatusLine(message, 1)

                pWaitingFor = WaitFor.Card
                Exit Sub
            End If
        Else
            UI.UpdateStatusLine("", 1)
            pThisCard = DetermineCardToPlay(pPlayerUp)
        End If

        ' A card not in the hand is not moved or removed, yet CardPlayed is still called and the
        ' turn still advances.
        If pThisHand.Have(pThisCard) Then
            UI.Play("PlayCard.wav")

            UI.ShowCardFace(pThisCard)
            UI.MoveCardTo(pThisCard, pPlayer(pPlayerUp).PlayPosX, pPlayer(pPlayerUp).PlayPosY, Nothing, True)

            pCardsPlayed.Add(pThisCard)
            pPlayer(pPlayerUp).CardsInHand.RemoveCard(pThisCard)
        End If

        UI.HilightPlayer(pPlayerUp, False)

        'Let the Specific method know, so it can save the list of cards played
        pSpecificGame.CardPlayed()
        'If told to go the next player
        If pWaitingFor = WaitFor.ExitLoop Then
        Else
            'go to the next player
            pPlayerUp = pPlayerUp + 1
            If pPlayerUp > numPlayers Then pPlayerUp = 1
            pThisCard = Nothing
            pWaitingFor = WaitFor.None
        End If

    End Sub

    ''' <summary>
    ''' Called when the game is over.  Displays who won or some other appropriate message
    ''' </summary>
    ''' <param name="node"></param>
    ''' <remarks>
    ''' Note that the message issued is one that is supplied by the game (Specific Game Message)
    ''' </remarks>
    Private Sub EndOfGame(ByVal node As XmlElement)
        ' Announces pWinner, and the partner if one is set, on the status line, then shows either
        ' the page named by url from the game folder or a congratulations text, and finally
        ' disables the game; pWinner must have been set by CheckIfWinner.
        Dim message As String
        Dim url As String
        Dim text As String
        Dim otherPlayerNo As Short

        UI.Wait(3000)
        'erase status line
        UI.HideInfo()

        message = pPlayer(pWinner).Id
        If pPlayer(pWinner).Partner Then message &= " and " & pPlayer(pPlayer(pWinner).Partner).Id
        'Display end of game at statusline
        UI.UpdateStatusLine("End of game -  winner is " & message, 1)


        url = GetAttrib(node, "url")
        If url.Length Then
            text = GL.GetFile(AppPath() & "\Games\" & pGameId & "\" & url)
            ShowTextInBrowser(text, False, "CENTER")
        Else
            'Display winner here
            message = "Congratulations " & message & "!"
            ' The margin is measured against player 2 when player 1 won and against player 1
            ' otherwise; a winner with 150 against 120 reads "You win by 30 points."
            If pPlayer(pWinner).Partner Or numPlayers = 2 Then
                If pWinner = 1 Then
                    otherPlayerNo = 2
                Else
                    otherPlayerNo = 1
                End If
                message &= vbCrLf & "You win by " & (pPlayer(pWinner).Score - pPlayer(otherPlayerNo).Score) & " points."
            End If
            UI.ShowText(message, False, "CENTER")
        End If
        UI.EnableGame(False)

    End Sub


    ''' <summary>
    ''' Checks if we have a winner
    ''' </summary>
    ''' <param name="node">has the required score</param>
    ''' <remarks>
    ''' </remarks>
    Private Sub CheckIfWinner(ByVal node As XmlElement)
        ' Once pWinner is set it only requests ExitLoop again. A numeric condition ends the game
        ' when any total reaches it, and the winner attribute picks the highest or lowest total;
        ' with condition 500 and totals 510 and 430, highscore gives player 1. A non-numeric
        ' condition never produces a winner here.
        Dim i, max, bestPlayer As Short
        Dim scorefound As Boolean
        Dim nodetext As String

        If pWinner Then
            WaitingFor = WaitFor.ExitLoop
        Else
            scorefound = False
            nodetext = GetAttrib(node, "condition")
            If nodetext = "" Then
                Exit Sub
            End If
            If IsNumeric(nodetext) Then
                'Score goal reached if any player is past the score
                For i = 1 To numPlayers
                    If pPlayer(i).Score >= CDbl(nodetext) Then scorefound = True
                Next i
            End If
            If Not scorefound Then Exit Sub

            'Assume we are looking for the "high score"
            nodetext = GetAttrib(node, "winner")
            Select Case nodetext.ToLower
                Case "highscore"
                    ' Starting at 0 means a player needs a positive total to win; equal totals
                    ' keep the lower player number, and if no total is above 0 the winner stays 0.
                    max = 0
                    For i = 1 To numPlayers
                        If pPlayer(i).Score > max Then
                            bestPlayer = i
                            max = pPlayer(i).Score
                        End If
                    Next i
                Case "lowscore"
                    max = 32000        'this hacks the concept of infinity
                    For i = 1 To numPlayers
                        If pPlayer(i).Score < max Then
                            bestPlayer = i
                            max = pPlayer(i).Score
                        End If
                    Next i
                Case Else
                    bestPlayer = 0          'no winner
            End Select
            pWinner = bestPlayer
            ' ExitLoop sends control past the loop that contains this node, typically on to
            ' EndOfGame.
            If pWinner Then WaitingFor = WaitFor.ExitLoop

        End If

    End Sub


    ''' <summary>
    ''' Display the card stock
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private Sub ShowCardStock(ByVal node As XmlElement)        'Show (back of) card stock
        ' The pos attribute picks one of nine anchors; an unknown value leaves both coordinates at
        ' 0. All stock cards are drawn face down at the same spot, starting from the end of the
        ' stock.
        Dim pos As String
        Dim thecard As PlayingCard
        Dim startx, starty As Short

        Dim cardstock As CardCollection = Deck.GetCardStock()

        pos = GetAttrib(node, "pos")

        Select Case pos
            Case "LEFT_TOP" : startx = 5 : starty = 5
            ' With a table 400 high and cards 96 high the stock starts at y = Int(304 / 2) = 152.
            Case "LEFT_MIDDLE" : startx = 20 : starty = Int((TableHeight - Deck.CardHeight) / 2)
            Case "LEFT_BOTTOM" : startx = 5 : starty = TableHeight - Deck.CardHeight - 8
            Case "MIDDLE_TOP" : startx = Int((TableWidth - Deck.CardWidth) / 2) : starty = 5
            Case "MIDDLE" : startx = Int((TableWidth - Deck.CardWidth) / 2) : starty = Int((TableHeight - Deck.CardHeight) / 2)
            Case "MIDDLE_BOTTOM" : startx = Int((TableWidth - Deck.CardWidth) / 2) : starty = TableHeight - Deck.CardHeight - 8
            Case "RIGHT_TOP" : startx = TableWidth - Deck.CardWidth - 5 : starty = 5
            Case "RIGHT_MIDDLE" : startx = TableWidth - Deck.CardWidth - 5 : starty = Int((TableHeight - Deck.CardHeight) / 2)
            Case "RIGHT_BOTTOM" : startx = TableWidth - Deck.CardWidth - 5 : starty = TableHeight - Deck.CardHeight - 8
        End Select

        For cardNum As Short = cardstock.Count - 1 To 0 Step -1
            thecard = cardstock(cardNum)
            UI.PositionCard(thecard, startx, starty, "back", False)
        Next

    End Sub

    ''' <summary>
    ''' Determines the card a computer player wants to play
    ''' </summary>
    ''' <param name="PlayNo">Player asking for card</param>
    ''' <returns>Card the computer player wants to play</returns>
    ''' <remarks>
    ''' </remarks>
    Private Function DetermineCardToPlay(ByRef PlayNo As Short) As PlayingCard
        ' Recomputes the lead suit from the lead player's table card, then asks the specific game
        ' for a lead or follow card. A lead falls back to the first card in pThisHand and a follow
        ' to pValidCards(0), so both collections must already be set for PlayNo.
        Dim chosenCard As PlayingCard

        'Get the lead suit from all the cards played
        If pPlayer(pLeadPlayer).CardThisTrick Is Nothing Then
            pLeadSuit = Suit.None
        Else
            pLeadSuit = pPlayer(pLeadPlayer).CardThisTrick.Suit
        End If

        If PlayNo = pLeadPlayer Then
            chosenCard = pSpecificGame.GetLeadCard()
            If chosenCard Is Nothing Then chosenCard = pThisHand(0)     'If no lead, go with first card in their hand
        Else
            chosenCard = pSpecificGame.GetFollowCard()
            If chosenCard Is Nothing Then chosenCard = pValidCards(0)          'default to low card
        End If

        DetermineCardToPlay = chosenCard
    End Function

#Region " some common helper functions for computer-based players:  Specific game calls these "

    ''' <summary>
    ''' Adds cards to a hand
    ''' </summary>
    ''' <param name="hand">hand to be added to</param>
    ''' <param name="cardlist">list of cards, separated by commas</param>
    ''' <remarks>
    ''' </remarks>
    Private Sub AddCardsToHand(ByRef hand As CardCollection, ByVal cardlist As String)
        Dim cardsToAdd() As String
        Dim x As Short

        ' Empty entries are skipped, so "AS,,KH," adds two cards.
        cardsToAdd = cardlist.Split(COMMA)
        For x = 0 To cardsToAdd.GetUpperBound(0)
            If Not cardsToAdd(x).Length = 0 Then
                hand.Add(Deck.GetCard(cardsToAdd(x)))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Removes cards from a hand
    ''' </summary>
    ''' <param name="hand">hand to be removed from</param>
    ''' <param name="cardlist">comma separeted list of cards</param>
    ''' <remarks>
    ''' </remarks>
    Private Sub RemoveCardsFromHand(ByRef hand As CardCollection, ByVal cardlist As String)
        Dim cardsToRemove() As String
        Dim x As Short
        Dim remCard As PlayingCard

        ' Each name is looked up in the deck and that card is removed from the hand.
        cardsToRemove = cardlist.Split(COMMA)
        For x = 0 To cardsToRemove.GetUpperBound(0)
            remCard = Deck.GetCard(cardsToRemove(x))
            hand.RemoveCard(remCard)
        Next
    End Sub

    ''' <summary>
    ''' Finds a XML tree action node (downwards in the tree only)
    ''' </summary>
    ''' <param name="name">name of the node to find</param>
    ''' <returns>XmlElement of the node if found, otherwise nothing</returns>
    ''' <remarks>
    ''' </remarks>
    Private Function FindActionNode(ByVal name As String) As XmlElement
        ' Depth-first search from PlayGame in document order; the first node with the name wins,
        ' including PlayGame itself, and Nothing means the definition has no such node.
        Dim startNode As XmlElement

        startNode = root.SelectSingleNode("PlayGame")
        If startNode Is Nothing Then Return Nothing
        'Recursively find the node
        Return CheckIfNode(startNode, name)
    End Function

    ''' <summary>
    ''' Helper function for FindActionNode
    ''' </summary>
    ''' <param name="baseNode">Location in the tree to start search</param>
    ''' <param name="name">Name of the node (name) to search for</param>
    ''' <returns>Node (name) to search for</returns>
    ''' <remarks>
    ''' </remarks>
    Private Function CheckIfNode(ByVal baseNode As XmlElement, ByVal name As String) As XmlElement
        ' Checks the node itself before its children, so among nested nodes of the same name the
        ' outer one is returned.
        Dim nde, returnedNode As XmlElement

        If baseNode.Name = name Then Return baseNode
        For Each nde In baseNode.ChildNodes
            returnedNode = CheckIfNode(nde, name)
            If Not (returnedNode Is Nothing) Then Return returnedNode
        Next
        Return Nothing
    End Function

#End Region

    ''' <summary>
    ''' Display the player's cards
    ''' </summary>
    ''' <param name="PlayNo">No of player (1..4)</param>
    ''' <remarks>
    ''' </remarks>
    Public Sub ShowPlayersHand(ByRef PlayNo As Short)
        'Show the player's cards
        Dim handCard, prevCard As PlayingCard
        ' Lays the cards out from CardPosX/CardPosY, stepping x by CardOffset. For exposed hands a
        ' change of suit adds a full card width on S and N, and starts a new row 30 pixels lower
        ' at the original x on E and W. With x 100, offset 14 and width 71, three hearts land at
        ' 100, 114 and 128, and a following spade at 213.
        Dim x, y As Short
        Dim face As String
        Dim selectable As Boolean


        prevCard = Nothing

        x = pPlayer(PlayNo).CardPosX
        y = pPlayer(PlayNo).CardPosY

        For Each handCard In pPlayer(PlayNo).CardsInHand
            'If we have dual suited hand in N/W position, we want to lap the cards
            If Not (prevCard Is Nothing) And pPlayer(PlayNo).ExposeCards Then
                If Not handCard.Suit = prevCard.Suit Then
                    'This is done to allow multi-suited hands to be displayed
                    'as in bridge with dual suited cards overlapping.
                    Select Case pPlayer(PlayNo).Position
                        Case "S", "N"
                            x += Deck.CardWidth
                        Case "E", "W"
                            x = pPlayer(PlayNo).CardPosX
                            y = y + 30
                    End Select
                End If
            End If
            ' Face-down cards are never clickable, and face-up cards only for a human player.
            If pPlayer(PlayNo).ExposeCards Then
                face = "face"
                selectable = pPlayer(PlayNo).Human
            Else
                face = "back"
                selectable = False
            End If
            UI.PositionCard(handCard, x, y, face, selectable)
            x = x + pPlayer(PlayNo).CardOffset
            prevCard = handCard
        Next
    End Sub

    ''' <summary>
    ''' Displays the player
    ''' </summary>
    ''' <param name="PlayNo">Number (1..4) of player</param>
    ''' <remarks>
    ''' </remarks>
    Public Sub ShowPlayer(ByVal PlayNo As Short)
        ' The avatar is drawn at the picture position computed by SetPlayerPosition or read from
        ' the definition.
        Dim x, y As Short

        x = pPlayer(PlayNo).PicPosX
        y = pPlayer(PlayNo).PicPosY
        UI.ShowPlayer(PlayNo, x, y)
    End Sub

    ''' <summary>
    ''' Reveals all the cards for spectators
    ''' </summary>
    ''' <param name="reveal">True if we are to reveal cards, False otherwise</param>
    ''' <remarks>
    ''' More efficient to set the RevealCards, than call reveal for each player.  This is because in
    ''' the repositionobjects, we call the showplayershand code that checks for this
    ''' </remarks>
    Public Sub ShowAllCards(ByVal reveal As Boolean)
        ' Starts at player 2 because player 1 is exposed from the moment the game loads; the
        ' RevealCards flag is recorded after the hands are redrawn.
        Dim i As Short
        For i = 2 To numPlayers
            RevealPlayerCards(i, reveal)
        Next
        RevealCards = reveal
    End Sub

    ''' <summary>
    ''' Re-locates all the cards on the screen, based on a new screen size
    ''' </summary>
    ''' <remarks>
    ''' Called whenever a screen change takes place
    ''' </remarks>
    Public Sub RepositionObjects()
        ' Recomputes every computed layout from the current table size and redraws hands, cards
        ' still on the table and avatars; does nothing until a game has been loaded.
        Dim playerno As Short
        Dim trickCard As PlayingCard

        If pGameId = "" Then Exit Sub

        For playerno = 1 To numPlayers
            SetPlayerPosition(playerno)
            ShowPlayersHand(playerno)
            trickCard = pPlayer(playerno).CardThisTrick
            If Not (trickCard Is Nothing) Then
                UI.PositionCard(trickCard, pPlayer(playerno).PlayPosX, pPlayer(playerno).PlayPosY, "", False)
            End If
            ShowPlayer(playerno)
        Next

    End Sub

    ''' <summary>
    ''' Shows or hides one player's cards
    ''' </summary>
    ''' <param name="PlayNo">Player number to reveal (1..4)</param>
    ''' <param name="reveal">Whether to show or hide their cards</param>
    ''' <remarks>
    ''' </remarks>
    Public Sub RevealPlayerCards(ByVal PlayNo As Short, ByVal reveal As Boolean)
        ' The static array remembers each player's spacing from before the reveal so hiding can
        ' restore it; SetPlayerPosition then recomputes the position from the table size, which
        ' also undoes the shifts applied on reveal.
        Static savedOffset(MAXPLAYERS) As Short

        'Don't reveal if already revealed
        If reveal And pPlayer(PlayNo).ExposeCards Then Exit Sub

        pPlayer(PlayNo).ExposeCards = reveal
        If reveal Then
            '  If reveal, need to:
            '  Save the current position so okay to call resetScreen
            '  change the card position to all be left justified
            savedOffset(PlayNo) = pPlayer(PlayNo).CardOffset
            ' Revealed hands are spaced at least 14 pixels apart, with N moved 140 pixels left and
            ' E and W moved 50 pixels up to make room for the wider layout.
            If pPlayer(PlayNo).CardOffset < 14 Then
                pPlayer(PlayNo).CardOffset = 14
            End If

            Select Case pPlayer(PlayNo).Position
                Case "N"
                    'Move left to start of cards   - savedOffset keeps the original offset between cards
                    pPlayer(PlayNo).CardPosX -= 140
                Case "E", "W"
                    pPlayer(PlayNo).CardPosY -= 50
                    pPlayer(PlayNo).PicPosY -= 50
            End Select
        Else
            'restore to original position
            pPlayer(PlayNo).CardOffset = savedOffset(PlayNo)
            SetPlayerPosition(PlayNo)
        End If
        'And redisplay the player
        If pPlayer(PlayNo).CardsInHand.Count Then
            ShowPlayersHand(PlayNo)
        End If


    End Sub

    ''' <summary>
    ''' Display the scores of each player after the hand/trick
    ''' </summary>
    ''' <remarks>
    ''' Displays in at statusline: text is list of values to use, separated by blanks
    ''' </remarks>
    Public Sub ShowScores(Optional ByVal node As XmlElement = Nothing)

        ' Works in two modes. With a format attribute it builds one line per player or partnership
        ' and sends it to ShowScore; otherwise it loads the page named by url from the game folder
        ' and either runs it as a script template or replaces $ placeholders. Without a node, the
        ' PLAY/SCORE node of the definition is used.
        Dim maxPlayers, scorecnt As Short
        Dim format As String
        Dim name As String
        Dim ScoreHand, ScoreTot, ScoreTricks As Short
        Dim modal As Boolean = False
        Dim text As String
        Dim scorePos As String = ""
        Dim ScoringByPartner As Boolean
        Dim scoreURL As String

        If node Is Nothing Then node = root.SelectSingleNode("PLAY/SCORE")
        format = GetAttrib(node, "format")
        ScoringByPartner = pPlayer(1).Partner > 0
        If ScoringByPartner Then
            ' With partners, 4 players give 2 teams, and team k is player k together with player
            ' k's partner.
            maxPlayers = CShort(numPlayers / 2)
        Else
            maxPlayers = numPlayers
        End If


        If format.Length Then
            For scorecnt = 1 To maxPlayers
                'old school: are there two Players making 1 team?
                If ScoringByPartner Then
                    'If so, need to add up their scores
                    ScoreHand = pPlayer(scorecnt).ScoreThisHand + pPlayer(pPlayer(scorecnt).Partner).ScoreThisHand
                    ScoreTot = pPlayer(scorecnt).Score + pPlayer(pPlayer(scorecnt).Partner).Score
                    ScoreTricks = pPlayer(scorecnt).TricksWon + pPlayer(pPlayer(scorecnt).Partner).TricksWon
                Else
                    'More old school: each player is by themselves
                    ScoreHand = pPlayer(scorecnt).ScoreThisHand
                    ScoreTot = pPlayer(scorecnt).Score
                    ScoreTricks = pPlayer(scorecnt).TricksWon
                End If
                '1. The format specifies where they are to be replaced by
                'the actual values.  Put the actual values where specified in the format string
                text = format.Replace("hand", ScoreHand.ToString)
                text = text.Replace("tot", ScoreTot.ToString)
                text = text.Replace("bid", pPlayer(scorecnt).LastBid)
                text = text.Replace("tricks", ScoreTricks.ToString)
                text = text.Replace("tag", pPlayer(scorecnt).Tag)
                If text.IndexOf("other") >= 0 Then
                    text = text.Replace("other", pPlayer(scorecnt).ScoreOther.ToString)
                End If
                UI.ShowScore(scorecnt, text)
            Next
        Else
            'pop up score if they desire - specify player field in the attributes
            scoreURL = GetAttrib(node, "url")
            scorePos = GetAttrib(node, "pos")
            If scorePos.Length = 0 Then scorePos = "CENTER"
            modal = GetBoolAttrib(node, "modal")
            text = GL.GetFile(AppPath() & "\Games\" & pGameId & "\" & scoreURL)
            ' An unreadable or empty page shows nothing.
            If text = "" Then
                Exit Sub
            End If
            'Need to see if we have these values in the text - if so then replace
            If text.IndexOf("<%") >= 0 Then
                ShowTextInBrowser(text, modal, scorePos)
            Else
                text = text.Replace("$message", pSpecificGame.Message)
                For scorecnt = 1 To maxPlayers

                    'Can use the $PlayerName to specify the name of this person.  If they are partnering,
                    ' then it this will take on both player names
                    If ScoringByPartner Then
                        name = pPlayer(scorecnt).Id & " & " & pPlayer(pPlayer(scorecnt).Partner).Id
                        ScoreHand = pPlayer(scorecnt).ScoreThisHand + pPlayer(pPlayer(scorecnt).Partner).ScoreThisHand
                        ScoreTot = pPlayer(scorecnt).Score + pPlayer(pPlayer(scorecnt).Partner).Score
                    Else
                        name = pPlayer(scorecnt).Id
                        ScoreHand = pPlayer(scorecnt).ScoreThisHand
                        ScoreTot = pPlayer(scorecnt).Score
                    End If
                    'Can use the $Player1  $ScoreHand1 and $ScoreTot1 as placeholders
                    'for the string.  We need to change these over

                    text = text.Replace("$Player" & scorecnt, name)
                    text = text.Replace("$ScoreHand" & scorecnt, ScoreHand)
                    text = text.Replace("$ScoreTot" & scorecnt, ScoreTot)
                    text = text.Replace("$other" & scorecnt, pPlayer(scorecnt).ScoreOther)
                Next
                UI.ShowText(text, modal, scorePos)
            End If
        End If

    End Sub


    ''' <summary>
    ''' Shows text in a browser
    ''' </summary>
    ''' <param name="txt">HTML or JavaScript text</param>
    ''' <remarks>
    ''' </remarks>
    Private Sub ShowTextInBrowser(ByVal txt As String, Optional ByVal modal As Boolean = False, Optional ByVal showPos As String = "CENTER")
        ' Script templates are turned into HTML by ProduceFinalHTML, which leaves the result in
        ' FinalHTML; plain text is copied there directly.
        If txt.IndexOf("<%") >= 0 Then
            ProduceFinalHTML(txt)
        Else
            FinalHTML = txt
        End If
        UI.ShowText(FinalHTML, modal, showPos)
    End Sub

    ''' <summary>
    ''' Displays the trick History for this session
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Sub ShowTrickHistory()
        ' Builds one table row per trick in history order, with one cell per player showing the
        ' face and a suit image named after the suit enum, so a spade uses Spadesmall.gif; the
        ' winner's cell is shaded. The rows replace {code} in TrickHistory.htm from the
        ' application folder, and the page is shown modally; without that template nothing is
        ' shown.
        Dim template, rows, cardpic As String
        Dim thetrick As Trick
        Dim setclr As String
        Dim playno As Short
        Dim cardSuit As Suit
        Dim cardval As String

        template = GL.GetFile(AppPath() & "\TrickHistory.htm")
        If template = "" Then Exit Sub
        rows = ""
        For Each thetrick In pTrickHistory
            rows = rows & "<TR>"
            For playno = 1 To numPlayers
                cardSuit = thetrick.Cards(playno).Suit
                cardpic = cardSuit.ToString & "mall.gif"
                cardval = thetrick.Cards(playno).Face
                If thetrick.winner = playno Then
                    setclr = " bgcolor=#C0C0C0"
                Else
                    setclr = " "
                End If
                rows &= "<TD align='center'" & setclr & ">" & cardval & "<IMG src='Images\" & cardpic & "' width=13 height=13 border=0></TD>"
            Next
            rows &= "</TR>"
        Next
        template = template.Replace("{code}", rows)
        If template.Length Then ShowTextInBrowser(template, True, "CENTER")

    End Sub


    ''' <summary>
    ''' Simple subroutine to SORT the players hand.
    ''' </summary>
    ''' <param name="hand">hand to be sorted</param>
    ''' <remarks>
    ''' </remarks>
    Public Sub SortCards(ByRef hand As CardCollection)
        ' Insertion sort on the card Number: each card moves in front of the first earlier card
        ' with a higher number, so numbers 30, 5, 12 become 5, 30, 12 and then 5, 12, 30, and
        ' equal numbers keep their order.
        Dim x As Short
        Dim i As Short
        Dim card1, card2 As PlayingCard

        For x = 1 To hand.Count - 1
            card1 = hand.Item(x)
            For i = 0 To x - 1
                card2 = hand.Item(i)
                If card1.Number < card2.Number Then
                    hand.Remove(x)
                    hand.Insert(i, card1)
                    Exit For
                End If
            Next i
        Next x
    End Sub


    ''' <summary>
    ''' Set the player position on the screen
    ''' </summary>
    ''' <param name="PlayNo">Player number (1..4) of player</param>
    ''' <remarks>
    ''' This is a trigger that gets called when the window is resized
    ''' </remarks>
    Private Sub SetPlayerPosition(ByRef PlayNo As Short)
        ' Computes the card, played-card and avatar positions for S, N, E and W from the table
        ' size; any other position is left unchanged. The hand width is CardsPerPlayer offsets
        ' plus one card width, plus three more widths for a human: 13 cards, offset 14 and width
        ' 71 give 253, or 466 for a human, which on an 800-wide table puts the S hand at x = 167 -
        ' 10 = 157.
        Dim offset As Short
        Dim plyr As CardPlayer
        Dim text As String

        If pPlayer(PlayNo).Position = "" Then Exit Sub
        'Centered table
        plyr = pPlayer(PlayNo)
        offset = (CardsPerPlayer * (plyr.CardOffset) + Deck.CardWidth)
        If plyr.Human Then offset += Deck.CardWidth * 3
        text = pPlayer(PlayNo).Position
        'Based on the table size
        If text = "S" Then
            'Cards starting position
            plyr.CardPosX = Int((TableWidth - offset) / 2) - 10
            plyr.CardPosY = TableHeight - Deck.CardHeight - 15
            'The position on the screen that the card will move to when played, if the user selects it
            plyr.PlayPosX = Int((TableWidth - Deck.CardWidth) / 2)
            plyr.PlayPosY = Int((TableHeight / 2)) + 5
            'Positioning points for players avatar (10,15 is 10 pixels from left - same as player.cardPosX + 10
            plyr.PicPosX = plyr.CardPosX - 110
            plyr.PicPosY = plyr.CardPosY - 40
        ElseIf text = "N" Then
            plyr.CardPosX = Int((TableWidth - offset) / 2) - 40
            plyr.CardPosY = 15
            'The position on the screen that the card will move to when played, if the user selects it
            plyr.PlayPosX = Int((TableWidth - Deck.CardWidth) / 2)
            plyr.PlayPosY = Int((TableHeight / 2)) - Deck.CardHeight - 5
            'Positioning points for players avatar (10,15 is 10 pixels from left - same as player.cardPosX + 10
            plyr.PicPosX = plyr.CardPosX + offset + 10
            plyr.PicPosY = plyr.CardPosY
        ElseIf text = "W" Then
            plyr.CardPosX = 15
            plyr.CardPosY = Int((TableHeight / 2)) - 40
            'The position on the screen that the card will move to when played, if the user selects it
            plyr.PlayPosX = TableWidth / 2 - Deck.CardWidth * 1.5 - 5
            plyr.PlayPosY = Int((TableHeight - Deck.CardHeight) / 2)
            'Positioning points for players avatar (10,15 is 10 pixels from left - same as player.cardPosX + 10
            plyr.PicPosX = plyr.CardPosX
            plyr.PicPosY = plyr.CardPosY - 155
        ElseIf text = "E" Then
            plyr.CardPosX = TableWidth - offset - 15
            plyr.CardPosY = Int((TableHeight / 2)) - 40
            'The position on the screen that the card will move to when played, if the user selects it
            plyr.PlayPosX = Int((TableWidth / 2)) + Deck.CardWidth / 2 + 5
            plyr.PlayPosY = Int((TableHeight - Deck.CardHeight) / 2)
            'Positioning points for players avatar (10,15 is 10 pixels from left - same as player.cardPosX + 10
            plyr.PicPosX = plyr.CardPosX
            plyr.PicPosY = plyr.CardPosY - 155
        End If
        plyr = Nothing

    End Sub

    ''' <summary>
    ''' Provides the value of the card, used to determine who won the hand
    ''' </summary>
    ''' <param name="card">card to get value from</param>
    ''' <returns>integer value of the card (0 is lowest card)</returns>
    ''' <remarks>
    ''' Trump cards will always be higher than the lead suit.
    ''' </remarks>
    Public Function GetCardVal(ByVal card As PlayingCard) As Short

        ' Trumps score TrumpRank plus 13, cards of the led suit (or any card when nothing is led)
        ' their Rank, and all other suits Rank minus 14. With spades trumps, hearts led and
        ' 13-card rank lists, 3S with TrumpRank 2 scores 15, AH scores 13 and KD scores -2.
        If card Is Nothing Then Return 0
        If card.Suit = pTrumpSuit Then Return card.TrumpRank + 13
        If card.Suit = pLeadSuit Or pLeadSuit = Suit.None Then Return card.Rank
        Return card.Rank - 14

    End Function

    ''' <summary>
    ''' Returns the valid card based on rules of the game
    ''' </summary>
    ''' <param name="suit">suit to return</param>
    ''' <param name="hand">hand to evaluate</param>
    ''' <param name="rank">indicates whether to have them rank list</param>
    ''' <remarks>
    ''' Does same as ValidCards, except returns only a given suit
    ''' </remarks>
    Public Function GetCardsInSuit(ByVal suit As Suit, Optional ByVal hand As CardCollection = Nothing, Optional ByVal rank As Boolean = False) As CardCollection
        Dim handCard As PlayingCard
        Dim cards As New CardCollection

        ' Returns a new collection with the hand's cards of that suit in hand order; the rank
        ' argument has no effect.
        If hand Is Nothing Then hand = pThisHand
        For Each handCard In hand
            If handCard.Suit = suit Then cards.Add(handCard)
        Next
        Return cards
    End Function


    ''' <summary>
    ''' Returns the valid cards based on rules of the game and who is playing
    ''' </summary>
    ''' <param name="hand">which hand to evaluate cards for - defaults to the entire this hand</param>
    ''' <param name="rank">sorts cards into rank order if true (default is false)</param>
    ''' <returns> List of valid cards in which to be played</returns>
    ''' <remarks>
    ''' The events which cause us to use the pvalidcards collection are as follows:
    ''' In PerformAction(), if pthiscard is not currently set, and action is PlayTricks or PlayCards
    ''' </remarks>
    Public Function GetValidCards(Optional ByVal hand As CardCollection = Nothing, Optional ByVal rank As Boolean = False) As CardCollection
        ' Also refreshes pLeadSuit from the lead player's table card as a side effect.
        Dim handCard, crd As PlayingCard
        Dim x, y, z, iend As Short
        Dim validCds As New CardCollection
        Dim cardvalue As Short
        Dim rule As String

        If hand Is Nothing Then hand = pThisHand

        If pPlayer(pLeadPlayer).CardThisTrick Is Nothing Then
            pLeadSuit = Suit.None
        Else
            pLeadSuit = pPlayer(pLeadPlayer).CardThisTrick.Suit
        End If

        'A special case - see if the player is the first player up for this trick
        If pPlayerUp = pLeadPlayer Then
            pSpecificGame.LeadRule()
            For Each handCard In hand
                If handCard.Selected Then
                    handCard.Selected = False
                Else
                    validCds.Add(handCard)
                End If
            Next handCard
        Else
            ' Otherwise each rule code makes one pass over the whole hand: f follows the lead, t
            ' is any trump, T a trump that beats every card in the trick, o an overtrump when
            ' trumps were led, ft lead or trump, and r, tr, fr, ftr any card. With rules "f,t,r",
            ' hearts led and no hearts, f yields nothing and t yields the trumps; if no rule
            ' yields a card the result is empty.
            x = 0
            Do
                For Each crd In hand
                    rule = followRules(x)
                    If rule = "f" Then
                        If crd.Suit = pLeadSuit Then validCds.Add(crd)
                    ElseIf rule = "t" Then
                        If crd.Suit = pTrumpSuit Then validCds.Add(crd)
                    ElseIf rule = "T" Then
                        If crd.Suit = pTrumpSuit Then
                            If CardBeats(crd, pCardsThisTrick) Then validCds.Add(crd)
                        End If
                    ElseIf rule = "o" Then
                        If pLeadSuit = pTrumpSuit Then
                            If crd.Suit = pTrumpSuit Then
                                'Over trump rule - need to over trump
                                If CardBeats(crd, pCardsThisTrick) Then validCds.Add(crd)
                            End If
                        End If
                    ElseIf rule = "ft" Then
                        If crd.Suit = LeadSuit Or crd.Suit = pTrumpSuit Then validCds.Add(crd)
                    ElseIf rule = "r" Or rule = "tr" Or rule = "fr" Or rule = "ftr" Then
                        ' Rule 'r' or 'fr' includes 'any'
                        validCds.Add(crd)
                    End If
                Next
                x += 1
                If x > followRules.GetUpperBound(0) Then Exit Do
            Loop While validCds.Count = 0

        End If
        'Rank order them if we need that
        If rank Then
            ' Same insertion sort as SortCards but on GetCardVal, so the lowest playing value
            ' comes first.
            iend = validCds.Count - 1
            For x = 1 To iend
                handCard = validCds(x)
                cardvalue = GetCardVal(handCard)
                For y = 0 To x - 1
                    z = GetCardVal(validCds(y))
                    If cardvalue < z Then
                        validCds.Remove(x)
                        validCds.Insert(y, handCard)
                        Exit For
                    End If
                Next
            Next
        End If

        Return validCds
    End Function

    ''' <summary>
    ''' how many cards are out there for the given suit
    ''' </summary>
    ''' <param name="suit">suit to evaluate</param>
    ''' <param name="hand">hand to evaluate, defaults to thishand</param>
    ''' <returns>number of cards in the players hand</returns>
    ''' <remarks>
    ''' </remarks>
    Public Function NumberInSuit(ByVal suit As Suit, Optional ByVal hand As CardCollection = Nothing) As Short
        Dim handCard As PlayingCard
        Dim cnt As Short

        If hand Is Nothing Then hand = pThisHand
        'special cases for "trump" and "lead'
        If suit = Suit.Trumps Then suit = pTrumpSuit
        If suit = Suit.Lead Then suit = pLeadSuit
        cnt = 0
        For Each handCard In hand
            If handCard.Suit = suit Then cnt += 1
        Next handCard
        Return cnt
    End Function

    ''' <summary>
    ''' how many cards have been played for the given suit
    ''' </summary>
    ''' <param name="suit">suit to evaluate</param>
    ''' <returns>number of cards in the players hand</returns>
    ''' <remarks>
    ''' </remarks>
    Public Function NumberInSuitPlayed(ByVal suit As Suit) As Short
        Dim playedCard As PlayingCard
        Dim cnt As Short

        'special cases for "trump" and "lead'
        If suit = Suit.Trumps Then suit = pTrumpSuit
        If suit = Suit.Lead Then suit = pLeadSuit
        cnt = 0
        ' Counts over everything played in the hand, including the cards of the current trick.
        For Each playedCard In pCardsPlayed
            If playedCard.Suit = suit Then cnt += 1
        Next playedCard
        Return cnt
    End Function

    ''' <summary>
    ''' Determines the longest suit
    ''' </summary>
    ''' <param name="hand">hand to evaluate</param>
    ''' <returns>Suit of the longest hand</returns>
    ''' <remarks>
    ''' </remarks>
    Public Function LongestSuit(Optional ByVal hand As CardCollection = Nothing) As Suit
        Dim handCard As PlayingCard
        Dim suitcnt(4) As Short
        Dim x, bigcnt As Short, bigsuit As Short

        ' Ties keep the lower suit value, and an empty hand returns the Suit with value 0.
        If hand Is Nothing Then hand = pThisHand
        For Each handCard In hand
            suitcnt(handCard.Suit) += 1
        Next

        bigcnt = 0
        For x = 1 To 4
            If suitcnt(x) > bigcnt Then
                bigcnt = suitcnt(x)
                bigsuit = x
            End If
        Next x
        Return CType(bigsuit, Suit)


    End Function

    ''' <summary>
    ''' Checks if a given card beats all other cards in the hand
    ''' </summary>
    ''' <param name="crd">card to compare (must be in suit - this is not checked)</param>
    ''' <param name="hand">hand to compare against</param>
    ''' <returns>true if card beats all cards in that suit</returns>
    ''' <remarks>
    ''' </remarks>
    Public Function CardBeats(ByVal crd As PlayingCard, ByVal hand As CardCollection) As Boolean
        Dim handCard As PlayingCard
        Dim pValue As Short

        ' A Nothing card gives False and a Nothing collection gives True. Otherwise the card beats
        ' unless some card has a strictly higher value, so an empty trick or an equal value still
        ' counts as beaten.
        If crd Is Nothing Then Exit Function
        CardBeats = True
        If hand Is Nothing Then Exit Function
        pValue = GetCardVal(crd)

        For Each handCard In hand
            If GetCardVal(handCard) > pValue Then
                CardBeats = False
                Exit For
            End If
        Next handCard

    End Function

    ''' <summary>
    ''' Compares two cards based on the state at the time
    ''' </summary>
    ''' <param name="card1">first card to compare</param>
    ''' <param name="card2">first card to compare</param>
    ''' <returns>true if card 1 beats card 2</returns>
    ''' <remarks>
    ''' Trumps beat all
    ''' </remarks>
    Public Function CardBeats(ByVal card1 As PlayingCard, ByVal card2 As PlayingCard) As Boolean
        ' Strict comparison: two cards of equal value do not beat each other.
        Return (GetCardVal(card1) > GetCardVal(card2))
    End Function

    ''' <summary>
    ''' Fetch highest card in each suit, if it is there
    ''' </summary>
    ''' <param name="suit">suit to check for</param>
    ''' <param name="hand">hand to compare against</param>
    ''' <returns>card with highest value</returns>
    ''' <remarks>
    ''' Does not depend on who is playing, or who won any trick
    ''' </remarks>
    Public Function GetHighCard(ByVal suit As Suit, Optional ByVal hand As CardCollection = Nothing) As PlayingCard
        Dim handCard, bestcard As PlayingCard
        Dim bestval, thisval As Short

        If suit = Suit.None Then Return Nothing

        If suit = Suit.Trumps Then suit = pTrumpSuit
        If suit = Suit.Lead Then suit = pLeadSuit

        If hand Is Nothing Then hand = pThisHand
        ' Starting at -14 puts the bar below the lowest possible off-suit value, so any card of
        ' the suit can become the best.
        bestval = -14
        bestcard = Nothing
        For Each handCard In hand
            If handCard.Suit = suit Then
                thisval = GetCardVal(handCard)
                If thisval > bestval Then
                    bestval = thisval
                    bestcard = handCard
                End If
            End If
        Next

        Return bestcard

    End Function

    ''' <summary>
    ''' Fetch lowest card in each suit, if it is there
    ''' </summary>
    ''' <param name="suit">suit to check for</param>
    ''' <param name="hand">hand to compare against</param>
    ''' <returns>card with Lowest value</returns>
    ''' <remarks>
    ''' Does not depend on who is playing, or who won any trick
    ''' </remarks>
    Public Function GetLowCard(ByVal suit As Suit, Optional ByVal hand As CardCollection = Nothing) As PlayingCard
        Dim handCard, bestcard As PlayingCard
        Dim bestval, thisval As Short

        If suit = Suit.None Then Exit Function

        If hand Is Nothing Then hand = pThisHand
        If suit = Suit.Trumps Then suit = pTrumpSuit
        If suit = Suit.Lead Then suit = pLeadSuit
        ' Starting at 99 puts the bar above any value GetCardVal can return, so the first card of
        ' the suit always becomes the best.
        bestval = 99
        bestcard = Nothing
        For Each handCard In hand
            If handCard.Suit = suit Then
                thisval = GetCardVal(handCard)
                If thisval < bestval Then
                    bestval = thisval
                    bestcard = handCard
                End If
            End If
        Next
        Return bestcard
    End Function

    ''' <summary>
    ''' given an alpha string like "9H", returns the card number 1..52
    ''' </summary>
    ''' <param name="CardStr">card string such as 7H</param>
    ''' <returns>card number of the string</returns>
    ''' <remarks>
    ''' Will handle substitutions of T (Trump) and L (Lead)
    ''' </remarks>
    Public Function GetCardNo(ByVal CardStr As String) As Short
        Dim letter As String

        'Generic routine to return value of card given name
        'Card String could be things like "TJ" for the jack of the trump suit,
        ' or could be things like "LA" to get the Ace of the suit that is lead.
        letter = Right(CardStr, 1)
        If letter = "T" Then
            CardStr = Left(CardStr, Len(CardStr) - 1) & Deck.GetSuitLetter(pTrumpSuit)
        ElseIf letter = "L" Then
            CardStr = Left(CardStr, Len(CardStr) - 1) & Deck.GetSuitLetter(pLeadSuit)
        End If
        Return Deck.GetCardNo(CardStr)

    End Function


    ''' <summary>
    ''' Returns the suit of a given card
    ''' </summary>
    ''' <param name="CardNo">1..52</param>
    ''' <returns>Suit of the card</returns>
    ''' <remarks>
    ''' </remarks>
    Public Function GetSuit(ByVal CardNo As Short) As Suit
        Dim thecard As PlayingCard
        thecard = Deck.GetCard(CardNo)
        If thecard Is Nothing Then
            Return Suit.None
        Else
            Return thecard.Suit
        End If
    End Function


    ''' <summary>
    ''' Returns the itemNo of the card (Ace = 1)
    ''' </summary>
    ''' <param name="CardNo"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' For example, if player holds a Jack, king and 2, then return with collection (11,12,2)
    ''' </remarks>
    Public Function GetCardName(ByVal CardNo As Short) As String
        ' Returns the card's Number as a string, or an empty string for an unknown card number.
        Dim theCard As PlayingCard

        theCard = Deck.GetCard(CardNo)
        If theCard Is Nothing Then
            Return ""
        Else
            Return theCard.Number
        End If
    End Function

#Region " These routines need to be passed the current player as a paramater - if changed, the change the help library documentation to reflect this change "

    ''' <summary>
    ''' Determines if a player has an Ace
    ''' </summary>
    ''' <param name="hand">Optional hand to check for</param>
    ''' <returns>The Ace card if held, otherwise nothing</returns>
    ''' <remarks>
    ''' </remarks>
    Public Function HaveAce(Optional ByVal hand As CardCollection = Nothing) As PlayingCard
        Dim thecard As PlayingCard

        If hand Is Nothing Then hand = pThisHand
        HaveAce = Nothing
        ' Returns the first ace in hand order.
        For Each thecard In hand
            If thecard.IsAce Then
                HaveAce = thecard
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Determines if a player has a list of cards
    ''' </summary>
    ''' <param name="list">comma separated list of cards to check the rank of</param>
    ''' <param name="suit">all cards must be of this suit (or none if not given)</param>
    ''' <param name="hand">hand to check for - defaults to thishand</param>
    ''' <returns>number of cards in the list that is in this hand</returns>
    ''' <remarks>
    ''' </remarks>
    Public Function HaveCards(ByVal list As String, Optional ByVal suit As Suit = Suit.None, Optional ByVal hand As CardCollection = Nothing) As Short
        Dim cards() As String
        Dim cnt As Short = 0
        Dim ctr As Short

        If hand Is Nothing Then hand = pThisHand
        'convert string into a list
        cards = Split(list, ",")
        For ctr = 0 To UBound(cards)
            If Not suit = Suit.None Then
                cards(ctr) &= Deck.GetSuitLetter(suit)
            End If
            If hand.Have(cards(ctr)) Then cnt += 1
        Next

        Return cnt
    End Function


    ''' <summary>
    ''' Determine if we have the highest outstanding card for the given suit
    ''' </summary>
    ''' <param name="suit">suit of the card to check for</param>
    ''' <param name="hand">Have should be entire this hand, so all cards in one invocation (not just the ones we have it)</param>
    ''' <returns>highest card if they have the high, otherwise nothing</returns>
    ''' <remarks>
    ''' Note this routine can be further optimized by taking advantage of the fact that if 
    ''' we have the Ace, we have the high.
    ''' </remarks>
    Public Function HaveHigh(ByVal suit As Suit, Optional ByVal hand As CardCollection = Nothing) As PlayingCard
        ' Takes the hand's highest card in the suit, collects every card of that suit with a
        ' higher value and drops those already played; if none remain that card is returned. Cards
        ' are assumed numbered in blocks of 13 per suit, so suit value 3 covers numbers 27 to 39.
        Dim deckCard, highcard As PlayingCard
        Dim x, tval, firstNo As Short
        Dim cards As New Collection

        If hand Is Nothing Then hand = pThisHand
        'Get the highest card, if it exists
        If suit = Suit.Trumps Then suit = pTrumpSuit
        If suit = Suit.Lead Then suit = pLeadSuit

        highcard = GetHighCard(suit, hand)
        If highcard Is Nothing Then Exit Function

        tval = GetCardVal(highcard)
        'start with all cards higher than this of that suit
        firstNo = (suit - 1) * 13 + 1
        For x = firstNo To firstNo + 12
            deckCard = Deck.GetCard(x)
            If GetCardVal(deckCard) > tval Then cards.Add(deckCard)
        Next x
        'Remove from this collection all cards we have, or they have played 
        'We we have anything left, then they don't have the "high"
        'Check if they played it on a previous trick
        For Each deckCard In pCardsPlayed
            For x = 1 To cards.Count
                If cards(x) Is deckCard Then
                    cards.Remove(x)
                    Exit For
                End If
            Next x
        Next deckCard

        If cards.Count = 0 Then
            Return highcard
        Else
            Return Nothing
        End If
    End Function


    ''' <summary>
    ''' Determine if we have the lowest outstanding card for the given suit
    ''' </summary>
    ''' <param name="suit">suit of the card to check for</param>
    ''' <param name="hand">Have is done for all cards this hand in one invocation (not just the ones we have it)</param>
    ''' <returns>lowest card if have low</returns>
    ''' <remarks>
    ''' Note this routine can be further optimized by taking advantage of the fact that if 
    ''' we have the Ace, we have the high.
    ''' </remarks>
    Public Function HaveLow(ByVal suit As Suit, Optional ByVal hand As CardCollection = Nothing) As PlayingCard
        ' Mirror of HaveHigh: collects the suit's cards with a non-zero value below the hand's
        ' lowest card and returns that card only if all of them have been played.
        Dim deckCard, low As PlayingCard
        Dim x, lowval, tval, firstNo As Short
        Dim cards As New Collection

        'Get the lowest card, if it exists
        If hand Is Nothing Then hand = pThisHand
        If suit = Suit.Trumps Then suit = pTrumpSuit
        If suit = Suit.Lead Then suit = pLeadSuit
        low = GetLowCard(suit, hand)
        If low Is Nothing Then Exit Function

        lowval = GetCardVal(low)
        'start with all cards lower than this of that suit
        firstNo = (suit - 1) * 13 + 1
        For x = firstNo To firstNo + 12
            deckCard = Deck.GetCard(x)
            tval = GetCardVal(deckCard)
            If tval And tval < lowval Then cards.Add(deckCard)
        Next x
        'Remove from this collection all cards we have, or they have played 
        'We we have anything left, then they don't have the "low"
        For Each deckCard In pCardsPlayed
            For x = 1 To cards.Count
                If cards(x) Is deckCard Then
                    cards.Remove(x)
                    Exit For
                End If
            Next x
        Next deckCard

        If cards.Count = 0 Then
            Return low
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Determine if a player has any singleton
    ''' </summary>
    ''' <param name="hand">hand to evaluate</param>
    ''' <returns>the suit of the singleton if found, otherwise 'none'</returns>
    ''' <remarks>
    ''' </remarks>
    Public Function HaveSingleton(Optional ByVal hand As CardCollection = Nothing) As Suit
        Dim thecard As PlayingCard
        Dim suitcnt(4) As Short
        Dim x As Short

        If hand Is Nothing Then hand = pThisHand

        ' Returns the first suit, in value order 1 to 4, holding exactly one card that is not
        ' trumps, or Suit.None if there is none.
        HaveSingleton = Suit.None
        For Each thecard In hand
            suitcnt(thecard.Suit) += 1
        Next
        For x = 1 To 4
            'Has at most one card and it is not the trump suit
            If suitcnt(x) = 1 And Not x = pTrumpSuit Then
                'haven't returned one yet, set the singleton
                HaveSingleton = CType(x, Suit)
                Exit For
            End If
        Next x

    End Function

    ''' <summary>
    ''' Determines if the player is void in a given suit (has no cards in that suit)
    ''' </summary>
    ''' <param name="PlayNo">1 to 4, or 0 for either</param>
    ''' <param name="suit">suit to evaluate</param>
    ''' <returns>true if void in the suit specified, otherwise false</returns>
    ''' <remarks>
    ''' </remarks>
    Public Function IsVoid(ByVal PlayNo As Short, ByVal suit As Suit) As Boolean
        ' The flags come only from EndOfTrick, so they record a failure to follow a led suit
        ' earlier in the hand, not what is held now; player 0 asks whether any player is marked.
        Dim x As Short

        If suit = Suit.Trumps Then suit = pTrumpSuit
        If suit = Suit.Lead Then suit = pLeadSuit

        If suit = Suit.None Then Return False

        If PlayNo = 0 Then
            'If any of the players are void in the suit, then return true
            IsVoid = False
            For x = 1 To numPlayers
                IsVoid = VoidInSuit(x, suit)
                If IsVoid Then
                    'Exit since one is void already
                    Exit Function
                End If
            Next x
        Else
            IsVoid = VoidInSuit(PlayNo, suit)
        End If
    End Function

    ''' <summary>
    ''' Determines if we have the highest outstanding card in the suit
    ''' </summary>
    ''' <param name="thiscard">card to check for</param>
    ''' <returns>true if we have the highest card for the suit, otherwise false</returns>
    ''' <remarks>
    ''' Note this routine can be further optimized by taking advantage of the fact that if 
    ''' we have the Ace, we have the high.
    ''' </remarks>
    Public Function IsWinner(ByVal thiscard As PlayingCard) As Boolean
        ' True when every card of the same suit with a higher value has already been played;
        ' thiscard must not be Nothing.
        Dim othercard As PlayingCard
        Dim x, highval, firstNo As Short
        Dim cards As New Collection


        highval = GetCardVal(thiscard)
        'start with all cards higher than this of that suit
        firstNo = (thiscard.Suit - 1) * 13 + 1
        For x = firstNo To firstNo + 12
            othercard = Deck.GetCard(x)
            If GetCardVal(othercard) > highval Then cards.Add(othercard)
        Next x
        'Remove from this collection all cards we have, or they have played 
        'We we have anything left, then they don't have the "high"
        For Each othercard In pCardsPlayed
            For x = 1 To cards.Count
                If cards(x) Is othercard Then
                    cards.Remove(x)
                    Exit For
                End If
            Next x
        Next

        Return cards.Count = 0

    End Function


    ''' <summary>
    ''' Returns the number of cards we have for a suit, plus those played
    ''' </summary>
    ''' <param name="suit">suit to check for</param>
    ''' <param name="hand">hand to check for</param>
    ''' <returns>number left out - used to determine how many cards of that suit are still unplayed</returns>
    ''' <remarks>
    ''' </remarks>
    Public Function StillOut(ByVal suit As Suit, Optional ByVal hand As CardCollection = Nothing) As Short
        ' Subtracts the cards of the suit held in the hand and those already played from the suit
        ' size; with 13 per suit, 4 held and 5 played, 4 are still out.
        Dim thecard As PlayingCard
        Dim cd As PlayingCard
        Dim cnt As Short
        If hand Is Nothing Then hand = pThisHand
        If suit = Suit.Trumps Then suit = pTrumpSuit
        If suit = Suit.Lead Then suit = pLeadSuit
        cnt = 0
        For Each cd In hand
            If cd.Suit = suit Then cnt += 1
        Next
        For Each thecard In pCardsPlayed
            If thecard.Suit = suit Then cnt += 1
        Next thecard
        Return Deck.CardsPerSuit - cnt
    End Function


    ''' <summary>
    ''' Returns the value of a given attribute
    ''' </summary>
    ''' <param name="path">path to the node</param>
    ''' <param name="attr">attribute needed</param>
    ''' <returns>value of the attribute or empty string if not found</returns>
    ''' <remarks>
    ''' May want to add a "default" return value if desired
    ''' </remarks>
    Public Function GetNodeAttrib(ByVal path As String, ByVal attr As String) As String
        ' The path is an XPath relative to the definition's root; a missing node gives an empty
        ' string, and GetAttribute gives one for a missing attribute.
        Dim el As XmlElement = root.SelectSingleNode(path)

        If el Is Nothing Then Return ""
        'Load the attribute if found, otherwise return an empty string
        GetNodeAttrib = el.GetAttribute(attr)
        If IsDBNull(GetNodeAttrib) Then GetNodeAttrib = ""

    End Function
#End Region

    ''' <summary>
    ''' Run the script functions
    ''' </summary>
    ''' <param name="rawPage">raw source code</param>
    ''' <remarks>
    ''' We are building a string that looks like this:
    ''' cooked = "This is html"
    ''' cooked = cooked & "this is js"
    ''' </remarks>
    Private Sub ProduceFinalHTML(ByVal rawPage As String)
        ' Turns a template with <% %> blocks into one VBScript program: text becomes string
        ' literals appended to cooked, <%= expr %> appends the expression, and other blocks are
        ' copied as statements. "<b><%=cp.TrickCnt%></b>" yields cooked = cooked &
        ' "<b>"&cp.TrickCnt&"</b>". Line breaks and quotes inside literals are encoded and decoded
        ' again by the generated script, whose last statement stores the result in FinalHTML
        ' through "cp".
        Dim ptr, ptr2 As Short
        Dim html As String
        Dim code As String
        Dim str As String
        Dim inHtml As Boolean
        Dim q As String

        q = Chr(34)
        html = "cooked = " & q & q        'Set variable to blank language
        inHtml = False
        'Parse the page, pulling out the script
        While rawPage.Length
            'Find the start of the script
            ptr = rawPage.IndexOf("<%")
            If ptr < 0 Then ptr = 32000        'So that it is more than the max string length
            ' A template starting with "<%" adds no literal before its first block.
            If ptr > 0 Then
                If Not inHtml Then html &= vbCrLf & "cooked = cooked & "
                'if less, then just concatenate
                If ptr < rawPage.Length Then
                    str = rawPage.Substring(0, ptr)
                Else
                    str = rawPage
                End If
                str = str.Replace(vbCrLf, ChrW(254))       'get rid of the multiline ness of the string, assigning that to HEX FE
                str = str.Replace(vbLf, ChrW(254))

                str = str.Replace(q, "%34")     'Get rid of double quotes to avoid grabage going into script
                html &= q & str & q             'Concatenate it on the cooked value

            End If
            If ptr = 32000 Then
                inHtml = False
                Exit While
            End If
            'Go until the close of the script
            ptr2 = rawPage.IndexOf("%>", ptr + 1)
            If ptr2 < 0 Then Throw New ApplicationException("Missing close %> : " & rawPage)

            code = rawPage.Substring(ptr + 2, ptr2 - ptr - 2)
            ' Continues with the text after "%>", or stops when the block ends the template.
            If ptr2 + 2 < rawPage.Length Then
                rawPage = rawPage.Substring(ptr2 + 2)
            Else
                rawPage = ""
            End If
            'See if it is a straight up value , or just some script
            If code.StartsWith("=") Then
                html &= "&" & code.Substring(1) & "&"
                inHtml = True
            Else
                html &= vbCrLf & code
                inHtml = False
            End If
        End While
        'remove the trailing &
        If inHtml Then
            html = html.Substring(0, html.Length - 1)
        End If

        html &= vbCrLf & "cooked = Replace(cooked, chr(254), vbCrlf)"
        html &= vbCrLf & "cooked = Replace(cooked, " & q & "%34" & q & ", chr(34))"

        'add the Engine object as FinalHTML
        html &= vbCrLf & "cp.FinalHTML = cooked"

        Try
            ' The script control is created once, set to VBScript and given the engine as "cp", so
            ' templates can read public members such as FinalHTML, TrickCnt or Player; later pages
            ' reuse it.
            If MSScript Is Nothing Then
                MSScript = New MSScriptControl.ScriptControlClass
                MSScript.Language = "VBScript"
                'Load the engine object so it is available to the subordinate code
                MSScript.AddObject("cp", Me, False)
            End If
            MSScript.ExecuteStatement(html)
        Catch ex As Exception
            ' Script errors are wrapped with their message, so FinalHTML keeps the previous page.
            Throw New ApplicationException("Got error generating HTML page : " & ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' Set by StartNewGame and reset to 0 by the first ShuffleDeck that uses it.
    ''' </summary>
    Dim shuffleSeed As Integer
    ''' <summary>
    ''' True between AccumScores and the next InitHand; RestartHand subtracts this hand's scores
    ''' only while it is set.
    ''' </summary>
    Dim thisHandAdded As Boolean
End Class
