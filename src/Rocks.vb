' A particle that moves by its velocity each frame and shrinks by decay.
Imports Microsoft.Xna.Framework
Public Class Rocks
    Public loc As Point
    Public vel As Vector2
    Public size As Vector2
    Public decay As Double
    Sub AI()
        loc.X += vel.X
        loc.Y += vel.Y
        ' Shrinking stops once a size is no longer positive, so it can end up to one decay below
        ' zero.
        If size.X > 0 Then
            size.X -= decay
        End If
        If size.Y > 0 Then
            size.Y -= decay
        End If
    End Sub
End Class
