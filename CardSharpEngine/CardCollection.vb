''' <summary>
''' Keeps an ordered, typed list of PlayingCard objects on top of CollectionBase, used for hands and
''' for the undealt stock. Lookups by object use reference identity, while lookups by string compare
''' short names. Pattern and MatchPattern read one suit's cards in the order they were added.
''' </summary>
Public Class CardCollection
    Inherits CollectionBase

    Public Sub Add(ByVal card As PlayingCard)
        Me.List.Add(card)
    End Sub

    Public Sub Insert(ByVal index As Integer, ByVal card As PlayingCard)
        Me.List.Insert(index, card)
    End Sub

    Public Sub Remove(ByVal index As Integer)
        ' Out-of-range indexes are ignored rather than raising an error.
        If index >= 0 And index < Me.List.Count Then
            Me.List.RemoveAt(index)
        End If
    End Sub

    Public Sub RemoveCard(ByVal card As PlayingCard)
        ' Removes only that same object, not another card with the same name.
        If Me.Have(card) Then
            Me.List.Remove(card)
        End If
    End Sub
    Public Sub RemoveLast()
        ' Does nothing on an empty list.
        If Me.List.Count = 0 Then
            Exit Sub
        Else
            Me.List.RemoveAt(Me.List.Count - 1)
        End If
    End Sub

    Public ReadOnly Property Last() As PlayingCard
        Get
            If Me.List.Count = 0 Then
                Return Nothing
            Else
                Return CType(Me.List(Me.List.Count - 1), PlayingCard)
            End If
        End Get
    End Property
    Public Default ReadOnly Property Item(ByVal Index As Integer) As PlayingCard
        Get
            Return CType(Me.List(Index), PlayingCard)
        End Get
    End Property
    ''' <summary>
    ''' Returns the first card whose short name matches, or Nothing if none does.
    ''' </summary>
    Public Default ReadOnly Property Item(ByVal name As String) As PlayingCard
        Get
            Dim card As PlayingCard
            For Each card In Me.List
                If card.Name = name Then
                    Return card
                End If
            Next
            Return Nothing
        End Get
    End Property
    Public Function Have(ByVal card As PlayingCard) As Boolean
        Dim CD As PlayingCard

        For Each CD In Me.List
            If CD Is card Then Return True
        Next
        Return False
    End Function



    Public Function Have(ByVal cardName As String) As Boolean
        Dim CD As PlayingCard

        For Each CD In Me.List
            If CD.Name = cardName Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Walks the suit's cards in list order, writing J, Q, K or A as itself and any other face as
    ''' "x". A hand holding AS, 7S, 10S and QS in that order gives "AxxQ".
    ''' </summary>
    Public Function Pattern(ByVal suit As Suit) As String
        Dim card As PlayingCard
        Pattern = ""
        For Each card In Me.List
            If card.Suit = suit Then
                If "JQKA".IndexOf(card.Face) >= 0 Then
                    Pattern = Pattern & card.Face
                Else
                    Pattern = Pattern & "x"
                End If
            End If
        Next

    End Function

    ''' <summary>
    ''' Matches pat as an in-order subsequence of the suit's cards: a card equal to the next pattern
    ''' character consumes it, "x" consumes any card, and other cards are skipped. With pat "AK" and
    ''' spades AS, 5S, KS, the AS consumes "A", the 5S is skipped and the KS ends the pattern,
    ''' giving True.
    ''' </summary>
    Public Function MatchPattern(ByVal pat As String, ByVal suit As Suit) As Boolean
        Dim card As PlayingCard
        Dim matches As Boolean
        For Each card In Me.List
            If card.Suit = suit Then
                If pat.Substring(0, 1) = "x" Then
                    matches = True
                Else
                    ' Compares FaceChar, so a ten must be written "T" in the pattern.
                    matches = CStr(card.FaceChar) = pat.Substring(0, 1)
                End If
                If matches Then
                    If pat.Length = 1 Then
                        Return True
                    Else
                        pat = pat.Substring(1)
                    End If
                End If
            End If
        Next

        ' Reached when the suit's cards run out before the pattern does.
        Return False
    End Function

End Class
