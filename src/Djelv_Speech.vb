''' <summary>
''' Picks one of six fixed trade greetings from Randomz.GetRandom(0, 6). Results 0 to 4 each return
''' their own line, and any other result falls to Case Else and returns the silver line.
''' </summary>
Public Class Djelv_Speech

    Public Shared Function Sellin() As String
        Select Case Randomz.GetRandom(0, 6)
            Case 0
                Return "What are looking to trade?"
            Case 1
                Return "Want to trade with?"
            Case 2
                Return "Show what have found that is interesting."
            Case 3
                Return "Have many trades to show."
            Case 4
                Return "Browse trades."
            Case Else
                Return "Silver is very useful to people."
        End Select
    End Function

End Class
