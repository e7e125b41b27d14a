' Plays a short scene in which a probe leaves the player's craft and falls into a planet or moon,
' then hands over to the landing screens. Update advances the animation one step at a time and
' moves the probe in a straight line from the craft toward the body's centre. Draw uses that same
' state to paint the stars, the body chosen through PCInfo and DataBase, the shrinking probe and
' the turning craft. When the probe reaches the centre, or when Enter is pressed, Landing and
' GenerateTerrain are added and this screen unloads itself by its Name, so Name must stay
' "Descend".
Imports Microsoft.Xna.Framework
Imports Microsoft.Xna.Framework.Graphics
Imports Microsoft.Xna.Framework.Input

Public Class Descend
    Inherits BaseScreen
    ''' <summary>
    ''' Milliseconds gathered since the last animation step; it is reset to zero on each step.
    ''' </summary>
    Dim AniTime As Double
    ''' <summary>
    ''' Count of animation steps taken; both components rise together, from 0 up to 400.
    ''' </summary>
    Dim probeStep As Point
    Dim probePosition As Point
    ''' <summary>
    ''' Top-left of the body's 200 by 200 box, so its centre, the probe's target, is pos plus (100,
    ''' 100), that is (640, 360).
    ''' </summary>
    Dim pos As Point
    ''' <summary>
    ''' Raised by one per step and divided by 150 when used as the craft's rotation in radians, so
    ''' it is not an angle in degrees.
    ''' </summary>
    Dim degrees As Double
    Dim rota As Single
    Dim speed As Integer
    ''' <summary>
    ''' Where the craft's centre is drawn, because its draw uses the middle of the source as origin;
    ''' it is also the probe's starting point.
    ''' </summary>
    Dim playerpos As Point
    Dim defaultsize As Integer
    ''' <summary>
    ''' Scale factor applied to every body size; nothing here changes it from 1.
    ''' </summary>
    Dim expo As Integer
    Dim sters As Rectangle()

    ''' <summary>
    ''' The body sits where Orbit drew it; the probe leaves the craft above it and heads for the
    ''' body's centre, shrinking as probeStep grows.
    ''' </summary>
    Public Sub New()
        Name = "Descend"
        State = ScreenState.Active
        sters = NewSters(300)
        pos = New Point(540, 260)
        playerpos = New Point(900, 200)
        probePosition = playerpos
        probeStep = Point.Zero
        degrees = 0
        defaultsize = 200
        expo = 1
    End Sub

    ''' <summary>
    ''' One step per tick: the craft turns, the probe moves a 400th of the way to the body's centre
    ''' and shrinks; at the end it hands over to the surface as Enter does.
    ''' </summary>
    Public Overrides Sub Update()
        AniTime += GameTime.ElapsedGameTime.TotalMilliseconds
        ' Time above 2 ms is dropped rather than carried over, so at most one step happens per
        ' call and the descent takes 400 calls whenever frames are longer than 2 ms.
        If AniTime > 2 Then
            AniTime = 0
            degrees += 1
            probeStep = New Point(probeStep.X + 1, probeStep.Y + 1)
            ' Moves the probe along a straight line from the craft to the body's centre, using
            ' probeStep.X for both axes. At step 200, X = 900 + (640 - 900) * 200 / 400 = 770 and
            ' Y = 200 + (360 - 200) * 200 / 400 = 280. The / gives a Double, which is rounded back
            ' to Integer for the Point.
            probePosition = New Point(playerpos.X + (pos.X + 100 - playerpos.X) * probeStep.X / 400, playerpos.Y + (pos.Y + 100 - playerpos.Y) * probeStep.X / 400)
            ' At step 400 the probe sits exactly on (640, 360), and the same screen change as the
            ' Enter key follows.
            If probeStep.X >= 400 Then
                ScreenManager.AddScreen(New Landing)
                ScreenManager.AddScreen(New GenerateTerrain)
                ScreenManager.UnloadScreen("Descend")
            End If
        End If
    End Sub

    Public Overrides Sub HandleInput()
        ' Enter skips the rest of the animation with the same calls, in the same order, as the end
        ' of Update, so the two places must be changed together.
        If Input.KeyPressed(Keys.Enter) Then
            ScreenManager.AddScreen(New Landing)
            ScreenManager.AddScreen(New GenerateTerrain)
            ScreenManager.UnloadScreen("Descend")
        End If

    End Sub

    Public Overrides Sub Draw()
        ' Immediate mode draws in call order, so the stars end up under the body, and the probe
        ' and craft end up on top. Point sampling keeps the small sprite-sheet cells blocky when
        ' they are scaled up.
        SpriteBatch.Begin(SpriteSortMode.Immediate, BlendState.AlphaBlend,
                          SamplerState.PointClamp, DepthStencilState.Default, RasterizerState.CullNone)

        For counter = 0 To sters.Length - 1
            ' A star turns dark grey only when GetRandom returns 0, and this is picked afresh
            ' every frame, so the stars flicker at random.
            If Randomz.GetRandom(0, 1000) > 0 Then
                ' The 1 by 1 source takes a single texel of Textures.Null and stretches it over
                ' the star's rectangle.
                SpriteBatch.Draw(Textures.Null, sters(counter), New Rectangle(0, 0, 1, 1), Color.White)
            Else
                SpriteBatch.Draw(Textures.Null, sters(counter), New Rectangle(0, 0, 1, 1), Color.DarkGray)
            End If
        Next

        ' Bodies of the star named "Sun" are picked by their index in PCInfo.Body; bodies of any
        ' other star are looked up in DataBase.CB_StarModule.
        Select Case PCInfo.StarName
            Case "Sun"
                Select Case PCInfo.Body
                    Case 1
                        SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, (defaultsize * expo), (defaultsize * expo)), New Rectangle(64, 30, 31, 31), Color.White)

                    Case 2
                        SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, (defaultsize * expo), (defaultsize * expo)), New Rectangle(95, 30, 31, 31), Color.White)

                    Case 3
                        SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, (defaultsize * expo), (defaultsize * expo)), New Rectangle(1, 61, 31, 31), Color.White)

                    Case 4
                        SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, (defaultsize * expo), (defaultsize * expo)), New Rectangle(32, 61, 31, 31), Color.White)

                    Case 5
                        SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, (defaultsize * expo), (defaultsize * expo)), New Rectangle(64, 61, 31, 31), Color.White)

                    Case 6
                        ' This 59 by 31 source is wider than the others, so the width grows by 181
                        ' to keep its shape: 200 * 59 / 31 is about 381.
                        SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, ((defaultsize + 181) * expo), (defaultsize * expo)), New Rectangle(158, 195, 59, 31), Color.White)

                    Case 7
                        ' The 31 by 35 source needs 200 * 35 / 31, about 226, of height; moving up
                        ' by 13, half of the extra 26, keeps it centred on the same point.
                        SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y - 13, (defaultsize * expo), ((defaultsize + 26) * expo)), New Rectangle(148, 296, 31, 35), Color.White)

                    Case 8
                        SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, (defaultsize * expo), (defaultsize * expo)), New Rectangle(32, 92, 31, 31), Color.White)

                    Case 9
                        SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, (defaultsize * expo), (defaultsize * expo)), New Rectangle(95, 92, 31, 31), Color.White)

                    Case Else
                        ' Indices outside 1 to 9 share one cell tinted from CB_SunSS. The 150 by
                        ' 180 box at offset (25, 10) keeps its centre at pos plus (100, 100).
                        SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X + 25, pos.Y + 10, ((defaultsize - 50) * expo), ((defaultsize - 20) * expo)), New Rectangle(31, 2, 20, 24), DataBase.CB_SunSS(PCInfo.Body).Colour)

                End Select

            Case Else


                ' The satts value on entry 0 bounds the indices that get their own drawing; higher
                ' indices fall through to the generic tinted cell further down.
                If PCInfo.Body <= DataBase.CB_StarModule(0).satts Then

                    'Use my custom derps
                    If DataBase.CB_StarModule(PCInfo.Body).manual Then
                        Select Case DataBase.CB_StarModule(PCInfo.Body).Name
                            Case "Ekzerra"
                                SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, (defaultsize * expo), (defaultsize * expo)), New Rectangle(32, 247, 31, 31), Color.White)

                            Case "Moho"
                                SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, (defaultsize * expo), (defaultsize * expo)), New Rectangle(95, 123, 31, 31), Color.White)

                            Case "Eve"
                                SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, (defaultsize * expo), (defaultsize * expo)), New Rectangle(1, 154, 31, 31), Color.White)

                            Case "Gilly"
                                SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, (defaultsize * expo), (defaultsize * expo)), New Rectangle(3, 8, 21, 18), DataBase.CB_StarModule(PCInfo.Body).Colour)

                            Case "Kerbin"
                                SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, (defaultsize * expo), (defaultsize * expo)), New Rectangle(32, 154, 31, 31), Color.White)

                            Case "Mun"
                                SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, (defaultsize * expo), (defaultsize * expo)), New Rectangle(64, 154, 31, 31), Color.White)

                            Case "Minmas"
                                SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, (defaultsize * expo), (defaultsize * expo)), New Rectangle(3, 8, 21, 18), DataBase.CB_StarModule(PCInfo.Body).Colour)

                            Case "Duna"
                                SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, (defaultsize * expo), (defaultsize * expo)), New Rectangle(95, 154, 31, 31), Color.White)

                            Case "Ike"
                                SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, (defaultsize * expo), (defaultsize * expo)), New Rectangle(64, 92, 31, 31), DataBase.CB_StarModule(PCInfo.Body).Colour)

                            Case "Dres"
                                SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, (defaultsize * expo), (defaultsize * expo)), New Rectangle(1, 185, 31, 31), Color.White)

                            Case "Jool"
                                SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, (defaultsize * expo), (defaultsize * expo)), New Rectangle(32, 185, 31, 31), Color.White)

                            Case "Vall"
                                SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, (defaultsize * expo), (defaultsize * expo)), New Rectangle(95, 185, 31, 31), Color.White)

                            Case "Laythe"
                                SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, (defaultsize * expo), (defaultsize * expo)), New Rectangle(64, 185, 31, 31), Color.White)

                            Case "Tylo"
                                SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, (defaultsize * expo), (defaultsize * expo)), New Rectangle(1, 216, 31, 31), Color.White)

                            Case "Pol"
                                SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, (defaultsize * expo), (defaultsize * expo)), New Rectangle(32, 216, 31, 31), Color.White)

                            Case "Bop"
                                SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, (defaultsize * expo), (defaultsize * expo)), New Rectangle(3, 8, 21, 18), DataBase.CB_StarModule(PCInfo.Body).Colour)

                            Case "Eeloo"
                                SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, (defaultsize * expo), (defaultsize * expo)), New Rectangle(64, 216, 31, 31), Color.White)

                            Case "Mann"
                                SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, (defaultsize * expo), (defaultsize * expo)), New Rectangle(64, 247, 31, 31), Color.White)

                            Case "Pandora"
                                SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, (defaultsize * expo), (defaultsize * expo)), New Rectangle(1, 247, 31, 31), Color.White)

                            Case "Hel"
                                SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, (defaultsize * expo), (defaultsize * expo)), New Rectangle(95, 247, 31, 31), Color.White)

                            Case "Octopopoulos"
                                SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, (defaultsize * expo), (defaultsize * expo)), New Rectangle(1, 278, 31, 31), Color.White)

                            Case "Sovyett"
                                SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, (defaultsize * expo), (defaultsize * expo)), New Rectangle(32, 278, 31, 31), Color.White)

                            Case "Blob"
                                SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, (defaultsize * expo), (defaultsize * expo)), New Rectangle(64, 278, 31, 31), Color.White)

                            Case "Home"
                                SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, (defaultsize * expo), (defaultsize * expo)), New Rectangle(95, 278, 31, 31), Color.White)

                            Case "Proxima Centauri b"
                                SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, (defaultsize * expo), (defaultsize * expo)), New Rectangle(1, 309, 31, 31), Color.White)


                            Case Else
                                ' Names without a cell of their own use the generic cell, tinted
                                ' by the entry's Colour.
                                SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, (defaultsize * expo), (defaultsize * expo)), New Rectangle(31, 2, 20, 24), DataBase.CB_StarModule(PCInfo.Body).Colour)

                        End Select

                        'Use the astro images
                    Else
                        ' Entries not marked manual use their picture from BodyPictures, with one
                        ' more sprite-sheet cell drawn over it at the same size.
                        SpriteBatch.Draw(DataBase.BodyPictures(PCInfo.Body), New Rectangle(pos.X, pos.Y, (defaultsize * expo), (defaultsize * expo)), Color.White)
                        SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, (defaultsize * expo), (defaultsize * expo)), New Rectangle(129, 396, 31, 31), Color.White)

                    End If
                    'Use the gerg Generator
                Else
                    ' Past the counted entries, the body is drawn as the generic cell tinted by
                    ' its Colour.
                    SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, (defaultsize * expo), (defaultsize * expo)), New Rectangle(31, 2, 20, 24), DataBase.CB_StarModule(PCInfo.Body).Colour)

                End If

        End Select

        ' The probe is drawn at probePosition but sized from probeStep, so it shrinks as probeStep
        ' grows. For example, probeStep (100, 200) gives 15 x 22, and the width reaches 0 at
        ' probeStep.X = 400. The origin (5, 8) is the centre of the 10 x 16 source, so the fixed
        ' 2.7 radian tilt turns it about its middle.
        SpriteBatch.Draw(Textures.SS, New Rectangle(probePosition.X, probePosition.Y, (20 - CInt((probeStep.X / 20))), (32 - CInt((probeStep.Y / 20)))), New Rectangle(269, 1, 10, 16), Color.White, 2.7F, New Vector2(5, 8), SpriteEffects.None, 0)


        ' The craft is drawn at three times its 18 by 20 source size and turns about its middle.
        ' At step 400 the rotation is 400 / 150, about 2.67 radians.
        SpriteBatch.Draw(Textures.SS, New Rectangle(playerpos.X, playerpos.Y, 54, 60), New Rectangle(129, 108, 18, 20), Color.White, degrees / 150, New Vector2(9, 10), SpriteEffects.None, 0)

        ' End must pair with the Begin above on every frame, or the next frame's Begin fails.
        SpriteBatch.End()
    End Sub
End Class
