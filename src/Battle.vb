' Runs one space-combat screen against a group of fighters and a mothership. The constructor
' builds the star field, a 20-slot player bullet pool, the fighters and the starting state.
' HandleInput turns keys into thrust, turning, fuel use and shots. Update advances enemies,
' bullets, drag, wall clamping and mothership turning on each timed tick, and switches screens on
' victory or death. Draw renders the same state, and the Shared fields enemies, pos, survivors and
' MS_HP can be reached from other classes.
Imports Microsoft.Xna.Framework
Imports Microsoft.Xna.Framework.Graphics
Imports Microsoft.Xna.Framework.Input

Public Class Battle
    Inherits BaseScreen

    ''' <summary>
    ''' Milliseconds gathered since the last tick. Update runs its logic only once this passes 2, so
    ''' at normal frame times every call does a tick.
    ''' </summary>
    Dim AniTime As Double
    Dim limit As Integer
    Public Shared enemies() As Dortero_AI
    Public Shared pos As Vector2
    Dim blazin As Boolean
    ''' <summary>
    ''' Counts ticks from 0 to 19 and wraps. Draw uses it to swap between the two exhaust frames.
    ''' </summary>
    Dim aminate As Integer
    Dim speed As Single
    Dim bullets() As Bullet
    Dim vel As Vector2
    Dim rot As Single
    ''' <summary>
    ''' Set once every fighter and the mothership are down. It gates the reward, the Enter key and
    ''' the continue prompt.
    ''' </summary>
    Dim oktogo As Boolean
    Dim turnRoll As Integer
    Dim turnTimer As Integer

    Dim sters() As Rectangle

    Public Shared survivors As Integer

    Dim MS_rot As Single

    ''' <summary>
    ''' Rises and falls by 1 per tick between 20 and 80 and drives the shield's opacity and tint.
    ''' The exact-equality turnarounds rely on it starting at a whole number and stepping by 1.
    ''' </summary>
    Dim shieldPulse As Single
    Dim shieldRising As Boolean
    Public Shared MS_HP As Integer

    ''' <summary>
    ''' A fight against a mothership (MS_HP 50) and two to four fighters above it; the player
    ''' starts below.
    ''' </summary>
    Public Sub New()
        Name = "Battle"
        sters = NewSters(300)
        ReDim bullets(19)
        For i = 0 To bullets.Length - 1
            bullets(i) = New Bullet
        Next
        ' Last usable slot index, used by the firing loop.
        limit = bullets.Length - 1
        ReDim enemies(GetRandom(2, 5) - 1)
        For i = 0 To enemies.Length - 1
            ' A rotation of GetRandom(0, 628) / 100 spans about 0 to 6.28 radians, a full turn.
            enemies(i) = New Dortero_AI With {.location = New Vector2(GetRandom(100, 1180), GetRandom(60, 250)), .HP = GetRandom(10, 21), .rotation = GetRandom(0, 628) / 100}
        Next
        survivors = enemies.Length
        MS_HP = 50
        ' Starts near the bottom of the 1280x720 area that Update clamps to.
        pos = New Vector2(640, 620)
        speed = 0.2
        turnTimer = 20
        shieldPulse = 50
        shieldRising = True
    End Sub

    Public Overrides Sub HandleInput()
        If Input.KeyDown(Keys.Up) Or Input.KeyDown(Keys.W) Then
            ' Heading 0 adds thrust to vel.Y, and Update subtracts vel.Y from pos.Y, so rot 0
            ' points up the screen. Each held tick adds 0.2, and drag removes 0.1.
            vel.X += Math.Sin(rot) * speed
            vel.Y += Math.Cos(rot) * speed
            ShipFuel -= consumption
        End If

        If Input.KeyDown(Keys.Left) Or Input.KeyDown(Keys.A) Then
            rot -= 0.1
            ShipFuel -= consumption / 10
        End If

        If Input.KeyDown(Keys.Right) Or Input.KeyDown(Keys.D) Then
            rot += 0.1
            ShipFuel -= consumption / 10
        End If

        ' blazin is true whenever any steering key is held, so turning alone also shows the
        ' exhaust.
        If Not Input.KeyDown(Keys.Up) And Not Input.KeyDown(Keys.Left) And
            Not Input.KeyDown(Keys.Right) And Not Input.KeyDown(Keys.W) And
            Not Input.KeyDown(Keys.A) And Not Input.KeyDown(Keys.D) Then
            blazin = False
        Else
            blazin = True
        End If

        If Input.KeyPressed(Keys.Y) Then
            ' Fires from the first free slot in the pool, so nothing fires when all 20 are in use.
            ' The shot moves 2 per tick along the ship's heading.
            For i = 0 To limit
                If bullets(i).Inuse = False Then
                    bullets(i).Inuse = True
                    bullets(i).loc = pos
                    bullets(i).rot = rot
                    bullets(i).vel.X = Math.Sin(bullets(i).rot) * 2
                    bullets(i).vel.Y = Math.Cos(bullets(i).rot) * 2
                    Exit For
                End If
            Next
        End If

        If Input.KeyPressed(Keys.Enter) And oktogo = True Then
            ScreenManager.AddScreen(New StarModule)
            ' Unloads by the name set in New, so the two strings must match.
            ScreenManager.UnloadScreen("Battle")
        End If

    End Sub

    Public Overrides Sub Update()
        'timer counter
        AniTime += GameTime.ElapsedGameTime.TotalMilliseconds

        'a loop that should be updated several times per second!
        If AniTime > 2 Then
            AniTime = 0
            aminate += 1

            If shieldRising = True Then
                shieldPulse += 1
                If shieldPulse = 80 Then
                    shieldRising = False
                End If
            Else
                shieldPulse -= 1
                If shieldPulse = 20 Then
                    shieldRising = True
                End If

            End If

            If aminate = 20 Then
                aminate = 0
            End If

            ' Each living fighter acts first, then every active player bullet is tested against
            ' its location with its index. Hit checks run before Phys moves the bullets.
            For i = 0 To enemies.Length - 1
                If enemies(i).alive Then
                    enemies(i).Fight()

                    For x = 0 To bullets.Length - 1
                        If bullets(x).Inuse Then
                            bullets(x).checkfor(enemies(i).location, i)
                        End If
                    Next
                End If
            Next

            For i = 0 To bullets.Length - 1
                If bullets(i).Inuse Then
                    bullets(i).Phys()
                End If
            Next


            'movement
            If vel.Y > 0 Then
                vel.Y -= 0.1
            ElseIf vel.Y < 0 Then
                vel.Y += 0.1
            End If

            If vel.X > 0 Then
                vel.X -= 0.1
            ElseIf vel.X < 0 Then
                vel.X += 0.1
            End If


            pos.X += vel.X
            ' Screen Y grows downward, so positive vel.Y moves the ship up.
            pos.Y -= vel.Y

            'collision
            If pos.X < 0 Then
                pos.X = 0
                vel.X = 0
            End If

            If pos.X > 1280 Then
                pos.X = 1280
                vel.X = 0
            End If

            If pos.Y < 0 Then
                pos.Y = 0
                vel.Y = 0
            End If

            If pos.Y > 720 Then
                pos.Y = 720
                vel.Y = 0
            End If



            ' The mothership only takes bullets once no fighters remain. It is tested at its drawn
            ' centre, with index -1 to tell it apart from fighter indexes.
            If survivors <= 0 And MS_HP > 0 Then
                For i = 0 To bullets.Length - 1
                    If bullets(i).Inuse Then
                        bullets(i).checkfor(New Vector2(640, 360), -1)
                    End If
                Next

                ' Each time the countdown hits 0, a new duration (15–40 ticks) and roll are drawn.
                ' Rolls 0–25 spin one way and 26–50 the other, and higher rolls hold still.
                ' turnRoll starts at 0, so the first 20 ticks spin positive.
                turnTimer -= 1
                If turnTimer = 0 Then
                    turnTimer = GetRandom(15, 40)
                    turnRoll = GetRandom(0, 100)
                Else
                    Select Case turnRoll
                        Case 0 To 25
                            MS_rot += 0.05
                        Case 26 To 50
                            MS_rot -= 0.05
                        Case Else
                    End Select
                End If

            End If

            ' The reward is given once, when the way out opens.
            If survivors <= 0 And MS_HP <= 0 And Not oktogo Then

                oktogo = True
                ' Nine Convert calls, for indexes 0 through 8.
                For i = 0 To 8
                    OreToOres.Convert(5, "BaTtLe", i, True)
                Next

                PlayerShit.Missile += GetRandom(20, 40)
            End If


            'death
            If HP <= 0 Then
                ' HP is clamped to 0 before moving to GameOver.
                HP = 0
                ScreenManager.AddScreen(New GameOver)
                ScreenManager.UnloadScreen("Battle")
            End If

        End If

    End Sub

    Public Overrides Sub Draw()
        SpriteBatch.Begin(SpriteSortMode.Deferred, BlendState.AlphaBlend, SamplerState.PointClamp, DepthStencilState.Default, RasterizerState.CullNone)

        'drawin the background
        For i = 0 To sters.Length - 1
            ' Almost every star draws white, and a rare one flashes silver on a given frame, which
            ' makes the field twinkle.
            If GetRandom(0, 1000) > 0 Then
                SpriteBatch.Draw(Textures.Null, sters(i), New Rectangle(0, 0, 1, 1), Color.White)
            Else
                SpriteBatch.Draw(Textures.Null, sters(i), New Rectangle(0, 0, 1, 1), Color.Silver)
            End If

        Next


        If MS_HP > 0 Then
            ' The 33x26 sprite is drawn 4x larger around its own centre, so it turns in place at
            ' 640,360.
            SpriteBatch.Draw(Textures.SS, New Rectangle(640, 360, 132, 104), New Rectangle(410, 6, 33, 26), Color.White, MS_rot, New Vector2(16.5, 13), SpriteEffects.FlipHorizontally, 0)
            ' The bar is centred on x 640 and 2 px wide per HP. At MS_HP 50 it starts at 590 and
            ' is 100 wide.
            SpriteBatch.Draw(Textures.Null, New Rectangle(640 - MS_HP, 260, MS_HP * 2, 8), Color.Green)
            If survivors > 0 Then
                ' shiner gives opacity from 0.2 to 0.8, and shader adds about 2 to 8 to red and
                ' green.
                Dim shiner As Single = shieldPulse / 100
                Dim shader As Integer = shieldPulse / 10

                SpriteBatch.Draw(Textures.SS, New Rectangle(640, 360, 140, 140), New Rectangle(161, 396, 31, 31), New Color(0 + shader, 148 + shader, 255) * shiner, 0, New Vector2(15.5, 15.5), SpriteEffects.None, 0)
            End If

        End If

        For i = 0 To enemies.Length - 1
            If enemies(i).alive Then
                SpriteBatch.Draw(Textures.SS, New Rectangle(enemies(i).location.X, enemies(i).location.Y, 25, 19), New Rectangle(444, 14, 25, 19), Color.White, enemies(i).rotation, New Vector2(12.5, 9.5), SpriteEffects.None, 0)
                If enemies(i).hit Then
                    ' While hit, a red copy is drawn on roughly half the frames to make the
                    ' fighter flash.
                    If GetRandom(0, 2) = 1 Then
                        SpriteBatch.Draw(Textures.SS, New Rectangle(enemies(i).location.X, enemies(i).location.Y, 25, 19), New Rectangle(444, 14, 25, 19), Color.Red, enemies(i).rotation, New Vector2(12.5, 9.5), SpriteEffects.None, 0)
                    End If
                End If

                For ii = 0 To enemies(i).Bullets.Length - 1
                    If enemies(i).Bullets(ii).Inuse Then
                        SpriteBatch.Draw(Textures.Null, New Rectangle(enemies(i).Bullets(ii).loc.X, enemies(i).Bullets(ii).loc.Y, 2, 2), New Rectangle(0, 0, 1, 1), Color.White, enemies(i).Bullets(ii).rot, New Vector2(0.5, 0.5), SpriteEffects.None, 0)
                    End If
                Next

                ' Health bar width equals the fighter's HP in pixels, drawn 20 px above it.
                SpriteBatch.Draw(Textures.Null, New Rectangle(enemies(i).location.X, enemies(i).location.Y - 20, enemies(i).HP, 2), Color.Green)
            End If

        Next

        For i = 0 To bullets.Length - 1
            If bullets(i).Inuse Then

                SpriteBatch.Draw(Textures.Null, New Rectangle(bullets(i).loc.X, bullets(i).loc.Y, 2, 2), New Rectangle(0, 0, 1, 1), Color.White, bullets(i).rot, New Vector2(0.5, 0.5), SpriteEffects.None, 0)
            End If
        Next

        If blazin Then
            ' Ticks 11–19 show one exhaust frame and ticks 0–10 show the other.
            If aminate > 10 Then
                SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, 18, 21), New Rectangle(148, 108, 18, 21), Color.White, rot, New Vector2(9, 10), SpriteEffects.None, 0)
            Else
                SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, 18, 22), New Rectangle(167, 108, 18, 22), Color.White, rot, New Vector2(9, 10), SpriteEffects.None, 0)
            End If
        Else
            SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, 18, 20), New Rectangle(129, 108, 18, 20), Color.White, rot, New Vector2(9, 10), SpriteEffects.None, 0)
        End If




        SpriteBatch.Draw(Textures.SS, New Rectangle(398, 24, 500, 20), New Rectangle(183, 1, 1, 5), New Color(50, 50, 50))
        ' Fill width is HP/HPmax of 500 px. With HPmax 100 and HP 30, it is 150 wide and coloured
        ' (40, 60, 0).
        SpriteBatch.Draw(Textures.SS, New Rectangle(398, 24, HP / HPmax * 500, 20), New Rectangle(183, 1, 1, 5), New Color(HPmax - HP * 2, HP * 2, 0))
        SpriteBatch.Draw(Textures.SS, New Rectangle(370, 20, 52, 28), New Rectangle(170, 0, 13, 7), Color.White)

        'needless information
        If oktogo = True Then
            ' Centres the prompt horizontally with its bottom edge on the bottom of GameSize.
            SpriteBatch.DrawString(Fonts.OCRAEXT, "Press 'Enter' to Continue", New Vector2((GameSize.X / 2) - (Fonts.OCRAEXT.MeasureString("Press 'Enter' to Continue").X / 2), GameSize.Y - Fonts.OCRAEXT.MeasureString("Press 'Enter' to Continue").Y), Color.Gray)
        End If


        SpriteBatch.End()
    End Sub

End Class
