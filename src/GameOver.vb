' Game-over screen that fades a black veil and a large red message in over a white field, then
' returns to the title. Update raises fade by one on a timer; once fade passes 300 it calls
' KillAll, PlayerShit.Reset, opens TitleScreen and MainMenu and unloads itself. Input is ignored.
Imports System
Imports Microsoft.Xna.Framework
Imports Microsoft.Xna.Framework.Audio
Imports Microsoft.Xna.Framework.Content
Imports Microsoft.Xna.Framework.GamerServices
Imports Microsoft.Xna.Framework.Graphics
Imports Microsoft.Xna.Framework.Input
Imports Microsoft.Xna.Framework.Net
Imports Microsoft.Xna.Framework.Storage


Public Class GameOver
    Inherits BaseScreen


    Public Sub New()
        Name = "Game Over"
        State = ScreenState.Active
    End Sub

    Private AniTime As Double = 0
    Private fade As Integer = 0

    Public Overrides Sub HandleInput()

    End Sub

    Public Overrides Sub Update()
        AniTime += Globals.GameTime.ElapsedGameTime.TotalMilliseconds
        ' A step needs more than 20 ms; at 60 frames a second that is every second frame, so the
        ' 301 steps take about ten seconds.
        If AniTime > 20 Then
            AniTime = 0
            fade += 1
            If fade > 300 Then
                ScreenManager.KillAll("Game Over")
                PlayerShit.Reset()
                ScreenManager.AddScreen(New TitleScreen)
                ScreenManager.AddScreen(New MainMenu)
                ScreenManager.UnloadScreen("Game Over")
            End If
        End If
    End Sub

    Public Overrides Sub Draw()
        Globals.SpriteBatch.Begin(SpriteSortMode.Immediate, BlendState.AlphaBlend, SamplerState.PointClamp, DepthStencilState.Default, RasterizerState.CullNone)

        Globals.SpriteBatch.Draw(Textures.Null, New Rectangle(0, 0, 1280, 720), Color.White)

        ' XNA clamps colour components to 0-255, so the veil turns fully opaque at fade 255 and
        ' stays so for the last steps.
        Globals.SpriteBatch.Draw(Textures.Null, New Rectangle(0, 0, 1280, 720), New Color(0, 0, 0, fade))

        ' Scale 5 enlarges the 16-point font; the text alpha follows the same fade.
        Globals.SpriteBatch.DrawString(Fonts.Arial_16, "Game Over!", New Vector2(430, 300), New Color(255, 0, 0, fade), 0.0F, New Vector2(), 5, SpriteEffects.None, 0.0F)

        Globals.SpriteBatch.End()
    End Sub

End Class
