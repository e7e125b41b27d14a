' A solar-system map screen that keeps the player's ship fixed at the screen centre and scrolls
' the system beneath it by changing offset, while scale multiplies every drawn position and size.
' HandleInput turns keys into panning, zooming, thrust, missile launches and opening the body
' menu. Update runs the opening zoom, then ticks drift, drag, bodies, missiles and debris, picks
' the body under the centre and clamps the map edge. Draw paints the result every frame. The
' Shared fields carry state between these methods and the other screens that read or set them.
Imports Microsoft.Xna.Framework
Imports Microsoft.Xna.Framework.Graphics
Imports Microsoft.Xna.Framework.Input

Public Class SunSS
    Inherits BaseScreen
    ''' <summary>
    ''' Pixels per map unit. The sun is drawn as a square 50 times this wide, and the opening scene
    ''' raises it to 30.
    ''' </summary>
    Public Shared scale As Integer
    Public Shared offset As Point
    ''' <summary>
    ''' Position in unscaled units, changed only by panning. The opening scene rebuilds offset from
    ''' it, but thrust and zooming move offset without touching it.
    ''' </summary>
    Public Shared offsetRAW As Point
    ''' <summary>
    ''' While true, Update skips its tick, which holds drift, glow, bodies and missiles. Space
    ''' toggles it, and nearly every action clears it.
    ''' </summary>
    Public Shared paused As Boolean = False
    ''' <summary>
    ''' Milliseconds gathered since the last scene step or tick; both of those reset it to 0.
    ''' </summary>
    Private AniTime As Double
    Private limit As Integer
    ''' <summary>
    ''' Screen-fixed star rectangles; they never scroll with offset.
    ''' </summary>
    Private sters As Rectangle()
    Private mt As Integer
    ''' <summary>
    ''' Pool of ten missiles, each carrying twenty debris rocks.
    ''' </summary>
    Private missilea As Missile()
    Private diro As Integer
    Private autoCling As Boolean
    ''' <summary>
    ''' While true, HandleInput ignores every key. It is cleared when the opening scene finishes.
    ''' </summary>
    Public Shared freeze As Boolean
    ''' <summary>
    ''' True while any arrow key is held; Draw uses it to choose a flame sprite.
    ''' </summary>
    Private blazin As Boolean
    ''' <summary>
    ''' Last arrow pressed: 0 Up, 1 Left, 2 Down, 3 Right.
    ''' </summary>
    Private dir As Integer
    ''' <summary>
    ''' Velocities in pixels per tick. Each frame an arrow is held adds 1, and drag removes 0.5 per
    ''' tick. A positive vvel moves the view up.
    ''' </summary>
    Private vvel As Single
    Private hvel As Single
    Public Shared scene As Boolean
    Public Shared limiter As Integer
    ''' <summary>
    ''' Frame counter from 0 to 19, stepped once per tick, that Draw uses to alternate flame frames.
    ''' </summary>
    Private aminate As Integer
    Private Prompt As Integer
    Private slide As Integer
    Private HP As Integer
    ''' <summary>
    ''' Starts at 220 and brightening (Y = 0).
    ''' </summary>
    Private brightness As Point
    Private retp As Integer
    Private rotp As Single
    ''' <summary>
    ''' Set while past the warning thresholds. fade is the warning's opacity, from 0 to about 1.
    ''' </summary>
    Private outofb As Boolean
    Private fade As Single

    ''' <summary>
    ''' The caller sets scale, offset, scene and freeze; the constructor leaves them alone.
    ''' </summary>
    Public Sub New()
        Name = "SunSS"
        sters = NewSters(300)
        ReDim missilea(9)
        For i As Integer = 0 To missilea.Length - 1
            ' ready True marks a missile that has no debris left; with goin False as well, it can
            ' be fired.
            missilea(i) = New Missile With {.ready = True, .rocks = New Rocks(19) {}}
            missilea(i).init()
        Next
        brightness = New Point(220, 0)
    End Sub

    Public Overrides Sub HandleInput()
        If Not freeze Then
            ' Panning adds scale to offset, one unit at this zoom, and 1 to offsetRAW.
            If Input.KeyDown(Keys.W) Then
                ' A larger offset.Y pushes the sun and bodies down the screen, so W looks further
                ' up.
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

            If Input.KeyPressed(Keys.Space) Then paused = Not paused

            ' Zooming scales offset by the new scale over the old, so the distance flown is kept,
            ' and stops at scale 1; with Shift held it repeats every frame.
            If (Input.KeyPressed(Keys.O) Or Input.KeyDown(Keys.LeftShift) And Input.KeyDown(Keys.O)) And scale > 1 Then
                scale -= 1
                offset.X = offset.X * scale / (scale + 1)
                offset.Y = offset.Y * scale / (scale + 1)
                paused = False
            End If
            ' Zooming in has no upper limit. Example: scale 2 with offset.X 200 becomes scale 3
            ' with 200*3/2 = 300.
            If Input.KeyPressed(Keys.P) Or Input.KeyDown(Keys.LeftShift) And Input.KeyDown(Keys.P) Then
                scale += 1
                offset.X = offset.X * scale / (scale - 1)
                offset.Y = offset.Y * scale / (scale - 1)
                paused = False
            End If

            ' With several arrows held the last one checked sets dir.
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
            ' Releasing every arrow turns the flame off but keeps the current velocity, so the
            ' ship coasts until drag stops it.
            If Not Input.KeyDown(Keys.Up) And Not Input.KeyDown(Keys.Down) And Not Input.KeyDown(Keys.Left) And Not Input.KeyDown(Keys.Right) Then
                blazin = False
            Else
                paused = False
                blazin = True
            End If

            ' Y fires an idle missile from the ship along its heading, the facing Draw gives it.
            If Input.KeyPressed(Keys.Y) And PlayerShit.Missile > 0 Then
                For Each m In missilea
                    If Not m.goin And m.ready Then
                        ' Atan2(hvel, vvel) measures the heading clockwise from straight up.
                        ' Example: hvel 0, vvel 5 gives rot 0 and dir (0, -12), moving up the
                        ' screen; hvel 5, vvel 0 gives π/2 and dir (12, 0). With no velocity, rot
                        ' is 0, so the missile goes up.
                        m.rot = CSng(Math.Atan2(hvel, vvel))
                        ' Missiles start at the screen centre, where the ship is drawn, and use
                        ' screen coordinates from then on.
                        m.loc = New Point(CInt(Globals.GameSize.X / 2), CInt(Globals.GameSize.Y / 2))
                        m.dir = New Point(CInt(12 * Math.Sin(m.rot)), CInt(-12 * Math.Cos(m.rot)))
                        m.goin = True
                        PlayerShit.Missile -= 1
                        paused = False
                        Exit For
                    End If
                Next
            End If

            ' Enter works only over a selected body; the menu freezes this screen's input.
            If Input.KeyPressed(Keys.Enter) Then
                ' BodyName comes from Update's centre test on the previous frame; "None" means
                ' nothing lies under the ship.
                If Not PCInfo.BodyName = "None" Then
                    paused = True
                    freeze = True
                    ' The current offset and the selected body's Type are handed over through
                    ' shared fields before the menu screen is pushed.
                    PCInfo.POS_SS = offset
                    PCInfo.StarName = "Sun"
                    Orbit_Menu.type = DataBase.CB_SunSS(PCInfo.Body).Type
                    ScreenManager.AddScreen(New CelestialBodyMenu)
                End If
            End If

            ' Toggles whether flying over a body pauses the tick; see the centre test in Update.
            If Input.KeyPressed(Keys.Tab) Then autoCling = Not autoCling
        End If
    End Sub

    Public Overrides Sub Update()
        ' Real elapsed milliseconds from the game clock, gathered once per frame.
        AniTime += Globals.GameTime.ElapsedGameTime.TotalMilliseconds
        ' The opening scene zooms in one step every 50 ms up to scale 30, then frees the controls.
        If AniTime > 50 And scene Then
            AniTime = 0
            If scale < 30 Then
                scale += 1
                offset.X = offsetRAW.X * scale
                offset.Y = offsetRAW.Y * scale
                paused = False
            Else
                ' Reached on the first step after scale hits 30. The tick block below is skipped
                ' on every frame while scene is set.
                scene = False
                freeze = False
            End If
        End If

        ' The tick needs more than 10 ms gathered and resets to 0 afterwards. A slow frame
        ' therefore still runs only one tick, with no catch-up.
        If AniTime > 10 And Not paused And Not scene Then
            AniTime = 0
            ' brightness.X swings between 220 and 255; Y is the direction, 1 dimming.
            If brightness.Y = 1 Then
                brightness.X -= 1
            Else
                brightness.X += 1
            End If
            ' Example: rising, brightness.X reaches 255, Y flips to 1, and the next ticks give
            ' 254, 253 and so on down to 220, where Y flips back.
            If brightness.X >= 255 Then
                brightness.Y = 1
            ElseIf brightness.X <= 220 Then
                brightness.Y = 0
            End If
            aminate += 1
            If aminate = 20 Then aminate = 0

            ' Thrust moves offset only, opposite to the ship; drag takes 0.5 a tick.
            offset.Y += vvel
            offset.X -= hvel
            ' Velocities change in steps of 1 and 0.5, so they stay multiples of 0.5 and drag
            ' lands exactly on 0. Example: vvel 2 goes to 1.5, 1, 0.5, 0.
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

            ' Runs only inside the tick, so the bodies stand still while paused or during the
            ' opening scene.
            SolarBody.Advance(DataBase.CB_SunSS, DataBase.CB_SunSS.Length - 1)

            ' A flying missile bursts into rocks round the first body it reaches, or is lost off
            ' screen; the rocks drift and shrink, and the missile is idle again once they are gone.
            For Each m In missilea
                ' A flying missile moves 12 pixels per tick along dir in screen space.
                If m.goin Then
                    m.loc.X += m.dir.X
                    m.loc.Y += m.dir.Y
                    For n As Integer = 0 To DataBase.CB_SunSS.Length - 1
                        Dim b As SolarBody = DataBase.CB_SunSS(n)
                        ' Each body's box is centred on Drawpt with the size of DrawSz. The
                        ' lowest-index drawable body that contains the missile takes the hit.
                        If b.Drawable And Math.Abs(m.loc.X - b.Drawpt.X) < b.DrawSz.X / 2 And Math.Abs(m.loc.Y - b.Drawpt.Y) < b.DrawSz.Y / 2 Then
                            m.goin = False
                            m.ready = False
                            m.hitBody = n
                            For Each r In m.rocks
                                ' Rock positions are stored relative to the struck body's Drawpt,
                                ' so later panning or orbital motion carries the debris along.
                                r.loc = New Point(m.loc.X - b.Drawpt.X, m.loc.Y - b.Drawpt.Y)
                                r.vel = New Vector2(Randomz.GetRandom(-3, 4), Randomz.GetRandom(-3, 4))
                                r.size = New Vector2(Randomz.GetRandom(4, 13), Randomz.GetRandom(4, 13))
                                ' Each rock gets a decay of a tenth of a small random integer.
                                r.decay = Randomz.GetRandom(1, 4) / 10
                            Next
                            Exit For
                        End If
                    Next
                    ' This test also runs after a hit, when goin is already False. A missile that
                    ' leaves the screen without hitting keeps ready True, so it can be fired again
                    ' at once.
                    If m.loc.X < 0 Or m.loc.X > Globals.GameSize.X Or m.loc.Y < 0 Or m.loc.Y > Globals.GameSize.Y Then m.goin = False
                ElseIf Not m.ready Then
                    For Each r In m.rocks
                        r.AI()
                    Next
                    ' ready becomes True only when every rock has reached zero or less on both
                    ' axes.
                    m.ready = m.rocks.All(Function(r) r.size.X <= 0 And r.size.Y <= 0)
                End If
            Next
        End If

        ' Placed every frame, so panning and zooming show while paused. Scale is 0 only before a
        ' first opening scene has stepped.
        If scale > 0 Then SolarBody.Locate(DataBase.CB_SunSS, DataBase.CB_SunSS.Length - 1, offset, scale)

        ' The selection is cleared every frame and set again while the screen centre lies inside a
        ' body's box; the highest index wins.
        PCInfo.BodyName = "None"
        For n As Integer = 0 To DataBase.CB_SunSS.Length - 1
            If DataBase.CB_SunSS(n).Drawable Then
                ' Body 0 is tested against the sun's rectangle from Draw, built from offset and
                ' scale, instead of Drawpt and DrawSz.
                If Not n = 0 Then
                    ' Drawpt is the body's centre.
                    Dim x0 As Integer = CInt(DataBase.CB_SunSS(n).Drawpt.X - (DataBase.CB_SunSS(n).DrawSz.X / 2))
                    Dim x1 As Integer = CInt(DataBase.CB_SunSS(n).Drawpt.X + (DataBase.CB_SunSS(n).DrawSz.X / 2))
                    Dim y0 As Integer = CInt(DataBase.CB_SunSS(n).Drawpt.Y - (DataBase.CB_SunSS(n).DrawSz.Y / 2))
                    Dim y1 As Integer = CInt(DataBase.CB_SunSS(n).Drawpt.Y + (DataBase.CB_SunSS(n).DrawSz.Y / 2))
                    ' The test is strict on every side. Example with a 1280 by 720 game size:
                    ' Drawpt (650, 350) and DrawSz (40, 40) give a box from 630 to 670 by 330 to
                    ' 370, which contains the centre (640, 360).
                    If x0 < Globals.GameSize.X / 2 And x1 > Globals.GameSize.X / 2 And y0 < Globals.GameSize.Y / 2 And y1 > Globals.GameSize.Y / 2 Then
                        PCInfo.BodyName = DataBase.CB_SunSS(n).Name
                        Prompt = 2
                        ' With Auto Cling on, flying over a body stops the ship by pausing the tick.
                        If autoCling Then paused = True
                        CelestialBodyMenu.type = DataBase.CB_SunSS(n).Type
                        PCInfo.Body = n
                    End If
                Else
                    ' The sun's box is its draw rectangle.
                    Dim x0 As Integer = offset.X + 640 - (25 * scale)
                    Dim x1 As Integer = offset.X + 640 - (25 * scale) + (50 * scale)
                    Dim y0 As Integer = offset.Y + 360 - (25 * scale)
                    Dim y1 As Integer = offset.Y + 360 - (25 * scale) + (50 * scale)
                    If x0 < Globals.GameSize.X / 2 And x1 > Globals.GameSize.X / 2 And y0 < Globals.GameSize.Y / 2 And y1 > Globals.GameSize.Y / 2 Then
                        PCInfo.BodyName = DataBase.CB_SunSS(n).Name
                        Prompt = 1
                        If autoCling Then paused = True
                        CelestialBodyMenu.type = DataBase.CB_SunSS(n).Type
                        PCInfo.Body = n
                    End If
                End If
            End If
        Next

        ' The map ends at 50000 either way; the warning fades in where Draw paints the dark bands.
        If Math.Abs(offset.X) > 50000 Then
            hvel = 0
            offset.X = If(offset.X > 0, 50000, -50000)
        End If
        If Math.Abs(offset.Y) > 50000 Then
            vvel = 0
            offset.Y = If(offset.Y > 0, 50000, -50000)
        End If
        ' X warns from 48000 and Y from 49000, the same thresholds Draw uses for the dark bands.
        ' This runs every frame, not every tick, so fade reaches 1 after about 50 frames and
        ' resets to 0 at once when back in range.
        If Math.Abs(offset.X) > 48000 Or Math.Abs(offset.Y) > 49000 Then
            outofb = True
            If fade < 1 Then fade += 0.02F
        Else
            outofb = False
            fade = 0
        End If
    End Sub

    Public Overrides Sub Draw()
        ' PointClamp sampling keeps the pixel-art sprites sharp when they are scaled up by large
        ' factors.
        Globals.SpriteBatch.Begin(SpriteSortMode.Deferred, BlendState.AlphaBlend, SamplerState.PointClamp, DepthStencilState.Default, RasterizerState.CullNone)

        For i As Integer = 0 To sters.Length - 1
            ' A star is drawn dark grey only when GetRandom returns 0, so single stars rarely dim
            ' for one frame, which gives a twinkle.
            If Randomz.GetRandom(0, 1000) > 0 Then
                Globals.SpriteBatch.Draw(Textures.Null, sters(i), New Rectangle(0, 0, 1, 1), Color.White)
            Else
                Globals.SpriteBatch.Draw(Textures.Null, sters(i), New Rectangle(0, 0, 1, 1), Color.DarkGray)
            End If
        Next

        ' The sun is centred on the map origin, which sits at screen (640, 360) plus offset, and
        ' is tinted with body 0's Colour.
        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(offset.X + 640 - 25 * scale, offset.Y + 360 - 25 * scale, 50 * scale, 50 * scale), New Rectangle(129, 333, 62, 62), DataBase.CB_SunSS(0).Colour)

        ' The glow's alpha follows brightness.X: about 130 at 220, rising to about 255 at 255.
        Dim glowAlpha As Integer = CInt((brightness.X ^ 1.2) - 517)
        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(offset.X + 640 - 25 * scale, offset.Y + 360 - 25 * scale, 50 * scale, 50 * scale), New Rectangle(192, 333, 62, 62), New Color(brightness.X, brightness.X, brightness.X, glowAlpha))

        ' Index 0 is skipped here because the sun is drawn above. Each of indices 1 to 10 has its
        ' own sprite drawn around the RotDr origin; any higher index shares one tinted sprite with
        ' a fixed origin.
        For i As Integer = 1 To DataBase.CB_SunSS.Length - 1
            If DataBase.CB_SunSS(i).Drawable = True Then

                Select Case i
                    Case 1
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_SunSS(i).Drawpt.X, DataBase.CB_SunSS(i).Drawpt.Y, DataBase.CB_SunSS(i).DrawSz.X, DataBase.CB_SunSS(i).DrawSz.Y), New Rectangle(64 + slide, 30, 31, 31), Color.White, DataBase.CB_SunSS(i).Rotation, DataBase.CB_SunSS(i).RotDr, SpriteEffects.None, 0)

                    Case 2
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_SunSS(i).Drawpt.X, DataBase.CB_SunSS(i).Drawpt.Y, DataBase.CB_SunSS(i).DrawSz.X, DataBase.CB_SunSS(i).DrawSz.Y), New Rectangle(95 + slide, 30, 31, 31), Color.White, DataBase.CB_SunSS(i).Rotation, DataBase.CB_SunSS(i).RotDr, SpriteEffects.None, 0)

                    Case 3
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_SunSS(i).Drawpt.X, DataBase.CB_SunSS(i).Drawpt.Y, DataBase.CB_SunSS(i).DrawSz.X, DataBase.CB_SunSS(i).DrawSz.Y), New Rectangle(1 + slide, 61, 31, 31), Color.White, DataBase.CB_SunSS(i).Rotation, DataBase.CB_SunSS(i).RotDr, SpriteEffects.None, 0)

                    Case 4
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_SunSS(i).Drawpt.X, DataBase.CB_SunSS(i).Drawpt.Y, DataBase.CB_SunSS(i).DrawSz.X, DataBase.CB_SunSS(i).DrawSz.Y), New Rectangle(32 + slide, 61, 31, 31), Color.White, DataBase.CB_SunSS(i).Rotation, DataBase.CB_SunSS(i).RotDr, SpriteEffects.None, 0)

                    Case 5
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_SunSS(i).Drawpt.X, DataBase.CB_SunSS(i).Drawpt.Y, DataBase.CB_SunSS(i).DrawSz.X, DataBase.CB_SunSS(i).DrawSz.Y), New Rectangle(64 + slide, 61, 31, 31), Color.White, DataBase.CB_SunSS(i).Rotation, DataBase.CB_SunSS(i).RotDr, SpriteEffects.None, 0)

                    Case 6
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_SunSS(i).Drawpt.X, DataBase.CB_SunSS(i).Drawpt.Y, DataBase.CB_SunSS(i).DrawSz.X, DataBase.CB_SunSS(i).DrawSz.Y), New Rectangle(158 + slide, 195, 59, 31), Color.White, DataBase.CB_SunSS(i).Rotation, DataBase.CB_SunSS(i).RotDr, SpriteEffects.None, 0)

                    Case 7
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_SunSS(i).Drawpt.X, DataBase.CB_SunSS(i).Drawpt.Y, DataBase.CB_SunSS(i).DrawSz.X, DataBase.CB_SunSS(i).DrawSz.Y), New Rectangle(148 + slide, 296, 31, 35), Color.White, DataBase.CB_SunSS(i).Rotation, DataBase.CB_SunSS(i).RotDr, SpriteEffects.None, 0)

                    Case 8
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_SunSS(i).Drawpt.X, DataBase.CB_SunSS(i).Drawpt.Y, DataBase.CB_SunSS(i).DrawSz.X, DataBase.CB_SunSS(i).DrawSz.Y), New Rectangle(32 + slide, 92, 31, 31), Color.White, DataBase.CB_SunSS(i).Rotation, DataBase.CB_SunSS(i).RotDr, SpriteEffects.None, 0)

                    Case 9
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_SunSS(i).Drawpt.X, DataBase.CB_SunSS(i).Drawpt.Y, DataBase.CB_SunSS(i).DrawSz.X, DataBase.CB_SunSS(i).DrawSz.Y), New Rectangle(95 + slide, 216, 31, 31), Color.White, DataBase.CB_SunSS(i).Rotation, DataBase.CB_SunSS(i).RotDr, SpriteEffects.None, 0)

                    Case 10
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_SunSS(i).Drawpt.X, DataBase.CB_SunSS(i).Drawpt.Y, DataBase.CB_SunSS(i).DrawSz.X, DataBase.CB_SunSS(i).DrawSz.Y), New Rectangle(95 + slide, 92, 31, 31), Color.White, DataBase.CB_SunSS(i).Rotation, DataBase.CB_SunSS(i).RotDr, SpriteEffects.None, 0)


                    Case Else
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_SunSS(i).Drawpt.X, DataBase.CB_SunSS(i).Drawpt.Y, DataBase.CB_SunSS(i).DrawSz.X, DataBase.CB_SunSS(i).DrawSz.Y), New Rectangle(3, 8, 21, 18), DataBase.CB_SunSS(i).Colour, DataBase.CB_SunSS(i).Rotation, New Vector2(10, 12), SpriteEffects.None, 0)

                End Select
            End If
        Next

        ' A 14-pixel red marker centred exactly on the screen centre.
        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(CInt(Globals.GameSize.X / 2 - 7), CInt(Globals.GameSize.Y / 2 - 7), 14, 14), New Rectangle(57, 1, 14, 14), Color.Red)

        For i As Integer = 0 To missilea.Length - 1
            If missilea(i).goin = True Then
                ' The missile is rotated about the centre of its 6 by 12 sprite, so loc is its
                ' midpoint.
                Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(missilea(i).loc.X, missilea(i).loc.Y, 6, 12), New Rectangle(133, 92, 6, 12), Color.White, missilea(i).rot, New Vector2(3, 6), SpriteEffects.None, 0)

            End If

            ' Rock positions are relative to the body at hitBody, so the debris follows that body.
            For r As Integer = 0 To missilea(i).rocks.Length - 1
                ' Debris is drawn while the missile is not ready, offset from the current Drawpt
                ' of the body at hitBody. Its spin comes from size and loc, so it changes as the
                ' rocks move and shrink.
                If missilea(i).ready = False Then
                    Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_SunSS(missilea(i).hitBody).Drawpt.X + missilea(i).rocks(r).loc.X, DataBase.CB_SunSS(missilea(i).hitBody).Drawpt.Y + missilea(i).rocks(r).loc.Y, CInt(missilea(i).rocks(r).size.X), CInt(missilea(i).rocks(r).size.Y)), New Rectangle(3, 8, 21, 18), New Color(107, 93, 84), CSng(Math.Sin(missilea(i).rocks(r).size.X + missilea(i).rocks(r).loc.X)), New Vector2(10.5F, 9), SpriteEffects.None, 0)
                End If
            Next
        Next

        ' Same heading formula as a missile launch, so a missile leaves along the ship's nose;
        ' with no velocity the ship faces up.
        Dim rot As Single = CSng(Math.Atan2(hvel, vvel))
        If blazin = True Then
            ' aminate from 11 to 19 shows one flame frame and from 0 to 10 the other.
            If aminate > 10 Then
                Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(CInt(Globals.GameSize.X / 2), CInt(Globals.GameSize.Y / 2), 36, 42), New Rectangle(148, 108, 18, 21), Color.White, rot, New Vector2(9, 10), SpriteEffects.None, 0)
            Else
                Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(CInt(Globals.GameSize.X / 2), CInt(Globals.GameSize.Y / 2), 36, 44), New Rectangle(167, 108, 18, 22), Color.White, rot, New Vector2(9, 10), SpriteEffects.None, 0)
            End If
        Else
            Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(CInt(Globals.GameSize.X / 2), CInt(Globals.GameSize.Y / 2), 36, 40), New Rectangle(129, 108, 18, 20), Color.White, rot, New Vector2(9, 10), SpriteEffects.None, 0)
        End If
        ' The sun lies at (offset.X, offset.Y) relative to the ship, and Atan2(dx, -dy) turns the
        ' sprite toward it. The origin 25 source pixels below the sprite makes this arrow circle
        ' the ship, pointing at the sun.
        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(CInt(Globals.GameSize.X / 2), CInt(Globals.GameSize.Y / 2), 14, 18), New Rectangle(130, 53, 7, 9), Color.White, CSng(Math.Atan2(offset.X, -offset.Y)), New Vector2(3.5, 25), SpriteEffects.None, 0)

        If offset.X > 48000 Then
            ' The band sits where the world edge would appear on screen; at offset.X 50000 its
            ' edge reaches the screen centre.
            Globals.SpriteBatch.Draw(Textures.Null, New Rectangle(-50000 + offset.X + 640, 0, -800, 2000), New Color(10, 10, 10))
        ElseIf offset.X < -48000 Then
            Globals.SpriteBatch.Draw(Textures.Null, New Rectangle(50000 + offset.X + 640, 0, 800, 720), New Color(10, 10, 10))
        End If

        If offset.Y > 49000 Then
            Globals.SpriteBatch.Draw(Textures.Null, New Rectangle(0, -50000 + offset.Y + 360, 1280, -800), New Color(10, 10, 10))
        ElseIf offset.Y < -49000 Then
            Globals.SpriteBatch.Draw(Textures.Null, New Rectangle(0, 50000 + offset.Y + 360, 1280, 800), New Color(10, 10, 10))
        End If

        If outofb = True Then
            ' The red box is 4 pixels wider than the longer line, and every part of the warning is
            ' multiplied by fade.
            Globals.SpriteBatch.Draw(Textures.Null, New Rectangle(CInt(638 - (Fonts.Arial_16.MeasureString("Going Out Of Range").X / 2)), 200, CInt(Fonts.Arial_16.MeasureString("Going Out Of Range").X + 4), 40), Color.Red * fade)
            Globals.SpriteBatch.DrawString(Fonts.Arial_16, "WARNING", New Vector2(CSng(639.5 - (Fonts.Arial_16.MeasureString("WARNING").X / 2)), 201), Color.Black * fade)

            Globals.SpriteBatch.DrawString(Fonts.Arial_16, "WARNING", New Vector2(640 - (Fonts.Arial_16.MeasureString("WARNING").X / 2), 201), Color.Black * fade)
            Globals.SpriteBatch.DrawString(Fonts.Arial_16, "Going Out Of Range", New Vector2(640 - (Fonts.Arial_16.MeasureString("Going Out Of Range").X / 2), 221), Color.White * fade)
        End If

        ' The white panel is larger than the black minimap drawn over it, leaving a frame and a
        ' top strip for the selected body's name.
        Globals.SpriteBatch.Draw(Textures.Null, New Rectangle(1070, 600, 210, 120), Color.White)
        If PCInfo.BodyName <> "None" Then Globals.SpriteBatch.DrawString(Fonts.OCRAEXT8, PCInfo.BodyName & " - Press Enter.", New Vector2(1072, 601), Color.Black)
        Globals.SpriteBatch.Draw(Textures.Null, New Rectangle(1075, 615, 200, 100), Color.Black)

        ' Only bodies 0 to 9 and 91 appear on the minimap, placed by their MiniMap offsets around
        ' (1172, 662); the sun uses a larger dot.
        For i As Integer = 0 To 9
            If DataBase.CB_SunSS(i).Showing = True Then
                If i = 0 Then
                    Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(1172 + DataBase.CB_SunSS(i).MiniMap.X, 662 + DataBase.CB_SunSS(i).MiniMap.Y, 5, 5), New Rectangle(101, 2, 7, 7), DataBase.CB_SunSS(i).Colour)
                Else
                    Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(1172 + DataBase.CB_SunSS(i).MiniMap.X, 662 + DataBase.CB_SunSS(i).MiniMap.Y, 5, 5), New Rectangle(84, 2, 5, 5), DataBase.CB_SunSS(i).Colour)
                End If
            End If
        Next

        If DataBase.CB_SunSS(91).Showing = True Then Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(1172 + DataBase.CB_SunSS(91).MiniMap.X, 662 + DataBase.CB_SunSS(91).MiniMap.Y, 5, 5), New Rectangle(84, 2, 5, 5), DataBase.CB_SunSS(91).Colour)
        ' The player's marker sits at a fixed spot in the minimap.
        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(1171, 661, 10, 10), New Rectangle(72, 2, 10, 10), Color.Red)

        Globals.SpriteBatch.Draw(Textures.Null, New Rectangle(1155, 20, 125, 20), Color.Black * 0.87F)
        ' Concatenating the Boolean prints True or False.
        Globals.SpriteBatch.DrawString(Fonts.Arial_16, "Auto Cling: " & autoCling, New Vector2(1155, 21), Color.White)
        Globals.SpriteBatch.End()
    End Sub

End Class
