' Shows an inventory overlay that pauses the other screens when it is created and draws the
' player's ores, probe, rover and ship stats from PlayerShit. Pressing Escape resumes the other
' screens and sets stat to 1. Update then raises offset by 50 per animation step and unloads the
' screen once offset passes 720. Draw subtracts offset from every Y coordinate, so all panels
' slide upward together. Update also turns the centre sprite by adding 0.01 to rotation on every
' step, whether or not the screen is closing.
Imports Microsoft.Xna.Framework
Imports Microsoft.Xna.Framework.Graphics
Imports Microsoft.Xna.Framework.Input

Public Class Inventory : Inherits BaseScreen

    ''' <summary>
    ''' AniTime collects milliseconds until the next animation step. stat is 0 while open and 1
    ''' while closing. offset is the upward shift in pixels. rotation is the centre sprite's angle
    ''' in radians.
    ''' </summary>
    Dim AniTime As Double = 0, stat As Integer = 0, offset As Integer = 0, rotation As Single = 0.0

    Public Sub New()
        MyBase.New()

        Me.Name = "Inventory"
        Me.State = ScreenState.Active

        ' ScreenManager.ResumeAll is called only from HandleInput on Escape, so the paused screens
        ' stay paused until then.
        ScreenManager.PauseAll("Inventory")

    End Sub

    Public Overrides Sub HandleInput()
        If Input.KeyPressed(Keys.Escape) Then
            ScreenManager.ResumeAll()
            PlayerShit.InvOpen = False
            ' This only starts the exit slide; the screen stays loaded until Update sees offset
            ' pass 720. Each further Escape during the slide calls ResumeAll again.
            stat = 1
        End If
    End Sub

    Public Overrides Sub Update()
        AniTime += GameTime.ElapsedGameTime.TotalMilliseconds
        ' AniTime is reset to 0 rather than reduced by 2, so leftover time is dropped. Any frame
        ' longer than 2 ms therefore gives exactly one step, which ties the slide speed to the
        ' frame rate.
        If AniTime > 2 Then
            AniTime = 0
            rotation += 0.01
            If stat = 1 Then
                offset += 50
                ' Offset goes 0, 50, …, 700, which is not over 720, then 750, which is. The exit
                ' therefore takes 15 closing steps.
                If offset > 720 Then ScreenManager.UnloadScreen("Inventory")
            End If
        End If
    End Sub

    Public Overrides Sub Draw()
        ' PointClamp keeps the scaled sprite-sheet pieces sharp. Textures.Null is stretched and
        ' tinted to make solid panel backgrounds.
        SpriteBatch.Begin(SpriteSortMode.Immediate, BlendState.AlphaBlend, SamplerState.PointClamp, DepthStencilState.Default, RasterizerState.CullNone)

        ' The layout uses three columns: left x 0–320, centre 321–959 and right 960–1280. The
        ' centre column is split at y 500 into a blue upper area and a lower ship panel.
        SpriteBatch.Draw(Textures.Null, New Rectangle(321, 501 - offset, 638, 220), Color.WhiteSmoke)
        SpriteBatch.Draw(Textures.Null, New Rectangle(321, 0 - offset, 638, 500), New Color(96, 165, 255))
        SpriteBatch.Draw(Textures.Null, New Rectangle(0, 0 - offset, 320, 720), Color.LightGray)
        SpriteBatch.Draw(Textures.Null, New Rectangle(960, 0 - offset, 320, 720), Color.LightGray)

        SpriteBatch.Draw(Textures.SS, New Rectangle(398, 24 - offset, 500, 20), New Rectangle(183, 1, 1, 5), Color.Black)
        ' The bar width is HP/HPmax × 500. For example, HP 50 of HPmax 100 gives 250 px. For the
        ' same values the tint is red 100 − 100 = 0 and green 100.
        SpriteBatch.Draw(Textures.SS, New Rectangle(398, 24 - offset, (PlayerShit.HP / PlayerShit.HPmax) * 500, 20), New Rectangle(183, 1, 1, 5), New Color(PlayerShit.HPmax - (PlayerShit.HP * 2), (PlayerShit.HP * 2), 0))
        SpriteBatch.Draw(Textures.SS, New Rectangle(370, 20 - offset, 52, 28), New Rectangle(170, 0, 13, 7), Color.White)

        ' The origin (10.5, 9) is the centre of the 21×18 source rectangle, so the sprite spins
        ' about its own centre at half the game width.
        SpriteBatch.Draw(Textures.SS, New Rectangle(Globals.GameSize.X / 2, 260 - offset, 210, 180), New Rectangle(198, 275, 21, 18), Color.White, rotation, New Vector2(10.5, 9), SpriteEffects.None, 0)
        ' This draws rows for indexes 0–20 of both DataBase.OresINDEX and PlayerShit.Ores, so each
        ' needs at least 21 entries. Rows are 20 px apart with 19 px backgrounds, which leaves a 1
        ' px divider.
        For i As Integer = 0 To 20
            If i < 21 Then
                SpriteBatch.Draw(Textures.Null, New Rectangle(0, i * 20 - offset, 320, 20 - 1), Color.White)

                SpriteBatch.DrawString(Fonts.Arial_16, DataBase.OresINDEX(i).Name + ": ", New Vector2(2, i * 20 - offset), Color.Black)
                ' The count is right-aligned: x is 318 minus the measured text width.
                SpriteBatch.DrawString(Fonts.Arial_16, PlayerShit.Ores(i).ToString, New Vector2(318 - Fonts.Arial_16.MeasureString(PlayerShit.Ores(i).ToString).X, i * 20 - offset), Color.Black)
            Else
                SpriteBatch.Draw(Textures.Null, New Rectangle(0, 20 + i * 20 - offset, 320, 20 - 1), Color.White)

                SpriteBatch.DrawString(Fonts.Arial_16, DataBase.OresINDEX(i).Name + ": ", New Vector2(2, 20 + i * 20 - offset), Color.Black)
                SpriteBatch.DrawString(Fonts.Arial_16, PlayerShit.Ores(i).ToString, New Vector2(318 - Fonts.Arial_16.MeasureString(PlayerShit.Ores(i).ToString).X, 20 + i * 20 - offset), Color.Black)
            End If
        Next

        SpriteBatch.DrawString(Fonts.Arial_16, "Probes:", New Vector2(965, 0 - offset), Color.Black)
        ' Drawing the same text again 1 px to the right makes a bold heading.
        SpriteBatch.DrawString(Fonts.Arial_16, "Probes:", New Vector2(966, 0 - offset), Color.Black)
        ' One icon is drawn per probe, 30 px apart; zero probes draws none.
        For i As Integer = 0 To PlayerShit.probes - 1
            SpriteBatch.Draw(Textures.SS, New Rectangle(970 + (i * 30), 20 - offset, 14 * 2, 13 * 2), New Rectangle(228, 1, 14, 13), Color.White)
        Next

        SpriteBatch.DrawString(Fonts.Arial_14, "Probe Thrust Power: " & (PlayerShit.Thrust * 100) & "kN", New Vector2(965, 50 - offset), Color.Black)
        SpriteBatch.DrawString(Fonts.Arial_14, "Probe Water Tolerance: " & "None", New Vector2(965, 65 - offset), Color.Black)
        SpriteBatch.DrawString(Fonts.Arial_14, "Probe Fuel: " & PlayerShit.fuel.ToString("0.00") & " / " & PlayerShit.fuelmax.ToString("0.00") & " Units", New Vector2(965, 80 - offset), Color.Black)
        SpriteBatch.DrawString(Fonts.Arial_14, "Langing Gear Tolerance: " & PlayerShit.maxsped & " mps", New Vector2(965, 95 - offset), Color.Black)
        SpriteBatch.DrawString(Fonts.Arial_14, "Fuel Consumption: " & Math.Round(PlayerShit.consumption, 2) & " Un/Up", New Vector2(965, 110 - offset), Color.Black)
        SpriteBatch.DrawString(Fonts.Arial_14, "Parachute Drag: " & Math.Round(PlayerShit.Parachutu, 2) & " mps/Up", New Vector2(965, 125 - offset), Color.Black)

        SpriteBatch.DrawString(Fonts.Arial_16, "Rovers:", New Vector2(965, 150 - offset), Color.Black)
        SpriteBatch.DrawString(Fonts.Arial_16, "Rovers:", New Vector2(966, 150 - offset), Color.Black)

        SpriteBatch.DrawString(Fonts.Arial_14, "Raft Upgrade: " & PlayerShit.HasFloatie, New Vector2(965, 165 - offset), Color.Black)
        ' The battery is shown as energy × 10 out of emax × 10 + 200.
        SpriteBatch.DrawString(Fonts.Arial_14, "Battery: " & (PlayerShit.energy * 10).ToString("0.0") & " / " & PlayerShit.emax * 10 + 200 & " mAh", New Vector2(965, 180 - offset), Color.Black)
        SpriteBatch.DrawString(Fonts.Arial_14, "Solar Efficiency: " & PlayerShit.Chargerate, New Vector2(965, 195 - offset), Color.Black)
        SpriteBatch.DrawString(Fonts.Arial_14, "Power Usage: " & PlayerShit.UsageRate, New Vector2(965, 210 - offset), Color.Black)
        SpriteBatch.DrawString(Fonts.Arial_14, "Ore Chances: " & PlayerShit.MiningMult, New Vector2(965, 225 - offset), Color.Black)

        SpriteBatch.Draw(Textures.SS, New Rectangle(398, 505 - offset, 500, 28), New Rectangle(183, 1, 1, 5), Color.Black)
        ' This bar uses the same width rule as the health bar: ShipFuel/ShipFuelmax × 500 px.
        SpriteBatch.Draw(Textures.SS, New Rectangle(398, 505 - offset, (PlayerShit.ShipFuel / PlayerShit.ShipFuelmax) * 500, 28), New Rectangle(183, 1, 1, 5), Color.Brown)

        SpriteBatch.Draw(Textures.SS, New Rectangle(370, 505 - offset, 12 * 8, 7 * 4), New Rectangle(167, 16, 23, 7), Color.White)

        SpriteBatch.DrawString(Fonts.Arial_14, PlayerShit.ShipFuel.ToString("0.00") & " / " & PlayerShit.ShipFuelmax.ToString("0.00") & " Units", New Vector2(370, 532 - offset), Color.Black)
        SpriteBatch.DrawString(Fonts.Arial_14, PlayerShit.Missile & " Missiles", New Vector2(370, 547 - offset), Color.Black)
        SpriteBatch.DrawString(Fonts.Arial_14, "Money: $" & PlayerShit.Moneys.ToString("0.00"), New Vector2(370, 562 - offset), Color.Black)

        ' An EngineType outside 0–4 matches no case, so no engine line is drawn.
        Select Case PlayerShit.EngineType
            Case 0 : SpriteBatch.DrawString(Fonts.Arial_14, "Engine: Liquid Fuel Engine (Default)", New Vector2(370, 577 - offset), Color.Black)
            Case 1 : SpriteBatch.DrawString(Fonts.Arial_14, "Engine: Sulpher Enhanced Fuel Engine", New Vector2(370, 577 - offset), Color.Black)
            Case 2 : SpriteBatch.DrawString(Fonts.Arial_14, "Engine: Solar Engine", New Vector2(370, 577 - offset), Color.Black)
            Case 3 : SpriteBatch.DrawString(Fonts.Arial_14, "Engine: Nuclear Engine", New Vector2(370, 577 - offset), Color.Black)
            Case 4 : SpriteBatch.DrawString(Fonts.Arial_14, "Engine: InterGalactic Engine", New Vector2(370, 577 - offset), Color.Black)
        End Select
        SpriteBatch.DrawString(Fonts.Arial_14, "Consumption Rate: " & PlayerShit.consumption & "Un/Up", New Vector2(370, 592 - offset), Color.Black)

        SpriteBatch.End()
    End Sub

End Class
