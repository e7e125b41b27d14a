' Runs a probe's descent onto a body of the current system. The constructor copies the body's
' gravity, drag, atmosphere, weather and day speed. HandleInput turns keys into thrust, drift,
' parachute drag and release of the rover, and Update applies them on a timed step along with a
' day clock. Draw paints the body's sky, darkened by height, with stars, a turning sun and
' satellites. Most state is Shared, so it lasts beyond the instance.
Imports Microsoft.Xna.Framework
Imports Microsoft.Xna.Framework.Graphics
Imports Microsoft.Xna.Framework.Input

Public Class Landing
    Inherits BaseScreen

    Private Music As Audio.SoundEffect
    Private AniTime As Double

    Public Gravity As Single
    Public AirFriction As Single


    Public Shared Vel As Vector2
    Public Shared Height As Integer
    Public fuel As Single

    Public Shared landed As Boolean
    ''' <summary>
    ''' Set by HandleInput each frame: 0 idle, 1 right, 2 left, 3 thrust, 4 thrust and right, 5
    ''' thrust and left.
    ''' </summary>
    Public Shared staye As Integer
    Public Shared released As Boolean

    Public Shared exx As Integer
    Public Shared LanderOffsetY As Integer

    Public Shared atmosphere As Boolean
    Public Shared Parachutu As Double
    Public Shared ChuteOpen As Boolean

    Public Shared weather As Integer
    Public Shared tyme As Single
    Public Shared tymescale As Single
    Dim dir As Boolean
    Dim ddebud As Integer
    Dim fall As Single

    ''' <summary>
    ''' Built before GenerateTerrain, which reads atmosphere and weather. The probe starts at rest
    ''' at height 30000 over column 50000, near the monoliths.
    ''' </summary>
    Public Sub New()
        Name = "Landing"
        State = ScreenState.Active
        Dim b As SolarBody
        ' Bodies of the Sun system come from CB_SunSS and all others from CB_StarModule, both
        ' indexed by PCInfo.Body.
        If PCInfo.StarName = "Sun" Then b = CB_SunSS(PCInfo.Body) Else b = CB_StarModule(PCInfo.Body)
        atmosphere = b.atmosphere
        weather = b.weather
        Gravity = b.Gravity
        AirFriction = b.AirFriction
        tymescale = b.timescale
        Height = 30000
        Vel = Vector2.Zero
        landed = False
        released = False
        ChuteOpen = False
        Parachutu = 0
        exx = 50000
        colous = New Color(0, 0, 0, 0)
        sters = NewSters(300)
        tyme = 0
        dir = GetRandom(0, 100) > 50
    End Sub

    ''' <summary>
    ''' Each tick: the probe in flight gains Gravity; falling, it loses the drag of the air (thinner
    ''' with height, as the sky in Draw) and of an open parachute. It falls by Vel.Y and drifts by Vel.X;
    ''' back above its start height it returns to orbit with its cargo. The day turns and the
    ''' dark of night grows in colous.
    ''' </summary>
    Public Overrides Sub Update()
        AniTime += GameTime.ElapsedGameTime.TotalMilliseconds
        ' The counter is zeroed rather than reduced, so at most one step runs per call however
        ' much time has passed.
        If AniTime > 2 Then
            AniTime = 0
            If landed = False And released = False Then
                Vel.Y += Gravity
                ' Drag applies only while falling, so upward thrust is not damped. The air factor
                ' is 0 from Height 25500 up and 1 at the ground. At Height 12750 it is 0.5, so
                ' with AirFriction 0.02, no chute and Vel.Y 10, the fall slows by 0.1.
                If atmosphere And Vel.Y > 0 Then Vel.Y -= Vel.Y * (AirFriction + Parachutu) * Math.Max(0, 255 - Height / 100) / 255
                ' Height is whole: the fraction of the fall is kept for the next tick, so a slow fall goes on.
                fall += Vel.Y
                ' Fix cuts toward zero. A fall of 2.7 lowers Height by 2 and keeps 0.7. A rise of
                ' -1.3 lifts it by 1 and keeps -0.3.
                Height -= Fix(fall)
                fall -= Fix(fall)
                exx += Vel.X
                If Height > 30000 Then
                    ' The probe is back in orbit: the rover's docked ore (Ores(100 + j)) joins the
                    ' ship's ores.
                    For j = 0 To 30
                        PlayerShit.Ores(j) += PlayerShit.Ores(100 + j)
                        PlayerShit.Ores(100 + j) = 0
                    Next
                    ScreenManager.AddScreen(New Ascend)
                    ScreenManager.UnloadScreen("Landing")
                    ScreenManager.UnloadScreen("Genterr")
                    ScreenManager.UnloadScreen("Weather")
                End If
            ElseIf landed Then
                Vel.Y = 0
            End If
            ' Cleared every step, so sideways drift lasts only while A or D keeps setting it.
            Vel.X = 0

            ' Day runs from sunrise at -1200 to sunset at 800, night from 800 until 2000.
            tyme += tymescale
            If tyme > 2000 Then tyme = -1200
            ' The tint moves 1 alpha per step, capped at 200. With tymescale 1, dusk takes 200 of
            ' the 1200 night steps.
            If tyme > 800 And colous.A < 200 Then colous.A += 1
            If tyme <= 800 And colous.A > 0 Then colous.A -= 1
        End If
    End Sub

    Public Overrides Sub HandleInput()

        If (Input.KeyDown(Keys.W) Or Input.KeyDown(Keys.Up)) And released = False And GenerateTerrain.deathtype = 0 And PlayerShit.fuel > 0 Then
            landed = False
            ' Vel.Y is positive downward, so thrust subtracts from it. Thrust also clears landed
            ' so the probe can lift off, and it drops the chute's drag.
            Vel.Y -= Thrust

            PlayerShit.fuel -= consumption
            staye = 3

            If Parachutu > 0 Then
                Parachutu = 0
            End If
        Else
            staye = 0
        End If


        ' Left is refused at exx 0 or below, while right has no bound. If both are held, right
        ' runs last and wins.
        If (Input.KeyDown(Keys.A) Or Input.KeyDown(Keys.Left)) And released = False And exx > 0 Then
            Vel.X = -1
            If staye = 3 Then
                staye = 5
            Else
                staye = 2
            End If

        End If


        If (Input.KeyDown(Keys.D) Or Input.KeyDown(Keys.Right)) And released = False Then
            Vel.X = 1
            If staye = 3 Then
                staye = 4
            Else
                staye = 1
            End If

        End If

        ' Enter releases the rover when landed and opens the chute when airborne, and the landed
        ' test keeps the two apart. Release refills energy to emax, starts the Rover screen and,
        ' through released, stops thrust, drift and the chute.
        If landed = True And Input.KeyPressed(Keys.Enter) And GenerateTerrain.deathtype = 0 And released = False Then
            released = True
            energy = emax
            ScreenManager.AddScreen(New Rover)
            LanderOffsetY += 18
            Console.WriteLine(exx)
        End If


        ' The parachute opens only once per descent, because ChuteOpen is never cleared here.
        If Input.KeyPressed(Keys.Enter) And ChuteOpen = False And released = False And landed = False Then
            ChuteOpen = True
            ' Parachutu is added to AirFriction in Update's drag, so it only acts while falling in
            ' atmosphere.
            Parachutu = PlayerShit.Parachutu
        End If

    End Sub

    Public Shared colous As Color
    Public Shared sters() As Rectangle

    Public Overrides Sub Draw()

        SpriteBatch.Begin(SpriteSortMode.Immediate, BlendState.AlphaBlend, SamplerState.PointClamp, DepthStencilState.Default, RasterizerState.CullNone)


        ' alpha is 255 at the ground and 0 at Height 25500. The black overlay uses 255 - alpha, so
        ' at Height 12750 the sky is about half dimmed.
        Dim alpha As Integer = 255 - Height / 100

        Select Case PCInfo.StarName
            Case "Sun"

                SpriteBatch.Draw(Textures.Null, New Rectangle(0, 0, 1280, 720), CB_SunSS(PCInfo.Body).Colous(0))
            Case Else

                SpriteBatch.Draw(Textures.Null, New Rectangle(0, 0, 1280, 720), CB_StarModule(PCInfo.Body).Colous(0))
        End Select


        SpriteBatch.Draw(Textures.Null, New Rectangle(0, 0, 1280, 720), New Color(0, 0, 0, 255 - alpha))


        If atmosphere = True Then

            ' Star opacity is maxalph - alpha. By day at Height 20000 that is 150 - 55 = 95. Night
            ' raises maxalph to 3000, far above any alpha.
            If alpha < 240 Or tyme > 800 Then


                Dim maxalph As Integer = 150
                If tyme > 800 Then
                    maxalph = 3000


                End If

                For i = 0 To sters.Length - 1
                    ' When GetRandom returns 0 or less, the star is drawn dimmer for that frame.
                    If GetRandom(0, 1000) > 0 Then
                    SpriteBatch.Draw(Textures.Null, sters(i), New Rectangle(0, 0, 1, 1), New Color(255, 255, 255, maxalph - alpha))
                    Else
                        SpriteBatch.Draw(Textures.Null, sters(i), New Rectangle(0, 0, 1, 1), New Color(255 - 105, 255 - 105, 255 - 105, maxalph - alpha))
                    End If
                Next
            End If

        Else


            For i = 0 To sters.Length - 1
                If GetRandom(0, 1000) > 0 Then
                    SpriteBatch.Draw(Textures.Null, sters(i), New Rectangle(0, 0, 1, 1), New Color(255, 255, 255))
                Else
                    SpriteBatch.Draw(Textures.Null, sters(i), New Rectangle(0, 0, 1, 1), New Color(255 - 105, 255 - 105, 255 - 105))
                End If
            Next
        End If

        Dim spinDivisor As Integer

        spinDivisor = 1000
        ' The sun turns by tyme/1000 radians about an origin 400 source pixels down, so it sweeps
        ' an arc through the day. dir, fixed at construction, picks the direction, and the angle
        ' is 0 at tyme -200, or -205 the other way.
        If dir = True Then
            SpriteBatch.Draw(Textures.SS, New Rectangle(1280 / 2 - 50 / 2, 775, 50, 50), New Rectangle(161, 396, 31, 31), Stars.Locations(PCInfo.StarNo).colour, (tyme + 200) / spinDivisor, New Vector2(0, 400), SpriteEffects.None, 0.0F)
        Else

            SpriteBatch.Draw(Textures.SS, New Rectangle(1280 / 2 - 50 / 2, 775, 50, 50), New Rectangle(161, 396, 31, 31), Stars.Locations(PCInfo.StarNo).colour, (-tyme - 205) / spinDivisor, New Vector2(0, 400), SpriteEffects.None, 0.0F)
        End If


        Select Case PCInfo.StarName
            Case "Sun"

                ' Sun-system satellites skip the hassatt check. A body named Earth uses a fixed
                ' 31x31 sprite, and others scale the 20x24 cell to ten times their Size. Each
                ' angle is orbit/100 times ddebud.
                For i = 0 To CB_SunSS(PCInfo.Body).satts - 1
                    'scale

                    Select Case PCInfo.BodyName

                        Case "Earth"
                            SpriteBatch.Draw(Textures.SS, New Rectangle(1280 / 2 - 50 / 2, 775, 50, 50), New Rectangle(95, 92, 31, 31), Color.White, (CB_SunSS(PCInfo.Body).Sattelites(i).orbit / 100) * ddebud, New Vector2(0, 400), SpriteEffects.None, 0.0F)
                        Case Else
                            SpriteBatch.Draw(Textures.SS, New Rectangle(1280 / 2 - 50 / 2, 775, CB_SunSS(PCInfo.Body).Sattelites(i).Size.X * 10, CB_SunSS(PCInfo.Body).Sattelites(i).Size.Y * 10), New Rectangle(31, 2, 20, 24), CB_SunSS(PCInfo.Body).Sattelites(i).Colour, (CB_SunSS(PCInfo.Body).Sattelites(i).orbit / 100) * ddebud, New Vector2(0, 800), SpriteEffects.None, 0.0F)

                    End Select

                Next


            Case Else
                If CB_StarModule(PCInfo.Body).hassatt = True Then
                    For i = 0 To CB_StarModule(PCInfo.Body).satts - 1
                        'scale
                        SpriteBatch.Draw(Textures.SS, New Rectangle(1280 / 2 - 50 / 2, 775, CB_StarModule(PCInfo.Body).Sattelites(i).Size.X * 10, CB_StarModule(PCInfo.Body).Sattelites(i).Size.Y * 10), New Rectangle(31, 2, 20, 24), CB_StarModule(PCInfo.Body).Sattelites(i).Colour, (CB_StarModule(PCInfo.Body).Sattelites(i).orbit / 100) * ddebud, New Vector2(0, 800), SpriteEffects.None, 0.0F)

                    Next
                End If
        End Select


        SpriteBatch.End()
    End Sub


End Class
