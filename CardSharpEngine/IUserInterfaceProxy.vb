''' <summary>
''' Display callbacks for the user interface. Every member is a Sub, so an implementation can hand a
''' value back only through HilightPlayer's ByRef flag.
''' </summary>
Public Interface IUserInterfaceProxy


    Sub Analysis(ByVal player As String, ByVal obj As String, ByVal comment As String)
    Sub AskQuestion(ByVal mess As String, ByVal opts As String)
    Sub DoAnimation(ByVal playNo As Short, ByVal anim As String)
    Sub EnableCard(ByVal card As PlayingCard, ByVal flag As Boolean)
    Sub EnableHand(ByVal flag As Boolean)
    Sub EnableGame(ByVal flag As Boolean)
    ''' <summary>
    ''' The card is optional and arrives as Nothing when a caller leaves it out.
    ''' </summary>
    Sub HideCard(Optional ByVal card As PlayingCard = Nothing)
    Sub HideInfo()
    Sub HilightPlayer(ByVal playNo As Short, ByRef flag As Boolean)
    Sub HilightCard(ByVal card As PlayingCard, ByVal col As String)
    ''' <summary>
    ''' toCard defaults to Nothing and pause to False, so a plain call passes only the card and the
    ''' target coordinates.
    ''' </summary>
    Sub MoveCardTo(ByVal card As PlayingCard, ByVal xPos As Short, ByVal yPos As Short, Optional ByVal toCard As PlayingCard = Nothing, Optional ByVal pause As Boolean = False)
    Sub NudgeCard(ByVal card As PlayingCard, ByVal axis As String, ByVal amt As Short)
    Sub Play(ByVal src As String)
    Sub PositionCard(ByVal card As PlayingCard, ByVal xPos As Short, ByVal yPos As Short, ByVal side As String, ByVal enabled As Boolean)
    ''' <summary>
    ''' Receives the bid options as an XmlElement, the same node type that ISpecificGame.ValidBids
    ''' takes.
    ''' </summary>
    Sub ShowBidOptions(ByVal node As Xml.XmlElement)
    Sub ShowCardBack(ByVal card As PlayingCard)
    Sub ShowCardFace(ByVal card As PlayingCard)
    Sub ShowMessageBox(ByVal mess As String)
    Sub ShowPlayer(ByVal playNo As Short, ByVal xPos As Short, ByVal yPos As Short)
    Sub ShowScore(ByVal playNo As Short, ByVal data As String)
    Sub ShowText(ByVal txt As String, ByVal modal As Boolean, ByVal Pos As String)
    Sub ShowPlayerInfo(ByVal playNo As Short, ByVal txt As String)
    Sub Speak(ByVal playNo As Short, ByVal mess As String, Optional ByVal hide As Boolean = True)
    Sub UpdateStatusLine(ByVal mess As String, Optional ByVal panel As Short = 1)
    ''' <summary>
    ''' The delay is a Short, so the longest wait a caller can ask for is 32767 milliseconds.
    ''' </summary>
    Sub Wait(ByVal milliseconds As Short)


End Interface
