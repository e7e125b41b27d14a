' Animates a probe travelling from a body's centre back to the player's craft over a starfield,
' then switches to the Orbit screen. Update advances a shared step counter. The counter places the
' probe on a straight line between the body centre and the craft, and Draw also uses it to size
' the probe. HandleInput lets Enter skip straight to the same Orbit handoff. Draw picks the body's
' image from PCInfo and DataBase: fixed sprite-sheet cells for the Sun's bodies and for named
' manual bodies, a loaded picture with an overlay for other bodies, and a tinted generic sprite
' otherwise.
Imports Microsoft.Xna.Framework
Imports Microsoft.Xna.Framework.Graphics
Imports Microsoft.Xna.Framework.Input

Public Class Ascend
    Inherits BaseScreen

    ''' <summary>
    ''' Milliseconds accumulated since the last animation step. Update resets it to 0 instead of
    ''' subtracting 2, so leftover time is dropped and at most one step runs per call.
    ''' </summary>
    Dim AniTime As Double

    ''' <summary>
    ''' Counts down from 400 to 0. X sets both the probe's place along its path and its width, and Y
    ''' sets its height. Both parts start equal and drop together, so they stay equal.
    ''' </summary>
    Dim probeStep As Point
    Dim probePosition As Point
    ''' <summary>
    ''' Top-left corner of the body's 200x200 draw box. The probe's path starts at pos plus (100,
    ''' 100), the centre of that box.
    ''' </summary>
    Dim pos As Point
    ''' <summary>
    ''' Rises by one each step and is divided by 150 to give the craft's rotation in radians, so
    ''' after 150 steps the craft has turned 1 radian.
    ''' </summary>
    Dim degrees As Double
    Dim rota As Single
    Dim speed As Integer
    ''' <summary>
    ''' Centre of the craft sprite, because its draw uses the source centre as origin. The probe's
    ''' path ends here.
    ''' </summary>
    Dim playerpos As Point

    Dim defaultsize As Integer
    ''' <summary>
    ''' Every body size is multiplied by expo. It is 1 here and nothing in this class changes it, so
    ''' bodies draw at defaultsize pixels.
    ''' </summary>
    Dim expo As Integer

    Dim sters() As Rectangle

    ''' <summary>
    ''' The reverse of Descend: the probe leaves the body's centre and grows on its way back to
    ''' the craft.
    ''' </summary>
    Public Sub New()
        ' The same string that Update and HandleInput pass to ScreenManager.UnloadScreen when
        ' leaving this screen.
        Name = "Ascend"
        State = ScreenState.Active
        ' Star rectangles are built once. Draw only changes their colour, never their positions.
        sters = NewSters(300)
        pos = New Point(540, 260)
        playerpos = New Point(900, 200)
        ' Starts at (640, 360), the centre of the body box at (540, 260), which matches what
        ' Update computes when probeStep.X is 400.
        probePosition = New Point(pos.X + 100, pos.Y + 100)
        probeStep = New Point(400, 400)
        degrees = 0
        defaultsize = 200
        expo = 1
    End Sub

    ''' <summary>
    ''' One step per tick; once the probe reaches the craft it hands over to Orbit as Enter does.
    ''' </summary>
    Public Overrides Sub Update()
        AniTime += Globals.GameTime.ElapsedGameTime.TotalMilliseconds
        ' A step runs only once more than 2 ms have accumulated.
        If AniTime > 2 Then
            AniTime = 0
            degrees += 1
            probeStep = New Point(probeStep.X - 1, probeStep.Y - 1)
            ' Linear interpolation where probeStep.X / 400 is the fraction of the path still left,
            ' 1 at the body centre and 0 at the craft. At probeStep.X = 200: X = 900 + (640 - 900)
            ' * 0.5 = 770 and Y = 200 + (360 - 200) * 0.5 = 280. The "/" yields a Double, which is
            ' converted to Integer to build the Point.
            probePosition = New Point(playerpos.X + (pos.X + 100 - playerpos.X) * probeStep.X / 400, playerpos.Y + (pos.Y + 100 - playerpos.Y) * probeStep.X / 400)
            ' After 400 steps probeStep.X reaches 0, the probe sits on playerpos, and the screen
            ' hands over to Orbit.
            If probeStep.X <= 0 Then
                ScreenManager.AddScreen(New Orbit())
                ScreenManager.UnloadScreen("Ascend")
            End If
        End If
    End Sub

    Public Overrides Sub HandleInput()
        ' Enter skips the rest of the animation using the same handoff as Update.
        If Input.KeyPressed(Keys.Enter) Then
            ScreenManager.AddScreen(New Orbit())
            ScreenManager.UnloadScreen("Ascend")
        End If
    End Sub

    Public Overrides Sub Draw()
        ' Immediate sorting draws sprites in call order, so stars, body, probe and craft each
        ' paint over the one before. PointClamp keeps small sheet cells blocky when they are
        ' stretched, for example a 31-pixel cell drawn at 200.
        Globals.SpriteBatch.Begin(SpriteSortMode.Immediate, BlendState.AlphaBlend, SamplerState.PointClamp, DepthStencilState.Default, RasterizerState.CullNone)

        For i = 0 To sters.Length - 1

            ' The colour is chosen anew each frame rather than stored. A star is dark grey only in
            ' frames where GetRandom(0, 1000) returns 0 or less.
            If Randomz.GetRandom(0, 1000) > 0 Then
                ' The 1x1 source from Textures.Null is stretched to fill the star's rectangle.
                Globals.SpriteBatch.Draw(Textures.Null, sters(i), New Rectangle(0, 0, 1, 1), Color.White)
            Else
                Globals.SpriteBatch.Draw(Textures.Null, sters(i), New Rectangle(0, 0, 1, 1), Color.DarkGray)
            End If

        Next

        ' For the Sun, the body is chosen by index. For any other star, it is chosen through its
        ' CB_StarModule entry.
        Select Case PCInfo.StarName
            Case "Sun"
                Select Case PCInfo.Body
                    ' Cases 1 to 5 and 8 to 10 scale a fixed 31x31 cell to the 200x200 box.
                    Case 1
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, defaultsize * expo, defaultsize * expo), New Rectangle(64, 30, 31, 31), Color.White)
                    Case 2
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, defaultsize * expo, defaultsize * expo), New Rectangle(95, 30, 31, 31), Color.White)
                    Case 3
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, defaultsize * expo, defaultsize * expo), New Rectangle(1, 61, 31, 31), Color.White)
                    Case 4
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, defaultsize * expo, defaultsize * expo), New Rectangle(32, 61, 31, 31), Color.White)
                    Case 5
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, defaultsize * expo, defaultsize * expo), New Rectangle(64, 61, 31, 31), Color.White)
                    Case 6
                        ' A 59x31 source drawn 381 wide keeps its aspect, since 59 / 31 * 200 ≈
                        ' 381, hence the extra 181.
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, (defaultsize + 181) * expo, defaultsize * expo), New Rectangle(158, 195, 59, 31), Color.White)
                    Case 7
                        ' The 31x35 cell is drawn 226 high because 35 / 31 * 200 ≈ 226. Shifting y
                        ' up by 13, half of the extra 26, keeps it centred on the same point as
                        ' the 200 box.
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y - 13, defaultsize * expo, (defaultsize + 26) * expo), New Rectangle(148, 296, 31, 35), Color.White)
                    Case 8
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, defaultsize * expo, defaultsize * expo), New Rectangle(32, 92, 31, 31), Color.White)
                    Case 9
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, defaultsize * expo, defaultsize * expo), New Rectangle(95, 216, 31, 31), Color.White)
                    Case 10
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, defaultsize * expo, defaultsize * expo), New Rectangle(95, 92, 31, 31), Color.White)
                    Case Else
                        ' Generic 20x24 cell tinted by the body's colour. The offset (25, 10) and
                        ' size 150x180 centre it in the 200 box: 25 + 75 = 100 and 10 + 90 = 100.
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X + 25, pos.Y + 10, (defaultsize - 50) * expo, (defaultsize - 20) * expo), New Rectangle(31, 2, 20, 24), DataBase.CB_SunSS(PCInfo.Body).Colour)
                End Select
            Case Else
                ' Element 0's satts bounds the body index. Indexes above it fall through to the
                ' generic tinted sprite.
                If PCInfo.Body <= DataBase.CB_StarModule(0).satts Then
                    ' Manual bodies use fixed sheet cells chosen by name. All other bodies use
                    ' their loaded picture.
                    If DataBase.CB_StarModule(PCInfo.Body).manual = True Then
                        Select Case DataBase.CB_StarModule(PCInfo.Body).Name
                            Case "Ekzerra"
                                Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, defaultsize * expo, defaultsize * expo), New Rectangle(32, 247, 31, 31), Color.White)
                            Case "Moho"
                                Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, defaultsize * expo, defaultsize * expo), New Rectangle(95, 123, 31, 31), Color.White)
                            Case "Eve"
                                Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, defaultsize * expo, defaultsize * expo), New Rectangle(1, 154, 31, 31), Color.White)
                            Case "Gilly"
                                ' Gilly, Minmas and Bop share the cell (3, 8, 21, 18) and differ
                                ' only by their database colour. Ike's cell is tinted the same
                                ' way.
                                Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, defaultsize * expo, defaultsize * expo), New Rectangle(3, 8, 21, 18), DataBase.CB_StarModule(PCInfo.Body).Colour)
                            Case "Kerbin"
                                Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, defaultsize * expo, defaultsize * expo), New Rectangle(32, 154, 31, 31), Color.White)
                            Case "Mun"
                                Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, defaultsize * expo, defaultsize * expo), New Rectangle(64, 154, 31, 31), Color.White)
                            Case "Minmas"
                                Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, defaultsize * expo, defaultsize * expo), New Rectangle(3, 8, 21, 18), DataBase.CB_StarModule(PCInfo.Body).Colour)
                            Case "Duna"
                                Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, defaultsize * expo, defaultsize * expo), New Rectangle(95, 154, 31, 31), Color.White)
                            Case "Ike"
                                Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, defaultsize * expo, defaultsize * expo), New Rectangle(64, 92, 31, 31), DataBase.CB_StarModule(PCInfo.Body).Colour)
                            Case "Dres"
                                Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, defaultsize * expo, defaultsize * expo), New Rectangle(1, 185, 31, 31), Color.White)
                            Case "Jool"
                                Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, defaultsize * expo, defaultsize * expo), New Rectangle(32, 185, 31, 31), Color.White)
                            Case "Vall"
                                Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, defaultsize * expo, defaultsize * expo), New Rectangle(95, 185, 31, 31), Color.White)
                            Case "Laythe"
                                Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, defaultsize * expo, defaultsize * expo), New Rectangle(64, 185, 31, 31), Color.White)
                            Case "Tylo"
                                Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, defaultsize * expo, defaultsize * expo), New Rectangle(1, 216, 31, 31), Color.White)
                            Case "Pol"
                                Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, defaultsize * expo, defaultsize * expo), New Rectangle(32, 216, 31, 31), Color.White)
                            Case "Bop"
                                Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, defaultsize * expo, defaultsize * expo), New Rectangle(3, 8, 21, 18), DataBase.CB_StarModule(PCInfo.Body).Colour)
                            Case "Eeloo"
                                Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, defaultsize * expo, defaultsize * expo), New Rectangle(64, 216, 31, 31), Color.White)
                            Case "Mann"
                                Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, defaultsize * expo, defaultsize * expo), New Rectangle(64, 247, 31, 31), Color.White)
                            Case "Pandora"
                                Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, defaultsize * expo, defaultsize * expo), New Rectangle(1, 247, 31, 31), Color.White)
                            Case "Hel"
                                Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, defaultsize * expo, defaultsize * expo), New Rectangle(95, 247, 31, 31), Color.White)
                            Case "Octopopoulos"
                                Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, defaultsize * expo, defaultsize * expo), New Rectangle(1, 278, 31, 31), Color.White)
                            Case "Sovyett"
                                Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, defaultsize * expo, defaultsize * expo), New Rectangle(32, 278, 31, 31), Color.White)
                            Case "Blob"
                                Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, defaultsize * expo, defaultsize * expo), New Rectangle(64, 278, 31, 31), Color.White)
                            Case "Home"
                                Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, defaultsize * expo, defaultsize * expo), New Rectangle(95, 278, 31, 31), Color.White)
                            Case "Proxima Centauri b"
                                Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, defaultsize * expo, defaultsize * expo), New Rectangle(1, 309, 31, 31), Color.White)
                            Case Else
                                Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, defaultsize * expo, defaultsize * expo), New Rectangle(31, 2, 20, 24), DataBase.CB_StarModule(PCInfo.Body).Colour)
                        End Select
                    Else
                        ' The body's own picture fills the box first. The sheet cell at (129, 396)
                        ' is then drawn over it at the same size.
                        Globals.SpriteBatch.Draw(DataBase.BodyPictures(PCInfo.Body), New Rectangle(pos.X, pos.Y, defaultsize * expo, defaultsize * expo), Color.White)
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, defaultsize * expo, defaultsize * expo), New Rectangle(129, 396, 31, 31), Color.White)
                    End If
                Else
                    ' Unlike the Sun's fallback, this generic sprite fills the full 200x200 box
                    ' with no offset.
                    Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, defaultsize * expo, defaultsize * expo), New Rectangle(31, 2, 20, 24), DataBase.CB_StarModule(PCInfo.Body).Colour)
                End If
        End Select

        ' Probe size shrinks as probeStep grows. With probeStep (100, 200) it is 15 by 22, and the
        ' width reaches 0 at X = 400. Origin (5, 8) is the middle of the 10x16 source, so
        ' probePosition is the probe's centre and the 5.7 radian tilt turns it about that centre.
        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(probePosition.X, probePosition.Y, CInt(20 - probeStep.X / 20), CInt(32 - probeStep.Y / 20)), New Rectangle(269, 1, 10, 16), Color.White, 5.7, New Vector2(5, 8), SpriteEffects.None, 0)
        ' The 18x20 cell is drawn at 54x60, three times its size. Origin (9, 10) is its centre, so
        ' the craft turns about playerpos by degrees / 150 radians, about 2.67 by the final step.
        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(playerpos.X, playerpos.Y, 54, 60), New Rectangle(129, 108, 18, 20), Color.White, degrees / 150, New Vector2(9, 10), SpriteEffects.None, 0)
        ' Ends the batch opened at the top of Draw. Every sprite draw must fall between Begin and
        ' End.
        Globals.SpriteBatch.End()
    End Sub

End Class
