Imports Microsoft.Xna.Framework
Imports Microsoft.Xna.Framework.Graphics
Imports Microsoft.Xna.Framework.Input

Public Class TC_Main : Inherits BaseScreen
    Dim AniTime As Double = 0
    Dim walking As Integer = 0
    Public Shared entering As Integer
    Dim Scroll As Integer = 1290
    Public Shared ScrollText As String
    Public Shared ScrollColour As Color
    Dim amination As Integer = 0
    Public Shared openness As Integer
    ''' <summary>
    ''' The standing figure before the constructor's loop: 10 passes grow it onto the floor row, Y
    ''' 460, at Width 44 and Height 116 (the 11x29 sprite at 4x). A walk through a door ends here
    ''' too, so the next hall grows it back.
    ''' </summary>
    Public Shared ReadOnly Standing As New Rectangle(600, 440, 34, 96)
    Public Shared player As Rectangle = Standing
    Public Sub New()
        Name = "TC_Main"
        State = ScreenState.Active
        Do
            player.Y += 2
            player.Width += 1
            ' The loop ends only when Y lands exactly on 460, so Y must start even and at or
            ' below 460. Each pass adds 1 to Width and 2 to Height, because 2.2 rounds back to
            ' an Integer. From Standing that takes 10 passes, ending at Width 44 and Height 116.
            player.Height += 2.2
        Loop Until player.Y = 460

        Save.Write()
        ScrollText = News_Generic.TradeCentre()
        ScrollColour = Color.Yellow
    End Sub
    Public Overrides Sub HandleInput()
        ' The InvOpen flag stops more than one Inventory screen from being stacked.
        If Input.KeyPressed(Keys.I) And PlayerShit.InvOpen = False Then ScreenManager.AddScreen(New Inventory) : PlayerShit.InvOpen = True

        If (Input.KeyDown(Keys.D) Or Input.KeyDown(Keys.Right)) And player.X < 1260 And player.Y = 460 Then
            ' The step grows with the player's width, and the result of the division is
            ' rounded into the Integer X. For example, Width 44 gives 2 + 2 = 4 pixels per
            ' frame. Walking is only allowed on the floor row, Y = 460.
            player.X += 2 + (player.Width - 40) / 2
            ' -1 is True in VB. Draw tests this value for non-zero, and the check below resets
            ' it to 0 when no direction key is held.
            walking = -1
        End If

        If (Input.KeyDown(Keys.A) Or Input.KeyDown(Keys.Left)) And player.X > 0 And player.Y = 460 Then
            player.X -= 2 + (player.Width - 40) / 2
            walking = -1
        End If

        If (Input.KeyDown(Keys.W) Or Input.KeyDown(Keys.Up)) And player.Y > Standing.Y And entering = 0 Then
            ' Each zone is 150 wide and sits 200 apart from the next, and the player must fit
            ' wholly inside one. The middle zone leaves entering at 0, so only four doors can
            ' be entered. The entering = 0 guard stops a second door from starting while one
            ' is already in progress.
            If player.X > 140 And player.X + player.Width < 290 Then
                entering = 1
            ElseIf player.X > 340 And player.X + player.Width < 490 Then
                entering = 2
            ElseIf player.X > 540 And player.X + player.Width < 690 Then
            ElseIf player.X > 740 And player.X + player.Width < 890 Then
                entering = 4
            ElseIf player.X > 940 And player.X + player.Width < 1090 Then
                entering = 5
            End If
        End If

        If (Input.KeyDown(Keys.S) Or Input.KeyDown(Keys.Down)) And player.Y < 437 Then
        End If

        If Not (Input.KeyDown(Keys.A) Or Input.KeyDown(Keys.Left)) And Not (Input.KeyDown(Keys.D) Or Input.KeyDown(Keys.Right)) Then walking = 0

        ' Escape leaves the station. The figure and the doors go back to their start, so the next
        ' hall is never built with the player already on the floor row.
        If Input.KeyPressed(Keys.Escape) Then
            player = Standing
            entering = 0
            openness = 0
            ScreenManager.AddScreen(New Exitin)
            ScreenManager.UnloadScreen("TC_Main")
        End If
    End Sub
    Public Overrides Sub Update()
        AniTime += Globals.GameTime.ElapsedGameTime.TotalMilliseconds
        If AniTime > 2 Then
            AniTime = 0
            ' Once the whole headline has left the screen, the next one starts again at 1290.
            Scroll -= 2
            If Scroll + Fonts.Quartz.MeasureString(ScrollText).X < 0 Then
                Scroll = 1290
                ScrollText = News_Generic.TradeCentre()
            End If
            If walking Then amination += 1
            Select Case entering
                Case 1, 2, 4, 5
                    ' The door opens to its 150 px, then the player walks in, undoing the
                    ' constructor's steps back to Standing, then the room opens.
                    If openness < 150 Then
                        openness += 5
                    ElseIf player.Y > Standing.Y Then
                        player.Y -= 2
                        player.Width -= 1
                        player.Height -= 2
                    Else
                        Select Case entering
                            Case 1 : ScreenManager.AddScreen(New TC_Upgrade)
                            Case 2 : ScreenManager.AddScreen(New TC_Store)
                            Case 4 : ScreenManager.AddScreen(New TC_Repair)
                            Case 5
                                TradeCentre.alien = Randomz.GetRandom(0, 4)
                                ScreenManager.AddScreen(New TradeCentre)
                        End Select
                        ScreenManager.UnloadScreen("TC_Main")
                    End If
                Case Is < 0
                    ' Back from a room: the door closes, then W works again.
                    openness -= 5
                    If openness <= 0 Then
                        openness = 0
                        entering = 0
                    End If
            End Select
        End If
    End Sub
    Public Overrides Sub Draw()
        ' Every draw has depth 0, which FrontToBack sorts in no set order (the wall covered the
        ' doors, the figure and the ticker's band); Immediate draws in call order.
        Globals.SpriteBatch.Begin(SpriteSortMode.Immediate, BlendState.AlphaBlend,
                                  SamplerState.PointClamp, DepthStencilState.Default,
                                  RasterizerState.CullNone)
        ' This shifts the scene right by 90, so door 1 spans 140–290, which matches the first
        ' entry zone.
        Dim doorShift As Integer = 90


        Globals.SpriteBatch.Draw(Textures.Null, New Rectangle(0, 520, 1280, 200), New Color(187, 187, 187))
        Globals.SpriteBatch.Draw(Textures.Null, New Rectangle(0, 0, 1280, 520), New Color(211, 211, 211))

        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(50 + doorShift, 370, 150, 150), New Rectangle(281, 16, 15, 15), Microsoft.Xna.Framework.Color.White)
        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(250 + doorShift, 370, 150, 150), New Rectangle(281, 16, 15, 15), Microsoft.Xna.Framework.Color.White)
        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(450 + doorShift, 370, 150, 150), New Rectangle(301, 16, 15, 15), Microsoft.Xna.Framework.Color.White)
        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(650 + doorShift, 370, 150, 150), New Rectangle(281, 16, 15, 15), Microsoft.Xna.Framework.Color.White)
        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(850 + doorShift, 370, 150, 150), New Rectangle(281, 16, 15, 15), Microsoft.Xna.Framework.Color.White)

        ' Abs means a negative entering value still draws its door.
        Select Case Math.Abs(entering)
            ' The opening stays centred on the 150-wide door. For example, openness 150 starts
            ' it at the door's left edge.
            Case 1 : Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(50 + (75 - openness / 2) + doorShift, 370, openness, 150), New Rectangle(297, 16, 3, 15), Microsoft.Xna.Framework.Color.White)
            Case 2 : Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(250 + (75 - openness / 2) + doorShift, 370, openness, 150), New Rectangle(297, 16, 3, 15), Microsoft.Xna.Framework.Color.White)
            Case 3 : Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(450 + (75 - openness / 2) + doorShift, 370, openness, 150), New Rectangle(297, 16, 3, 15), Microsoft.Xna.Framework.Color.White)
            Case 4 : Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(650 + (75 - openness / 2) + doorShift, 370, openness, 150), New Rectangle(297, 16, 3, 15), Microsoft.Xna.Framework.Color.White)
            Case 5 : Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(850 + (75 - openness / 2) + doorShift, 370, openness, 150), New Rectangle(297, 16, 3, 15), Microsoft.Xna.Framework.Color.White)
        End Select

        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(90 + doorShift, 300, 70, 60), New Rectangle(301, 32, 7, 6), Microsoft.Xna.Framework.Color.White)
        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(290 + doorShift, 300, 70, 60), New Rectangle(293, 32, 7, 6), Microsoft.Xna.Framework.Color.White)

        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(462 + doorShift, 312, 126, 45), New Rectangle(217, 410, 25, 9), Microsoft.Xna.Framework.Color.White)

        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(690 + doorShift, 293, 70, 70), New Rectangle(329, 0, 14, 14), Microsoft.Xna.Framework.Color.White)

        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(890 + doorShift, 300, 70, 60), New Rectangle(309, 32, 7, 6), Microsoft.Xna.Framework.Color.White)


        Dim CharD As New Rectangle(player.X + 10, player.Y, player.Width, player.Height)
        If walking Then
            If amination Mod 20 < 10 Then
                ' Origin 5.5 is half of the 11-pixel frame.
                Globals.SpriteBatch.Draw(Textures.SS, CharD, New Rectangle(302, 85, 11, 29), Color.White, 0.0F, New Vector2(5.5, 0), SpriteEffects.None, 0)
            Else
                Globals.SpriteBatch.Draw(Textures.SS, CharD, New Rectangle(314, 85, 11, 29), Color.White, 0.0F, New Vector2(5.5, 0), SpriteEffects.None, 0)
            End If
        Else
            Globals.SpriteBatch.Draw(Textures.SS, CharD, New Rectangle(364, 55, 11, 29), Color.White, 0.0F, New Vector2(5.5, 0), SpriteEffects.None, 0)

        End If

        Globals.SpriteBatch.Draw(Textures.Null, New Rectangle(0, 205, 1280, 25), Color.Black)
        ' The start value 1290 is past the 1280-wide screen, so the text begins off-screen.
        Globals.SpriteBatch.DrawString(Fonts.Quartz, ScrollText, New Vector2(Scroll, 200), ScrollColour)

        Globals.SpriteBatch.End()
    End Sub
End Class
