Friend Class Trick
    Const MAXPLAYERS As Short = 4
    ''' <summary>
    ''' Slots run 0 to MAXPLAYERS, and LastSuitLed indexes Cards by player number.
    ''' </summary>
    Public Cards(MAXPLAYERS) As PlayingCard
    Public winner As Short
    Public LeadPlayer As Short
    Public Score(MAXPLAYERS) As Short
End Class
