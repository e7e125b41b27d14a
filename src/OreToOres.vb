''' <summary>
''' For each character of place, a Random seeded from PCInfo.Seed, that character's code and ore
''' draws from 1 up to num, divided by Randomz.GetRandom(7, 11). The sum goes to PlayerShit.Ores or
''' Rover.Ores.
''' </summary>
Public Class OreToOres
    Public Shared Sub Convert(ByVal num As Single, ByVal place As String, ByVal ore As Integer, Optional ByVal notrover As Boolean = False)
        Dim amount As Single = 0
        For r = 0 To place.Length - 1
            Dim rr As New Random(PCInfo.Seed + Asc(place(r)) + ore)

            If num <> 0 Then
                amount += rr.Next(1, num) / Randomz.GetRandom(7, 11)
            End If
        Next
        Console.WriteLine(num & "-" & amount)
        If notrover Then
            PlayerShit.Ores(ore) += Math.Round(amount, 0)
        Else
            Rover.Ores(ore) += amount
            Rover.OresINT(ore) = Rover.Ores(ore)
        End If

    End Sub
End Class
