' Runs the surface phase of a landing: it builds a height map of 100001 ground columns, then on
' each tick moves the descending lander or the released rover over it and draws ground, sea,
' lander, rover and gauges. Gen fills the shared Terrain array by a random walk and flattens a
' strip after each fixed monolith column. The constructor and the debug Z key both call Gen with
' the current body's sea height. Update runs the rover states or tests the lander for touchdown,
' splash or crash, and a finished crash returns to orbit. Draw reads the same Terrain, sl, Landing
' and Rover values, and it also grants monolith achievements and moves the rover from state 4 to
' state 6.
Imports Microsoft.Xna.Framework
Imports Microsoft.Xna.Framework.Graphics
Imports Microsoft.Xna.Framework.Input

''' <summary>
''' Screen registered under the name Genterr. The crash path in Update unloads it by that name,
''' together with the Landing and Weather screens.
''' </summary>
Public Class GenerateTerrain : Inherits BaseScreen
    ''' <summary>
    ''' Height map indexed by world column; Y is the ground's screen row before Landing.Height is
    ''' added, so a larger Y means lower ground. Gen rewrites all 100001 entries. Draw reads from
    ''' Landing.exx up to exx + 1280 / width, so exx must leave that many columns before the end of
    ''' the array.
    ''' </summary>
    Public Shared Terrain(100000) As Biome
    Private Music As Audio.SoundEffect
    ''' <summary>
    ''' width is the pixel width of one column in Draw; with 2, 641 columns span the 1280-pixel
    ''' screen and column exx+320 falls under x 640, where the lander and rover are drawn. piece is
    ''' the band length Gen tests with i Mod piece and rerolls on every column. Gen also rerolls c,
    ''' and the crash reset puts all three back to these starting values.
    ''' </summary>
    Public Shared c As Integer = 1, width As Integer = 2, piece As Integer = 20
    ''' <summary>
    ''' Milliseconds gathered since the last tick. Update runs its logic only once more than 2 ms
    ''' have built up and then zeroes this, so a tick is tied to frames rather than to a fixed rate.
    ''' </summary>
    Dim AniTime As Double = 0.0
    ''' <summary>
    ''' Sea level in the same units as Terrain.Y, so a column whose Y is greater than sl lies under
    ''' water. Gen sets it from its sealevel argument, the debug G and H keys nudge it, and the
    ''' crash reset sets it to 730.
    ''' </summary>
    Public Shared sl As Integer
    ''' <summary>
    ''' Copied from the body's hasocean flag whenever the constructor or the Z key regenerates the
    ''' ground. It gates every sea strip, splash test and float check.
    ''' </summary>
    Dim hasocean As Boolean = True


    ''' <summary>
    ''' Picks the body record and generates the terrain at that record's oceanH, or at 0 when the
    ''' body has no ocean, before the first Update or Draw reads Terrain.
    ''' </summary>
    Public Sub New()
        Name = "Genterr"
        State = ScreenState.Active
        ' A star named Sun reads body data from CB_SunSS and any other star reads from
        ' CB_StarModule, indexed by PCInfo.Body. The same split repeats wherever body data is
        ' read.
        Select Case PCInfo.StarName
            Case "Sun"
                If DataBase.CB_SunSS(PCInfo.Body).hasocean Then
                    hasocean = True
                    Gen(0, c, 0.4, 1, DataBase.CB_SunSS(PCInfo.Body).oceanH)
                Else
                    hasocean = False
                    Gen(0, c, 0.4, 1, 0)
                End If
            Case Else
                If DataBase.CB_StarModule(PCInfo.Body).hasocean Then
                    hasocean = True
                    Gen(0, c, 0.4, 1, DataBase.CB_StarModule(PCInfo.Body).oceanH)
                Else
                    hasocean = False
                    Gen(0, c, 0.4, 1, 0)
                End If
        End Select

        ' Or evaluates both sides, and either condition alone pushes the Weather screen on top of
        ' this one.
        If Landing.atmosphere = True Or Landing.weather > 0 Then
            ScreenManager.AddScreen(New Weather)
        End If
    End Sub

    ''' <summary>
    ''' Shared tick counter for sprite animation that cycles from 0 to 100. Draw picks rover frames
    ''' from its ranges, and the low-energy bar blinks while it is above 70.
    ''' </summary>
    Public Shared roveranim As Integer = 0
    ''' <summary>
    ''' 0 while the lander is intact, 1 after a hard or uneven touchdown, and 2 after the lander
    ''' drops into the sea. Any value above 0 makes Update count down crashCountdown and makes Draw
    ''' show the wreck sprite.
    ''' </summary>
    Public Shared deathtype As Integer = 0

    ''' <summary>
    ''' The debug keys work only while Debug.Enabled is set. The inventory key works at any time.
    ''' </summary>
    Public Overrides Sub HandleInput()
        If Debug.Enabled = True Then
            If Input.KeyPressed(Keys.Z) = True Then
                Dim sfad As Single = GetRandom(1, 10)
                deathtype = 0

                ' Regenerates the ground exactly as the constructor does, so the same body data
                ' and sea level apply.
                Select Case PCInfo.StarName
                    Case "Sun"
                        If DataBase.CB_SunSS(PCInfo.Body).hasocean Then
                            hasocean = True
                            Gen(0, c, 0.4, 1, DataBase.CB_SunSS(PCInfo.Body).oceanH)
                        Else
                            hasocean = False
                            Gen(0, c, 0.4, 1, 0)
                        End If
                    Case Else
                        If DataBase.CB_StarModule(PCInfo.Body).hasocean Then
                            hasocean = True
                            Gen(0, c, 0.4, 1, DataBase.CB_StarModule(PCInfo.Body).oceanH)
                        Else
                            hasocean = False
                            Gen(0, c, 0.4, 1, 0)
                        End If
                End Select
                ' Puts the lander back into flight at Height 450 with a 50-tick crash countdown.
                ' deathtype was cleared above, so Update treats this as a fresh descent.
                Landing.landed = False
                Landing.Height = 450
                crashCountdown = 50
            End If

            ' KeyDown stays true on every frame while the key is held, so G and H move sea level
            ' by one unit per frame. A larger sl draws the sea lower on screen.
            If Input.KeyDown(Keys.G) Then sl += 1
            If Input.KeyDown(Keys.H) Then sl -= 1 : Console.WriteLine(sl)
        End If

        If Input.KeyPressed(Keys.I) And PlayerShit.InvOpen = False Then ScreenManager.AddScreen(New Inventory) : PlayerShit.InvOpen = True
    End Sub

    ''' <summary>
    ''' Every part of the logic runs only on ticks. Once the rover is released it follows the ground
    ''' and runs its state actions; before release, the lander is tested against the 15 columns
    ''' under it.
    ''' </summary>
    Public Overrides Sub Update()

        AniTime += GameTime.ElapsedGameTime.TotalMilliseconds
        ' At 60 frames per second each frame adds about 16.7 ms, so every frame becomes a tick;
        ' the threshold only skips frames shorter than 2 ms.
        If AniTime > 2 Then
            AniTime = 0
            wavePhase += 0.1
            roveranim += 1
            ' Wrapping after 100 gives the 101 values 0 to 100 that Draw's frame ranges cover.
            If roveranim > 100 Then roveranim = 0
            If Landing.released Then

                ' Column exx+320 is the one under the rover. A Y greater than sl puts it under
                ' water, so with the floatie the rover floats in state 7, and without it the rover
                ' falls back to state 0.
                If Terrain(320 + Landing.exx).Y > sl And hasocean Then
                    If PlayerShit.HasFloatie Then
                        Rover.stait = 7
                    Else
                        Rover.stait = 0
                    End If
                End If
                ' Sample columns 315 and 326 sit 11 columns apart around the rover's column 320,
                ' and they set its slope.
                Dim h As New Point(315, 326)

                Dim y, x As Integer
                ' Height is added to both samples and cancels in y - x, so the rise is
                ' Terrain(exx+315).Y - Terrain(exx+326).Y over a run of 11 columns.
                y = Landing.Height + Terrain(Landing.exx + h.X).Y
                x = Landing.Height + Terrain(Landing.exx + h.Y).Y
                Dim vecter As New Vector2(11, y - x)
                ' A rise of less than 3 over 11 columns counts as level ground.
                If Math.Abs(vecter.Y) < 3 Then Rover.OnLevelGround = True Else Rover.OnLevelGround = False

                ' Negated because screen y grows downward. Example: Y 400 at column 315 and 406 at
                ' column 326 give a vector of (11, -6), which is not level, and roverTilt =
                ' -Atan2(-6, 11), about 0.50 radians; Draw uses this as the rover's rotation.
                roverTilt = Math.Atan2(vecter.Y, vecter.X) * -1


                ' Screen row at which the ground under the rover is held. Draw places the rover at
                ' about this row.
                Dim groundY As Integer = 420
                ' A floating rover does not scroll the world. It only leaves state 7 for state 1
                ' when the ground under it rises above row 420 and the resulting negative offset
                ' is less than sl.
                If Rover.stait = 7 Then
                    If Landing.Height + Terrain(Landing.exx + h.X + 5).Y < groundY Then
                        Dim groundOffset As Integer = Landing.Height + Terrain(Landing.exx + h.X + 5).Y - groundY
                        If Rover.stait = 7 And groundOffset < sl Then Rover.stait = 1
                    End If
                Else


                    ' Scrolls the world so the ground under the rover (h.X + 5 = column 320) sits
                    ' at screen y 420. LanderOffsetY moves the other way so the lander sprite keeps its
                    ' place on the ground. For example, Height 100 and Y 330 give 430, so groundOffset
                    ' = 10, Height becomes 90 and LanderOffsetY grows by 10.
                    If Landing.Height + Terrain(Landing.exx + h.X + 5).Y < groundY Then
                        Dim groundOffset As Integer = Landing.Height + Terrain(Landing.exx + h.X + 5).Y - groundY
                        If Rover.stait = 7 And groundOffset < sl Then Rover.stait = 1
                        Landing.Height = Landing.Height - groundOffset
                        Landing.LanderOffsetY = Landing.LanderOffsetY + groundOffset
                    ElseIf Landing.Height + Terrain(Landing.exx + h.X + 5).Y > groundY Then
                        Dim groundOffset As Integer = Landing.Height + Terrain(Landing.exx + h.X + 5).Y - groundY
                        If Rover.stait = 7 And groundOffset < sl Then Rover.stait = 1
                        Landing.Height = Landing.Height - groundOffset
                        Landing.LanderOffsetY = Landing.LanderOffsetY + groundOffset
                    End If
                End If

                ' Per-tick rover actions. State 3 mines on a cooldown and state 6 charges from
                ' light; the other states need no work here.
                Select Case Rover.stait
                    Case 3
                        ' cooloff counts 100 ticks between payouts. Each payout puts the rover
                        ' back in state 1, so one entry into state 3 yields one payout.
                        cooloff -= 1
                        If cooloff <= 0 Then
                            cooloff = 100
                            Rover.stait = 1
                            ' A body whose name contains Asteroid pays out ore indices 0 to 9 and
                            ' leaves PlayerShit.ore alone. Any other body pays out indices 0 to 24
                            ' and then sets PlayerShit.ore to 0.
                            If PCInfo.BodyName.Contains("Asteroid") Then
                                For i = 0 To 9
                                    If PCInfo.StarName = "Sun" Then
                                        ' Each amount is a GetRandom(1, LandValue + 1) draw times
                                        ' the body's Ores entry times MiningMult, passed with the
                                        ' body's Name and the ore index. Example: a draw of 3, an
                                        ' Ores entry of 2 and a multiplier of 1.5 give 9.
                                        OreToOres.Convert(GetRandom(1, DataBase.CB_SunSS(PCInfo.Body).LandValue + 1) * DataBase.CB_SunSS(PCInfo.Body).Ores(i) * PlayerShit.MiningMult, DataBase.CB_SunSS(PCInfo.Body).Name, i, False)
                                    Else
                                        OreToOres.Convert(GetRandom(1, DataBase.CB_StarModule(PCInfo.Body).LandValue + 1) * DataBase.CB_StarModule(PCInfo.Body).Ores(i) * PlayerShit.MiningMult, DataBase.CB_StarModule(PCInfo.Body).Name, i, False)
                                    End If
                                Next
                            Else
                                For i = 0 To 24
                                    If PCInfo.StarName = "Sun" Then
                                        OreToOres.Convert(GetRandom(1, DataBase.CB_SunSS(PCInfo.Body).LandValue + 1) * DataBase.CB_SunSS(PCInfo.Body).Ores(i) * PlayerShit.MiningMult, DataBase.CB_SunSS(PCInfo.Body).Name, i, False)
                                    Else
                                        OreToOres.Convert(GetRandom(1, DataBase.CB_StarModule(PCInfo.Body).LandValue + 1) * DataBase.CB_StarModule(PCInfo.Body).Ores(i) * PlayerShit.MiningMult, DataBase.CB_StarModule(PCInfo.Body).Name, i, False)
                                    End If

                                Next
                                PlayerShit.ore = 0
                            End If

                        End If
                        ' The drain applies on every mining tick, not only at payout. Example: a
                        ' UsageRate of 50 costs 0.05 energy per tick, or 5 over a full 100-tick
                        ' cooldown.
                        PlayerShit.energy -= (PlayerShit.UsageRate / 1000)
                        ' Caps every rover ore slot at 100 and sets OresINT to match.
                        For ore = 0 To Rover.Ores.Length - 1
                            If Rover.Ores(ore) > 100 Then Rover.Ores(ore) = 100 : Rover.OresINT(ore) = 100
                        Next
                        ' Marks 55 columns, exx+300 to exx+354, as mined; this range spans the
                        ' rover's column 320.
                        For r As Integer = Landing.exx + 300 To Landing.exx + 300 + 54
                            Terrain(r).mined = True
                        Next
                    Case 6 'solar
                        ' Charging continues until energy reaches emax + 10, and then the rover
                        ' returns to state 1. The gain per tick grows as the alpha of
                        ' Landing.colous falls.
                        If PlayerShit.energy < PlayerShit.emax + 10 Then
                            If Weather.Type > 0 Then
                                ' Example: an alpha of 55 and a Chargerate of 5 give 200 / (1000 /
                                ' 5) = 1 per tick, and Weather.Type 1 halves that to 0.5.
                                PlayerShit.energy += Math.Abs((255 - Landing.colous.A) / (1000 / PlayerShit.Chargerate)) / (Weather.Type + 1)
                            Else
                                PlayerShit.energy += Math.Abs((255 - Landing.colous.A) / (1000 / PlayerShit.Chargerate))
                            End If

                        Else
                            Rover.stait = 1
                        End If
                End Select
            Else
                ' Lander path. lowheight takes the largest Y and highheight the smallest across
                ' the 15 columns exx+320 to exx+334 under the lander, which match the lander's
                ' 28-pixel width at 2 pixels per column. Their difference measures how rough the
                ' ground is.
                Dim lowheight As Integer = 0, highheight As Integer = 3000
                For i = Landing.exx + 320 To Landing.exx + 320 + 14
                    If Terrain(i).Y > lowheight Then lowheight = Terrain(i).Y
                    If Terrain(i).Y < highheight Then highheight = Terrain(i).Y

                    ' Row 426 is the lander's bottom edge, since it is drawn at y 400 and is 26
                    ' pixels tall. When the sea surface reaches that row, the lander is marked as
                    ' sinking at speed 6 with deathtype 2. This test does not use i, and the
                    ' touchdown test after it can set landed back to True in the same pass.
                    If sl + Landing.Height <= 426 And hasocean Then Landing.landed = False : Landing.Vel.Y = 6 : deathtype = 2
                    ' Touchdown is any of the 15 columns reaching row 426. Because the second If
                    ' sits after the colon on the same line, the speed check runs only on
                    ' touchdown, and arriving faster than maxsped sets deathtype 1.
                    If Terrain(i).Y + Landing.Height <= 426 Then Landing.landed = True : If Landing.Vel.Y > PlayerShit.maxsped Then deathtype = 1
                Next

                ' A landing on rough ground is also a crash. Example: Y values from 400 to 412
                ' under the lander give a spread of 12, which is more than 9.
                If lowheight - highheight > 9 And Landing.landed = True Then deathtype = 1

                ' crashCountdown counts ticks so the crash or splash sprite shows for a while before leaving
                ' for orbit.
                If deathtype > 0 Then
                    crashCountdown -= 1
                    If crashCountdown <= 0 Then
                        ' Before leaving, sea level goes to 730, the lander is placed high at
                        ' 30000 with no speed, and the shared generator fields go back to their
                        ' starting values, so the next landing starts afresh.
                        crashCountdown = 500
                        c = 1
                        width = 2
                        piece = 20
                        sl = 730
                        Landing.Height = 30000
                        Landing.Vel.Y = 0
                        deathtype = 0
                        Landing.landed = False

                        ' A crash or sinking costs PlayerShit.Ores entries 100 to 130 and one
                        ' probe.
                        For n = 100 To 130
                            PlayerShit.Ores(n) = 0
                        Next
                        PlayerShit.probes -= 1
                        ' Orbit is pushed before the three landing screens are unloaded by name.
                        ScreenManager.AddScreen(New Orbit)
                        ScreenManager.UnloadScreen("Landing")
                        ScreenManager.UnloadScreen("Genterr")
                        ScreenManager.UnloadScreen("Weather")
                    End If
                End If

                ' Set from roughness alone, whether landed or not. Draw uses it to show the
                ' rough-ground icon during the descent.
                If lowheight - highheight > 9 Then warning = True Else warning = False


            End If


        End If
    End Sub

    ''' <summary>
    ''' Horizontal nudge for the current rover frame, multiplied by flep in Draw. Each rover state
    ''' that uses it sets it before drawing.
    ''' </summary>
    Dim ophset As Integer = 0
    ''' <summary>
    ''' Advanced by 0.1 on each tick. It drives the wave on bodies without a satellite and the bob
    ''' of the floating rover.
    ''' </summary>
    Private wavePhase As Double = 0.0001
    ''' <summary>
    ''' Draws from back to front: sea strips, ground columns and monoliths, then the lander or
    ''' rover, then a full-screen tint, then the HUD. It also changes game state, because monolith
    ''' rewards are granted here and rover state 4 ends here.
    ''' </summary>
    Public Overrides Sub Draw()
        ' Immediate sorting draws sprites in call order, and the layering above depends on that.
        ' PointClamp keeps the scaled pixel sprites sharp.
        SpriteBatch.Begin(SpriteSortMode.Immediate,
                          BlendState.AlphaBlend,
                          SamplerState.PointClamp,
                          DepthStencilState.Default,
                          RasterizerState.CullNone)


        Select Case PCInfo.StarName
            Case "Sun"
                If DataBase.CB_SunSS(PCInfo.Body).landable = True Then

                    If hasocean = True Then
                        ' 257 strips, each 5 pixels wide, cover 1285 pixels, a little past the
                        ' 1280-pixel screen. The surface sits at Height + sl, shifted by the sine
                        ' of the strip index plus a phase, so the wave is at most one pixel tall.
                        ' Each strip reaches down 720 - sl + |Height| pixels.
                        For I = 0 To 256
                            SpriteBatch.Draw(Textures.Null, New Rectangle(I * 5, Landing.Height + sl - Math.Sin(I + DataBase.CB_SunSS(PCInfo.Body).Sattelites(0).orbit), 5, 720 - sl + Math.Abs(Landing.Height)), DataBase.CB_SunSS(PCInfo.Body).Colous(1))
                        Next
                    End If

                    ' With width 2 this covers 641 columns from exx, one for every 2 pixels, so
                    ' the last column starts at x 1280.
                    For i = Landing.exx To 1280 / width + Landing.exx
                        Dim ex As Integer = ((i - Landing.exx) * width)
                        ' Colours the top 20-pixel band by height: a Y under 200 uses Colous(8),
                        ' and each further 50 moves one index down, to Colous(3) at 400 and above.
                        ' Example: Y 320 is under 350, so it uses Colous(5).
                        If Terrain(i).Y < 200 Then
                            SpriteBatch.Draw(Textures.Null, New Rectangle(ex, Landing.Height + Terrain(i).Y, 1 * width, 20), DataBase.CB_SunSS(PCInfo.Body).Colous(8))
                        ElseIf Terrain(i).Y < 250 Then
                            SpriteBatch.Draw(Textures.Null, New Rectangle(ex, Landing.Height + Terrain(i).Y, 1 * width, 20), DataBase.CB_SunSS(PCInfo.Body).Colous(7))
                        ElseIf Terrain(i).Y < 300 Then
                            SpriteBatch.Draw(Textures.Null, New Rectangle(ex, Landing.Height + Terrain(i).Y, 1 * width, 20), DataBase.CB_SunSS(PCInfo.Body).Colous(6))
                        ElseIf Terrain(i).Y < 350 Then
                            SpriteBatch.Draw(Textures.Null, New Rectangle(ex, Landing.Height + Terrain(i).Y, 1 * width, 20), DataBase.CB_SunSS(PCInfo.Body).Colous(5))
                        ElseIf Terrain(i).Y < 400 Then
                            SpriteBatch.Draw(Textures.Null, New Rectangle(ex, Landing.Height + Terrain(i).Y, 1 * width, 20), DataBase.CB_SunSS(PCInfo.Body).Colous(4))
                        Else
                            SpriteBatch.Draw(Textures.Null, New Rectangle(ex, Landing.Height + Terrain(i).Y, 1 * width, 20), DataBase.CB_SunSS(PCInfo.Body).Colous(3))
                        End If
                        ' Over a column under water (Y at or above sl), a Colous(2) block is drawn
                        ' from the ground surface, Y - sl pixels tall.
                        If Terrain(i).Y >= sl And hasocean Then SpriteBatch.Draw(Textures.Null, New Rectangle(ex, Landing.Height + Terrain(i).Y, 1 * width, Terrain(i).Y - sl), DataBase.CB_SunSS(PCInfo.Body).Colous(2))

                        ' Fills from 13 pixels below the surface to the bottom of the screen.
                        SpriteBatch.Draw(Textures.Null, New Rectangle(ex, Landing.Height + Terrain(i).Y + 13, 1 * width, 720 - Terrain(i).Y + Math.Abs(Landing.Height)), DataBase.CB_SunSS(PCInfo.Body).Colous(9))

                        ' The deeper layer starts Sqrt(4320 - Y) below the surface, so lower
                        ' ground gets a slightly thinner band above it. Example: Y 400 gives
                        ' Sqrt(3920), about 62.6, which becomes 63 after conversion to Integer.
                        SpriteBatch.Draw(Textures.Null, New Rectangle(ex, Landing.Height + Terrain(i).Y + Math.Sqrt(4320 - Terrain(i).Y), 1 * width, 720 - Terrain(i).Y + Math.Abs(Landing.Height)), DataBase.CB_SunSS(PCInfo.Body).Colous(10))
                        'Achievments
                        If DataBase.CB_SunSS(PCInfo.Body).Name = "Moon" And PCInfo.StarName = "Sun" And i = 51300 Then 'Moon monolith
                            SpriteBatch.Draw(Textures.SS, New Rectangle(ex, Landing.Height + Terrain(i).Y - 32, 41, 34), New Rectangle(175, 230, 21, 17), Color.White)
                            If PlayerShit.Achievements(0) = 0 Then PlayerShit.Achievements(0) = 1 : PlayerShit.Moneys += 300 : PlayerShit.probes += 2
                        End If
                    Next
                End If
            Case Else
                If DataBase.CB_StarModule(PCInfo.Body).landable = True Then

                    ' A body with a satellite takes its wave phase from the first satellite's
                    ' orbit. Any other body uses wavePhase, which advances on each tick.
                    If DataBase.CB_StarModule(PCInfo.Body).hassatt = True And hasocean = True Then
                        For I = 0 To 256
                            SpriteBatch.Draw(Textures.Null, New Rectangle(I * 5, Landing.Height + sl - Math.Sin(I + DataBase.CB_StarModule(PCInfo.Body).Sattelites(0).orbit), 5, 720 - sl + Math.Abs(Landing.Height)), DataBase.CB_StarModule(PCInfo.Body).Colous(1))
                        Next
                    Else
                        If hasocean Then
                            For I = 0 To 256
                                SpriteBatch.Draw(Textures.Null, New Rectangle(I * 5, Landing.Height + sl - Math.Sin(I + wavePhase), 5, 720 - sl + Math.Abs(Landing.Height)), DataBase.CB_StarModule(PCInfo.Body).Colous(1))
                            Next
                        End If
                    End If

                    For i = Landing.exx To 1280 / width + Landing.exx
                        Dim ex As Integer = ((i - Landing.exx) * width)
                        If Terrain(i).Y < 200 Then
                            SpriteBatch.Draw(Textures.Null, New Rectangle(ex, Landing.Height + Terrain(i).Y, 1 * width, 20), DataBase.CB_StarModule(PCInfo.Body).Colous(8))
                        ElseIf Terrain(i).Y < 250 Then
                            SpriteBatch.Draw(Textures.Null, New Rectangle(ex, Landing.Height + Terrain(i).Y, 1 * width, 20), DataBase.CB_StarModule(PCInfo.Body).Colous(7))
                        ElseIf Terrain(i).Y < 300 Then
                            SpriteBatch.Draw(Textures.Null, New Rectangle(ex, Landing.Height + Terrain(i).Y, 1 * width, 20), DataBase.CB_StarModule(PCInfo.Body).Colous(6))
                        ElseIf Terrain(i).Y < 350 Then
                            SpriteBatch.Draw(Textures.Null, New Rectangle(ex, Landing.Height + Terrain(i).Y, 1 * width, 20), DataBase.CB_StarModule(PCInfo.Body).Colous(5))
                        ElseIf Terrain(i).Y < 400 Then
                            SpriteBatch.Draw(Textures.Null, New Rectangle(ex, Landing.Height + Terrain(i).Y, 1 * width, 20), DataBase.CB_StarModule(PCInfo.Body).Colous(4))
                        Else
                            SpriteBatch.Draw(Textures.Null, New Rectangle(ex, Landing.Height + Terrain(i).Y, 1 * width, 20), DataBase.CB_StarModule(PCInfo.Body).Colous(3))
                        End If
                        If Terrain(i).Y >= sl And hasocean Then SpriteBatch.Draw(Textures.Null, New Rectangle(ex, Landing.Height + Terrain(i).Y, 1 * width, Terrain(i).Y - sl), DataBase.CB_StarModule(PCInfo.Body).Colous(2))

                        SpriteBatch.Draw(Textures.Null, New Rectangle(ex, Landing.Height + Terrain(i).Y + 13, 1 * width, 720 - Terrain(i).Y + Math.Abs(Landing.Height)), DataBase.CB_StarModule(PCInfo.Body).Colous(9))

                        SpriteBatch.Draw(Textures.Null, New Rectangle(ex, Landing.Height + Terrain(i).Y + Math.Sqrt(4320 - Terrain(i).Y), 1 * width, 720 - Terrain(i).Y + Math.Abs(Landing.Height)), DataBase.CB_StarModule(PCInfo.Body).Colous(10))
                        'Achievments
                        If DataBase.CB_StarModule(PCInfo.Body).Name = "Mann" And PCInfo.StarName = "Autnagrag" Then
                            Dim ran As New System.Random(PCInfo.Seed)
                            If i = 50000 + ran.Next(-10000, 10000) Then 'Mann monolith
                                SpriteBatch.Draw(Textures.SS, New Rectangle(ex, Landing.Height + Terrain(i).Y - 29, 11, 29), New Rectangle(483, 301, 11, 29), Color.White)
                                If PlayerShit.Achievements(1) = 0 Then PlayerShit.Achievements(1) = 1 : PlayerShit.Moneys += 500 : PlayerShit.Ores(16) += 5 : PlayerShit.maxsped += 0.3
                            End If
                        End If

                        ' Each later monolith uses Seed plus its own constant from 1 to 7,
                        ' matching the constant used for that body in Gen.
                        If DataBase.CB_StarModule(PCInfo.Body).Name = "Pandora" And PCInfo.StarName = "Alpha Centauri A" Then
                            Dim ran As New System.Random(PCInfo.Seed + 1)
                            If i = 50000 + ran.Next(-10000, 10000) Then 'Pandora monolith
                                ' This sprite is drawn 15 pixels to the left and 250 pixels tall,
                                ' much larger than the others. To match, Gen flattens 59 columns
                                ' after it.
                                SpriteBatch.Draw(Textures.SS, New Rectangle(ex - 15, Landing.Height + Terrain(i).Y - 250, 164, 250), New Rectangle(127, 205, 26, 30), Color.White)
                                If PlayerShit.Achievements(2) = 0 Then PlayerShit.Achievements(2) = 1 : PlayerShit.Moneys += 450 : PlayerShit.Ores(20) += 5 : PlayerShit.Parachutu += 0.3
                            End If
                        End If
                        If DataBase.CB_StarModule(PCInfo.Body).Name = "Bop" And PCInfo.StarName = "Kerbol" Then
                            Dim ran As New System.Random(PCInfo.Seed + 2)
                            If i = 50000 + ran.Next(-10000, 10000) Then 'Bop monolith
                                SpriteBatch.Draw(Textures.SS, New Rectangle(ex, Landing.Height + Terrain(i).Y - 32, 19, 32), New Rectangle(178, 251, 19, 32), Color.White)
                                If PlayerShit.Achievements(3) = 0 Then PlayerShit.Achievements(3) = 1 : PlayerShit.Moneys += 400 : PlayerShit.Ores(13) += 9 : PlayerShit.maxsped += 0.2
                            End If
                        End If
                        If DataBase.CB_StarModule(PCInfo.Body).Name = "Hel" And PCInfo.StarName = "Thanatos" Then
                            Dim ran As New System.Random(PCInfo.Seed + 3)
                            If i = 50000 + ran.Next(-10000, 10000) Then 'Hel monolith
                                SpriteBatch.Draw(Textures.SS, New Rectangle(ex, Landing.Height + Terrain(i).Y - 30, 18, 30), New Rectangle(291, 315, 9, 15), Color.White)
                                If PlayerShit.Achievements(4) = 0 Then PlayerShit.Achievements(4) = 1 : PlayerShit.Moneys += 666 : PlayerShit.Ores(4) += 5 : PlayerShit.Damage += 1
                            End If
                        End If
                        If DataBase.CB_StarModule(PCInfo.Body).Name = "Octopopoulos" And PCInfo.StarName = "Kalamari" Then
                            Dim ran As New System.Random(PCInfo.Seed + 4)
                            If i = 50000 + ran.Next(-10000, 10000) Then 'Kalamari monolith
                                SpriteBatch.Draw(Textures.SS, New Rectangle(ex, Landing.Height + Terrain(i).Y - 30, 18, 30), New Rectangle(271, 315, 9, 15), Color.White)
                                ' This reward sets HasFloatie, which lets Update put the rover in
                                ' float state 7 on water instead of state 0.
                                If PlayerShit.Achievements(5) = 0 Then PlayerShit.Achievements(5) = 1 : PlayerShit.Moneys += 800 : PlayerShit.Ores(14) += 1 : PlayerShit.HasFloatie = True
                            End If
                        End If
                        If DataBase.CB_StarModule(PCInfo.Body).Name = "Sovyett" And PCInfo.StarName = "Proletaria" Then
                            Dim ran As New System.Random(PCInfo.Seed + 5)
                            If i = 50000 + ran.Next(-10000, 10000) Then 'Proletaria monolith
                                SpriteBatch.Draw(Textures.SS, New Rectangle(ex, Landing.Height + Terrain(i).Y - 30, 18, 30), New Rectangle(261, 315, 9, 15), Color.White)
                                If PlayerShit.Achievements(6) = 0 Then PlayerShit.Achievements(6) = 1 : PlayerShit.Moneys += 0 : PlayerShit.Ores(0) += 10 : PlayerShit.Thrust += 0.1
                            End If
                        End If
                        If DataBase.CB_StarModule(PCInfo.Body).Name = "Blob" And PCInfo.StarName = "Blob" Then
                            Dim ran As New System.Random(PCInfo.Seed + 6)
                            If i = 50000 + ran.Next(-10000, 10000) Then 'Blob monolith
                                SpriteBatch.Draw(Textures.SS, New Rectangle(ex, Landing.Height + Terrain(i).Y - 30, 18, 30), New Rectangle(281, 315, 9, 15), Color.White)
                                If PlayerShit.Achievements(7) = 0 Then PlayerShit.Achievements(7) = 1 : PlayerShit.Moneys += 810.8 : PlayerShit.Ores(8) += 5 : PlayerShit.emax += 50
                            End If
                        End If
                        If DataBase.CB_StarModule(PCInfo.Body).Name = "Home" And PCInfo.StarName = "Bramenia" Then
                            Dim ran As New System.Random(PCInfo.Seed + 7)
                            If i = 50000 + ran.Next(-10000, 10000) Then 'Home monolith
                                SpriteBatch.Draw(Textures.SS, New Rectangle(ex, Landing.Height + Terrain(i).Y - 30, 18, 30), New Rectangle(301, 315, 9, 15), Color.White)
                                ' This reward sets energy to 10 instead of adding to it.
                                If PlayerShit.Achievements(8) = 0 Then PlayerShit.Achievements(8) = 1 : PlayerShit.Moneys += 0 : PlayerShit.Ores(0) += 0 : PlayerShit.energy = 10
                            End If
                        End If


                    Next
                End If
        End Select

        ' Fuel gauge beside the lander: 20 pixels tall at full fuel and scaled by fuel / fuelmax.
        ' Example: half a tank gives 10 pixels.
        If Landing.released = False Then SpriteBatch.Draw(Textures.Null, New Rectangle(636, 400, 4, PlayerShit.fuel / PlayerShit.fuelmax * 20), Color.Brown)

        ' The branches are tested in order: flying, landed, crashed (deathtype 1), sunk (deathtype
        ' 2), then released. A crash or sinking therefore replaces the lander sprite, and after
        ' release the lander and rover are drawn together.
        If Landing.landed = False And deathtype = 0 And Landing.released = False Then
            ' staye picks the lander frame. States 0 to 2 use the plain frame and 3 to 5 the
            ' taller one; 1 and 4 are tilted by 0.12 radians and 2 and 5 by 6.12 radians, about
            ' -0.16.
            Select Case Landing.staye
                Case 0
                    SpriteBatch.Draw(Textures.SS, New Rectangle(640, 400, 28, 26), New Rectangle(228, 1, 14, 13), Color.White)
                Case 1
                    SpriteBatch.Draw(Textures.SS, New Rectangle(668, 400, 28, 26), New Rectangle(228, 1, 14, 13), Color.White, 0.12, New Vector2(14, 0), SpriteEffects.None, 0)
                Case 2
                    SpriteBatch.Draw(Textures.SS, New Rectangle(640, 400, 28, 26), New Rectangle(228, 1, 14, 13), Color.White, 6.12, New Vector2(0, 0), SpriteEffects.None, 0)
                Case 3
                    SpriteBatch.Draw(Textures.SS, New Rectangle(640, 400, 28, 32), New Rectangle(243, 1, 14, 16), Color.White)
                Case 4
                    SpriteBatch.Draw(Textures.SS, New Rectangle(668, 400, 28, 32), New Rectangle(243, 1, 14, 16), Color.White, 0.12, New Vector2(14, 0), SpriteEffects.None, 0)
                Case 5
                    SpriteBatch.Draw(Textures.SS, New Rectangle(638, 400, 28, 32), New Rectangle(243, 1, 14, 16), Color.White, 6.12, New Vector2(0, 0), SpriteEffects.None, 0)
            End Select
            If Landing.staye = 0 Or Landing.staye = 1 Or Landing.staye = 2 Then
                If Landing.ChuteOpen = True And Landing.Parachutu > 0 Then
                    ' Above Height 1300 the chute is drawn packed, and below it fully open.
                    If Landing.Height > 1300 Then
                        SpriteBatch.Draw(Textures.SS, New Rectangle(646, 346, 16, 54), New Rectangle(241, 21, 8, 27), Color.White)
                    Else
                        SpriteBatch.Draw(Textures.SS, New Rectangle(626, 358, 56, 42), New Rectangle(251, 21, 28, 21), Color.White)
                    End If
                End If
            End If

            ' A heating flame shows below Height 24000 when falling faster than 20 with an
            ' atmosphere. A coin flip on each frame mirrors it so that it flickers.
            If Landing.Height < 24000 And Landing.Vel.Y > 20 And Landing.atmosphere = True Then
                If GetRandom(0, 100) > 50 Then
                    SpriteBatch.Draw(Textures.SS, New Rectangle(632, 394, 44, 40), New Rectangle(317, 0, 11, 12), Color.White)
                Else
                    SpriteBatch.Draw(Textures.SS, New Rectangle(632, 394, 44, 40), New Rectangle(317, 0, 11, 12), Color.White, 0, New Vector2(0, 0), SpriteEffects.FlipHorizontally, 0)
                End If
            End If

            ' Landing.Height + Terrain(exx+327).Y is the screen row of the ground under the
            ' lander. The rough-ground icon shows once that row is above 650 (380 + 270).
            ' Otherwise a speed icon shows above row 630 when Vel.Y is over two thirds of maxsped;
            ' for example, a maxsped of 6 gives a limit of 3.96.
            If warning = True And Landing.Height + Terrain(Landing.exx + 327).Y - 270 < 380 Then
                SpriteBatch.Draw(Textures.SS, New Rectangle(645, 376, 10, 20), New Rectangle(220, 4, 5, 10), Color.White)
            ElseIf Landing.Height + Terrain(Landing.exx + 327).Y - 250 < 380 And Landing.Vel.Y > PlayerShit.maxsped * 0.66 Then
                SpriteBatch.Draw(Textures.SS, New Rectangle(645, 380, 18, 18), New Rectangle(208, 5, 9, 9), Color.White)
            End If

        ElseIf deathtype = 0 And Landing.landed = True And Landing.released = False Then
            SpriteBatch.Draw(Textures.SS, New Rectangle(640, 402, 28, 26), New Rectangle(228, 1, 14, 13), Color.White)
        ElseIf deathtype = 1 Then
            ' The crash sprite switches between two frames at random on each frame.
            If GetRandom(0, 100) > 50 Then
                SpriteBatch.Draw(Textures.SS, New Rectangle(643, 403, 22, 24), New Rectangle(280, 0, 11, 12), Color.White)
            Else
                SpriteBatch.Draw(Textures.SS, New Rectangle(643, 403, 22, 24), New Rectangle(292, 0, 11, 12), Color.White)
            End If
        ElseIf deathtype = 2 Then
            ' The sunk lander sits 6 pixels lower, with a splash at the sea surface row sl +
            ' Height. The splash is tinted Colous(1), the colour the ocean strips use.
            SpriteBatch.Draw(Textures.SS, New Rectangle(640, 406, 28, 26), New Rectangle(228, 1, 14, 13), Color.White)
            Select Case PCInfo.StarName
                Case "Sun"
                    If GetRandom(0, 100) > 50 Then
                        SpriteBatch.Draw(Textures.SS, New Rectangle(643, sl + Landing.Height - 12, 22, 12), New Rectangle(305, 0, 11, 6), DataBase.CB_SunSS(PCInfo.Body).Colous(1))

                    Else
                        SpriteBatch.Draw(Textures.SS, New Rectangle(643, sl + Landing.Height - 12, 22, 12), New Rectangle(305, 6, 11, 6), DataBase.CB_SunSS(PCInfo.Body).Colous(1))
                    End If
                Case Else
                    If GetRandom(0, 100) > 50 Then
                        SpriteBatch.Draw(Textures.SS, New Rectangle(643, sl + Landing.Height - 12, 22, 12), New Rectangle(305, 0, 11, 6), DataBase.CB_StarModule(PCInfo.Body).Colous(1))
                    Else
                        SpriteBatch.Draw(Textures.SS, New Rectangle(643, sl + Landing.Height - 12, 22, 12), New Rectangle(305, 6, 11, 6), DataBase.CB_StarModule(PCInfo.Body).Colous(1))
                    End If
            End Select

        ElseIf Landing.released = True Then
            ' After release the lander is drawn from offsets rather than at a fixed place.
            ' Rover.LanderOffsetX carries the rover's travel, and Landing.LanderOffsetY carries
            ' the ground scroll that Update applies.
            SpriteBatch.Draw(Textures.SS, New Rectangle(640 + Rover.LanderOffsetX, 420 - Landing.LanderOffsetY, 28, 26), New Rectangle(228, 1, 14, 13), Color.White)


            ' Picks the rover frame by state. Each frame is drawn near x 640 and y 416 and rotated
            ' by roverTilt about its centre, since the origin is half the source size. ophset
            ' times flep shifts the frame sideways, and facedir is passed as the SpriteEffects
            ' value.
            Select Case Rover.stait
                Case 0
                    ophset = 0
                    SpriteBatch.Draw(Textures.SS, New Rectangle(640 + ophset * flep, 416, 22, 12), New Rectangle(182, 35, 11, 6), Color.White, roverTilt, New Vector2(5.5, 3), facedir, 0)
                Case 1
                    ophset = 0
                    SpriteBatch.Draw(Textures.SS, New Rectangle(640 + ophset * flep, 416, 28, 16), New Rectangle(182, 24, 14, 8), Color.White, roverTilt, New Vector2(7, 4), facedir, 0)
                Case 2
                    ' State 2 cycles through three frames over the thirds of roveranim: 0 to 33,
                    ' 34 to 66 and 67 to 100.
                    Select Case roveranim
                        Case 0 To 33
                            ophset = 1
                            SpriteBatch.Draw(Textures.SS, New Rectangle(640 + ophset * flep, 416, 30, 16), New Rectangle(197, 15, 15, 8), Color.White, roverTilt, New Vector2(7.5, 4), facedir, 0)
                        Case 34 To 66
                            ophset = 2
                            SpriteBatch.Draw(Textures.SS, New Rectangle(640 + ophset * flep, 416, 32, 16), New Rectangle(197, 24, 16, 8), Color.White, roverTilt, New Vector2(8, 4), facedir, 0)
                        Case 67 To 100
                            ophset = 3
                            SpriteBatch.Draw(Textures.SS, New Rectangle(640 + ophset * flep, 416, 34, 16), New Rectangle(197, 33, 17, 8), Color.White, roverTilt, New Vector2(8.5, 4), facedir, 0)
                    End Select
                Case 3
                    ophset = 3
                    ' State 3 swaps between two frames every 20 ticks, and for the last 20 ticks
                    ' it shows the first state-2 frame.
                    Select Case roveranim
                        Case 0 To 20
                            SpriteBatch.Draw(Textures.SS, New Rectangle(640 + ophset * flep, 416, 34, 16), New Rectangle(215, 24, 17, 8), Color.White, roverTilt, New Vector2(8.5, 4), facedir, 0)
                        Case 21 To 40
                            SpriteBatch.Draw(Textures.SS, New Rectangle(640 + ophset * flep, 416, 34, 16), New Rectangle(215, 33, 17, 8), Color.White, roverTilt, New Vector2(8.5, 4), facedir, 0)
                        Case 41 To 60
                            SpriteBatch.Draw(Textures.SS, New Rectangle(640 + ophset * flep, 416, 34, 16), New Rectangle(215, 24, 17, 8), Color.White, roverTilt, New Vector2(8.5, 4), facedir, 0)
                        Case 61 To 80
                            SpriteBatch.Draw(Textures.SS, New Rectangle(640 + ophset * flep, 416, 34, 16), New Rectangle(215, 33, 17, 8), Color.White, roverTilt, New Vector2(8.5, 4), facedir, 0)
                        Case 81 To 100
                            ophset = 1
                            SpriteBatch.Draw(Textures.SS, New Rectangle(640 + ophset * flep, 416, 30, 16), New Rectangle(197, 15, 15, 8), Color.White, roverTilt, New Vector2(7.5, 4), facedir, 0)


                    End Select
                Case 4
                    ophset = 0
                    ' State 4 plays through once. At 61 to 70 it draws the state-6 pose and
                    ' switches the rover to state 6, where Update starts solar charging. For
                    ' roveranim above 70 this state draws nothing.
                    Select Case roveranim
                        Case 0 To 10
                            SpriteBatch.Draw(Textures.SS, New Rectangle(640 + ophset * flep, 416, 28, 16), New Rectangle(197, 58, 14, 8), Color.White, roverTilt, New Vector2(7, 4), facedir, 0)
                        Case 11 To 20
                            SpriteBatch.Draw(Textures.SS, New Rectangle(640 + ophset * flep, 416, 28, 16), New Rectangle(197, 45, 14, 8), Color.White, roverTilt, New Vector2(7, 4), facedir, 0)
                        Case 21 To 30
                            SpriteBatch.Draw(Textures.SS, New Rectangle(640 + ophset * flep, 416, 28, 16), New Rectangle(197, 71, 14, 8), Color.White, roverTilt, New Vector2(7, 4), facedir, 0)
                        Case 31 To 40
                            SpriteBatch.Draw(Textures.SS, New Rectangle(640 + ophset * flep, 415, 28, 18), New Rectangle(182, 44, 14, 9), Color.White, roverTilt, New Vector2(7.0, 4.5), facedir, 0)
                        Case 41 To 50
                            SpriteBatch.Draw(Textures.SS, New Rectangle(640 + ophset * flep, 414, 28, 20), New Rectangle(182, 56, 14, 10), Color.White, roverTilt, New Vector2(7.0, 5), facedir, 0)
                        Case 51 To 60
                            SpriteBatch.Draw(Textures.SS, New Rectangle(640 + ophset * flep, 413, 28, 22), New Rectangle(182, 68, 14, 11), Color.White, roverTilt, New Vector2(7.0, 5.5), facedir, 0)
                        Case 61 To 70

                            ophset = -1
                            SpriteBatch.Draw(Textures.SS, New Rectangle(640 + ophset * flep, 412, 30, 24), New Rectangle(181, 80, 15, 12), Color.White, roverTilt, New Vector2(7.5, 6), facedir, 0)
                            Rover.stait = 6
                    End Select
                Case 5
                    ophset = 5
                    ' State 5 holds its first frame for 51 ticks and then steps through wider
                    ' frames. Ranges that set no ophset keep the 5 set above.
                    Select Case roveranim
                        Case 0 To 50
                            ophset = 1
                            SpriteBatch.Draw(Textures.SS, New Rectangle(640 + ophset * flep, 416, 30, 16), New Rectangle(213, 15, 15, 8), Color.White, roverTilt, New Vector2(7.5, 4), facedir, 0)
                        Case 51 To 60
                            ophset = 3
                            SpriteBatch.Draw(Textures.SS, New Rectangle(640 + ophset * flep, 416, 34, 16), New Rectangle(214, 58, 17, 8), Color.White, roverTilt, New Vector2(8.5, 4), facedir, 0)
                        Case 61 To 70
                            ophset = 4
                            SpriteBatch.Draw(Textures.SS, New Rectangle(640 + ophset * flep, 416, 36, 16), New Rectangle(213, 71, 18, 8), Color.White, roverTilt, New Vector2(9, 4), facedir, 0)
                        Case 71 To 80
                            SpriteBatch.Draw(Textures.SS, New Rectangle(640 + ophset * flep, 416, 38, 16), New Rectangle(197, 84, 19, 8), Color.White, roverTilt, New Vector2(9.5, 4), facedir, 0)
                        Case 81 To 90
                            ophset = 6
                            SpriteBatch.Draw(Textures.SS, New Rectangle(640 + ophset * flep, 416, 40, 16), New Rectangle(217, 84, 20, 8), Color.White, roverTilt, New Vector2(10, 4), facedir, 0)
                        Case 91 To 100
                            SpriteBatch.Draw(Textures.SS, New Rectangle(640 + ophset * flep, 416, 38, 16), New Rectangle(232, 50, 19, 8), Color.White, roverTilt, New Vector2(9.5, 4), facedir, 0)
                    End Select
                Case 6
                    ophset = -1
                    SpriteBatch.Draw(Textures.SS, New Rectangle(640 + ophset * flep, 412, 30, 24), New Rectangle(181, 80, 15, 12), Color.White, roverTilt, New Vector2(7.5, 6), facedir, 0)
                Case 7
                    ' The floating rover bobs by up to one pixel with Sin(wavePhase) and is drawn
                    ' without roverTilt.
                    SpriteBatch.Draw(Textures.SS, New Rectangle(639, 412 + Math.Sin(wavePhase), 32, 20), New Rectangle(214, 43, 16, 10), Color.White, 0, New Vector2(8, 5), facedir, 0)
            End Select

        End If
        ' Tints the whole screen with Landing.colous over everything drawn so far. A higher alpha
        ' darkens the scene, and the same alpha slows solar charging in Update.
        SpriteBatch.Draw(Textures.Null, New Rectangle(0, 0, 1280, 720), Landing.colous)

        If Landing.released = True Then
            ' When the lander is more than 600 pixels to one side, an arrow appears at that screen
            ' edge together with the distance.
            If Rover.LanderOffsetX < -600 Then
                SpriteBatch.Draw(Textures.SS, New Rectangle(0, 412, 54, 14), New Rectangle(130, 35, 27, 7), Color.White, 0, New Vector2(0, 0), SpriteEffects.None, 0)
                SpriteBatch.DrawString(Fonts.Arial_8, Math.Abs(Rover.LanderOffsetX), New Vector2(6, 412), Color.Red)
            ElseIf Rover.LanderOffsetX > 600 Then
                SpriteBatch.Draw(Textures.SS, New Rectangle(1226, 412, 54, 14), New Rectangle(130, 35, 27, 7), Color.White, 0, New Vector2(0, 0), SpriteEffects.FlipHorizontally, 0)
                SpriteBatch.DrawString(Fonts.Arial_8, Rover.LanderOffsetX, New Vector2(1228, 412), Color.Red)
            End If
            ' Battery gauge with six bars from bottom to top. Each bar lights when energy, rounded
            ' by CInt, is above 1/6, 1/3, 1/2, 2/3 or 5/6 of emax, or above emax itself. Example:
            ' an emax of 60 and energy of 45 pass 10, 20, 30 and 40, so four bars show.
            SpriteBatch.Draw(Textures.SS, New Rectangle(607, 592, 64, 128), New Rectangle(163, 29, 8, 16), Color.White)
            If CInt(PlayerShit.energy) > PlayerShit.emax Then SpriteBatch.Draw(Textures.Null, New Rectangle(623, 616, 32, 8), New Color(0, 255, 0))
            If CInt(PlayerShit.energy) > (PlayerShit.emax / 6) * 5 Then SpriteBatch.Draw(Textures.Null, New Rectangle(623, 632, 32, 8), New Color(150, 255, 0))
            If CInt(PlayerShit.energy) > (PlayerShit.emax / 3) * 2 Then SpriteBatch.Draw(Textures.Null, New Rectangle(623, 648, 32, 8), New Color(255, 255, 0))
            If CInt(PlayerShit.energy) > (PlayerShit.emax / 2) * 1 Then SpriteBatch.Draw(Textures.Null, New Rectangle(623, 664, 32, 8), New Color(255, 160, 0))
            If CInt(PlayerShit.energy) > (PlayerShit.emax / 3) * 1 Then SpriteBatch.Draw(Textures.Null, New Rectangle(623, 680, 32, 8), New Color(255, 100, 0))
            If CInt(PlayerShit.energy) > (PlayerShit.emax / 6) * 1 Then SpriteBatch.Draw(Textures.Null, New Rectangle(623, 696, 32, 8), New Color(255, 0, 0))
            ' At or below one sixth of emax, the bottom bar blinks and is lit only while roveranim
            ' is over 70. At zero or below it is drawn grey.
            If CInt(PlayerShit.energy) <= (PlayerShit.emax / 6) And roveranim > 70 Then SpriteBatch.Draw(Textures.Null, New Rectangle(623, 696, 32, 8), New Color(255, 0, 0))
            If CInt(PlayerShit.energy) <= 0 Then SpriteBatch.Draw(Textures.Null, New Rectangle(623, 696, 32, 8), New Color(48, 48, 48))

        Else
            ' Before release, the altitude bar is 250 pixels wide and filled with the body's
            ' Colous(0).
            Select Case PCInfo.StarName
                Case "Sun"
                    SpriteBatch.Draw(Textures.Null, New Rectangle(490, 0, 250, 10), DataBase.CB_SunSS(PCInfo.Body).Colous(0))
                Case Else
                    SpriteBatch.Draw(Textures.Null, New Rectangle(490, 0, 250, 10), DataBase.CB_StarModule(PCInfo.Body).Colous(0))
            End Select

            ' (i * 100) / 100 is just i, so okr = 255 - i and the black overlay's alpha is i. The
            ' bar therefore darkens from clear at the left to alpha 250 at the right.
            For i = 0 To 250
                Dim okr As Integer = (255 - (i * 100) / 100)
                SpriteBatch.Draw(Textures.Null, New Rectangle(490 + i, 0, 1, 10), New Color(0, 0, 0, 255 - okr))
            Next
            SpriteBatch.Draw(Textures.Null, New Rectangle(747, 0, -6, 10), Color.Black)
        End If

        ' The marker's x is 490 + (Height - 200) / 125, so Height 200 sits at the left end and
        ' 32000 at about 744. Example: Height 16200 gives 490 + 128 = 618. From 32000 up, the
        ' marker is pinned at 744.
        If Landing.Height < 32000 And Landing.released = False Then
            SpriteBatch.Draw(Textures.Null, New Rectangle(489, 0, 1, 15), Color.Red)
            SpriteBatch.Draw(Textures.Null, New Rectangle(747, 0, 1, 15), Color.Red)
            SpriteBatch.Draw(Textures.SS, New Rectangle(490 + (((Landing.Height + -200) / 125)), 11, 7, 9), New Rectangle(131, 43, 7, 9), Color.White)
        ElseIf Landing.released = False Then
            SpriteBatch.Draw(Textures.Null, New Rectangle(489, 0, 1, 15), Color.Red)
            SpriteBatch.Draw(Textures.Null, New Rectangle(747, 0, 1, 15), Color.Red)
            SpriteBatch.Draw(Textures.SS, New Rectangle(744, 11, 7, 9), New Rectangle(131, 43, 7, 9), Color.White)
        End If

        If Landing.released = False Then
            SpriteBatch.DrawString(Fonts.OCRAEXT8, "Height: " & Landing.Height, New Vector2(760, -1), Color.Red)
            SpriteBatch.Draw(Textures.SS, New Rectangle(1200, 0, 80, 80), New Rectangle(229, 420, 26, 26), Color.White)
            ' Vel.Y is rounded to Integer for the readout. The needle turns |h| / 20 radians, so
            ' 20 mps gives one radian.
            Dim h As Integer = Landing.Vel.Y
            SpriteBatch.Draw(Textures.SS, New Rectangle(1240, 40, 40, 1), New Rectangle(229, 449, 26, 1), Color.White, Math.Abs(h / 20), New Vector2(0, 0.5), SpriteEffects.None, 0)
            SpriteBatch.DrawString(Fonts.OCRAEXT8, "Velocity: " & vbNewLine & h & "mps", New Vector2(1230, 10), Color.Red)
        End If

        SpriteBatch.End()
    End Sub

    ''' <summary>
    ''' Random-walk height map: each column starts from the previous column's Y, and the current
    ''' band's mode adds or subtracts a log, sine or cosine term. The monolith flattening reads
    ''' PCInfo and the DataBase body record inside the loop, so both must describe the current body
    ''' before the call.
    ''' </summary>
    Public Shared Sub Gen(ByVal Biome As Integer,
                   ByVal Flatness As Single,
                   ByVal Landvalue As Single,
                   ByVal craters As Integer,
                   ByVal sealevel As Integer)
        ' Column 0 starts at the sea level, so the walk begins at the water line.
        sl = sealevel
        For i As Integer = 0 To Terrain.Length - 1
            Terrain(i) = New Biome
            If i = 0 Then
                Terrain(i).Y = sealevel
            Else
                Terrain(i).Y = Terrain(i - 1).Y
            End If
            ' A new mode is drawn whenever i is a multiple of piece. Column 0 always passes, since
            ' 0 Mod piece is 0, so the first mode comes from GetRandom and not from the Biome
            ' argument. Example: with piece 8 at column 40, 40 Mod 8 = 0, so a new mode is drawn.
            If i Mod piece = 0 Then Biome = GetRandom(60, 220)

            If Not i = 0 Then
                ' A smaller Y is higher ground. Modes 60 to 69 climb by Log(i) per column and 150
                ' to 189 sink by Log10(i); the sine and cosine modes move by at most 1; 200 and
                ' above stay flat. Example: at i = 50000, Log is about 10.8 and Log10 about 4.7.
                If Biome < 10 Then

                ElseIf Biome < 60 Then
                    Terrain(i).Y += Math.Log(i)
                ElseIf Biome < 70 Then
                    Terrain(i).Y -= Math.Log(i)
                ElseIf Biome < 80 Then
                    Terrain(i).Y += Math.Sin(i Mod piece)
                ElseIf Biome < 90 Then
                    Terrain(i).Y -= Math.Sin(i Mod piece)
                ElseIf Biome < 100 Then
                    Terrain(i).Y += Math.Cos(i Mod piece)
                ElseIf Biome < 110 Then
                    Terrain(i).Y -= Math.Cos(i Mod piece)
                ElseIf Biome < 120 Then
                    Terrain(i).Y += Math.Sin(i)
                ElseIf Biome < 130 Then
                    Terrain(i).Y -= Math.Sin(i)
                ElseIf Biome < 140 Then
                    Terrain(i).Y += Math.Cos(i)
                ElseIf Biome < 150 Then
                    Terrain(i).Y -= Math.Cos(i)
                ElseIf Biome < 190 Then
                    Terrain(i).Y += Math.Log10(i)
                ElseIf Biome < 200 Then
                    Terrain(i).Y -= Math.Log10(i)
                ElseIf Biome < 300 Then

                End If
                ' Only the bottom is clamped: a Y of 720 or more becomes 719. Nothing bounds Y
                ' from above, so long climbs can go negative.
                If Terrain(i).Y >= 720 Then Terrain(i).Y = 719

                ' piece is rerolled on every column, so the divisor in the next column's band test
                ' is new each time and bands vary in length.
                piece = GetRandom(1, 30)
                c = GetRandom(1, 50)
                If PCInfo.StarName = "Sun" Then
                    ' Columns 51301 to 51359 copy the height of column 51300, giving the flat
                    ' ground on which Draw places the Moon monolith.
                    If DataBase.CB_SunSS(PCInfo.Body).Name = "Moon" And i > 51300 And i < 51360 Then
                        Terrain(i).Y = Terrain(51300).Y
                    End If
                Else
                    ' Seed plus a per-body constant yields the same offset that Draw computes for
                    ' this body, so the flat strip and the monolith line up.
                    If DataBase.CB_StarModule(PCInfo.Body).Name = "Mann" And PCInfo.StarName = "Autnagrag" Then
                        Dim ran As New System.Random(PCInfo.Seed)
                        Dim monolithOffset As Integer = ran.Next(-10000, 10000)
                        ' Columns after the monolith copy its height so the sprite stands on flat
                        ' ground. For example, with monolithOffset = 1234, columns 51235 to 51262 take the Y
                        ' of column 51234.
                        If i > 50000 + monolithOffset And i < 50000 + monolithOffset + 29 Then
                            Terrain(i).Y = Terrain(monolithOffset + 50000).Y
                        End If
                    End If
                    If DataBase.CB_StarModule(PCInfo.Body).Name = "Pandora" And PCInfo.StarName = "Alpha Centauri A" Then
                        Dim ran As New System.Random(PCInfo.Seed + 1)
                        Dim monolithOffset As Integer = ran.Next(-10000, 10000)
                        If i > 50000 + monolithOffset And i < 50000 + monolithOffset + 60 Then
                            ' The copy reads a column the loop has already generated, because it
                            ' applies only to columns after the monolith. Pandora flattens 59
                            ' columns to match its wider sprite.
                            Terrain(i).Y = Terrain(monolithOffset + 50000).Y
                        End If
                    End If
                    If DataBase.CB_StarModule(PCInfo.Body).Name = "Bop" And PCInfo.StarName = "Kerbol" Then
                        Dim ran As New System.Random(PCInfo.Seed + 2)
                        Dim monolithOffset As Integer = ran.Next(-10000, 10000)
                        If i = monolithOffset Then Console.WriteLine(50000 + monolithOffset)
                        ' Bop flattens 18 columns. Hel, Octopopoulos, Sovyett, Blob and Home below
                        ' flatten 17.
                        If i > 50000 + monolithOffset And i < 50000 + monolithOffset + 19 Then
                            Terrain(i).Y = Terrain(monolithOffset + 50000).Y
                        End If
                    End If
                    If DataBase.CB_StarModule(PCInfo.Body).Name = "Hel" And PCInfo.StarName = "Thanatos" Then
                        Dim ran As New System.Random(PCInfo.Seed + 3)
                        Dim monolithOffset As Integer = ran.Next(-10000, 10000)
                        If i = monolithOffset Then Console.WriteLine(50000 + monolithOffset)
                        If i > 50000 + monolithOffset And i < 50000 + monolithOffset + 18 Then
                            Terrain(i).Y = Terrain(monolithOffset + 50000).Y
                        End If
                    End If
                    If DataBase.CB_StarModule(PCInfo.Body).Name = "Octopopoulos" And PCInfo.StarName = "Kalamari" Then
                        Dim ran As New System.Random(PCInfo.Seed + 4)
                        Dim monolithOffset As Integer = ran.Next(-10000, 10000)
                        If i = monolithOffset Then Console.WriteLine(50000 + monolithOffset)
                        If i > 50000 + monolithOffset And i < 50000 + monolithOffset + 18 Then
                            Terrain(i).Y = Terrain(monolithOffset + 50000).Y
                        End If
                    End If
                    If DataBase.CB_StarModule(PCInfo.Body).Name = "Sovyett" And PCInfo.StarName = "Proletaria" Then
                        Dim ran As New System.Random(PCInfo.Seed + 5)
                        Dim monolithOffset As Integer = ran.Next(-10000, 10000)
                        If i = monolithOffset Then Console.WriteLine(50000 + monolithOffset)
                        If i > 50000 + monolithOffset And i < 50000 + monolithOffset + 18 Then
                            Terrain(i).Y = Terrain(monolithOffset + 50000).Y
                        End If
                    End If
                    If DataBase.CB_StarModule(PCInfo.Body).Name = "Blob" And PCInfo.StarName = "Blob" Then
                        Dim ran As New System.Random(PCInfo.Seed + 6)
                        Dim monolithOffset As Integer = ran.Next(-10000, 10000)
                        If i = monolithOffset Then Console.WriteLine(50000 + monolithOffset)
                        If i > 50000 + monolithOffset And i < 50000 + monolithOffset + 18 Then
                            Terrain(i).Y = Terrain(monolithOffset + 50000).Y
                        End If
                    End If
                    If DataBase.CB_StarModule(PCInfo.Body).Name = "Home" And PCInfo.StarName = "Bramenia" Then
                        Dim ran As New System.Random(PCInfo.Seed + 7)
                        Dim monolithOffset As Integer = ran.Next(-10000, 10000)
                        If i = monolithOffset Then Console.WriteLine(50000 + monolithOffset)
                        If i > 50000 + monolithOffset And i < 50000 + monolithOffset + 18 Then
                            Terrain(i).Y = Terrain(monolithOffset + 50000).Y
                        End If
                    End If
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Rotation in radians, taken from Update's slope sample and applied to every rover frame
    ''' except the floating one.
    ''' </summary>
    Dim roverTilt As Single = 0
    ''' <summary>
    ''' Ticks between mining payouts in state 3. It is reset to 100 at each payout.
    ''' </summary>
    Dim cooloff As Integer = 100
    ''' <summary>
    ''' Rough ground under the lander, set on each lander tick in Update and read by Draw for the
    ''' warning icon.
    ''' </summary>
    Dim warning As Boolean = False
    ''' <summary>
    ''' Ticks a crash or sinking stays on screen before the return to orbit. It starts at 50, and
    ''' the Z key restores 50.
    ''' </summary>
    Dim crashCountdown As Integer = 50
    ''' <summary>
    ''' Sign for the ophset shift of rover frames. This class never changes flep or facedir.
    ''' </summary>
    Public Shared flep As Integer = 1
    ''' <summary>
    ''' Passed as the SpriteEffects value of rover sprites, where 0 is SpriteEffects.None and draws
    ''' the rover unflipped.
    ''' </summary>
    Public Shared facedir As Integer = 0
End Class
