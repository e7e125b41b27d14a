''' <summary>
''' Shows a red two-line development warning, then hands off to the title and main menu screens when
''' Enter is pressed or after about five seconds. Both paths add TitleScreen and MainMenu before
''' unloading this screen by the name set in the constructor, so that Name and the UnloadScreen
''' argument must stay identical.
''' </summary>
Public Class Notice
    Inherits BaseScreen

    Sub New()
        Me.Name = "Notice"
        Me.State = ScreenState.Active
    End Sub
    ''' <summary>
    ''' Milliseconds summed from each frame's elapsed game time; set back to zero once it passes
    ''' 5000.
    ''' </summary>
    Private AniTime As Double = 0

    Public Overrides Sub HandleInput()
        If Input.KeyPressed(Microsoft.Xna.Framework.Input.Keys.Enter) Then
            ScreenManager.AddScreen(New TitleScreen)
            ScreenManager.AddScreen(New MainMenu)
            ScreenManager.UnloadScreen("Notice")
        End If
    End Sub
    Public Overrides Sub Update()

        AniTime += Globals.GameTime.ElapsedGameTime.TotalMilliseconds
        If AniTime > 5000 Then
            AniTime = 0
            ScreenManager.AddScreen(New TitleScreen)
            ScreenManager.AddScreen(New MainMenu)
            ScreenManager.UnloadScreen("Notice")
        End If

    End Sub
    Public Overrides Sub Draw()
        Dim sb = Globals.SpriteBatch

        sb.Begin(Microsoft.Xna.Framework.Graphics.SpriteSortMode.Immediate, Microsoft.Xna.Framework.Graphics.BlendState.AlphaBlend, Microsoft.Xna.Framework.Graphics.SamplerState.PointClamp, Microsoft.Xna.Framework.Graphics.DepthStencilState.Default, Microsoft.Xna.Framework.Graphics.RasterizerState.CullNone)


        ' Centres each line by subtracting half its measured width from half the game width; at
        ' 1280 wide, a 400-pixel string starts at x 440.
        sb.DrawString(Fonts.OCRAEXT, "NOTICE!", New Microsoft.Xna.Framework.Vector2(Globals.GameSize.X / 2 - Fonts.OCRAEXT.MeasureString("NOTICE!").X / 2, 250), New Microsoft.Xna.Framework.Color(200, 0, 0))
        sb.DrawString(Fonts.OCRAEXT, "This game is in development and does not reflect the final product!", New Microsoft.Xna.Framework.Vector2(Globals.GameSize.X / 2 - Fonts.OCRAEXT.MeasureString("This game is in development and does not reflect the final product!").X / 2, 300), New Microsoft.Xna.Framework.Color(200, 0, 0))
        sb.End()

    End Sub

End Class
