' Draws the title: a black backdrop, a star field and a scaled sprite that brighten together as
' the shared fade value climbs, plus the game name in gold. Update raises fade by 4 whenever the
' accumulated time passes max. On Enter while MainMenu.slide is negative, HandleInput sets slide
' to -10 and jumps fade straight to 255. The sprite's height on screen follows MainMenu.slide, and
' the name shows only while slide is above -50.
Imports Microsoft.Xna.Framework
Imports Microsoft.Xna.Framework.Graphics
Imports Microsoft.Xna.Framework.Input

Public Class TitleScreen
    Inherits BaseScreen
    Dim AniTime As Double
    Dim max As Integer
    Public Shared fade As Integer = 0
    Dim sters() As Rectangle
    Public Sub New()
        Name = "TitleScreen"
        sters = NewSters(200)
    End Sub
    Public Overrides Sub HandleInput()
        MyBase.HandleInput()
        If Input.KeyPressed(Keys.Enter) And MainMenu.slide < 0 Then
            MainMenu.slide = -10
            fade = 255
        End If
    End Sub
    Public Overrides Sub Update()
        AniTime += GameTime.ElapsedGameTime.TotalMilliseconds
        If AniTime > max Then
            AniTime = 0
            ' max starts at 0 and becomes 1 after the first step, so fade rises by 4 on nearly
            ' every tick. From 0 it passes 255 after 64 steps, and the Color constructor clamps
            ' any value above 255.
            max = 1
            fade += 4
        End If
    End Sub
    Public Overrides Sub Draw()
        SpriteBatch.Begin(SpriteSortMode.BackToFront, BlendState.AlphaBlend, SamplerState.PointClamp, DepthStencilState.Default, RasterizerState.CullNone)
        SpriteBatch.Draw(Textures.Null, New Rectangle(0, 0, GameSize.X, GameSize.Y), Color.Black)
        For i = 0 To sters.Length - 1
            If GetRandom(0, 1000) > 0 Then
                SpriteBatch.Draw(Textures.Null, sters(i), New Rectangle(0, 0, 1, 1), New Color(fade, fade, fade))
            Else
                SpriteBatch.Draw(Textures.Null, sters(i), New Rectangle(0, 0, 1, 1), New Color(fade - 100, fade - 100, fade - 100))
            End If
        Next
        SpriteBatch.Draw(Textures.SS, New Rectangle(GameSize.X / 2 - 195, GameSize.Y / 2 + MainMenu.slide - 80, 450, 310), New Rectangle(127, 236, 45, 31), New Color(fade, fade, fade))
        If MainMenu.slide > -50 Then SpriteBatch.DrawString(Fonts.OCRAEXT, GameVersion.GameName, New Vector2(GameSize.X * 0.8 - (Fonts.OCRAEXT.MeasureString(GameVersion.GameName).X * 1.2), GameSize.Y / 4 - 80), Color.Gold, 0, New Vector2(0, 0), 2.4, SpriteEffects.None, 0)
        SpriteBatch.End()
    End Sub
    Public Overrides Sub Unload()
        MyBase.Unload()
    End Sub

End Class
