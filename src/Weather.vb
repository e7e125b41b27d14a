' Runs a full-screen weather overlay whose kind is the shared Type, from 0 for none up to 4.
' Update re-rolls Type every 50 seconds, either from weighted odds or from Landing.weather, and
' then respawns all particles through changeweather. While Type is above 0 it moves the particles
' and ramps up the darkening level fadefx. Draw acts only while Landing.Height is below 10000: it
' darkens the screen by fadefx and draws the particles as streaks or dots depending on Type. In
' debug mode, the number-pad keys set Type directly.
Imports Microsoft.Xna.Framework
Imports Microsoft.Xna.Framework.Graphics
Imports Microsoft.Xna.Framework.Input

Public Class Weather
    Inherits BaseScreen
    ''' <summary>
    ''' Shared, so the current weather can be read outside this screen. Type 0 moves and draws
    ''' nothing, 1 moves particles and darkens the screen but draws no particles, 2 and 3 draw
    ''' streaks, and 4 draws white dots.
    ''' </summary>
    Public Shared Type As Integer = 0

    ''' <summary>
    ''' Milliseconds counted toward the next 50-second re-roll of Type.
    ''' </summary>
    Private AniTime As Double = 0
    ''' <summary>
    ''' Milliseconds since the last particle move. It keeps growing while Type is 0, so the first
    ''' move after weather starts happens at once.
    ''' </summary>
    Private FXmov As Double = 0
    Private particles(2000) As WeatherFX
    ''' <summary>
    ''' Alpha of the black overlay, raised by 1 per movement step up to 180 and lowered by 5 per
    ''' Update while Type is 0.
    ''' </summary>
    Private fadefx As Integer = 0
    Public Sub New()
        Name = "Weather"
        State = ScreenState.Active
        ' Particles keep WeatherFX's starting values until changeweather first runs on them.
        For i = 0 To particles.Length - 1
            particles(i) = New WeatherFX
        Next
        ' When the system clock's month and day pass this check, Type starts at 4. Update applies
        ' the same override after each re-roll.
        If System.DateTime.Now.Month = 12 And System.DateTime.Now.Day > 20 Then
            Type = 4
        End If
    End Sub
    Public Overrides Sub HandleInput()
        ' Only with Debug.Enabled can NumPad1 to NumPad5 set Type to 0 through 4 and respawn every
        ' particle at once, without waiting for the timer.
        If Debug.Enabled Then
            If Input.KeyPressed(Keys.NumPad1) Then
                Type = 0
                For i = 0 To particles.Length - 1
                    changeweather(i)
                Next
            End If
            If Input.KeyPressed(Keys.NumPad2) Then
                Type = 1
                For i = 0 To particles.Length - 1
                    changeweather(i)
                Next
            End If
            If Input.KeyPressed(Keys.NumPad3) Then
                Type = 2
                For i = 0 To particles.Length - 1
                    changeweather(i)
                Next
            End If
            If Input.KeyPressed(Keys.NumPad4) Then
                Type = 3
                For i = 0 To particles.Length - 1
                    changeweather(i)
                Next
            End If
            If Input.KeyPressed(Keys.NumPad5) Then
                Type = 4
                For i = 0 To particles.Length - 1
                    changeweather(i)
                Next
            End If
        End If
    End Sub
    Public Overrides Sub Update()
        AniTime += GameTime.ElapsedGameTime.TotalMilliseconds
        FXmov += GameTime.ElapsedGameTime.TotalMilliseconds
        If AniTime > 50000 Then
            AniTime = 0
            ' With no Landing.weather, rr picks the weather by bands: 0 to 72 gives clear, 73 to
            ' 85 Type 1, 86 to 92 Type 2, 93 to 98 Type 3, and 99 or 100 Type 4. For example, rr
            ' 90 gives Type 2.
            If Landing.weather = 0 Then
                Dim rr As Integer = GetRandom(0, 100)
                If rr >= 0 And rr <= 72 Then
                    Type = 0
                ElseIf rr >= 73 And rr <= 85 Then
                    Type = 1
                ElseIf rr >= 86 And rr <= 92 Then
                    Type = 2
                ElseIf rr >= 93 And rr <= 98 Then
                    Type = 3
                ElseIf rr >= 99 And rr <= 100 Then
                    Type = 4
                End If
            Else
                ' Otherwise the landing site's weather is used only when the roll exceeds 80; in
                ' every other case the sky is clear.
                If GetRandom(0, 100) > 80 Then
                    Type = Landing.weather
                Else
                    Type = 0
                End If
            End If
            If System.DateTime.Now.Month = 12 And System.DateTime.Now.Day > 20 Then
                Type = 4
            End If
            ' Every particle is respawned so that its velocity matches the new Type.
            For i = 0 To particles.Length - 1
                changeweather(i)
            Next
        End If
        ' Each step adds the velocity once, however much time beyond 2 ms has passed, so particle
        ' speed follows the frame rate.
        If FXmov > 2 And Type > 0 Then
            FXmov = 0
            For i = 0 To particles.Length - 1
                particles(i).location.X += particles(i).velocity.X
                particles(i).location.Y += particles(i).velocity.Y
                ' Only the right and bottom edges recycle a particle, so one spawned beyond X 1280
                ' is rerolled on the next step.
                If particles(i).location.X > 1280 Or particles(i).location.Y > 720 Then
                    changeweather(i)
                End If
            Next
            If fadefx < 180 Then fadefx += 1
        End If
        ' fadefx can step below zero, for example from 3 to -2. Draw only darkens while it is
        ' positive.
        If Type = 0 And fadefx > 0 Then fadefx -= 5
    End Sub
    ''' <summary>
    ''' Velocity is set only for Types 2 to 4, so under Type 1 a particle keeps its previous
    ''' velocity. Positions spawn up to 100 pixels above and left of the 1280 by 720 screen, so
    ''' particles drift in from the edges.
    ''' </summary>
    Public Sub changeweather(ByVal q As Integer)
        If Type = 2 Or Type = 3 Then
            particles(q).velocity.Y = GetRandom(40, 100) / 10
            particles(q).velocity.X = GetRandom(3, 20) / 10
        ElseIf Type = 4 Then
            particles(q).velocity.Y = GetRandom(1, 100) / 10
            particles(q).velocity.X = GetRandom(3, 100) / 10
        End If
        particles(q).location.X = GetRandom(-100, 1400)
        particles(q).location.Y = GetRandom(-100, 720)
    End Sub
    Public Overrides Sub Draw()
        SpriteBatch.Begin(SpriteSortMode.Immediate, BlendState.AlphaBlend, SamplerState.PointClamp, _
                          DepthStencilState.Default, RasterizerState.CullNone)
        ' Nothing is drawn, not even the darkening, once Landing.Height reaches 10000.
        If Landing.Height < 10000 Then
            If fadefx > 0 Then
                SpriteBatch.Draw(Textures.Null, New Rectangle(0, 0, 1280, 720), _
                                 New Color(0, 0, 0, fadefx))
            End If
            If Type > 1 Then
                For i = 0 To particles.Length - 1
                    Select Case Type
                        Case 2
                            ' Streak colour comes from the current body's Colous(1). It is read
                            ' from CB_SunSS when the star is named Sun and from CB_StarModule
                            ' otherwise.
                            If PCInfo.StarName = "Sun" Then
                                SpriteBatch.Draw(Textures.Null, New Rectangle(particles(i).location.X, particles(i).location.Y, 2, 5), _
                                     CB_SunSS(PCInfo.Body).Colous(1))
                            Else
                                SpriteBatch.Draw(Textures.Null, New Rectangle(particles(i).location.X, particles(i).location.Y, 2, 5), _
                                                 CB_StarModule(PCInfo.Body).Colous(1))
                            End If
                        Case 3
                            If PCInfo.StarName = "Sun" Then
                                SpriteBatch.Draw(Textures.Null, New Rectangle(particles(i).location.X, particles(i).location.Y, 2, 5), _
                                     CB_SunSS(PCInfo.Body).Colous(1))
                            Else
                                SpriteBatch.Draw(Textures.Null, New Rectangle(particles(i).location.X, particles(i).location.Y, 2, 5), _
                                                 CB_StarModule(PCInfo.Body).Colous(1))
                            End If

                            ' This test runs once per particle, so each frame has 2001 chances to
                            ' hit this one value and draw a full white screen over the scene.
                            If GetRandom(0, 1000000) = 9000 Then
                                SpriteBatch.Draw(Textures.Null, New Rectangle(0, 0, 1280, 720), _
                                                 New Color(255, 255, 255))
                            End If
                        ' Type 4 draws 2 by 2 white dots instead of coloured streaks.
                        Case 4
                            SpriteBatch.Draw(Textures.Null, New Rectangle(particles(i).location.X, particles(i).location.Y, 2, 2), _
                                             Color.White)
                    End Select
                Next
            End If
        End If
        SpriteBatch.End()
    End Sub
End Class
