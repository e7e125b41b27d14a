' Outro screen that reverses the entry animation: the ship starts at x 530 inside the rotating
' rings and flies right over the starfield, then Galaxy_Map replaces this screen. Update moves the
' ship and turns the rings on a short timer, and Draw renders the fields it leaves. Enter skips
' straight to the same hand-over.
Imports System
Imports Microsoft.Xna.Framework
Imports Microsoft.Xna.Framework.Audio
Imports Microsoft.Xna.Framework.Content
Imports Microsoft.Xna.Framework.GamerServices
Imports Microsoft.Xna.Framework.Graphics
Imports Microsoft.Xna.Framework.Input
Imports Microsoft.Xna.Framework.Net
Imports Microsoft.Xna.Framework.Storage

Public Class Exitin
    Inherits BaseScreen

    Private AniTime As Double
    Private rot As Single
    ''' <summary>
    ''' Ship x, rising 3 per animation step from 530.
    ''' </summary>
    Private pos As Integer
    Private amination As Integer
    Private sters() As Rectangle

    Public Sub New()
        Name = "Exitin"
        State = ScreenState.Active
        sters = NewSters(200)
        pos = 530
    End Sub

    Public Overrides Sub HandleInput()
        If Input.KeyPressed(Microsoft.Xna.Framework.Input.Keys.Enter) Then
            ScreenManager.AddScreen(New Galaxy_Map)
            ScreenManager.UnloadScreen("Exitin")
        End If
    End Sub

    Public Overrides Sub Update()
        AniTime += Globals.GameTime.ElapsedGameTime.TotalMilliseconds
        ' AniTime is zeroed rather than reduced, so at most one step runs per Update however long
        ' the frame was.
        If AniTime > 2 Then
            AniTime = 0
            rot += 0.1
            pos += 3
            amination += 1
            If amination > 20 Then amination = 0
            ' From 530, x passes 1300 after 257 steps (1301), leaving the ship off the right edge
            ' when the screen switches.
            If pos > 1300 Then
                amination = -1
                pos = 1300
                ScreenManager.AddScreen(New Galaxy_Map)
                ScreenManager.UnloadScreen("Exitin")
            End If
        End If
    End Sub

    Public Overrides Sub Draw()
        Globals.SpriteBatch.Begin(SpriteSortMode.Immediate, BlendState.AlphaBlend, SamplerState.PointClamp, DepthStencilState.Default, RasterizerState.CullNone)

        For c = 0 To sters.Length - 1
            If Randomz.GetRandom(0, 1000) > 0 Then
                Globals.SpriteBatch.Draw(Textures.Null, sters(c), New Rectangle(0, 0, 1, 1), Color.White)
            Else
                Globals.SpriteBatch.Draw(Textures.Null, sters(c), New Rectangle(0, 0, 1, 1), Color.DarkGray)
            End If
        Next

        If amination > 5 Then
            ' No flip here, so the ship faces right; source rows 275 and 294 are the two frames
            ' chosen by amination.
            Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos, 350, 21, 18), New Rectangle(198, 275, 21, 18), Color.White)
        Else
            Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos, 350, 21, 18), New Rectangle(198, 294, 21, 18), Color.White)
        End If


        ' Same seven concentric rings as on entry; in Immediate mode each later, larger, lighter
        ' ring is drawn over the earlier ones.
        For c = 1 To 7
            Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(440, 350, 260 + (c - 1) * 10, 260 + (c - 1) * 10), New Rectangle(129, 428, 57, 57), New Color((c - 1) * 40, (c - 1) * 40, (c - 1) * 40), rot / c, New Vector2(28.5, 28.5), SpriteEffects.None, 0.0F)
        Next

        Globals.SpriteBatch.End()
    End Sub

End Class
