''' <summary>
''' Members run from None = 0 to HighTrumps = 8, and BaseSpecificGame.Suit repeats this order.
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

Public Enum CardStatus As Byte
    Undefined
    PotentialLoser
    PotentialWinner
    Winner
    SureWinner
    PartnerMayHaveWinner
    TrumpWinner
    Loser
End Enum
