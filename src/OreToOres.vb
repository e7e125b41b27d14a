Public Class OreToOres
    ''' <summary>
    ''' Each character of place adds rr.Next(1, num) / Randomz.GetRandom(7, 11). A num of 0 adds
    ''' nothing. Players get the rounded sum.
    ''' </summary>
    Public Shared Sub Convert(ByVal num As Single, ByVal place As String, ByVal ore As Integer, Optional ByVal notrover As Boolean = False)
        Dim ups As Single = 0
        For r = 0 To place.Length - 1
            Dim rr As New Random(PCInfo.Seed + Asc(New String(place.ToCharArray(r, 1))) + ore)

            If num <> 0 Then
                ups += rr.Next(1, num) / Randomz.GetRandom(7, 11)
            End If
        Next
        Console.WriteLine(num & "-" & ups)
        If notrover Then
            PlayerShit.Ores(ore) += Math.Round(ups, 0)
        Else
            Rover.Ores(ore) += ups
            Rover.OresINT(ore) = Rover.Ores(ore)
        End If

    End Sub
End Class
