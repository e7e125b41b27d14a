''' <summary>
''' Returns a random trade-related word, picked by mapping one roll from Randomz.GetRandom to a
''' fixed word list.
''' </summary>
Public Class Ourti_Speech
    ''' <summary>
    ''' Any roll other than 0 to 4 returns "Swap".
    ''' </summary>
    Shared Function Sellin() As String
        ' Each call draws a new roll, so repeated calls can return different words.
        Select Case Randomz.GetRandom(0, 6)
            Case 0
                Return "Barter"
            Case 1
                Return "Trade"
            Case 2
                Return "Commerce"
            Case 3
                Return "Exchange"
            Case 4
                Return "Transaction"
            Case Else
                Return "Swap"
        End Select
    End Function
End Class
