' Runs one star-system screen. HandleInput turns keys into camera pans, zoom steps, ship thrust
' and a hand-off to a body menu, and Draw renders the central star, the bodies from
' DataBase.CB_αCentauriASS, the ship and a HUD from that state. The two methods share fields:
' scale, offset and offsetRAW set where the star is drawn, and dir and blazin from HandleInput
' pick the ship sprite in Draw. Pressing Enter over a named body stores the camera offset and star
' details in PCInfo, sets the shared freeze flag and pushes a CelestialBodyMenu screen. While
' freeze is set, HandleInput does nothing.
Imports Microsoft.Xna.Framework.Graphics
Imports Microsoft.Xna.Framework
Imports System.Math
Imports Microsoft.Xna.Framework.Input
Public Class αCentauriASS
    Inherits BaseScreen

    ''' <summary>
    ''' Pixels per world unit for the system view. It is shared so other screens can read it, and
    ''' the O key never takes it below 1.
    ''' </summary>
    Public Shared scale As Integer
    ''' <summary>
    ''' Camera pan in screen pixels. Every change keeps it equal to offsetRAW times scale, so a zoom
    ''' can rebuild it from offsetRAW without losing the position.
    ''' </summary>
    Public Shared offset As Point
    ''' <summary>
    ''' Camera pan in unscaled units, moved one step per pan key. Whenever scale changes, offset is
    ''' rebuilt from this value.
    ''' </summary>
    Public Shared offsetRAW As Point

    Private paused As Boolean
    Private mt As Integer

    Private AniTime As Double
    Private limit As Integer

    Private autoCling As Boolean
    ''' <summary>
    ''' When set, HandleInput ignores all keys. This class only ever sets it (on Enter); it is
    ''' public and shared so it can be cleared from outside.
    ''' </summary>
    Public Shared freeze As Boolean
    ''' <summary>
    ''' True while any arrow key is held. Draw then shows the thrusting ship frames instead of the
    ''' idle ones.
    ''' </summary>
    Private blazin As Boolean
    ''' <summary>
    ''' Ship facing: 0 up, 1 left, 2 down, 3 right, set by the arrow keys and read by Draw.
    ''' </summary>
    Private dir As Integer
    Private vvel As Single
    Private hvel As Single
    Public Shared scene As Boolean = True
    Public Shared limiter As Integer = 0
    Private aminate As Integer

    Private Prompt As Integer
    Private slide As Integer

    ''' <summary>
    ''' Health shown by the HUD bar; Draw paints HP + 1 segments.
    ''' </summary>
    Private HP As Integer = 4
    Private brightness As Point
    Public Overrides Sub HandleInput()

        If freeze = False Then

            ' W/A/S/D pan the camera: offset moves by scale pixels and offsetRAW by one unit, so
            ' the two stay in step. Opposite keys held together cancel out, and W raises offset.Y,
            ' which moves the scene down the screen.
            If Input.KeyDown(Keys.W) Then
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
                If paused Then
                    paused = False
                Else : paused = True : End If
            End If
            ' O and P zoom by one step per press, then offset is rebuilt from offsetRAW so the
            ' view stays on the same world position. For example, offsetRAW (3, -2) at a new scale
            ' of 4 gives offset (12, -8). The scale > 1 test stops O at 1.
            If Input.KeyPressed(Keys.O) And scale > 1 Then
                scale = scale - 1
                offset.X = offsetRAW.X * scale
                offset.Y = offsetRAW.Y * scale
                paused = False
            End If
            If Input.KeyPressed(Keys.P) Then
                scale = scale + 1
                offset.X = offsetRAW.X * scale
                offset.Y = offsetRAW.Y * scale
                paused = False
            End If
            ' While Left Windows is held, O and P are tested with KeyDown, so the zoom keeps
            ' stepping on every call while the key stays down, on top of the single KeyPressed
            ' step above.
            If Input.KeyDown(Keys.LeftWindows) Then
                If Input.KeyDown(Keys.O) And scale > 1 Then
                    scale = scale - 1
                    offset.X = offsetRAW.X * scale
                    offset.Y = offsetRAW.Y * scale
                    paused = False
                End If
                If Input.KeyDown(Keys.P) Then
                    scale = scale + 1
                    offset.X = offsetRAW.X * scale
                    offset.Y = offsetRAW.Y * scale
                    paused = False
                End If
            End If
            ' Arrow keys add thrust to vvel and hvel and set dir. When several arrows are held,
            ' the later test wins, so Right overrides Down, Left and Up.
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
            ' Any arrow held marks the ship as thrusting and unpauses it.
            If Input.KeyDown(Keys.Up) = False And Input.KeyDown(Keys.Down) = False And Input.KeyDown(Keys.Left) = False And Input.KeyDown(Keys.Right) = False Then
                blazin = False
            Else
                paused = False
                blazin = True
            End If
            ' Enter only acts when a body name other than "None" is set. It saves the camera
            ' offset and star details to PCInfo, takes the orbit menu's type from the DataBase
            ' entry at PCInfo.Body, freezes this screen's input and pushes the body menu on top.
            If Input.KeyPressed(Keys.Enter) Then
                If Not PCInfo.BodyName = "None" Then
                    paused = True
                    freeze = True
                    PCInfo.POS_SS = offset
                    PCInfo.StarName = "AlphaCentauriASS"
                    PCInfo.CurrentStarNo = 1
                    Orbit_Menu.type = DataBase.CB_αCentauriASS(PCInfo.Body).Type

                    ScreenManager.AddScreen(New CelestialBodyMenu)
                End If
            End If
            If Input.KeyPressed(Keys.Tab) Then
                If autoCling Then autoCling = False Else autoCling = True
            End If

        Else

        End If

    End Sub
    Public Overrides Sub Draw()
        ' PointClamp sampling keeps the sprite sheet's pixels sharp when scaled up. Deferred mode
        ' draws in call order, so later calls (glow, ship, HUD) paint over earlier ones.
        SpriteBatch.Begin(SpriteSortMode.Deferred, BlendState.AlphaBlend, SamplerState.PointClamp, DepthStencilState.Default, RasterizerState.CullNone)
        ' The star is drawn as a square 50 × scale pixels wide, centred on (640, 360) plus offset
        ' by subtracting half its size. For example, scale 2 gives a 100-pixel square whose left
        ' edge is at x = 590 + offset.X.
        Dim glowAlpha As Integer
        'Draw starS
        SpriteBatch.Draw(
                Textures.SS,
                New Rectangle(offset.X + (640 - (25 * scale)), offset.Y + (360 - (25 * scale)), 50 * scale, 50 * scale),
                New Rectangle(129, 334, 61, 61),
                DataBase.CB_αCentauriASS(0).Colour)

        'point lighting to planets
        glowAlpha = ((Pow(brightness.X, 1.2)) - 517)

        ' Glow overlay drawn on the same rectangle as the star. Its alpha is brightness.X raised
        ' to the power 1.2, minus 517, converted to Integer. For example, brightness.X = 200 gives
        ' about 577 − 517 = 60.
        SpriteBatch.Draw(
                Textures.SS,
                New Rectangle(offset.X + (640 - (25 * scale)), offset.Y + (360 - (25 * scale)), 50 * scale, 50 * scale),
                New Rectangle(257, 334, 61, 61),
                New Color(brightness.X, brightness.X, brightness.X, glowAlpha)
                )

        ' Entry 0 is the star drawn above, so this loop starts at 1. Only bodies flagged Drawable
        ' are painted, at their own Drawpt and DrawSz, which are used directly as screen pixels.
        For i As Integer = 1 To CB_αCentauriASS.Length - 1
            If DataBase.CB_αCentauriASS(i).Drawable Then
                Select Case i
                    ' Bodies 1 and 2 each have their own 31 × 31 sprite, rotated about the origin
                    ' stored in RotDr.
                    Case 1
                        SpriteBatch.Draw(
                            Textures.SS,
                            New Rectangle(DataBase.CB_αCentauriASS(i).Drawpt.X, DataBase.CB_αCentauriASS(i).Drawpt.Y, DataBase.CB_αCentauriASS(i).DrawSz.X, DataBase.CB_αCentauriASS(i).DrawSz.Y),
                            New Rectangle(32, 128, 31, 31),
                            Color.White,
                            DataBase.CB_αCentauriASS(i).Rotation, DataBase.CB_αCentauriASS(i).RotDr,
                            SpriteEffects.None, 0.0!)
                    Case 2
                        SpriteBatch.Draw(
                            Textures.SS,
                            New Rectangle(DataBase.CB_αCentauriASS(i).Drawpt.X, DataBase.CB_αCentauriASS(i).Drawpt.Y, DataBase.CB_αCentauriASS(i).DrawSz.X, DataBase.CB_αCentauriASS(i).DrawSz.Y),
                            New Rectangle(1, 128, 31, 31),
                            Color.White,
                            DataBase.CB_αCentauriASS(i).Rotation, DataBase.CB_αCentauriASS(i).RotDr,
                            SpriteEffects.None, 0.0!)
                    ' Every other body is drawn as an eye: first a tinted 20 × 17 sprite, then a
                    ' black iris. Both are stretched to the same rectangle and rotated about
                    ' origins near their own source centres, and those origins are measured in
                    ' source pixels.
                    Case Else
                        SpriteBatch.Draw(
                         Textures.SS,
                         New Rectangle(DataBase.CB_αCentauriASS(i).Drawpt.X, DataBase.CB_αCentauriASS(i).Drawpt.Y, DataBase.CB_αCentauriASS(i).DrawSz.X, DataBase.CB_αCentauriASS(i).DrawSz.Y),
                         New Rectangle(3, 8, 20, 17),               'eye
                         DataBase.CB_αCentauriASS(i).Colour,
                         DataBase.CB_αCentauriASS(i).Rotation, New Vector2(10.5, 8.5),
                         SpriteEffects.None, 0.0!)
                        SpriteBatch.Draw(
                         Textures.SS,
                         New Rectangle(DataBase.CB_αCentauriASS(i).Drawpt.X, DataBase.CB_αCentauriASS(i).Drawpt.Y, DataBase.CB_αCentauriASS(i).DrawSz.X, DataBase.CB_αCentauriASS(i).DrawSz.Y),
                         New Rectangle(56, 4, 7, 6),               'iris
                         Color.Black,
                         DataBase.CB_αCentauriASS(i).Rotation, New Vector2(7 / 2, 7 / 2),
                         SpriteEffects.None, 0.0!)

                End Select
            End If
        Next


        'draw player
        SpriteBatch.Draw(
                Textures.SS,
                New Rectangle(GameSize.X / 2 - 7, GameSize.Y / 2 - 7, 13, 13),
                New Rectangle(57, 1, 14, 14),
                Color.Red)
        ' Thrusting frames: an aminate value above 10 picks one of two flame frames. Up and right
        ' use the sprites as stored, left flips the right-facing frames horizontally, and down
        ' flips the up-facing frames vertically.
        If blazin Then
            Select Case dir
                Case 0
                    If aminate > 10 Then
                        SpriteBatch.Draw(
                              Textures.SS,
                              New Rectangle(GameSize.X / 2 - 9, GameSize.Y / 2 - 10.5, 17, 20),
                              New Rectangle(148, 75, 18, 21),
                              Color.White)
                    Else
                        SpriteBatch.Draw(
                          Textures.SS,
                          New Rectangle(GameSize.X / 2 - 9, GameSize.Y / 2 - 11, 17, 21),
                          New Rectangle(167, 75, 18, 22),
                          Color.White)
                    End If


                Case 1
                    If aminate > 10 Then
                        ' Rectangle takes integers, so half-pixel positions are rounded by Visual
                        ' Basic's round-half-to-even conversion. For example, GameSize.X = 1280
                        ' gives 640 − 10.5 = 629.5, which rounds to 630.
                        SpriteBatch.Draw(
                             Textures.SS,
                             New Rectangle(GameSize.X / 2 - 10.5, GameSize.Y / 2 - 9, 20, 17),
                             New Rectangle(193, 1, 21, 18),
                             Color.White,
                             0.0!, New Vector2(0, 0),
                             SpriteEffects.FlipHorizontally, 0.0!)
                    Else
                        SpriteBatch.Draw(
                              Textures.SS,
                              New Rectangle(GameSize.X / 2 - 11, GameSize.Y / 2 - 9, 21, 17),
                              New Rectangle(172, 1, 22, 18),
                              Color.White,
                              0.0!, New Vector2(0, 0),
                              SpriteEffects.FlipHorizontally, 0.0!)
                    End If

                Case 2
                    If aminate > 10 Then
                        SpriteBatch.Draw(
                          Textures.SS,
                          New Rectangle(GameSize.X / 2 - 9, GameSize.Y / 2 - 10.5, 17, 20),
                          New Rectangle(148, 75, 18, 21),
                          Color.White,
                          0.0!, New Vector2(0, 0),
                          SpriteEffects.FlipVertically, 0.0!)
                    Else
                        SpriteBatch.Draw(
                          Textures.SS,
                          New Rectangle(GameSize.X / 2 - 9, GameSize.Y / 2 - 11, 17, 21),
                          New Rectangle(186, 75, 18, 22),
                          Color.White,
                          0.0!, New Vector2(0, 0),
                          SpriteEffects.FlipVertically, 0.0!)
                    End If
                Case 3
                    If aminate > 10 Then
                        SpriteBatch.Draw(
                              Textures.SS,
                              New Rectangle(GameSize.X / 2 - 10.5, GameSize.Y / 2 - 9, 20, 17),
                              New Rectangle(193, 1, 21, 18),
                              Color.White)
                    Else
                        SpriteBatch.Draw(
                             Textures.SS,
                             New Rectangle(GameSize.X / 2 - 11, GameSize.Y / 2 - 9, 21, 17),
                             New Rectangle(172, 1, 22, 18),
                             Color.White)
                    End If
            End Select
        Else
            ' Idle frames are chosen by dir alone.
            Select Case dir
                Case 0
                    SpriteBatch.Draw(
                                Textures.SS,
                                New Rectangle(GameSize.X / 2 - 9, GameSize.Y / 2 - 10, 17, 19),
                                New Rectangle(129, 75, 18, 20),
                                Color.White)
                Case 1
                    SpriteBatch.Draw(
                                Textures.SS,
                                New Rectangle(GameSize.X / 2 - 10, GameSize.Y / 2 - 9, 19, 17),
                                New Rectangle(200, 1, 20, 18),
                                Color.White,
                                0.0!, New Vector2(0, 0),
                                SpriteEffects.FlipHorizontally, 0.0!)

                Case 2
                    SpriteBatch.Draw(
                                Textures.SS,
                                New Rectangle(GameSize.X / 2 - 9, GameSize.Y / 2 - 10, 17, 19),
                                New Rectangle(129, 75, 18, 20),
                                Color.White,
                                0.0!, New Vector2(0, 0),
                                SpriteEffects.FlipHorizontally, 0.0!)

                Case 3
                    SpriteBatch.Draw(
                                Textures.SS,
                                New Rectangle(GameSize.X / 2 - 10, GameSize.Y / 2 - 9, 19, 17),
                                New Rectangle(200, 1, 20, 18),
                                Color.White)
            End Select

        End If

        'draw ui
        'Minimap

        SpriteBatch.Draw(
            Textures.Null, New Rectangle(1070, 600, 210, 120), Color.White)
        ' The label sits on the white strip above the minimap and shows only while a body is
        ' selected, the same condition Enter checks in HandleInput.
        If Not PCInfo.BodyName = "None" Then

            SpriteBatch.DrawString(Fonts.OCRAEXT8, PCInfo.BodyName & " - Press Enter.", New Vector2(1072, 601), Color.Black)

        End If

        ' The black map area is drawn over the white panel, leaving a white border and the label
        ' strip.
        SpriteBatch.Draw(
            Textures.Null, New Rectangle(1075, 615, 200, 100), Color.Black)


        ' Only entries 0 and 1 appear on the minimap, and only while Showing. Each 5 × 5 dot is
        ' placed at 1172 plus its MiniMap offset, so a zero offset lands near the middle of the
        ' 200 × 100 black area, whose centre is (1175, 665).
        For i As Integer = 0 To 1
            If DataBase.CB_αCentauriASS(i).Showing Then
                If i = 0 Then
                    SpriteBatch.Draw(
                        Textures.SS, New Rectangle(1172 + DataBase.CB_αCentauriASS(i).MiniMap.X, 662 + DataBase.CB_αCentauriASS(i).MiniMap.Y, 5, 5),
                            New Rectangle(101, 1, 7, 7),
                            DataBase.CB_αCentauriASS(i).Colour)
                Else
                    SpriteBatch.Draw(
                        Textures.SS, New Rectangle(1172 + DataBase.CB_αCentauriASS(i).MiniMap.X, 662 + DataBase.CB_αCentauriASS(i).MiniMap.Y, 5, 5),
                            New Rectangle(89, 1, 5, 5),
                            DataBase.CB_αCentauriASS(i).Colour)
                End If
            End If
        Next

        ' The red player marker is 10 × 10 at (1171, 661) and stays fixed near the map centre.
        SpriteBatch.Draw(
                        Textures.SS, New Rectangle(1171, 661, 10, 10),
                            New Rectangle(72, 1, 10, 10),
                            Color.Red)

        ' The loop runs 0 To HP, so HP = 4 gives five 5-pixel segments from x 28 to 53. The colour
        ' shifts with HP: red is 200 − 2·HP and green is 2·HP, so HP 4 gives (192, 8, 0).
        For i As Integer = 0 To HP
            SpriteBatch.Draw(
                        Textures.SS, New Rectangle(28 + i * 5, 24, 5, 20),
                            New Rectangle(184, 1, 1, 5),
                            New Color(200 - (HP * 2), (HP * 2), 0))
        Next

        ' The bar frame is drawn after the segments so it sits on top; its 13 × 7 source is scaled
        ' four times to 52 × 28.
        SpriteBatch.Draw(
                        Textures.SS, New Rectangle(0, 20, 52, 28),
                            New Rectangle(183, 0, 13, 7),
                            Color.White)



        ' A translucent black box sits behind the Auto Cling label. Joining the Boolean onto the
        ' string prints True or False.
        SpriteBatch.Draw(
            Textures.Null, New Rectangle(1155, 20, 125, 20), Color.Black * 0.87!)
        SpriteBatch.DrawString(Fonts.Arial_16, "Auto Cling: " & autoCling, New Vector2(1155, 21), Color.White)

        SpriteBatch.End()
    End Sub

End Class
