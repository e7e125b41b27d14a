' Shows a full-screen controls reference, drawing sprite-sheet icons beside text labels, and lets
' the arrow or WASD keys pan the whole layout. HandleInput changes a single offset that Draw adds
' to every icon and label position, so everything moves as one block. Escape clears
' PlayerShit.HALP, asks ScreenManager to resume the other screens and unloads this screen by its
' Name.
Imports Microsoft.Xna.Framework
Imports Microsoft.Xna.Framework.Graphics
Imports Microsoft.Xna.Framework.Input

Public Class HELP
    Inherits BaseScreen
    Dim AniTime As Double
    ''' <summary>
    ''' Pixel shift added to every drawn element except the background; it starts at 0,0 and has no
    ''' bounds, so the layout can be panned fully off screen.
    ''' </summary>
    Dim offset As Point
    Public Sub New()
        ' HandleInput unloads this screen by the string "HELP", so the two must stay equal.
        Name = "HELP"
    End Sub
    Overrides Sub HandleInput()
        If Input.KeyPressed(Keys.Escape) Then
            PlayerShit.HALP = False
            ScreenManager.ResumeAll()
            ScreenManager.UnloadScreen("HELP")
        End If
        ' KeyDown rather than KeyPressed, so holding a key moves the layout one pixel per update;
        ' holding opposite keys together cancels out.
        If Input.KeyDown(Keys.W) Or Input.KeyDown(Keys.Up) Then
            offset.Y -= 1
        End If
        If Input.KeyDown(Keys.A) Or Input.KeyDown(Keys.Left) Then
            offset.X -= 1
        End If
        If Input.KeyDown(Keys.S) Or Input.KeyDown(Keys.Down) Then
            offset.Y += 1
        End If
        If Input.KeyDown(Keys.D) Or Input.KeyDown(Keys.Right) Then
            offset.X += 1
        End If
        ' KeyPressed fires only on the first frame of a hold, so each press of M prints the offset
        ' once, and only while debug is on.
        If Input.KeyPressed(Keys.M) And Debug.Enabled Then
            Console.WriteLine(offset)
        End If
    End Sub
    Overrides Sub Draw()
        Globals.SpriteBatch.Begin(SpriteSortMode.Immediate, BlendState.AlphaBlend, SamplerState.PointClamp, _
                              DepthStencilState.Default, RasterizerState.CullNone)
        ' Covers the whole 1280 by 720 target that Game1 draws into; it takes no offset, so
        ' panning leaves the background in place.
        Globals.SpriteBatch.Draw(Textures.Null, New Rectangle(0, 0, 1280, 720), Color.CornflowerBlue)

        ' Each 9 by 9 sheet cell is scaled to 40 by 40, and PointClamp keeps the enlarged pixels
        ' sharp; cells sit 45 pixels apart, a 40 pixel icon plus a 5 pixel gap, in two groups of
        ' four.
        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(45 + offset.X, 0 + offset.Y, 40, 40), New Rectangle(221, 113, 9, 9), Color.White)
        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(0 + offset.X, 45 + offset.Y, 40, 40), New Rectangle(221, 123, 9, 9), Color.White)
        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(45 + offset.X, 45 + offset.Y, 40, 40), New Rectangle(231, 123, 9, 9), Color.White)
        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(90 + offset.X, 45 + offset.Y, 40, 40), New Rectangle(231, 113, 9, 9), Color.White)

        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(195 + offset.X, 0 + offset.Y, 40, 40), New Rectangle(241, 133, 9, 9), Color.White)
        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(150 + offset.X, 45 + offset.Y, 40, 40), New Rectangle(221, 143, 9, 9), Color.White)
        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(195 + offset.X, 45 + offset.Y, 40, 40), New Rectangle(241, 143, 9, 9), Color.White)
        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(240 + offset.X, 45 + offset.Y, 40, 40), New Rectangle(231, 143, 9, 9), Color.White)
        ' The run of spaces puts "or" at x 132, between the first group (x 0 to 130) and the
        ' second (from x 150).
        Globals.SpriteBatch.DrawString(Fonts.TNR, "or                                  Moving Around, Navigating Menus", _
                                       New Vector2(132 + offset.X, 40 + offset.Y), Color.Black)

        ' Wider cells keep their shape when scaled: 17 by 9 becomes 76 by 40 (17 x 40 / 9 is about
        ' 75.6) and 15 by 9 becomes 67 by 40; each row steps 45 pixels down, with its label 10
        ' pixels lower at x 90.
        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(0 + offset.X, 100 + offset.Y, 76, 40), _
                                 New Rectangle(233, 63, 17, 9), Color.White)
        Globals.SpriteBatch.DrawString(Fonts.TNR, "Selecting Menu Items and Buying", _
                                       New Vector2(90 + offset.X, 110 + offset.Y), Color.Black)
        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(0 + offset.X, 145 + offset.Y, 67, 40), _
                                 New Rectangle(235, 73, 15, 9), Color.White)
        Globals.SpriteBatch.DrawString(Fonts.TNR, "Leaving Areas and Closing Some Menus", _
                                       New Vector2(90 + offset.X, 155 + offset.Y), Color.Black)
        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(0 + offset.X, 190 + offset.Y, 67, 40), _
                                 New Rectangle(221, 133, 15, 9), Color.White)
        Globals.SpriteBatch.DrawString(Fonts.TNR, "Turns On or Off Auto-Cling", _
                                       New Vector2(90 + offset.X, 200 + offset.Y), Color.Black)
        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(0 + offset.X, 235 + offset.Y, 40, 40), _
                                 New Rectangle(241, 113, 9, 9), Color.White)
        Globals.SpriteBatch.DrawString(Fonts.TNR, "Opens Inventory in some areas", _
                                       New Vector2(90 + offset.X, 245 + offset.Y), Color.Black)
        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(0 + offset.X, 280 + offset.Y, 76, 40), _
                                 New Rectangle(233, 153, 17, 9), Color.White)
        Globals.SpriteBatch.DrawString(Fonts.TNR, "Selling Items", _
                                       New Vector2(90 + offset.X, 290 + offset.Y), Color.Black)
        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(0 + offset.X, 325 + offset.Y, 40, 40), _
                                 New Rectangle(241, 123, 9, 9), Color.White)
        Globals.SpriteBatch.DrawString(Fonts.TNR, "Shooting Missiles or Bullets", _
                                       New Vector2(90 + offset.X, 335 + offset.Y), Color.Black)

        Globals.SpriteBatch.End()
    End Sub
End Class
