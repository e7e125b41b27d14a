' Holds a missile's position, direction, rotation and state flags, plus an array of Rocks objects.
Imports Microsoft.Xna.Framework.Graphics, Microsoft.Xna.Framework, System.Random
Public Class Missile
    Public loc As Point
    Public goin As Boolean
    Public rocks() As Rocks
    Public hitBody As Integer
    Public ready As Boolean
    Public dir As Point
    Public rot As Single
    Sub init()
        ' The rocks array must already be sized before init is called; init fills every slot with
        ' a new Rocks.
        For i As Integer = 0 To rocks.Length - 1
            rocks(i) = New Rocks
        Next
    End Sub

End Class
