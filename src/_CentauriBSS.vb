' Draws one frame of a star-system map: a panned and scaled sun with a glow whose strength follows
' brightness, the bodies held in DataBase.CB_SunSS, the player ship fixed at screen centre with a
' thruster sprite for its heading, and a HUD with a minimap, a nearest-body prompt, an HP bar and
' the auto-cling state. Every sprite is cut from Textures.SS or Textures.Null. Everything is drawn
' in one immediate-mode SpriteBatch pass, so later calls paint over earlier ones. Draw only reads
' the class's fields and the database entries and assigns none of them, so their values must
' already be set when it runs.
Imports Microsoft.Xna.Framework
Imports Microsoft.Xna.Framework.Graphics

Public Class αCentauriBSS : Inherits BaseScreen
    Dim AniTime As Double
    Dim limit As Integer
    ''' <summary>
    ''' Multiplies the sun's 50-pixel square. At scale 2 the sun is 100 pixels wide and its corner
    ''' moves back by 50, so it stays centred on (640, 360) plus offset.
    ''' </summary>
    Public Shared scale As Integer
    ''' <summary>
    ''' Pans the sun away from the fixed screen point (640, 360). Being Shared, it is one value for
    ''' all instances of the screen.
    ''' </summary>
    Public Shared offset As Point
    Public Shared offsetRAW As Point
    Dim paused As Boolean
    Dim mt As Integer
    Dim autoCling As Boolean
    Public Shared freeze As Boolean
    Dim blazin As Boolean
    ''' <summary>
    ''' Draw treats 0 as up, 1 as right, 2 as down and 3 as left. Any other value draws no thruster
    ''' at all.
    ''' </summary>
    Dim dir As Integer
    Dim vvel, hvel As Single
    Public Shared scene As Boolean
    ''' <summary>
    ''' Number of entries cut from the end of CB_SunSS in the body loop. At 0 the loop runs from
    ''' index 1 to the last entry.
    ''' </summary>
    Public Shared limiter As Integer
    ''' <summary>
    ''' Above 10 selects the first thruster frame and 10 or below the second, so a counter running
    ''' through that range makes the flame flicker.
    ''' </summary>
    Dim aminate As Integer
    Dim Prompt As Integer
    ''' <summary>
    ''' Added to the source X of the ten named bodies, so one value shifts them all to another
    ''' column of the sheet.
    ''' </summary>
    Dim slide As Integer
    ''' <summary>
    ''' Draw paints HP + 1 bar segments and derives the bar colour from this value.
    ''' </summary>
    Dim HP As Integer
    ''' <summary>
    ''' Draw reads only X, which tints the glow and sets its alpha.
    ''' </summary>
    Dim brightness As Point
    Public Overrides Sub Draw()
        ' Immediate sort mode emits each draw in call order. The glow-over-sun, the framed prompt
        ' box and the cap over the HP bar all depend on that order. PointClamp keeps scaled pixel
        ' art sharp.
        Globals.SpriteBatch.Begin(sortMode:=SpriteSortMode.Immediate, blendState:=BlendState.AlphaBlend, samplerState:=SamplerState.PointClamp, depthStencilState:=DepthStencilState.Default, rasterizerState:=RasterizerState.CullNone)
        'Sun
        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(offset.X + 640 - 25 * scale, offset.Y + 360 - 25 * scale, 50 * scale, 50 * scale), New Rectangle(32, 30, 31, 31), Color.Yellow)
        ' The Double result is rounded into an Integer. The glow alpha turns positive only above
        ' about brightness.X = 183. At 200 it gives 200^1.2 ≈ 577, minus 517, which is about 60,
        ' so the glow stays faint until brightness is near the top of its range.
        Dim glowAlpha As Integer = brightness.X ^ 1.2 - 517
        ' The glow uses the same square as the sun and is drawn after it, so it sits on top,
        ' tinted grey by brightness.X and faded by glowAlpha.
        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(offset.X + 640 - 25 * scale, offset.Y + 360 - 25 * scale, 50 * scale, 50 * scale), New Rectangle(192, 333, 62, 62), New Color(brightness.X, brightness.X, brightness.X, glowAlpha))
        ' Starts at 1 because index 0, the sun, was drawn above. Each entry supplies its own
        ' position, size, rotation and origin, so this loop does no layout.
        For i = 1 To DataBase.CB_SunSS.Length - 1 - limiter
            If DataBase.CB_SunSS(i).Drawable Then
                ' Shifts the index so entries 1 to 10 map to cases 0 to 9. Each of those has a
                ' fixed sprite-sheet cell plus slide.
                Select Case i - 1
                    Case 0 'Mercury/lv1
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_SunSS(i).Drawpt.X, DataBase.CB_SunSS(i).Drawpt.Y, DataBase.CB_SunSS(i).DrawSz.X, DataBase.CB_SunSS(i).DrawSz.Y), New Rectangle(64 + slide, 30, 31, 31), Color.White, DataBase.CB_SunSS(i).Rotation, DataBase.CB_SunSS(i).RotDr, SpriteEffects.None, 0.0F)
                    Case 1 'Venus/lv2
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_SunSS(i).Drawpt.X, DataBase.CB_SunSS(i).Drawpt.Y, DataBase.CB_SunSS(i).DrawSz.X, DataBase.CB_SunSS(i).DrawSz.Y), New Rectangle(95 + slide, 30, 31, 31), Color.White, DataBase.CB_SunSS(i).Rotation, DataBase.CB_SunSS(i).RotDr, SpriteEffects.None, 0.0F)
                    Case 2 'Sputnick
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_SunSS(i).Drawpt.X, DataBase.CB_SunSS(i).Drawpt.Y, DataBase.CB_SunSS(i).DrawSz.X, DataBase.CB_SunSS(i).DrawSz.Y), New Rectangle(1 + slide, 61, 31, 31), Color.White, DataBase.CB_SunSS(i).Rotation, DataBase.CB_SunSS(i).RotDr, SpriteEffects.None, 0.0F)
                    Case 3 'Apollo
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_SunSS(i).Drawpt.X, DataBase.CB_SunSS(i).Drawpt.Y, DataBase.CB_SunSS(i).DrawSz.X, DataBase.CB_SunSS(i).DrawSz.Y), New Rectangle(32 + slide, 61, 31, 31), Color.White, DataBase.CB_SunSS(i).Rotation, DataBase.CB_SunSS(i).RotDr, SpriteEffects.None, 0.0F)
                    Case 4 'Voyager/lv2
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_SunSS(i).Drawpt.X, DataBase.CB_SunSS(i).Drawpt.Y, DataBase.CB_SunSS(i).DrawSz.X, DataBase.CB_SunSS(i).DrawSz.Y), New Rectangle(64 + slide, 61, 31, 31), Color.White, DataBase.CB_SunSS(i).Rotation, DataBase.CB_SunSS(i).RotDr, SpriteEffects.None, 0.0F)
                    Case 5 'Mars
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_SunSS(i).Drawpt.X, DataBase.CB_SunSS(i).Drawpt.Y, DataBase.CB_SunSS(i).DrawSz.X, DataBase.CB_SunSS(i).DrawSz.Y), New Rectangle(158 + slide, 195, 59, 31), Color.White, DataBase.CB_SunSS(i).Rotation, DataBase.CB_SunSS(i).RotDr, SpriteEffects.None, 0.0F)
                    Case 6 'Saturn
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_SunSS(i).Drawpt.X, DataBase.CB_SunSS(i).Drawpt.Y, DataBase.CB_SunSS(i).DrawSz.X, DataBase.CB_SunSS(i).DrawSz.Y), New Rectangle(148 + slide, 296, 31, 35), Color.White, DataBase.CB_SunSS(i).Rotation, DataBase.CB_SunSS(i).RotDr, SpriteEffects.None, 0.0F)
                    Case 7 'Alpha
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_SunSS(i).Drawpt.X, DataBase.CB_SunSS(i).Drawpt.Y, DataBase.CB_SunSS(i).DrawSz.X, DataBase.CB_SunSS(i).DrawSz.Y), New Rectangle(32 + slide, 92, 31, 31), Color.White, DataBase.CB_SunSS(i).Rotation, DataBase.CB_SunSS(i).RotDr, SpriteEffects.None, 0.0F)
                    Case 8 'Beta
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_SunSS(i).Drawpt.X, DataBase.CB_SunSS(i).Drawpt.Y, DataBase.CB_SunSS(i).DrawSz.X, DataBase.CB_SunSS(i).DrawSz.Y), New Rectangle(95 + slide, 216, 31, 31), Color.White, DataBase.CB_SunSS(i).Rotation, DataBase.CB_SunSS(i).RotDr, SpriteEffects.None, 0.0F)
                    Case 9 'Gamma (military staion -> cal base)
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_SunSS(i).Drawpt.X, DataBase.CB_SunSS(i).Drawpt.Y, DataBase.CB_SunSS(i).DrawSz.X, DataBase.CB_SunSS(i).DrawSz.Y), New Rectangle(95 + slide, 92, 31, 31), Color.White, DataBase.CB_SunSS(i).Rotation, DataBase.CB_SunSS(i).RotDr, SpriteEffects.None, 0.0F)
                    Case Else
                        ' Every later entry uses the same 21x18 cell tinted with its own Colour.
                        ' It rotates about (10.5, 9), the centre of that cell, rather than the
                        ' entry's RotDr.
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_SunSS(i).Drawpt.X, DataBase.CB_SunSS(i).Drawpt.Y, DataBase.CB_SunSS(i).DrawSz.X, DataBase.CB_SunSS(i).DrawSz.Y), New Rectangle(3, 8, 21, 18), DataBase.CB_SunSS(i).Colour, DataBase.CB_SunSS(i).Rotation, New Vector2(10.5!, 9!), SpriteEffects.None, 0.0F)
                End Select
            End If
        Next

        'Ship
        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(CInt(Globals.GameSize.X / 2 - 7), CInt(Globals.GameSize.Y / 2 - 7), 14, 14), New Rectangle(57, 1, 14, 14), Color.Red)
        ' Each flame frame is drawn at twice its source size and centred on the screen centre. For
        ' example, 18x21 becomes 36x42 offset by (-18, -21).
        If blazin Then
            Select Case dir
                Case 0 'Up 
                    If aminate > 10 Then
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(CInt(Globals.GameSize.X / 2 - 18), CInt(Globals.GameSize.Y / 2 - 21), 36, 42), New Rectangle(148, 108, 18, 21), Color.White)
                    Else
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(CInt(Globals.GameSize.X / 2 - 18), CInt(Globals.GameSize.Y / 2 - 22), 36, 44), New Rectangle(167, 108, 18, 22), Color.White)
                    End If
                Case 1
                    If aminate > 10 Then
                        ' Rightward reuses the leftward cells of case 3, mirrored. With rotation 0
                        ' and origin (0, 0) the flip does not move the rectangle.
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(CInt(Globals.GameSize.X / 2 - 21), CInt(Globals.GameSize.Y / 2 - 18), 42, 36), New Rectangle(198, 294, 21, 18), Color.White, 0.0F, New Vector2(0, 0), SpriteEffects.FlipHorizontally, 0.0F)
                    Else
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(CInt(Globals.GameSize.X / 2 - 22), CInt(Globals.GameSize.Y / 2 - 18), 44, 36), New Rectangle(197, 313, 22, 18), Color.White, 0.0F, New Vector2(0, 0), SpriteEffects.FlipHorizontally, 0.0F)
                    End If
                Case 2 'Down
                    If aminate > 10 Then
                        ' Down is the up flame mirrored vertically.
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(CInt(Globals.GameSize.X / 2 - 18), CInt(Globals.GameSize.Y / 2 - 21), 36, 42), New Rectangle(148, 108, 18, 21), Color.White, 0.0F, New Vector2(0, 0), SpriteEffects.FlipVertically, 0.0F)
                    Else
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(CInt(Globals.GameSize.X / 2 - 18), CInt(Globals.GameSize.Y / 2 - 22), 36, 44), New Rectangle(167, 108, 18, 22), Color.White, 0.0F, New Vector2(0, 0), SpriteEffects.FlipVertically, 0.0F)
                    End If
                Case 3
                    If aminate > 10 Then
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(CInt(Globals.GameSize.X / 2 - 21), CInt(Globals.GameSize.Y / 2 - 18), 42, 36), New Rectangle(198, 294, 21, 18), Color.White)
                    Else
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(CInt(Globals.GameSize.X / 2 - 22), CInt(Globals.GameSize.Y / 2 - 18), 44, 36), New Rectangle(197, 313, 22, 18), Color.White)
                    End If
            End Select
        Else
            ' Without thrust, the idle cells are used with the same size doubling and the same
            ' mirroring for right and down.
            Select Case dir
                Case 0 'Up
                    Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(CInt(Globals.GameSize.X / 2 - 18), CInt(Globals.GameSize.Y / 2 - 20), 36, 40), New Rectangle(129, 108, 18, 20), Color.White)
                Case 1 'Right
                    Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(CInt(Globals.GameSize.X / 2 - 20), CInt(Globals.GameSize.Y / 2 - 18), 40, 36), New Rectangle(199, 275, 20, 18), Color.White, 0.0F, New Vector2(0, 0), SpriteEffects.FlipHorizontally, 0.0F)
                Case 2 'Down
                    Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(CInt(Globals.GameSize.X / 2 - 18), CInt(Globals.GameSize.Y / 2 - 20), 36, 40), New Rectangle(129, 108, 18, 20), Color.White, 0.0F, New Vector2(0, 0), SpriteEffects.FlipVertically, 0.0F)
                Case 3 'Left
                    Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(CInt(Globals.GameSize.X / 2 - 20), CInt(Globals.GameSize.Y / 2 - 18), 40, 36), New Rectangle(199, 275, 20, 18), Color.White)
            End Select
        End If

        'Auto-Cling: black box
        Globals.SpriteBatch.Draw(Textures.Null, New Rectangle(1070, 600, 210, 120), Color.White)
        ' The text sits in the 15-pixel strip between the outer box top (600) and the inner box
        ' top (615), so the inner fill drawn next leaves it visible.
        If PCInfo.BodyName <> "None" Then 'Nearest planet: black box
            Globals.SpriteBatch.DrawString(Fonts.OCRAEXT8, PCInfo.BodyName & " - Press Enter.", New Vector2(1072, 601), Color.Black)
        End If 'Nearest planet: body hollow
        ' Covers the outer 210x120 box except for a 5-pixel border on the sides and bottom and the
        ' top text strip, which gives a framed panel.
        Globals.SpriteBatch.Draw(Textures.Null, New Rectangle(1075, 615, 200, 100), Color.Black)
        'Minimap
        For i = 0 To 9
            ' Minimap points are offsets from (1172, 662). A 5-pixel marker there is centred at
            ' about (1175, 665), the middle of the inner panel, where the ship marker is also
            ' drawn.
            If DataBase.CB_SunSS(i).Showing Then
                'Sun/Ship & Planets
                If i = 0 Then 'Sun
                    Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(1172 + DataBase.CB_SunSS(i).MiniMap.X, 662 + DataBase.CB_SunSS(i).MiniMap.Y, 5, 5), New Rectangle(101, 2, 7, 7), DataBase.CB_SunSS(i).Colour)
                Else
                    Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(1172 + DataBase.CB_SunSS(i).MiniMap.X, 662 + DataBase.CB_SunSS(i).MiniMap.Y, 5, 5), New Rectangle(84, 2, 5, 5), DataBase.CB_SunSS(i).Colour)
                End If
            End If
        Next 'Gammas (military base)
        ' Entry 91 lies outside the 0 to 9 loop, so it gets its own check and marker.
        If DataBase.CB_SunSS(91).Showing Then
            Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(1172 + DataBase.CB_SunSS(91).MiniMap.X, 662 + DataBase.CB_SunSS(91).MiniMap.Y, 5, 5), New Rectangle(84, 2, 5, 5), DataBase.CB_SunSS(91).Colour)
        End If
        '\Ship
        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(1171, 661, 10, 10), New Rectangle(72, 2, 10, 10), Color.Red)
        'Minimap

        'HP-bar
        For i = 0 To HP
            ' The red channel falls and the green channel rises by 2 per HP point. HP 100 gives
            ' (0, 200, 0), HP 50 gives (100, 100, 0), and HP 0 gives one red segment. A negative
            ' HP draws no segments.
            Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(28 + i * 5, 24, 5, 20), New Rectangle(183, 1, 1, 5), New Color(200 - HP * 2, HP * 2, 0))
        Next
        'HP-bar

        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(0, 20, 52, 28), New Rectangle(170, 0, 13, 7), Color.White)
        'autoClingInfo
        Globals.SpriteBatch.Draw(Textures.Null, New Rectangle(1155, 20, 125, 20), Color.Black * 0.87F)
        ' Concatenating the Boolean yields "True" or "False" in the label.
        Globals.SpriteBatch.DrawString(Fonts.Arial_16, "Auto Cling: " & autoCling, New Vector2(1155, 21), Color.White)
        ' Ending the batch flushes the immediate draws. Each Begin must be matched by this End
        ' before the next frame begins.
        Globals.SpriteBatch.End()
    End Sub
End Class
