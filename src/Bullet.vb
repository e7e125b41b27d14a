Imports Microsoft.Xna.Framework, System.IO
Public Class Bullet
    Public loc As Vector2
    Public vel As Vector2
    Public speed As Single = 20
    Public rot As Single
    Public Inuse As Boolean = False
    Public Owner As Integer = 1
    Sub Phys()
        loc.X += vel.X
        ' Y is subtracted, so a positive vel.Y moves the shot up the screen.
        loc.Y -= vel.Y
        ' The heading follows the velocity, as it was fired: Sin drives X and Cos drives Y.
        rot = Math.Atan2(vel.X, vel.Y)


        ' Leaving the 1280x720 area frees the slot; points on the edge stay in use.
        If (loc.X < 0 Or loc.X > 1280) Or (loc.Y < 0 Or loc.Y > 720) Then
            Inuse = False
        End If

    End Sub
    ''' <summary>
    ''' A player's bullet (Owner 1) hits the enemy at index, or the mothership for -1; an enemy's
    ''' (Owner 0) hits the player. Boxes are centred on target.
    ''' </summary>
    Sub checkfor(ByVal target As Vector2, ByVal index As Integer)
        Dim size As Vector2
        If Owner = 0 Then
            size = New Vector2(18, 20)
        ElseIf index >= 0 Then
            size = New Vector2(25, 19)
        Else
            size = New Vector2(132, 104)
        End If
        If Inuse And Math.Abs(loc.X - target.X) <= size.X / 2 And Math.Abs(loc.Y - target.Y) <= size.Y / 2 Then
            Inuse = False
            If Owner = 0 Then
                PlayerShit.HP -= 5
            ElseIf index >= 0 Then
                Battle.enemies(index).HP -= PlayerShit.Damage
                Battle.enemies(index).hit = 10
            Else
                Battle.MS_HP -= PlayerShit.Damage
            End If
        End If
    End Sub

End Class
