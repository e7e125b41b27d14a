' Intro screen that flies a small ship leftward across a starfield into a set of rotating rings,
' then hands over to TC_Main. Update advances the ship position, ring rotation and a frame counter
' on a short timer, and Draw renders from those fields. Pressing Enter, or the ship dropping below
' x 540, both add TC_Main and unload this screen by its name.
Imports System
Imports Microsoft.Xna.Framework
Imports Microsoft.Xna.Framework.Audio
Imports Microsoft.Xna.Framework.Content
Imports Microsoft.Xna.Framework.GamerServices
Imports Microsoft.Xna.Framework.Graphics
Imports Microsoft.Xna.Framework.Input
Imports Microsoft.Xna.Framework.Net
Imports Microsoft.Xna.Framework.Storage

Public Class Enter
    Inherits BaseScreen

    ''' <summary>
    ''' Milliseconds gathered since the last animation step; a step runs once this passes 2, and any
    ''' remainder is dropped.
    ''' </summary>
    Private AniTime As Double
    Private rot As Single
    Private pos As Integer
    ''' <summary>
    ''' Counts 0 to 20 and wraps; Draw picks one ship frame above 5 and the other otherwise, so the
    ''' sprite alternates.
    ''' </summary>
    Private amination As Integer
    Private sters() As Rectangle

    Public Sub New()
        Name = "Enter"
        State = ScreenState.Active
        sters = NewSters(200)
        ' Start the ship at x 1300, past the right edge of the 1280-wide area.
        pos = 1300
    End Sub

    Public Overrides Sub HandleInput()
        If Input.KeyPressed(Microsoft.Xna.Framework.Input.Keys.Enter) Then
            ScreenManager.AddScreen(New TC_Main)
            ScreenManager.UnloadScreen("Enter")
        End If
    End Sub

    Public Overrides Sub Update()
        AniTime += Globals.GameTime.ElapsedGameTime.TotalMilliseconds
        If AniTime > 2 Then
            AniTime = 0
            rot += 0.1
            pos -= 3
            amination += 1
            If amination > 20 Then amination = 0
            ' Moving 3 per step from 1300, x first drops under 540 after 254 steps (538), which
            ' ends the intro.
            If pos < 540 Then
                amination = -1
                pos = 530
                ScreenManager.AddScreen(New TC_Main)
                ScreenManager.UnloadScreen("Enter")
            End If
        End If
    End Sub

    Public Overrides Sub Draw()
        Globals.SpriteBatch.Begin(SpriteSortMode.Immediate, BlendState.AlphaBlend, SamplerState.PointClamp, DepthStencilState.Default, RasterizerState.CullNone)

        For c = 0 To sters.Length - 1
            ' A star is drawn dark gray only when GetRandom returns 0 or less, so stars flicker on
            ' rare frames.
            If Randomz.GetRandom(0, 1000) > 0 Then
                Globals.SpriteBatch.Draw(Textures.Null, sters(c), New Rectangle(0, 0, 1, 1), Color.White)
            Else
                Globals.SpriteBatch.Draw(Textures.Null, sters(c), New Rectangle(0, 0, 1, 1), Color.DarkGray)
            End If
        Next

        If amination > 5 Then
            ' Flipped so the ship faces left, its direction of travel.
            Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos, 350, 21, 18), New Rectangle(198, 275, 21, 18), Color.White, 0.0F, New Vector2(0, 0), SpriteEffects.FlipHorizontally, 0.0F)
        Else
            Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos, 350, 21, 18), New Rectangle(198, 294, 21, 18), Color.White, 0.0F, New Vector2(0, 0), SpriteEffects.FlipHorizontally, 0.0F)
        End If

        ' Seven ring sprites share the centre (440,350), because the origin 28.5 is the middle of
        ' the 57-pixel source; ring c is 250+10c wide, gray level 40(c-1), and turns at rot/c, so
        ' c=1 is the smallest, darkest and fastest.
        For c = 1 To 7
            Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(440, 350, 260 + (c - 1) * 10, 260 + (c - 1) * 10), New Rectangle(129, 428, 57, 57), New Color((c - 1) * 40, (c - 1) * 40, (c - 1) * 40), rot / c, New Vector2(28.5, 28.5), SpriteEffects.None, 0.0F)
        Next

        Globals.SpriteBatch.End()
    End Sub

End Class
