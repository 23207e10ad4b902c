''' <summary>
''' Members run from None = 0 to Lead = 7, and BaseSpecificGame.Suit repeats this order.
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
End Enum

Public Enum CardStatus As Byte
    Undefined
    PotentialLoser
    PotentialWinner
    Winner
    SureWinner
End Enum
