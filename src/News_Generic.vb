''' <summary>
''' Picks one of six canned headlines using a random roll. Case Else returns the last headline for
''' any roll outside 0 to 4, so the result is always a headline.
''' </summary>
Public Class News_Generic
    Shared Function TradeCentre() As String
        Select Case Randomz.GetRandom(0, 6)
            Case 0
                Return "Strange activity spotted in a nearby star system. Scientists are investigating the source carefully but believe it is a malfunction in the equipment."
            Case 1
                Return "Plans for more interstellar Space Stations are being finalized for construction."
            Case 2
                Return "A new virus outbreak is causing fear across the world as the World Health Organization struggles to quarantine it."
            Case 3
                Return "Global Warming concerns drive desire for space exploration to find Earth-like planets."
            Case 4
                Return "New Theoretical Power source could lead to 'Sci-fi' like warp drives for faster interstellar travel and possibly intergalactical travel."
            Case Else
                Return "Pokemon Go updates the pokedex to contain Pokemon from generation 2."
        End Select
    End Function
End Class
