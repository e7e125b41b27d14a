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
        rot = Math.Atan2(loc.Y, loc.X)


        ' Leaving the 1280x720 area frees the slot; points on the edge stay in use.
        If (loc.X < 0 Or loc.X > 1280) Or (loc.Y < 0 Or loc.Y > 720) Then
            Inuse = False
        End If

    End Sub

End Class
