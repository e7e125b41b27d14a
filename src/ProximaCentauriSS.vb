' Runs the in-system flight view for one star: the bodies from DataBase.CB_ProximaCentauriSS are
' shifted by offset and magnified by scale, while the ship stays fixed at the screen centre.
' HandleInput turns keys into pans, zooms, thrust and menu requests unless freeze is set. Update
' plays an opening zoom while scene is set, then advances glow, animation and drift in ticks of
' just over 10 ms, and finds which body's box contains the screen centre. Draw renders the star,
' planets, ship, minimap, health bar and auto-cling label from the state those two leave. Update's
' body lookup writes PCInfo.BodyName and PCInfo.Body, which the Enter handler in HandleInput then
' reads.
Imports Microsoft.Xna.Framework
Imports Microsoft.Xna.Framework.Graphics
Imports Microsoft.Xna.Framework.Input

Public Class ProximaCentauriSS
    Inherits BaseScreen

    ''' <summary>
    ''' Milliseconds gathered since the last intro step or logic tick; both blocks in Update reset
    ''' it, so one clock paces both.
    ''' </summary>
    Dim AniTime As Double
    Dim limit As Integer
    ''' <summary>
    ''' Screen pixels per world unit; the star is 50 * scale pixels wide, and the O keys keep scale
    ''' at 1 or more.
    ''' </summary>
    Public Shared scale As Integer
    ''' <summary>
    ''' offset is the world's shift from the centre in screen pixels and already includes scale;
    ''' offsetRAW counts WASD steps only, in unscaled units, so the opening zoom can rebuild offset
    ''' as offsetRAW * scale.
    ''' </summary>
    Public Shared offset, offsetRAW As Point
    ''' <summary>
    ''' While paused, the logic block of Update stops, so glow, animation and drift halt; panning,
    ''' zooming, thrust keys and Space clear it.
    ''' </summary>
    Dim paused As Boolean
    Dim mt As Integer
    ''' <summary>
    ''' When set, Update pauses as soon as the screen centre lies inside a body's box, so the ship
    ''' stops over that body.
    ''' </summary>
    Dim autoCling As Boolean
    ''' <summary>
    ''' While true, HandleInput ignores every key; the Enter handler sets it, and the end of the
    ''' opening zoom clears it.
    ''' </summary>
    Public Shared freeze As Boolean
    Dim blazin As Boolean
    Dim dir As Integer
    ''' <summary>
    ''' Thrust velocities in pixels per logic tick, decaying by 0.5 each tick.
    ''' </summary>
    Dim vvel, hvel As Single
    ''' <summary>
    ''' True during the opening zoom, when Update grows scale instead of running the logic tick.
    ''' </summary>
    Public Shared scene As Boolean
    ''' <summary>
    ''' Number of trailing entries of the body array that Draw leaves out of the planet loop.
    ''' </summary>
    Public Shared limiter As Integer
    Dim aminate As Integer
    ''' <summary>
    ''' 1 when the star is under the ship, 2 when a planet is; only Update sets it.
    ''' </summary>
    Dim Prompt As Integer
    Dim slide, HP As Integer
    ''' <summary>
    ''' X is the star glow intensity; Y is its direction, 1 while falling and 0 while rising.
    ''' </summary>
    Dim brightness As Point


    Public Overrides Sub HandleInput()
        ' Everything below, including Space and Tab, is skipped while freeze is set.
        If Not freeze Then

            If Input.KeyDown(Keys.W) Then
                ' Panning adds scale to offset, one unit at this zoom, and 1 to offsetRAW.
                offset.Y += scale
                offsetRAW.Y += 1
                paused = False
            End If

            If Input.KeyDown(Keys.A) Then
                offset.X += scale
                offsetRAW.X += 1
                paused = False
            End If

            If Input.KeyDown(Keys.S) Then
                offset.Y -= scale
                offsetRAW.Y -= 1
                paused = False
            End If

            If Input.KeyDown(Keys.D) Then
                offset.X -= scale
                offsetRAW.X -= 1
                paused = False
            End If

            If Input.KeyPressed(Keys.Space) Then
                If paused = True Then
                    paused = False
                Else
                    paused = True
                End If
            End If

            If Input.KeyPressed(Keys.O) And scale > 1 Then
                scale -= 1
                ' Zooming scales offset by the new scale over the old, so the distance flown is
                ' kept. For example, offset.X of 12 at scale 3 gives 8 at scale 2, and pressing P
                ' then gives 12 again.
                offset.X = offset.X * scale / (scale + 1)
                offset.Y = offset.Y * scale / (scale + 1)
                paused = False
            End If
            If Input.KeyPressed(Keys.P) Then
                scale += 1
                offset.X = offset.X * scale / (scale - 1)
                offset.Y = offset.Y * scale / (scale - 1)
                paused = False
            End If

            ' With Shift held, zoom repeats every frame instead of once per press; the frame of
            ' the press has zoomed already.
            If Input.KeyDown(Keys.LeftShift) Then
                If Input.KeyDown(Keys.O) And Not Input.KeyPressed(Keys.O) And scale > 1 Then
                    scale -= 1
                    offset.X = offset.X * scale / (scale + 1)
                    offset.Y = offset.Y * scale / (scale + 1)
                    paused = False
                End If
                If Input.KeyDown(Keys.P) And Not Input.KeyPressed(Keys.P) Then
                    scale += 1
                    offset.X = offset.X * scale / (scale - 1)
                    offset.Y = offset.Y * scale / (scale - 1)
                    paused = False
                End If
            End If

            ' Each frame an arrow key is held adds 1 to the velocity, while Update takes 0.5 off
            ' per logic tick, so holding a key builds speed. When several keys are held, dir ends
            ' on the last one checked, so Right wins over the others.
            If Input.KeyDown(Keys.Up) Then
                vvel += 1
                dir = 0
            End If

            If Input.KeyDown(Keys.Left) Then
                hvel -= 1
                dir = 1
            End If

            If Input.KeyDown(Keys.Down) Then
                vvel -= 1
                dir = 2
            End If

            If Input.KeyDown(Keys.Right) Then
                hvel += 1
                dir = 3
            End If

            ' blazin records whether any arrow key is held this frame; Draw uses it to choose the
            ' flame sprite over the idle one.
            If Not Input.KeyDown(Keys.Up) And Not Input.KeyDown(Keys.Down) And Not Input.KeyDown(Keys.Left) And Not Input.KeyDown(Keys.Right) Then
                blazin = False
            Else
                paused = False
                blazin = True
            End If

            ' Enter acts only when the last Update found a body under the ship. It stores the
            ' current offset and the star name in PCInfo, pauses and freezes this screen, and
            ' pushes the body menu on top.
            If Input.KeyPressed(Keys.Enter) Then
                If Not PCInfo.BodyName = "None" Then
                    paused = True
                    freeze = True
                    PCInfo.POS_SS = offset
                    PCInfo.StarName = "ProximaCentauriSS"
                    Orbit_Menu.type = DataBase.CB_ProximaCentauriSS(PCInfo.Body).Type
                    ScreenManager.AddScreen(New CelestialBodyMenu)
                End If
            End If

            If Input.KeyPressed(Keys.Tab) Then
                If autoCling Then
                    autoCling = False
                Else
                    autoCling = True
                End If
            End If

        End If
     
        
    End Sub

    Public Overrides Sub Update()
        AniTime += Globals.GameTime.ElapsedGameTime.TotalMilliseconds
        'animation
        'perspective
        If AniTime > 50 And scene Then
            AniTime = 0
            If scale < 30 Then
                scale += 1
                offset.X = offsetRAW.X * scale
                offset.Y = offsetRAW.Y * scale
                paused = False
            Else
                scene = False
                freeze = False
            End If
            
        End If

        'logic
        If AniTime > 10 And Not paused And Not scene Then
            AniTime = 0
            ' Brightness starts at 0 and climbs one per tick to 255, then swings between 220 and
            ' 255: it falls to 220, flips to rising, climbs to 255 and flips again.
            If brightness.Y = 1 Then
                brightness.X -= 1
            Else
                brightness.X += 1
            End If
            If brightness.X >= 255 Then
                brightness.Y = 1
            ElseIf brightness.X <= 220 Then
                brightness.Y = 0
            End If

            ' aminate cycles from 0 to 19; Draw shows one flame frame above 10 and the other at 10
            ' or below.
            aminate += 1
            If aminate = 20 Then aminate = 0
         
            ' Thrust moves only offset, not offsetRAW; a zoom scales offset, so the distance
            ' flown is kept. Offset moves opposite to the ship: positive vvel pushes the world
            ' down, so the ship appears to rise.
            offset.Y += vvel
            offset.X -= hvel
            ' Velocities decay toward zero by 0.5 each tick, and since they change only in steps
            ' of 1 and 0.5 they land exactly on 0. For example, a vvel of 3 moves offset.Y by 3,
            ' 2.5, 2, 1.5, 1 and 0.5 on six ticks, each rounded to whole pixels, and then stops.
            If vvel > 0 Then
                vvel -= 0.5
            ElseIf vvel < 0 Then
                vvel += 0.5
            End If
            If hvel > 0 Then
                hvel -= 0.5
            ElseIf hvel < 0 Then
                hvel += 0.5
            End If

        End If

        ' The lookup is redone every frame from "None", so the name holds only while the centre
        ' stays inside a box. When boxes overlap, the highest matching index wins because later
        ' matches overwrite earlier ones.
        PCInfo.BodyName = "None"
        For n As Integer = 0 To DataBase.CB_ProximaCentauriSS.Length - 1
            If DataBase.CB_ProximaCentauriSS(n).Drawable Then
                ' Index 0 is the star, whose box is rebuilt here from offset and scale; other
                ' bodies use their stored Drawpt and DrawSz.
                If Not n = 0 Then

                    ' Box centred on Drawpt, matching Draw, which centres each planet sprite on
                    ' Drawpt with its origin at the middle of the source rectangle.
                    Dim x0 As Integer = CInt(DataBase.CB_ProximaCentauriSS(n).Drawpt.X - (DataBase.CB_ProximaCentauriSS(n).DrawSz.X / 2))
                    Dim x1 As Integer = CInt(DataBase.CB_ProximaCentauriSS(n).Drawpt.X + (DataBase.CB_ProximaCentauriSS(n).DrawSz.X / 2))
                    Dim y0 As Integer = CInt(DataBase.CB_ProximaCentauriSS(n).Drawpt.Y - (DataBase.CB_ProximaCentauriSS(n).DrawSz.Y / 2))
                    Dim y1 As Integer = CInt(DataBase.CB_ProximaCentauriSS(n).Drawpt.Y + (DataBase.CB_ProximaCentauriSS(n).DrawSz.Y / 2))

                    ' The screen centre, where the ship sits, must lie strictly inside the box;
                    ' touching an edge does not count.
                    If x0 < Globals.GameSize.X / 2 And x1 > Globals.GameSize.X / 2 And y0 < Globals.GameSize.Y / 2 And y1 > Globals.GameSize.Y / 2 Then

                        PCInfo.BodyName = DataBase.CB_ProximaCentauriSS(n).Name

                        Prompt = 2
                        If autoCling Then paused = True
                        CelestialBodyMenu.type = DataBase.CB_ProximaCentauriSS(n).Type

                        PCInfo.Body = n
                    End If
                Else

                    ' Same rectangle Draw uses for the star: 50 * scale pixels square, centred on
                    ' (640 + offset.X, 360 + offset.Y). At scale 30 and zero offset it runs from
                    ' -110 to 1390 across and from -390 to 1110 down.
                    Dim x0 As Integer = offset.X + 640 - (25 * scale)
                    Dim x1 As Integer = offset.X + 640 - (25 * scale) + (50 * scale)
                    Dim y0 As Integer = offset.Y + 360 - (25 * scale)
                    Dim y1 As Integer = offset.Y + 360 - (25 * scale) + (50 * scale)
                   

                    If x0 < Globals.GameSize.X / 2 And x1 > Globals.GameSize.X / 2 And y0 < Globals.GameSize.Y / 2 And y1 > Globals.GameSize.Y / 2 Then
                        PCInfo.BodyName = DataBase.CB_ProximaCentauriSS(n).Name

                        Prompt = 1
                        If autoCling Then paused = True
                        CelestialBodyMenu.type = DataBase.CB_ProximaCentauriSS(n).Type


                        PCInfo.Body = n
                    End If
                End If
            End If
        Next

        'check for high orbits
        If Math.Abs(offset.X) > 50000 Then
            ' Each axis is clamped to plus or minus 50000 and its velocity zeroed, so thrust
            ' cannot carry the view further out.
            hvel = 0
            If offset.X > 0 Then
                offset.X = 50000
            Else
                offset.X = -50000
            End If
        End If
        If Math.Abs(offset.Y) > 50000 Then
            vvel = 0
            If offset.Y > 0 Then
                offset.Y = 50000
            Else
                offset.Y = -50000
            End If
        End If
    End Sub

    Public Overrides Sub Draw()
        ' Immediate sort mode draws in call order, so the star, glow, planets, ship and interface
        ' layer in the order written below.
        Globals.SpriteBatch.Begin(SpriteSortMode.Immediate, BlendState.AlphaBlend, SamplerState.PointClamp, DepthStencilState.Default, RasterizerState.CullNone)
        
        'star
        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle((640 + offset.X) - (25 * scale), (360 + offset.Y) - (25 * scale), 50 * scale, 50 * scale), New Rectangle(129, 333, 62, 62), DataBase.CB_ProximaCentauriSS(0).Colour)


        ' Once brightness swings between 220 and 255, this alpha runs from about 130 to about 255
        ' (220^1.2 is about 647 and 255^1.2 about 772), so the glow overlay pulses together with
        ' its colour intensity.
        Dim glowAlpha As Integer = CInt(brightness.X ^ 1.2 - 517)
       
        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle((640 + offset.X) - (25 * scale), (360 + offset.Y) - (25 * scale), 50 * scale, 50 * scale), New Rectangle(192, 333, 62, 62), New Color(brightness.X, brightness.X, brightness.X, glowAlpha))

        'planets

        For n As Integer = 1 To DataBase.CB_ProximaCentauriSS.Length - 1 - limiter
            If DataBase.CB_ProximaCentauriSS(n).Drawable Then
                ' Planet position and size come from the body records, not from offset or scale
                ' here; rotation turns the sprite about its centre, since (10.5, 9) is the middle
                ' of the 21 by 18 source.
                Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_ProximaCentauriSS(n).Drawpt.X, DataBase.CB_ProximaCentauriSS(n).Drawpt.Y, DataBase.CB_ProximaCentauriSS(n).DrawSz.X, DataBase.CB_ProximaCentauriSS(n).DrawSz.Y), New Rectangle(3, 8, 21, 18), DataBase.CB_ProximaCentauriSS(n).Colour, DataBase.CB_ProximaCentauriSS(n).Rotation, New Vector2(10.5, 9), SpriteEffects.None, 0)
            End If
        Next

        'ship


        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(CInt(Globals.GameSize.X / 2 - 7), CInt(Globals.GameSize.Y / 2 - 7), 14, 14), New Rectangle(57, 1, 14, 14), Color.Red)

        ' The ship stays at the screen centre and only its sprite varies. dir values 0 to 3 are
        ' up, left, down and right; left and down reuse the right and up sprites flipped.
        If blazin Then
            Select Case dir
                Case 0
                    ' Flame sprites alternate with aminate, switching about every ten logic ticks.
                    If aminate > 10 Then
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(CInt(Globals.GameSize.X / 2 - 18), CInt(Globals.GameSize.Y / 2 - 21), 36, 42), New Rectangle(148, 108, 18, 21), Color.White)
                    Else
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(CInt(Globals.GameSize.X / 2 - 18), CInt(Globals.GameSize.Y / 2 - 22), 36, 44), New Rectangle(167, 108, 18, 22), Color.White)
                    End If
                Case 1
                    If aminate > 10 Then
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(CInt(Globals.GameSize.X / 2 - 21), CInt(Globals.GameSize.Y / 2 - 18), 42, 36), New Rectangle(198, 294, 21, 18), Color.White, 0, New Vector2(0, 0), SpriteEffects.FlipHorizontally, 0)
                    Else
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(CInt(Globals.GameSize.X / 2 - 22), CInt(Globals.GameSize.Y / 2 - 18), 44, 36), New Rectangle(197, 313, 22, 18), Color.White, 0, New Vector2(0, 0), SpriteEffects.FlipHorizontally, 0)
                    End If
                Case 2
                    If aminate > 10 Then
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(CInt(Globals.GameSize.X / 2 - 18), CInt(Globals.GameSize.Y / 2 - 21), 36, 42), New Rectangle(148, 108, 18, 21), Color.White, 0, New Vector2(0, 0), SpriteEffects.FlipVertically, 0)
                    Else
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(CInt(Globals.GameSize.X / 2 - 18), CInt(Globals.GameSize.Y / 2 - 22), 36, 44), New Rectangle(167, 108, 18, 22), Color.White, 0, New Vector2(0, 0), SpriteEffects.FlipVertically, 0)
                    End If
                Case 3
                    If aminate > 10 Then
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(CInt(Globals.GameSize.X / 2 - 21), CInt(Globals.GameSize.Y / 2 - 18), 42, 36), New Rectangle(198, 294, 21, 18), Color.White)
                    Else
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(CInt(Globals.GameSize.X / 2 - 22), CInt(Globals.GameSize.Y / 2 - 18), 44, 36), New Rectangle(197, 313, 22, 18), Color.White)
                    End If
            End Select
        Else
            ' Idle sprites with no flame, used when no arrow key was held this frame.
            Select Case dir
                Case 0
                    Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(CInt(Globals.GameSize.X / 2 - 18), CInt(Globals.GameSize.Y / 2 - 20), 36, 40), New Rectangle(129, 108, 18, 20), Color.White)
                Case 1
                    Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(CInt(Globals.GameSize.X / 2 - 20), CInt(Globals.GameSize.Y / 2 - 18), 40, 36), New Rectangle(199, 275, 20, 18), Color.White, 0, New Vector2(0, 0), SpriteEffects.FlipHorizontally, 0)
                Case 2
                    Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(CInt(Globals.GameSize.X / 2 - 18), CInt(Globals.GameSize.Y / 2 - 20), 36, 40), New Rectangle(129, 108, 18, 20), Color.White, 0, New Vector2(0, 0), SpriteEffects.FlipVertically, 0)
                Case 3
                    Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(CInt(Globals.GameSize.X / 2 - 20), CInt(Globals.GameSize.Y / 2 - 18), 40, 36), New Rectangle(199, 275, 20, 18), Color.White)
            End Select
        End If


        'minimap
        'drawing background
        Globals.SpriteBatch.Draw(Textures.Null, New Rectangle(1070, 600, 210, 120), Color.White)

        ' The prompt appears only while Update's lookup found a body under the ship, which is also
        ' when Enter will act.
        If Not PCInfo.BodyName = "None" Then
            Globals.SpriteBatch.DrawString(Fonts.OCRAEXT8, PCInfo.BodyName & " - Press Enter.", New Vector2(1072, 601), Color.Black)
        End If

        Globals.SpriteBatch.Draw(Textures.Null, New Rectangle(1075, 615, 200, 100), Color.Black)

        'drawing ship
        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(1171, 661, 10, 10), New Rectangle(72, 2, 10, 10), Color.Red)

        ' Minimap: the ship marker is fixed, and bodies with Showing set are placed by their
        ' MiniMap offsets from it. Only indices 0 to 10 are drawn, and index 0, the star, uses a
        ' larger source sprite.
        For n As Integer = 0 To 10
            If DataBase.CB_ProximaCentauriSS(n).Showing Then

                If n = 0 Then
                    Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(1172 + DataBase.CB_ProximaCentauriSS(n).MiniMap.X, 662 + DataBase.CB_ProximaCentauriSS(n).MiniMap.Y, 5, 5), New Rectangle(101, 2, 7, 7), DataBase.CB_ProximaCentauriSS(n).Colour)
                Else
                    Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(1172 + DataBase.CB_ProximaCentauriSS(n).MiniMap.X, 662 + DataBase.CB_ProximaCentauriSS(n).MiniMap.Y, 5, 5), New Rectangle(84, 2, 5, 5), DataBase.CB_ProximaCentauriSS(n).Colour)
                End If
            End If
        Next
        'healthbars
        For n As Integer = 0 To HP
            ' Draws HP + 1 segments five pixels apart, coloured from red toward green as HP grows.
            ' For example, HP 50 gives 51 segments in (100, 100, 0), and HP 0 gives one segment in
            ' (200, 0, 0).
            Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(28 + (n * 5), 24, 5, 20), New Rectangle(183, 1, 1, 5), New Color(200 - (HP * 2), HP * 2, 0))
        Next

        ' Frame drawn over the start of the bar.
        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(0, 20, 52, 28), New Rectangle(170, 0, 13, 7), Color.White)

        'option
        Globals.SpriteBatch.Draw(Textures.Null, New Rectangle(1155, 20, 125, 20), Color.Black * 0.87)
        ' Concatenating the Boolean shows True or False.
        Globals.SpriteBatch.DrawString(Fonts.Arial_16, "Auto Cling: " & autoCling, New Vector2(1155, 21), Color.White)

        Globals.SpriteBatch.End()
    End Sub
End Class
