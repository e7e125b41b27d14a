' Shows one star system as a top-down map in which the ship stays at the screen centre and the
' world scrolls under it through the shared offset, multiplied by the zoom factor scale. The
' constructor builds the starfield and ten missile slots, and it loads bodies and spawns aliens
' only when the seed/star pair has changed. HandleInput turns keys into panning, zoom, thrust,
' missile launches and the body menu. Update runs a timed logic tick unless paused or in the
' arrival scene, then places and selects bodies every frame and clamps the map. Draw paints the
' scene, followed by the HUD, minimap and radar.
Imports Microsoft.Xna.Framework
Imports Microsoft.Xna.Framework.Graphics
Imports Microsoft.Xna.Framework.Input

Public Class StarModule : Inherits BaseScreen
    ''' <summary>
    ''' Accumulates elapsed milliseconds and is shared by the arrival-zoom step and the logic tick;
    ''' each of them resets it to zero when it fires.
    ''' </summary>
    Private AniTime As Double
    Private limit As Integer
    ''' <summary>
    ''' Shared, so the removal of an alien that started a battle lasts after this screen is unloaded
    ''' and created again; it is rebuilt only when the system key changes.
    ''' </summary>
    Public Shared Aliens As Dortero_AI()
    ''' <summary>
    ''' Background star rectangles, built once per screen instance and drawn each frame.
    ''' </summary>
    Private sters As Rectangle()
    ''' <summary>
    ''' Zoom factor: the star is drawn 50*scale pixels wide, zoom-out stops at 1, and the arrival
    ''' scene raises it step by step to 30.
    ''' </summary>
    Public Shared scale As Integer
    ''' <summary>
    ''' Screen translation in pixels at the current zoom; it is added to world positions, so the
    ''' view moves instead of the ship, and Update clamps it to ±50000.
    ''' </summary>
    Public Shared offset As Point
    ''' <summary>
    ''' Pan position in unscaled units; while the arrival scene runs, offset is recomputed as
    ''' offsetRAW times scale.
    ''' </summary>
    Public Shared offsetRAW As Point
    ''' <summary>
    ''' While True the logic tick is skipped, but body placement and selection still run every
    ''' frame.
    ''' </summary>
    Public Shared paused As Boolean
    Private mt As Integer
    ''' <summary>
    ''' Ten missile slots; a slot is free when goin is False and ready is True.
    ''' </summary>
    Private missilea As Missile()
    Public Shared PlanetPictures As Texture2D()
    Private diro As Integer
    ''' <summary>
    ''' Toggled with Tab and shown at the top right; when True, selecting a body pauses the tick.
    ''' </summary>
    Private autoCling As Boolean
    ''' <summary>
    ''' While True, HandleInput ignores every key, including Space and Tab; Enter sets it, and the
    ''' end of the arrival scene clears it.
    ''' </summary>
    Public Shared freeze As Boolean
    ''' <summary>
    ''' True while any arrow key is held; it picks the flame sprites for the ship.
    ''' </summary>
    Private blazin As Boolean
    ''' <summary>
    ''' Set from the last arrow checked: 0 up, 1 left, 2 down, 3 right.
    ''' </summary>
    Private dir As Integer
    ''' <summary>
    ''' Vertical thrust, with up positive; each tick adds it to offset.Y and moves it 0.5 toward
    ''' zero.
    ''' </summary>
    Private vvel As Single
    ''' <summary>
    ''' Horizontal thrust, with right positive; each tick subtracts it from offset.X and moves it
    ''' 0.5 toward zero.
    ''' </summary>
    Private hvel As Single
    ''' <summary>
    ''' True during the arrival zoom; while set, only the zoom step runs in Update's timed part.
    ''' </summary>
    Public Shared scene As Boolean
    ''' <summary>
    ''' Number of trailing CB_StarModule entries left out; each loop over bodies stops at Length - 1
    ''' - limiter.
    ''' </summary>
    Public Shared limiter As Integer
    ''' <summary>
    ''' Counter from 0 to 19, advanced each tick; values above 10 pick one flame frame, and lower
    ''' values pick the other.
    ''' </summary>
    Private aminate As Integer
    ''' <summary>
    ''' Set to 1 when the star is under the centre and to 2 for any other body; it keeps its value
    ''' when nothing is selected.
    ''' </summary>
    Private Prompt As Integer
    Private slide As Integer
    Private HP As Integer
    ''' <summary>
    ''' X is the star-glow level between 220 and 255; Y holds the direction.
    ''' </summary>
    Private brightness As Point
    Private retp As Integer
    Private rotp As Single
    ''' <summary>
    ''' True beyond 48000 horizontally or 49000 vertically; it turns on the warning box.
    ''' </summary>
    Private outofb As Boolean
    ''' <summary>
    ''' Warning opacity; it rises by 0.02 each frame while out of range, reaching 1 after about 50
    ''' frames, and drops straight to 0 once back inside.
    ''' </summary>
    Private fade As Single

    ''' <summary>
    ''' The system loaded for Seed and StarNo; Orbit_Menu and Battle come back to it as they left it.
    ''' </summary>
    Private Shared loaded As String

    ''' <summary>
    ''' The caller sets scale, offset, scene and freeze; arriving at another star loads its system and
    ''' its aliens.
    ''' </summary>
    Public Sub New()
        ' Must match the string that Update passes to ScreenManager.UnloadScreen when a battle
        ' starts.
        Name = "StarModule"
        ' Builds 300 background star rectangles.
        sters = NewSters(300)
        ' An upper bound of 9 gives ten slots, indices 0 through 9.
        ReDim missilea(9)
        For i As Integer = 0 To missilea.Length - 1
            ' Each slot starts free, with 20 rocks (bound 19), and init runs after those fields
            ' are set.
            missilea(i) = New Missile With {.ready = True, .rocks = New Rocks(19) {}}
            missilea(i).init()
        Next
        ' The glow starts at the bottom of its range and heading upward, because Y = 0 means
        ' brightening.
        brightness = New Point(220, 0)
        ' When the key still matches, the bodies, limiter, PlanetPictures and Aliens are left as
        ' they are, so screens that come back find the same system and defeated aliens stay gone.
        If loaded <> PCInfo.Seed & "/" & PCInfo.StarNo Then
            loaded = PCInfo.Seed & "/" & PCInfo.StarNo
            ' Because last in Update is Length - 1 - limiter, this makes last equal the value
            ' LOAD_StarModule returns, provided the array length does not change. For example,
            ' with 40 entries and a return of 12, limiter is 27 and bodies 0 to 12 are used.
            limiter = DataBase.CB_StarModule.Length - 1 - DataBase.LOAD_StarModule(PCInfo.StarNo)
            ' Draw indexes PlanetPictures with the same index as CB_StarModule.
            PlanetPictures = DataBase.BodyPictures
            ' Aliens wait in world coordinates inside the radar's +-26000, away from the arrival point.
            ReDim Aliens(If(Stars.Locations(PCInfo.StarNo).Aliens, Randomz.GetRandom(2, 6), 0) - 1)
            ' For a star without aliens the bound is -1, which gives an empty array, so this loop
            ' and the collision loop in Update run zero times.
            For i As Integer = 0 To Aliens.Length - 1
                ' r is a distance of 4000 to 25000 from the arrival point, and a is an angle from
                ' 0 to 6.28 rad in hundredths. For example, r = 10000 and a = 1.57 place the alien
                ' near (648, 10360).
                Dim r As Double = Randomz.GetRandom(4000, 25000), a As Double = Randomz.GetRandom(0, 628) / 100
                ' (640, 360) is the arrival point used by the star's draw rectangle; the alien's
                ' rotation is set to the same angle a.
                Aliens(i) = New Dortero_AI With {.location = New Vector2(CSng(640 + r * Math.Cos(a)), CSng(360 + r * Math.Sin(a))), .rotation = CSng(a)}
            Next
        End If
    End Sub

    Public Overrides Sub HandleInput()
        ' KeyDown checks repeat every frame while a key is held, whereas KeyPressed checks fire
        ' once per press.
        If Not freeze Then

            ' Each pan key also unpauses, so panning is visible right away.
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

            ' Uses KeyPressed, so one press flips paused exactly once.
            If Input.KeyPressed(Keys.Space) Then
                If paused = True Then
                    paused = False
                Else
                    paused = True
                End If
            End If

            ' Zooming scales offset by the new scale over the old, so the distance flown is kept,
            ' and stops at scale 1; with Shift held it repeats every frame.
            If (Input.KeyPressed(Keys.O) Or Input.KeyDown(Keys.LeftShift) And Input.KeyDown(Keys.O)) And scale > 1 Then
                ' The parentheses make the test "(fresh press, or Shift held with O held) and
                ' scale above 1". Integer times Integer divided with / gives a Double that is
                ' rounded back into the Point. Example: scale 3 with offset.X 900 becomes scale 2
                ' with offset.X 600.
                scale -= 1
                offset.X = offset.X * scale / (scale + 1)
                offset.Y = offset.Y * scale / (scale + 1)
                paused = False
            End If
            ' Zooming in has no upper bound here. Example: scale 2 with offset.X 600 becomes scale
            ' 3 with offset.X 900, so the 300 unscaled units are kept.
            If Input.KeyPressed(Keys.P) Or Input.KeyDown(Keys.LeftShift) And Input.KeyDown(Keys.P) Then
                scale += 1
                offset.X = offset.X * scale / (scale - 1)
                offset.Y = offset.Y * scale / (scale - 1)
                paused = False
            End If

            ' With several arrows held the last one checked sets dir.
            If Input.KeyDown(Keys.Up) Then
                ' Each frame the key is held adds 1. Opposite keys held together cancel in the
                ' velocity, but dir still ends on the last one checked.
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

            ' Releasing every arrow only turns the flame off; the velocities keep decaying on each
            ' tick.
            If Not Input.KeyDown(Keys.Up) And Not Input.KeyDown(Keys.Down) And Not Input.KeyDown(Keys.Left) And Not Input.KeyDown(Keys.Right) Then
                blazin = False
            Else
                paused = False
                blazin = True
            End If

            ' Y fires an idle missile from the ship along the heading Draw gives it.
            If Input.KeyPressed(Keys.Y) And PlayerShit.Missile > 0 Then
                ' The first free slot is used. If none is free, the press does nothing and no
                ' missile is spent.
                For Each m In missilea
                    If Not m.goin And m.ready Then
                        ' Atan2(hvel, vvel) measures the heading clockwise from up: no thrust
                        ' gives 0 (straight up), and pure right thrust gives π/2.
                        m.rot = CSng(Math.Atan2(hvel, vvel))
                        ' Missiles live in screen coordinates starting at the centre, so scrolling
                        ' the view does not carry them along.
                        m.loc = New Point(CInt(GameSize.X / 2), CInt(GameSize.Y / 2))
                        ' Speed is 12 pixels per tick along the heading. A heading of 0 gives (0,
                        ' -12), moving up; π/2 gives (12, 0).
                        m.dir = New Point(CInt(12 * Math.Sin(m.rot)), CInt(-12 * Math.Cos(m.rot)))
                        m.goin = True
                        ' The > 0 test in the condition means no missile is fired, and none is
                        ' spent, when the count is already 0.
                        PlayerShit.Missile -= 1
                        paused = False
                        Exit For
                    End If
                Next
            End If

            ' Enter works only over a selected body. PCInfo.StarName keeps the star's own name,
            ' which GenerateTerrain compares.
            If Input.KeyPressed(Keys.Enter) Then
                ' Update writes "None" every frame when the centre is over no body, so Enter only
                ' acts over a body.
                If Not PCInfo.BodyName = "None" Then
                    paused = True
                    freeze = True
                    ' Saves the current offset in PCInfo before the menu opens.
                    PCInfo.POS_SS = offset
                    ' PCInfo.Body is the index that Update's selection loop last stored.
                    Orbit_Menu.type = DataBase.CB_StarModule(PCInfo.Body).Type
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

    ''' <summary>
    ''' The timed part runs first, and then placement, selection and boundary clamping run every
    ''' frame regardless of pause.
    ''' </summary>
    Public Overrides Sub Update()
        ' Highest body index in use, matching the value from the constructor's limiter arithmetic.
        Dim last As Integer = DataBase.CB_StarModule.Length - 1 - limiter
        AniTime += GameTime.ElapsedGameTime.TotalMilliseconds
        ' The arrival scene zooms in one step every 50 ms up to scale 30, then frees the controls.
        If AniTime > 50 And scene Then
            ' The zoom step also resets the shared timer, so the logic tick cannot fire in the
            ' same frame.
            AniTime = 0
            If scale < 30 Then
                scale += 1
                ' During the scene, offset is tied to the pan units. For example, offsetRAW (10,
                ' -4) at scale 12 gives offset (120, -48).
                offset.X = offsetRAW.X * scale
                offset.Y = offsetRAW.Y * scale
                paused = False
            Else
                ' Scale 30 ends the scene and gives control back to the keys.
                scene = False
                freeze = False
            End If
        End If

        'logic
        If AniTime > 10 And Not paused And Not scene Then
            AniTime = 0
            ' brightness.X swings between 220 and 255; Y is the direction, 1 dimming.
            If brightness.Y = 1 Then
                brightness.X -= 1
            Else
                brightness.X += 1
            End If
            ' The direction flips at each end. Rising from 254 gives 255, which sets Y to 1, and
            ' the level then falls back toward 220.
            If brightness.X >= 255 Then
                brightness.Y = 1
            ElseIf brightness.X <= 220 Then
                brightness.Y = 0
            End If

            aminate += 1
            ' Keeps the counter within 0 to 19.
            If aminate = 20 Then aminate = 0

            ' Thrust moves offset only, opposite to the ship; drag takes 0.5 a tick.
            offset.Y += vvel
            ' The Single sum is rounded into the Integer offset. While an arrow is held, the +1
            ' per frame against the -0.5 per tick leaves a net gain.
            offset.X -= hvel
            If vvel > 0 Then
                ' Example: vvel 3 moves the view by 3 and then 2.5, 2, 1.5 and so on, reaching 0
                ' after six ticks.
                vvel -= 0.5
            ElseIf vvel < 0 Then
                vvel += 0.5
            End If
            If hvel > 0 Then
                hvel -= 0.5
            ElseIf hvel < 0 Then
                hvel += 0.5
            End If

            ' Called only on a logic tick, so bodies hold still while paused or during the scene.
            SolarBody.Advance(DataBase.CB_StarModule, last)

            ' A flying missile bursts into rocks round the first body it reaches, or is lost off
            ' screen; the rocks drift and shrink, and the missile is idle again once they are gone.
            For Each m In missilea
                If m.goin Then
                    m.loc.X += m.dir.X
                    m.loc.Y += m.dir.Y
                    ' Starts at 1, so the star at index 0 never stops a missile; the first body in
                    ' index order whose box holds the missile wins.
                    For n As Integer = 1 To last
                        Dim b As SolarBody = DataBase.CB_StarModule(n)
                        ' Box test against Drawpt as the centre, using half of DrawSz on each
                        ' axis.
                        If b.Drawable And Math.Abs(m.loc.X - b.Drawpt.X) < b.DrawSz.X / 2 And Math.Abs(m.loc.Y - b.Drawpt.Y) < b.DrawSz.Y / 2 Then
                            m.goin = False
                            m.ready = False
                            ' Draw places the debris relative to this body, so the rocks follow it
                            ' as it moves.
                            m.hitBody = n
                            For Each r In m.rocks
                                ' Each rock starts at the impact point, stored relative to the
                                ' body's centre, with its own random drift, size and decay.
                                r.loc = New Point(m.loc.X - b.Drawpt.X, m.loc.Y - b.Drawpt.Y)
                                r.vel = New Vector2(Randomz.GetRandom(-3, 4), Randomz.GetRandom(-3, 4))
                                r.size = New Vector2(Randomz.GetRandom(4, 13), Randomz.GetRandom(4, 13))
                                ' / is floating division, so the decay is one tenth of the drawn
                                ' integer.
                                r.decay = Randomz.GetRandom(1, 4) / 10
                            Next
                            Exit For
                        End If
                    Next
                    ' A missile that leaves the screen without a hit keeps ready True, so its slot
                    ' is free again at once and has no debris.
                    If m.loc.X < 0 Or m.loc.X > GameSize.X Or m.loc.Y < 0 Or m.loc.Y > GameSize.Y Then m.goin = False
                ElseIf Not m.ready Then
                    For Each r In m.rocks
                        r.AI()
                    Next
                    ' All returns True only when every rock has both size components at or below
                    ' zero; a rock with one dimension still positive keeps the slot busy.
                    m.ready = m.rocks.All(Function(r) r.size.X <= 0 And r.size.Y <= 0)
                End If
            Next

            ' Flying into an alien starts a battle; that alien is gone when the ship comes back.
            For Each al In Aliens
                ' Alien positions are never scaled; only offset is added to them when drawn.
                If al.Hitbox() Then
                    ' Aliens is replaced by a new array without that alien. For Each keeps walking
                    ' the old array, and Exit For ensures only one battle screen is added.
                    Aliens = Aliens.Where(Function(x) x IsNot al).ToArray()
                    ScreenManager.AddScreen(New Battle)
                    ScreenManager.UnloadScreen("StarModule")
                    Exit For
                End If
            Next
        End If

        ' Placed every frame, so panning and zooming show while paused.
        If scale > 0 Then SolarBody.Locate(DataBase.CB_StarModule, last, offset, scale)

        ' The selection is cleared every frame and set again while the screen centre lies inside a
        ' body's box; the highest index wins.
        PCInfo.BodyName = "None"
        ' Index 0 is the star, which is tested against its own draw rectangle instead of Drawpt
        ' and DrawSz.
        For n As Integer = 0 To last
            If DataBase.CB_StarModule(n).Drawable Then
                If Not n = 0 Then
                    ' Drawpt is the body's centre.
                    Dim x0 As Integer = CInt(DataBase.CB_StarModule(n).Drawpt.X - (DataBase.CB_StarModule(n).DrawSz.X / 2))
                    Dim x1 As Integer = CInt(DataBase.CB_StarModule(n).Drawpt.X + (DataBase.CB_StarModule(n).DrawSz.X / 2))
                    Dim y0 As Integer = CInt(DataBase.CB_StarModule(n).Drawpt.Y - (DataBase.CB_StarModule(n).DrawSz.Y / 2))
                    Dim y1 As Integer = CInt(DataBase.CB_StarModule(n).Drawpt.Y + (DataBase.CB_StarModule(n).DrawSz.Y / 2))

                    ' The comparisons are strict, so a centre exactly on an edge does not select.
                    ' With a 1280×720 GameSize, a body at (640, 360) sized 40×40 spans 620 to 660
                    ' and is selected.
                    If x0 < GameSize.X / 2 And x1 > GameSize.X / 2 And y0 < GameSize.Y / 2 And y1 > GameSize.Y / 2 Then
                        PCInfo.BodyName = DataBase.CB_StarModule(n).Name
                        Prompt = 2
                        ' With Auto Cling on, flying over a body stops the ship by pausing the tick.
                        If autoCling Then paused = True
                        ' This sets CelestialBodyMenu.type, while the Enter handler sets
                        ' Orbit_Menu.type from PCInfo.Body.
                        CelestialBodyMenu.type = DataBase.CB_StarModule(n).Type
                        ' The Enter handler reads this index.
                        PCInfo.Body = n
                    End If
                Else
                    ' The star's box is its draw rectangle.
                    Dim x0 As Integer = offset.X + 640 - (25 * scale)
                    ' Example: offset (0, 0) at scale 30 gives x0 = -110 and x1 = 1390, so on
                    ' arrival the star's box covers the centre and the star is selected.
                    Dim x1 As Integer = offset.X + 640 - (25 * scale) + (50 * scale)
                    Dim y0 As Integer = offset.Y + 360 - (25 * scale)
                    Dim y1 As Integer = offset.Y + 360 - (25 * scale) + (50 * scale)

                    If x0 < GameSize.X / 2 And x1 > GameSize.X / 2 And y0 < GameSize.Y / 2 And y1 > GameSize.Y / 2 Then
                        PCInfo.BodyName = DataBase.CB_StarModule(n).Name
                        Prompt = 1
                        If autoCling Then paused = True
                        CelestialBodyMenu.type = DataBase.CB_StarModule(n).Type
                        PCInfo.Body = n
                    End If
                End If
            End If
        Next

        ' The map ends at 50000 either way; the warning fades in where Draw paints the dark bands.
        If Math.Abs(offset.X) > 50000 Then
            ' Zeroing the velocity stops thrust from pushing against the limit. For example, 50003
            ' is clamped to 50000.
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
        ' Runs every frame, not on the tick, so the fade speed follows the frame rate.
        If Math.Abs(offset.X) > 48000 Or Math.Abs(offset.Y) > 49000 Then
            outofb = True
            If fade < 1 Then fade += 0.02F
        Else
            outofb = False
            fade = 0
        End If
    End Sub

    Public Overrides Sub Draw()
        ' Sprites appear in call order, later ones on top; PointClamp keeps sprite-sheet pixels
        ' sharp when they are scaled up.
        SpriteBatch.Begin(SpriteSortMode.Immediate, BlendState.AlphaBlend, SamplerState.PointClamp, DepthStencilState.Default, RasterizerState.CullNone)
        For pp = 0 To sters.Length - 1
            ' A star is drawn dark gray in a frame only when GetRandom returns 0, which makes the
            ' field twinkle.
            If Randomz.GetRandom(0, 1000) > 0 Then
                SpriteBatch.Draw(Textures.Null, sters(pp), New Rectangle(0, 0, 1, 1), Color.White)
            Else
                SpriteBatch.Draw(Textures.Null, sters(pp), New Rectangle(0, 0, 1, 1), Color.DarkGray)
            End If
        Next
        ' This rectangle is the same one Update's index-0 selection test uses, so the star and its
        ' hit box match at every zoom.
        SpriteBatch.Draw(Textures.SS, New Rectangle(offset.X + 640 - 25 * scale, offset.Y + 360 - 25 * scale, 50 * scale, 50 * scale), New Rectangle(129, 333, 62, 62), DataBase.CB_StarModule(0).Colour)
        ' Glow alpha grows with brightness: at brightness.X = 255, 255^1.2 ≈ 772, so glowAlpha ≈ 255 and
        ' the overlay is opaque. At about 183 or below glowAlpha is 0 or negative, and XNA's Color
        ' constructor clamps that to fully transparent.
        Dim glowAlpha As Integer = CInt((brightness.X ^ 1.2) - 517) : SpriteBatch.Draw(Textures.SS, New Rectangle(offset.X + 640 - 25 * scale, offset.Y + 360 - 25 * scale, 50 * scale, 50 * scale), New Rectangle(192, 333, 62, 62), New Color(brightness.X, brightness.X, brightness.X, glowAlpha))
        ' The upper bound equals last in Update; index 0 is skipped because the star is drawn
        ' above.
        For zx = 1 To DataBase.CB_StarModule.Length - 1 - limiter
            If DataBase.CB_StarModule(zx).Drawable Then
                ' Entries up to body 0's satts value take the detailed branches; later entries get
                ' the single tinted rock sprite at the end.
                If zx <= DataBase.CB_StarModule(0).satts Then
                    ' Manual bodies pick a 31×31 sheet cell by Name, and the 15.5 origin centres
                    ' that cell on Drawpt, matching the selection box. Unknown names fall back to
                    ' the rock sprite.
                    If DataBase.CB_StarModule(zx).manual Then
                        Select Case DataBase.CB_StarModule(zx).Name
                            Case "Ekzerra"
                                SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_StarModule(zx).Drawpt.X, DataBase.CB_StarModule(zx).Drawpt.Y, DataBase.CB_StarModule(zx).DrawSz.X, DataBase.CB_StarModule(zx).DrawSz.Y), New Rectangle(32, 247, 31, 31), Color.White, DataBase.CB_StarModule(zx).Rotation, New Vector2(15.5F, 15.5F), SpriteEffects.None, 0)
                            Case "Moho" : SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_StarModule(zx).Drawpt.X, DataBase.CB_StarModule(zx).Drawpt.Y, DataBase.CB_StarModule(zx).DrawSz.X, DataBase.CB_StarModule(zx).DrawSz.Y), New Rectangle(95, 123, 31, 31), Color.White, DataBase.CB_StarModule(zx).Rotation, New Vector2(15.5F, 15.5F), SpriteEffects.None, 0)
                            Case "Eve" : SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_StarModule(zx).Drawpt.X, DataBase.CB_StarModule(zx).Drawpt.Y, DataBase.CB_StarModule(zx).DrawSz.X, DataBase.CB_StarModule(zx).DrawSz.Y), New Rectangle(1, 154, 31, 31), Color.White, DataBase.CB_StarModule(zx).Rotation, New Vector2(15.5F, 15.5F), SpriteEffects.None, 0)
                            Case "Kerbin" : SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_StarModule(zx).Drawpt.X, DataBase.CB_StarModule(zx).Drawpt.Y, DataBase.CB_StarModule(zx).DrawSz.X, DataBase.CB_StarModule(zx).DrawSz.Y), New Rectangle(32, 154, 31, 31), Color.White, DataBase.CB_StarModule(zx).Rotation, New Vector2(15.5F, 15.5F), SpriteEffects.None, 0)
                            Case "Mun" : SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_StarModule(zx).Drawpt.X, DataBase.CB_StarModule(zx).Drawpt.Y, DataBase.CB_StarModule(zx).DrawSz.X, DataBase.CB_StarModule(zx).DrawSz.Y), New Rectangle(64, 154, 31, 31), Color.White, DataBase.CB_StarModule(zx).Rotation, New Vector2(15.5F, 15.5F), SpriteEffects.None, 0)
                            Case "Duna" : SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_StarModule(zx).Drawpt.X, DataBase.CB_StarModule(zx).Drawpt.Y, DataBase.CB_StarModule(zx).DrawSz.X, DataBase.CB_StarModule(zx).DrawSz.Y), New Rectangle(95, 154, 31, 31), Color.White, DataBase.CB_StarModule(zx).Rotation, New Vector2(15.5F, 15.5F), SpriteEffects.None, 0)
                            ' This is the only named case tinted with the body's Colour instead of
                            ' white.
                            Case "Ike" : SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_StarModule(zx).Drawpt.X, DataBase.CB_StarModule(zx).Drawpt.Y, DataBase.CB_StarModule(zx).DrawSz.X, DataBase.CB_StarModule(zx).DrawSz.Y), New Rectangle(64, 92, 31, 31), DataBase.CB_StarModule(zx).Colour, DataBase.CB_StarModule(zx).Rotation, New Vector2(15.5F, 15.5F), SpriteEffects.None, 0)
                            Case "Dres" : SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_StarModule(zx).Drawpt.X, DataBase.CB_StarModule(zx).Drawpt.Y, DataBase.CB_StarModule(zx).DrawSz.X, DataBase.CB_StarModule(zx).DrawSz.Y), New Rectangle(1, 185, 31, 31), Color.White, DataBase.CB_StarModule(zx).Rotation, New Vector2(15.5F, 15.5F), SpriteEffects.None, 0)
                            Case "Jool" : SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_StarModule(zx).Drawpt.X, DataBase.CB_StarModule(zx).Drawpt.Y, DataBase.CB_StarModule(zx).DrawSz.X, DataBase.CB_StarModule(zx).DrawSz.Y), New Rectangle(32, 185, 31, 31), Color.White, DataBase.CB_StarModule(zx).Rotation, New Vector2(15.5F, 15.5F), SpriteEffects.None, 0)
                            Case "Laythe" : SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_StarModule(zx).Drawpt.X, DataBase.CB_StarModule(zx).Drawpt.Y, DataBase.CB_StarModule(zx).DrawSz.X, DataBase.CB_StarModule(zx).DrawSz.Y), New Rectangle(64, 185, 31, 31), Color.White, DataBase.CB_StarModule(zx).Rotation, New Vector2(15.5F, 15.5F), SpriteEffects.None, 0)
                            Case "Vall" : SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_StarModule(zx).Drawpt.X, DataBase.CB_StarModule(zx).Drawpt.Y, DataBase.CB_StarModule(zx).DrawSz.X, DataBase.CB_StarModule(zx).DrawSz.Y), New Rectangle(95, 185, 31, 31), Color.White, DataBase.CB_StarModule(zx).Rotation, New Vector2(15.5F, 15.5F), SpriteEffects.None, 0)
                            Case "Tylo" : SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_StarModule(zx).Drawpt.X, DataBase.CB_StarModule(zx).Drawpt.Y, DataBase.CB_StarModule(zx).DrawSz.X, DataBase.CB_StarModule(zx).DrawSz.Y), New Rectangle(1, 216, 31, 31), Color.White, DataBase.CB_StarModule(zx).Rotation, New Vector2(15.5F, 15.5F), SpriteEffects.None, 0)
                            Case "Pol" : SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_StarModule(zx).Drawpt.X, DataBase.CB_StarModule(zx).Drawpt.Y, DataBase.CB_StarModule(zx).DrawSz.X, DataBase.CB_StarModule(zx).DrawSz.Y), New Rectangle(32, 216, 31, 31), Color.White, DataBase.CB_StarModule(zx).Rotation, New Vector2(15.5F, 15.5F), SpriteEffects.None, 0)
                            Case "Eeloo" : SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_StarModule(zx).Drawpt.X, DataBase.CB_StarModule(zx).Drawpt.Y, DataBase.CB_StarModule(zx).DrawSz.X, DataBase.CB_StarModule(zx).DrawSz.Y), New Rectangle(64, 216, 31, 31), Color.White, DataBase.CB_StarModule(zx).Rotation, New Vector2(15.5F, 15.5F), SpriteEffects.None, 0)
                            Case "Mann" : SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_StarModule(zx).Drawpt.X, DataBase.CB_StarModule(zx).Drawpt.Y, DataBase.CB_StarModule(zx).DrawSz.X, DataBase.CB_StarModule(zx).DrawSz.Y), New Rectangle(64, 247, 31, 31), Color.White, DataBase.CB_StarModule(zx).Rotation, New Vector2(15.5F, 15.5F), SpriteEffects.None, 0)
                            Case "Polyphemus" : SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_StarModule(zx).Drawpt.X, DataBase.CB_StarModule(zx).Drawpt.Y, DataBase.CB_StarModule(zx).DrawSz.X, DataBase.CB_StarModule(zx).DrawSz.Y), New Rectangle(32, 123, 31, 31), Color.White, DataBase.CB_StarModule(zx).Rotation, New Vector2(15.5F, 15.5F), SpriteEffects.None, 0)
                            Case "Pandora" : SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_StarModule(zx).Drawpt.X, DataBase.CB_StarModule(zx).Drawpt.Y, DataBase.CB_StarModule(zx).DrawSz.X, DataBase.CB_StarModule(zx).DrawSz.Y), New Rectangle(1, 123, 31, 31), Color.White, DataBase.CB_StarModule(zx).Rotation, New Vector2(15.5F, 15.5F), SpriteEffects.None, 0)
                            Case "Hel" : SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_StarModule(zx).Drawpt.X, DataBase.CB_StarModule(zx).Drawpt.Y, DataBase.CB_StarModule(zx).DrawSz.X, DataBase.CB_StarModule(zx).DrawSz.Y), New Rectangle(95, 247, 31, 31), Color.White, DataBase.CB_StarModule(zx).Rotation, New Vector2(15.5F, 15.5F), SpriteEffects.None, 0)
                            Case "Octopopoulos" : SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_StarModule(zx).Drawpt.X, DataBase.CB_StarModule(zx).Drawpt.Y, DataBase.CB_StarModule(zx).DrawSz.X, DataBase.CB_StarModule(zx).DrawSz.Y), New Rectangle(1, 278, 31, 31), Color.White, DataBase.CB_StarModule(zx).Rotation, New Vector2(15.5F, 15.5F), SpriteEffects.None, 0)
                            Case "Sovyett" : SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_StarModule(zx).Drawpt.X, DataBase.CB_StarModule(zx).Drawpt.Y, DataBase.CB_StarModule(zx).DrawSz.X, DataBase.CB_StarModule(zx).DrawSz.Y), New Rectangle(32, 278, 31, 31), Color.White, DataBase.CB_StarModule(zx).Rotation, New Vector2(15.5F, 15.5F), SpriteEffects.None, 0)
                            Case "Blob" : SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_StarModule(zx).Drawpt.X, DataBase.CB_StarModule(zx).Drawpt.Y, DataBase.CB_StarModule(zx).DrawSz.X, DataBase.CB_StarModule(zx).DrawSz.Y), New Rectangle(64, 278, 31, 31), Color.White, DataBase.CB_StarModule(zx).Rotation, New Vector2(15.5F, 15.5F), SpriteEffects.None, 0)
                            Case "Home" : SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_StarModule(zx).Drawpt.X, DataBase.CB_StarModule(zx).Drawpt.Y, DataBase.CB_StarModule(zx).DrawSz.X, DataBase.CB_StarModule(zx).DrawSz.Y), New Rectangle(95, 278, 31, 31), Color.White, DataBase.CB_StarModule(zx).Rotation, New Vector2(15.5F, 15.5F), SpriteEffects.None, 0)
                            Case "Proxima Centauri b" : SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_StarModule(zx).Drawpt.X, DataBase.CB_StarModule(zx).Drawpt.Y, DataBase.CB_StarModule(zx).DrawSz.X, DataBase.CB_StarModule(zx).DrawSz.Y), New Rectangle(1, 309, 31, 31), Color.White, DataBase.CB_StarModule(zx).Rotation, New Vector2(15.5F, 15.5F), SpriteEffects.None, 0)
                            Case Else
                                SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_StarModule(zx).Drawpt.X, DataBase.CB_StarModule(zx).Drawpt.Y, DataBase.CB_StarModule(zx).DrawSz.X, DataBase.CB_StarModule(zx).DrawSz.Y), New Rectangle(3, 8, 21, 18), DataBase.CB_StarModule(zx).Colour, DataBase.CB_StarModule(zx).Rotation, New Vector2(10, 12), SpriteEffects.None, 0)
                        End Select
                    Else
                        ' Non-manual bodies at least 12 wide are layered from 29×29 cells by
                        ' gastype: four layers for 0, two for 1, three for 2 and 3, and then the
                        ' shared overlay. Colous must have as many entries as the case reads.
                        If DataBase.CB_StarModule(zx).Size.X >= 12 Then
                            Select Case DataBase.CB_StarModule(zx).gastype
                                Case 0
                                    SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_StarModule(zx).Drawpt.X, DataBase.CB_StarModule(zx).Drawpt.Y, DataBase.CB_StarModule(zx).DrawSz.X, DataBase.CB_StarModule(zx).DrawSz.Y), New Rectangle(287, 332, 29, 29), DataBase.CB_StarModule(zx).Colour, DataBase.CB_StarModule(zx).Rotation, New Vector2(14.5, 14.5), SpriteEffects.None, 0)
                                    SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_StarModule(zx).Drawpt.X, DataBase.CB_StarModule(zx).Drawpt.Y, DataBase.CB_StarModule(zx).DrawSz.X, DataBase.CB_StarModule(zx).DrawSz.Y), New Rectangle(318, 332, 29, 29), DataBase.CB_StarModule(zx).Colous(0), DataBase.CB_StarModule(zx).Rotation, New Vector2(14.5, 14.5), SpriteEffects.None, 0)
                                    SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_StarModule(zx).Drawpt.X, DataBase.CB_StarModule(zx).Drawpt.Y, DataBase.CB_StarModule(zx).DrawSz.X, DataBase.CB_StarModule(zx).DrawSz.Y), New Rectangle(349, 332, 29, 29), DataBase.CB_StarModule(zx).Colous(1), DataBase.CB_StarModule(zx).Rotation, New Vector2(14.5, 14.5), SpriteEffects.None, 0)
                                    SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_StarModule(zx).Drawpt.X, DataBase.CB_StarModule(zx).Drawpt.Y, DataBase.CB_StarModule(zx).DrawSz.X, DataBase.CB_StarModule(zx).DrawSz.Y), New Rectangle(380, 332, 29, 29), DataBase.CB_StarModule(zx).Colous(2), DataBase.CB_StarModule(zx).Rotation, New Vector2(14.5, 14.5), SpriteEffects.None, 0)
                                Case 1
                                    SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_StarModule(zx).Drawpt.X, DataBase.CB_StarModule(zx).Drawpt.Y, DataBase.CB_StarModule(zx).DrawSz.X, DataBase.CB_StarModule(zx).DrawSz.Y), New Rectangle(411, 332, 29, 29), DataBase.CB_StarModule(zx).Colour, DataBase.CB_StarModule(zx).Rotation, New Vector2(14.5, 14.5), SpriteEffects.None, 0)
                                    SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_StarModule(zx).Drawpt.X, DataBase.CB_StarModule(zx).Drawpt.Y, DataBase.CB_StarModule(zx).DrawSz.X, DataBase.CB_StarModule(zx).DrawSz.Y), New Rectangle(442, 332, 29, 29), DataBase.CB_StarModule(zx).Colous(0), DataBase.CB_StarModule(zx).Rotation, New Vector2(14.5, 14.5), SpriteEffects.None, 0)
                                Case 2
                                    SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_StarModule(zx).Drawpt.X, DataBase.CB_StarModule(zx).Drawpt.Y, DataBase.CB_StarModule(zx).DrawSz.X, DataBase.CB_StarModule(zx).DrawSz.Y), New Rectangle(256, 332, 29, 29), DataBase.CB_StarModule(zx).Colour, DataBase.CB_StarModule(zx).Rotation, New Vector2(14.5, 14.5), SpriteEffects.None, 0)
                                    SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_StarModule(zx).Drawpt.X, DataBase.CB_StarModule(zx).Drawpt.Y, DataBase.CB_StarModule(zx).DrawSz.X, DataBase.CB_StarModule(zx).DrawSz.Y), New Rectangle(473, 332, 29, 29), DataBase.CB_StarModule(zx).Colous(0), DataBase.CB_StarModule(zx).Rotation, New Vector2(14.5, 14.5), SpriteEffects.None, 0)
                                    SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_StarModule(zx).Drawpt.X, DataBase.CB_StarModule(zx).Drawpt.Y, DataBase.CB_StarModule(zx).DrawSz.X, DataBase.CB_StarModule(zx).DrawSz.Y), New Rectangle(256, 363, 29, 29), DataBase.CB_StarModule(zx).Colous(1), DataBase.CB_StarModule(zx).Rotation, New Vector2(14.5, 14.5), SpriteEffects.None, 0)
                                Case 3
                                    SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_StarModule(zx).Drawpt.X, DataBase.CB_StarModule(zx).Drawpt.Y, DataBase.CB_StarModule(zx).DrawSz.X, DataBase.CB_StarModule(zx).DrawSz.Y), New Rectangle(256, 332, 29, 29), DataBase.CB_StarModule(zx).Colour, DataBase.CB_StarModule(zx).Rotation, New Vector2(14.5, 14.5), SpriteEffects.None, 0)
                                    SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_StarModule(zx).Drawpt.X, DataBase.CB_StarModule(zx).Drawpt.Y, DataBase.CB_StarModule(zx).DrawSz.X, DataBase.CB_StarModule(zx).DrawSz.Y), New Rectangle(287, 332, 29, 29), DataBase.CB_StarModule(zx).Colous(0), DataBase.CB_StarModule(zx).Rotation, New Vector2(14.5, 14.5), SpriteEffects.None, 0)
                                    SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_StarModule(zx).Drawpt.X, DataBase.CB_StarModule(zx).Drawpt.Y, DataBase.CB_StarModule(zx).DrawSz.X, DataBase.CB_StarModule(zx).DrawSz.Y), New Rectangle(442, 332, 29, 29), DataBase.CB_StarModule(zx).Colous(1), DataBase.CB_StarModule(zx).Rotation, New Vector2(14.5, 14.5), SpriteEffects.None, 0)
                            End Select
                            ' Drawn for every gastype, so a value outside 0 to 3 shows only this
                            ' overlay.
                            SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_StarModule(zx).Drawpt.X, DataBase.CB_StarModule(zx).Drawpt.Y, DataBase.CB_StarModule(zx).DrawSz.X, DataBase.CB_StarModule(zx).DrawSz.Y), New Rectangle(130, 397, 29, 29), Color.White, DataBase.CB_StarModule(zx).Rotation, New Vector2(14.5, 14.5), SpriteEffects.None, 0)
                        Else
                            ' Smaller bodies whose name contains "Asteroid" use the tinted rock
                            ' sprite; the others use their own picture plus an overlay.
                            If DataBase.CB_StarModule(zx).Name.Contains("Asteroid") Then
                                SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_StarModule(zx).Drawpt.X, DataBase.CB_StarModule(zx).Drawpt.Y, DataBase.CB_StarModule(zx).DrawSz.X, DataBase.CB_StarModule(zx).DrawSz.Y), New Rectangle(3, 8, 21, 18), DataBase.CB_StarModule(zx).Colour, DataBase.CB_StarModule(zx).Rotation, New Vector2(10, 12), SpriteEffects.None, 0)
                            Else
                                ' PlanetPictures is indexed with the same zx as CB_StarModule, so it
                                ' must be at least as long and in the same order.
                                SpriteBatch.Draw(PlanetPictures(zx), New Rectangle(DataBase.CB_StarModule(zx).Drawpt.X, DataBase.CB_StarModule(zx).Drawpt.Y, DataBase.CB_StarModule(zx).DrawSz.X, DataBase.CB_StarModule(zx).DrawSz.Y), New Rectangle(0, 0, 31, 31), Color.White, DataBase.CB_StarModule(zx).Rotation, New Vector2(15.5F, 15.5F), SpriteEffects.None, 0)

                                SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_StarModule(zx).Drawpt.X, DataBase.CB_StarModule(zx).Drawpt.Y, DataBase.CB_StarModule(zx).DrawSz.X, DataBase.CB_StarModule(zx).DrawSz.Y), New Rectangle(129, 396, 31, 31), Color.White, DataBase.CB_StarModule(zx).Rotation, New Vector2(15.5F, 15.5F), SpriteEffects.None, 0)
                            End If
                        End If
                    End If
                Else
                    ' Bodies past satts use the rock cell with a (10.5, 9) origin.
                    SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_StarModule(zx).Drawpt.X, DataBase.CB_StarModule(zx).Drawpt.Y, DataBase.CB_StarModule(zx).DrawSz.X, DataBase.CB_StarModule(zx).DrawSz.Y), New Rectangle(3, 8, 21, 18), DataBase.CB_StarModule(zx).Colour, DataBase.CB_StarModule(zx).Rotation, New Vector2(10.5, 9), SpriteEffects.None, 0)

                End If
            End If ' End Drawable
        Next
        ' Red 14×14 marker centred on the screen, where missiles start.
        SpriteBatch.Draw(Textures.SS, New Rectangle(GameSize.X / 2 - 7, GameSize.Y / 2 - 7, 14, 14), New Rectangle(57, 1, 14, 14), Color.Red)
        For yx = 0 To missilea.Length - 1
            If missilea(yx).goin Then
                ' 6×12 sprite rotated about its centre by the launch heading.
                SpriteBatch.Draw(Textures.SS, New Rectangle(missilea(yx).loc.X, missilea(yx).loc.Y, 6, 12), New Rectangle(133, 92, 6, 12), Color.White, missilea(yx).rot, New Vector2(3, 6), SpriteEffects.None, 0)
            End If
            ' Rocks are drawn whenever ready is False, whether or not the missile itself is still
            ' flying.
            For xx = 0 To missilea(yx).rocks.Length - 1
                If Not missilea(yx).ready Then
                    ' Debris is placed relative to the body at index hitBody, so hitBody must be a
                    ' valid index even when the missile is not flying. Sin(size.X + loc.X) gives
                    ' each rock a fixed angle between -1 and 1 rad that stays the same from frame
                    ' to frame.
                    SpriteBatch.Draw(Textures.SS, New Rectangle(DataBase.CB_StarModule(missilea(yx).hitBody).Drawpt.X + missilea(yx).rocks(xx).loc.X, DataBase.CB_StarModule(missilea(yx).hitBody).Drawpt.Y + missilea(yx).rocks(xx).loc.Y, missilea(yx).rocks(xx).size.X, missilea(yx).rocks(xx).size.Y), New Rectangle(3, 8, 21, 18), New Color(107, 93, 84), Math.Sin(missilea(yx).rocks(xx).size.X + missilea(yx).rocks(xx).loc.X), New Vector2(10.5, 9), SpriteEffects.None, 0)
                End If
            Next xx
        Next yx
        ' Aliens is read only when the current star has aliens, and then it must be non-null.
        If Stars.Locations(PCInfo.StarNo).Aliens Then
            For yx = 0 To Aliens.Length - 1
                ' Only aliens whose screen position, location + offset, is near the 1280×720
                ' window are drawn; the -25 and -19 lower bounds are half of the 50×38 draw size.
                If Aliens(yx).location.X + offset.X < 1280 And Aliens(yx).location.X + offset.X > -25 And Aliens(yx).location.Y + offset.Y < 720 And Aliens(yx).location.Y + offset.Y > -19 Then
                    SpriteBatch.Draw(Textures.SS, New Rectangle(Aliens(yx).location.X + offset.X, Aliens(yx).location.Y + offset.Y, 50, 38), New Rectangle(444, 14, 25, 19), Color.White, Aliens(yx).rotation, New Vector2(12.5, 9.5), SpriteEffects.None, 0)
                    ' A hit alien flickers, because the red overlay is drawn only in frames where
                    ' GetRandom returns 1.
                    If Aliens(yx).hit And Randomz.GetRandom(0, 2) = 1 Then
                        SpriteBatch.Draw(Textures.SS, New Rectangle(Aliens(yx).location.X + offset.X, Aliens(yx).location.Y + offset.Y, 50, 38), New Rectangle(444, 14, 25, 19), Color.Red, Aliens(yx).rotation, New Vector2(12.5, 9.5), SpriteEffects.None, 0)
                    End If
                End If
            Next
        End If

        ' Same heading formula as the missile launch, so a ship with no thrust points up and
        ' missiles leave along the drawn nose.
        Dim rot As Single = Math.Atan2(hvel, vvel)
        'Draw Ship
        If blazin Then
            ' aminate swaps between the two flame frames as it cycles.
            If aminate > 10 Then
                SpriteBatch.Draw(Textures.SS, New Rectangle(GameSize.X / 2, GameSize.Y / 2, 36, 42), New Rectangle(148, 108, 18, 21), Color.White, rot, New Vector2(9, 10), SpriteEffects.None, 0)
            Else
                SpriteBatch.Draw(Textures.SS, New Rectangle(GameSize.X / 2, GameSize.Y / 2, 36, 44), New Rectangle(167, 108, 18, 22), Color.White, rot, New Vector2(9, 10), SpriteEffects.None, 0)
            End If
        Else
            SpriteBatch.Draw(Textures.SS, New Rectangle(GameSize.X / 2, GameSize.Y / 2, 36, 40), New Rectangle(129, 108, 18, 20), Color.White, rot, New Vector2(9, 10), SpriteEffects.None, 0)
        End If
        ' A small pointer circles the ship on a 25-pixel origin and faces the star, whose screen
        ' offset from the centre is (offset.X, offset.Y). For example, offset (0, -500) puts the
        ' star 500 pixels above, and Atan2(0, 500) = 0 points up.
        SpriteBatch.Draw(Textures.SS, New Rectangle(GameSize.X / 2, GameSize.Y / 2, 14, 18), New Rectangle(130, 53, 7, 9), Color.White, Math.Atan2(offset.X, -offset.Y), New Vector2(3.5, 25), SpriteEffects.None, 0)

        If offset.X > 48000 Then
            SpriteBatch.Draw(Textures.Null, New Rectangle(-50000 + offset.X + 640, 0, -800, 2000), New Color(10, 10, 10))
        ElseIf offset.X < -48000 Then
            ' The band starts where the map edge falls on screen. For example, offset.X -49500
            ' puts it at x = 1140, covering the right side.
            SpriteBatch.Draw(Textures.Null, New Rectangle(50000 + offset.X + 640, 0, 800, 720), New Color(10, 10, 10))
        End If
        If offset.Y > 49000 Then
            SpriteBatch.Draw(Textures.Null, New Rectangle(0, -50000 + offset.Y + 360, 1280, -800), New Color(10, 10, 10))
        ElseIf offset.Y < -49000 Then
            SpriteBatch.Draw(Textures.Null, New Rectangle(0, 50000 + offset.Y + 360, 1280, 800), New Color(10, 10, 10))
        End If

        If outofb Then
            ' The box is centred on the measured text width. Multiplying by fade scales every
            ' channel, so the box and text fade in together from invisible.
            SpriteBatch.Draw(Textures.Null, New Rectangle(CInt(638 - Arial_16.MeasureString("Going Out Of Range").X / 2), 200, CInt(Arial_16.MeasureString("Going Out Of Range").X + 4), 40), Color.Red * fade)
            ' "WARNING" is drawn twice, half a pixel apart, which thickens the strokes.
            SpriteBatch.DrawString(Arial_16, "WARNING", New Vector2(CSng(639.5 - Arial_16.MeasureString("WARNING").X / 2), 201), Color.Black * fade)
            SpriteBatch.DrawString(Arial_16, "WARNING", New Vector2(640 - Arial_16.MeasureString("WARNING").X / 2, 201), Color.Black * fade)
            SpriteBatch.DrawString(Arial_16, "Going Out Of Range", New Vector2(640 - Arial_16.MeasureString("Going Out Of Range").X / 2, 221), Color.White * fade)
        End If

        SpriteBatch.Draw(Textures.Null, New Rectangle(1070, 600, 210, 120), Color.White)
        If Not (PCInfo.BodyName = "None") Then
            SpriteBatch.DrawString(OCRAEXT8, PCInfo.BodyName & " - Press Enter.", New Vector2(1072, 601), Color.Black)
        End If
        SpriteBatch.Draw(Textures.Null, New Rectangle(1075, 615, 200, 100), Color.Black)
        ' The red centre marker is drawn before and again after the dots, so it ends up on top of
        ' them.
        SpriteBatch.Draw(Textures.SS, New Rectangle(1171, 661, 10, 10), New Rectangle(72, 2, 10, 10), Color.Red)
        ' Dots are drawn for entries 0 to satts that are Showing, showme, have parint 0 and are
        ' not asteroids; the star gets its own 7×7 cell.
        For yx = 0 To DataBase.CB_StarModule(0).satts
            If DataBase.CB_StarModule(yx).Showing And Not DataBase.CB_StarModule(yx).Name.Contains("Asteroid") And DataBase.CB_StarModule(yx).showme And DataBase.CB_StarModule(yx).parint = 0 Then
                If yx = 0 Then
                    SpriteBatch.Draw(Textures.SS, New Rectangle(1172 + DataBase.CB_StarModule(yx).MiniMap.X, 662 + DataBase.CB_StarModule(yx).MiniMap.Y, 5, 5), New Rectangle(101, 2, 7, 7), DataBase.CB_StarModule(yx).Colour)
                Else
                    SpriteBatch.Draw(Textures.SS, New Rectangle(1172 + DataBase.CB_StarModule(yx).MiniMap.X, 662 + DataBase.CB_StarModule(yx).MiniMap.Y, 5, 5), New Rectangle(84, 2, 5, 5), DataBase.CB_StarModule(yx).Colour)
                End If
            End If
        Next
        SpriteBatch.Draw(Textures.SS, New Rectangle(1171, 661, 10, 10), New Rectangle(72, 2, 10, 10), Color.Red)
        SpriteBatch.Draw(Textures.Null, New Rectangle(1155, 20, 125, 20), (Color.Black * 0.87))
        ' CStr on a Boolean prints "True" or "False".
        SpriteBatch.DrawString(Arial_16, "Auto Cling: " & CStr(autoCling), New Vector2(1155, 21), Color.White)

        If Stars.Locations(PCInfo.StarNo).Aliens Then
            ' Radar face, 160×160, at the bottom left; its centre is at (80, 640).
            SpriteBatch.Draw(Textures.SS, New Rectangle(0, 560, 160, 160), New Rectangle(229, 453, 26, 26), Color.White)
            ' The sweep line turns by Millisecond / 157, going from 0 to about 6.36 rad over each
            ' second, so it makes roughly one turn per second and jumps back at each second.
            SpriteBatch.Draw(Textures.SS, New Rectangle(80, 640, 80, 1), New Rectangle(229, 482, 26, 1), Color.White, DateTime.Now.Millisecond / 157, New Vector2(0, 0), SpriteEffects.None, 0)

            For yx = 0 To Aliens.Length - 1
                ' Aliens within ±26000 of the view are plotted, and dividing by 500 maps 26000 to
                ' 52 pixels. For example, an alien 10000 pixels to the right lands at x = 100.
                If Aliens(yx).location.X + offset.X - 640 < 26000 And Aliens(yx).location.X + offset.X - 640 > -26000 And Aliens(yx).location.Y + offset.Y - 480 > -26000 And Aliens(yx).location.Y + offset.Y - 480 < 26000 Then
                    SpriteBatch.Draw(Textures.SS, New Rectangle(80 + (Aliens(yx).location.X + offset.X - 640) / 500, 640 + (Aliens(yx).location.Y + offset.Y - 480) / 500, 2, 2), New Rectangle(229, 486, 5, 5), Color.White)
                End If
            Next
        End If
        ' Ends the batch that Begin opened; every draw above must come before it.
        SpriteBatch.End()
    End Sub
End Class
