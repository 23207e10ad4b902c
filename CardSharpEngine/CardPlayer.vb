Public Class CardPlayer
    Public Id As String
    Public Human As Boolean
    Public Score As Short
    Public ScoreThisHand As Short
    Public ScoreOther As Short
    Public TricksWon As Short

    Public CardsInHand As New CardCollection
    Public CardsDealt As New CardCollection
    Public CardsWon As New CardCollection

    Public CardThisTrick As PlayingCard

    Public ExposeCards As Boolean

    Public CardPosX, CardPosY As Short
    Public PlayPosX, PlayPosY As Short
    Public CardOffset As Short
    Public PicPosX, PicPosY As Short
    Public Avatar As String, SkillLevel As Short

    Public Bid As New Collection
    Public Partner As Short
    Public Position As String
    Public Tag As String = ""
    Public ScoreHistory As New Collection

    Public UIObj, UICaption, UISpeechBox As Object

    ''' <summary>
    ''' Joins the names of dealt cards in collection order with commas and trims the last comma, so
    ''' two cards named X and Y give "X,Y". With no cards the If is skipped and the function returns
    ''' Nothing, not an empty string.
    ''' </summary>
    Public Function GetCardsDealt() As String

        Dim card As PlayingCard
        Dim s As String = ""
        For Each card In CardsDealt
            s = s & card.Name & ","
        Next

        If s.Length Then Return Left(s, s.Length - 1)

    End Function

    ''' <summary>
    ''' Matches by reference with Is, so only the very object held in CardsInHand counts, not
    ''' another card with the same name.
    ''' </summary>
    Public Function IsMyCard(ByVal Card As PlayingCard) As Boolean

        Dim bHaveCard As Boolean = False
        For Each t As PlayingCard In CardsInHand
            If t Is Card Then
                bHaveCard = True
                Exit For
            End If
        Next

        Return bHaveCard

    End Function

    Public Function LastBid() As String

        ' Bid is a 1-based Collection, so Bid(Bid.Count) is the bid added most recently.
        If Bid.Count > 0 Then
            Return CStr(Bid(Bid.Count))
        Else
            Return ""
        End If

    End Function

End Class
