' An enemy ship that wanders, shoots at the player and tracks its own death. Each Fight call may
' change its turn, may fire one shot from its own bullet pool, and moves each live shot while
' testing it against Battle.pos. It also counts down the hit flash and, once HP reaches zero,
' retires itself, clears its shots and lowers Battle.survivors. Hitbox tests its offset position
' against a fixed 60-pixel square.
Imports System.IO, Microsoft.Xna.Framework, Microsoft.Xna.Framework.Graphics
Public Class Dortero_AI
    Public location As Vector2
    Public velocity As Vector2
    Public HP As Single
    Public Strength As Integer
    Public goal As Vector2
    Public speed As Single = 0.1
    Public rotation As Single
    Dim range As Integer = 5
    Public Bullets(10) As Bullet
    Public hit As Integer = 0
    ''' <summary>
    ''' Counts frames until the next turn roll. On the frame it reaches zero, the timer and turnRoll
    ''' are both re-rolled, and no turn is applied on that frame.
    ''' </summary>
    Dim turnTimer As Integer = 20
    ''' <summary>
    ''' A roll of 0 to 25 turns by +0.05 per frame, and 26 to 50 turns by -0.05. Any other roll
    ''' holds the heading steady.
    ''' </summary>
    Dim turnRoll As Integer = 0
    Public alive As Boolean = True
    ''' <summary>
    ''' Fills Bullets with idle enemy shots (Owner 0: they hit the player).
    ''' </summary>
    Sub New()
        For i As Integer = 0 To Bullets.Length - 1
            Bullets(i) = New Bullet With {.Owner = 0}
        Next
    End Sub
    Sub Fight()
        turnTimer -= 1
        If turnTimer = 0 Then
            turnTimer = Randomz.GetRandom(15, 40)
            turnRoll = Randomz.GetRandom(0, 100)
        Else
            Select Case turnRoll
                Case 0 To 25
                    rotation += 0.05
                Case 26 To 50
                    rotation -= 0.05
                Case Else

            End Select
        End If

        ' Fires only on calls where the roll comes out below 1.
        If Randomz.GetRandom(0, 100) < 1 Then
            ' Uses the first idle bullet. If all eleven are in flight, no shot is fired.
            For i As Integer = 0 To Bullets.Length - 1
                If Bullets(i).Inuse = False Then
                    Bullets(i).Inuse = True
                    Bullets(i).loc = location
                    Bullets(i).rot = rotation
                    ' The shot moves at speed 2 along the heading. For example, rotation 0 gives
                    ' vel (0, 2); Phys subtracts vel.Y, so the shot travels up the screen.
                    Bullets(i).vel.X = Math.Sin(Bullets(i).rot) * 2
                    Bullets(i).vel.Y = Math.Cos(Bullets(i).rot) * 2
                    Exit For
                End If
            Next
        End If
        For i As Integer = 0 To Bullets.Length - 1
            If alive Then
                If Bullets(i).Inuse Then
                    Bullets(i).Phys()
                    ' Owner 0 picks the player-sized box in checkfor, so this index has no effect.
                    Bullets(i).checkfor(Battle.pos, 0)
                End If
            End If
        Next
        ' Set to 10 when a player shot lands, then counts down one per frame.
        If hit > 0 Then
            hit -= 1
        End If
        If HP <= 0 Then
            alive = False
            For i As Integer = 0 To Bullets.Length - 1
                Bullets(i).Inuse = False
            Next
            Battle.survivors -= 1
            hit = 0
        End If
    End Sub
    Function Hitbox() As Boolean
        ' The position shifted by StarModule.offset must lie strictly between 610 and 670 on X and
        ' between 330 and 390 on Y.
        If (location.X + StarModule.offset.X < 610 + 60) And (location.X + StarModule.offset.X > 610) Then
            If (location.Y + StarModule.offset.Y < 330 + 60) And (location.Y + StarModule.offset.Y > 330) Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
End Class
