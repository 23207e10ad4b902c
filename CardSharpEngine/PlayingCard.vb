''' <summary>
''' Holds one card's number, its derived suit, face and short name, and game state that callers set:
''' enabled, selected, status, rank, trump rank and an arbitrary UI object. The constructor derives
''' everything else from the number. It uses blocks of 13 for the suit and Number Mod 13 for the
''' face, so within a block 2 to 10 are 1 to 9 and J, Q, K and A are 10 to 13.
''' </summary>
Public Class PlayingCard

    Private pNumber As Short
    Private pSuit As Suit
    Private pFace, pName As String
    Private pEnabled As Boolean
    Private pSelected As Boolean
    Private pRank As Short
    Private pTrumpRank As Short
    Private pStatus As CardStatus = CardStatus.Undefined
    Private pUIObj As Object

    Public ReadOnly Property Number() As Short
        Get
            Number = pNumber
        End Get
    End Property

    Public ReadOnly Property Suit() As Suit
        Get
            Suit = pSuit
        End Get
    End Property

    Public ReadOnly Property Face() As String
        Get
            Face = pFace
        End Get
    End Property
    Public ReadOnly Property FaceChar() As Char
        Get
            ' Ten is the only two-character face, so it becomes "T" to give every card a single
            ' character, which is what MatchPattern compares.
            If pFace = "10" Then
                Return CChar("T")
            Else
                Return CChar(pFace.Substring(0, 1))
            End If
        End Get
    End Property

    Public ReadOnly Property Name() As String
        Get
            Name = pName
        End Get
    End Property
    Public Property Enabled() As Boolean
        Get
            Return pEnabled
        End Get
        Set(ByVal Value As Boolean)
            pEnabled = Value
        End Set
    End Property

    Public Property Selected() As Boolean
        Get
            Return pSelected
        End Get
        Set(ByVal Value As Boolean)
            pSelected = Value
        End Set
    End Property

    Public Property Status() As CardStatus
        Get
            Return pStatus
        End Get
        Set(ByVal Value As CardStatus)
            pStatus = Value
        End Set
    End Property
    Public Property Rank() As Short
        Get
            Return pRank
        End Get
        Set(ByVal Value As Short)
            pRank = Value
        End Set
    End Property
    Public Property TrumpRank() As Short
        Get
            Return pTrumpRank
        End Get
        Set(ByVal Value As Short)
            pTrumpRank = Value
        End Set
    End Property
    Public Property UIObj() As Object
        Get
            Return pUIObj
        End Get
        Set(ByVal value As Object)
            pUIObj = value
        End Set
    End Property
    Sub New(ByVal CardNo As Short)
        MyBase.New()
        Me.pNumber = CardNo
        ' Numbers 1 to 13 are Diamonds, 14 to 26 Clubs, 27 to 39 Hearts and 40 to 52 Spades, and
        ' anything else gets Suit.None.
        Select Case CardNo - 1
            Case 0 To 12
                Me.pSuit = Suit.Diamonds
            Case 13 To 25
                Me.pSuit = Suit.Clubs
            Case 26 To 38
                Me.pSuit = Suit.Hearts
            Case 39 To 51
                Me.pSuit = Suit.Spades
            Case Else
                Me.pSuit = Suit.None
        End Select
        ' Number 13 gives 0 + 1 = 1, the ace, and 14 gives 2, so the ace comes last within each
        ' block.
        Dim f As Short = CShort(Me.pNumber Mod 13 + 1)
        Select Case f
            Case 2 To 10
                Me.pFace = CStr(f)
            Case 1
                Me.pFace = "A"
            Case 11
                Me.pFace = "J"
            Case 12
                Me.pFace = "Q"
            Case 13
                Me.pFace = "K"
        End Select
        ' The short name is the face plus the suit's first letter, such as "10H" or "QS", which is
        ' the form GetCardNo parses.
        Me.pName = Me.pFace & Me.pSuit.ToString.Substring(0, 1)
        Me.pSelected = False
    End Sub

    Public Function IsAce() As Boolean
        Return pFace = "A"
    End Function

    Public Function FullName() As String
        Dim faceName As String
        Select Case Me.pFace
            Case "J"
                faceName = "Jack"
            Case "Q"
                faceName = "Queen"
            Case "K"
                faceName = "King"
            Case "A"
                faceName = "Ace"
            Case Else
                faceName = Me.pFace
        End Select

        ' Gives names such as "Queen of Spades" or "10 of Hearts".
        Return faceName & " of " & Me.pSuit.ToString()
    End Function


End Class
