Imports Microsoft.Xna.Framework

Partial Public Class Atoms
    ''' <summary>
    ''' Puts a new live body in slot i at a random place of the 1280x720 field.
    ''' </summary>
    Public Shared Sub Regen(ByVal i As Integer)
        Dim b As New Pluxars
        b.Index = i
        b.Size = GetRandom(1, 10)
        b.LouX = GetRandom(11, 1270)
        b.Louy = GetRandom(1, 700)
        b.Location = New Point(b.LouX, b.Louy)
        b.Colour = New Color(GetRandom(80, 256), GetRandom(80, 256), GetRandom(80, 256))
        Bodies(i) = b
    End Sub
End Class
