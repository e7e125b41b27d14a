' Shows a repair-bay menu that can restore hull, refuel, restock probes up to six, or leave, and
' charges each service against the player's funds. The constructor builds the entries and enables
' only the services that are needed. HandleInput moves the selection over enabled rows and applies
' purchases. A bought service is disabled and the cursor moves to Exit. Update advances a rotation
' angle that Draw uses to spin the ship sprite beside the menu rows, prices, funds and hull and
' fuel bars.
Imports Microsoft.Xna.Framework
Imports Microsoft.Xna.Framework.Graphics
Imports Microsoft.Xna.Framework.Input

Public Class TC_Repair
    Inherits BaseScreen
    Private AniTime As Double
    ''' <summary>
    ''' Order matters: HandleInput and Draw refer to entries by index 0 to 3 in the order the
    ''' constructor adds them.
    ''' </summary>
    Private Entries As List(Of MenuEntry)
    Private MenuSelect As Integer
    Private MenuSize As Vector2
    Private MenuPos As Vector2
    Private rotation As Single
    ' The Start button's state in the last frame, so holding it acts once, as Enter does.
    Private LastStart As ButtonState

    Sub New()
        Name = "TC_Repair"
        State = ScreenState.Active
        Entries = New List(Of MenuEntry)
        ' Each refill is offered only while something is missing; Exit always is.
        AddEntry("Repair Hull", PlayerShit.HP < PlayerShit.HPmax)
        AddEntry("Refuel Ship", PlayerShit.ShipFuel < PlayerShit.ShipFuelmax)
        AddEntry("Restock Probes", PlayerShit.probes < 6)
        AddEntry("Exit", True)
        ' Picks the first enabled entry; Exit is always enabled, so the result is never -1.
        MenuSelect = Entries.FindIndex(Function(e) e.Enabled)
    End Sub
    Sub AddEntry(ByVal text As String, ByVal enabled As Boolean)
        Dim entry As New MenuEntry()
        With entry
            .Text = text
            .Enabled = enabled
        End With
        Entries.Add(entry)
    End Sub
    Public Overrides Sub HandleInput()
        If Input.KeyPressed(Keys.I) And Not PlayerShit.InvOpen Then
            ScreenManager.AddScreen(New Inventory)
            PlayerShit.InvOpen = True
        End If
        If Input.KeyPressed(Keys.Up) Or Input.KeyPressed(Keys.W) Then
            MenuSelect -= 1
            If MenuSelect < 0 Then MenuSelect = Entries.Count - 1
            ' Skips disabled rows and wraps from the top to the last row; this ends because Exit
            ' is never disabled.
            While Entries(MenuSelect).Enabled = False
                MenuSelect -= 1
                If MenuSelect < 0 Then MenuSelect = Entries.Count - 1
            End While
        End If

        If Input.KeyPressed(Keys.Down) Or Input.KeyPressed(Keys.S) Then
            MenuSelect += 1
            If MenuSelect > Entries.Count - 1 Then MenuSelect = 0

            ' Same skip as moving up, wrapping past the last row back to 0.
            While Entries(MenuSelect).Enabled = False
                MenuSelect += 1
                If MenuSelect > Entries.Count - 1 Then MenuSelect = 0
            End While
        End If


        Dim start As ButtonState = GamePad.GetState(PlayerIndex.One).Buttons.Start
        If Input.KeyPressed(Keys.Enter) Or (start = ButtonState.Pressed And LastStart = ButtonState.Released) Then
            Select Case MenuSelect
                Case 0 'fix
                    ' Repair costs $10 per missing hull point, so HPmax 100 and HP 70 costs $300.
                    ' The charge must come before HP is restored, because it reads the missing
                    ' amount. Each service needs funds of at least its price, as in the store.
                    If 10 * (PlayerShit.HPmax - PlayerShit.HP) <= PlayerShit.Moneys Then
                        PlayerShit.Moneys -= 10 * (PlayerShit.HPmax - PlayerShit.HP)
                        PlayerShit.HP = PlayerShit.HPmax
                        ' Disabling the row greys it in Draw and makes navigation skip it;
                        ' MenuSelect moves to Exit so the cursor never rests on a disabled row.
                        Entries(0).Enabled = False
                        MenuSelect = 3
                    End If
                Case 1 'fuel
                    ' A full tank costs a flat $100 however much fuel is missing.
                    If 100 <= PlayerShit.Moneys Then
                        PlayerShit.ShipFuel = PlayerShit.ShipFuelmax
                        PlayerShit.Moneys -= 100
                        Entries(1).Enabled = False
                        MenuSelect = 3
                    End If
                Case 2 'probes
                    ' $100 per missing probe: with 2 probes the restock costs 600 - 200 = $400. It
                    ' is charged before probes is set to 6, because the price reads the current
                    ' count.
                    If 600 - PlayerShit.probes * 100 <= PlayerShit.Moneys Then
                        PlayerShit.Moneys -= 600 - PlayerShit.probes * 100
                        PlayerShit.probes = 6
                        Entries(2).Enabled = False
                        MenuSelect = 3
                    End If
                Case 3 'Exit
                    ' Returns to TC_Main and removes this screen by the Name set in the
                    ' constructor.
                    ScreenManager.AddScreen(New TC_Main)
                    TC_Main.entering = -4
                    ScreenManager.UnloadScreen("TC_Repair")
            End Select
        End If
        ' Saving the state after the check means a held Start fires only on the frame it changes
        ' from released to pressed.
        LastStart = start
    End Sub
    Public Overrides Sub Update()
        ' Accumulates milliseconds and resets to 0 on each step, so the angle grows by 0.01 at
        ' most once per frame; at about 16.7 ms per frame that is once every frame.
        Me.AniTime += Globals.GameTime.ElapsedGameTime.TotalMilliseconds
        If AniTime > 2 Then
            AniTime = 0
            rotation += 0.01
        End If
    End Sub
    Public Overrides Sub Draw()


        SpriteBatch.Begin(SpriteSortMode.Immediate, BlendState.AlphaBlend, SamplerState.PointClamp, DepthStencilState.Default, RasterizerState.CullNone)

        SpriteBatch.Draw(Textures.Null, New Rectangle(0, 0, 700, 720), New Color(150, 150, 150))
        SpriteBatch.Draw(Textures.Null, New Rectangle(700, 0, 580, 720), New Color(57, 70, 191))

        ' Scales the 21x18 source cell ten times to 210x180 and spins it about its centre, 10.5 by
        ' 9 in source pixels, using the angle from Update.
        SpriteBatch.Draw(Textures.SS, New Rectangle(960, GameSize.Y / 2, 210, 180), New Rectangle(198, 275, 21, 18), Color.White, rotation, New Vector2(10.5F, 9), SpriteEffects.None, 0)

        ' Menu rows start at y 300, each 30 pixels tall on a 31-pixel pitch; the funds row sits
        ' one pitch above at y 269.
        Dim yy As Integer = 300

        SpriteBatch.Draw(Textures.Null, New Rectangle(0, yy - 1 * 31, 700, 30), New Color(230, 230, 230))
        SpriteBatch.DrawString(Fonts.Arial_16, "Funds: $" & PlayerShit.Moneys, New Vector2(1, yy - 1 * 31 + 5), Color.Green)
        For i = 0 To Entries.Count - 1
            If i = MenuSelect Then
                SpriteBatch.Draw(Textures.Null, New Rectangle(0, i * 31 + yy, 700, 30), Color.White)
                ' A translucent blue layer over the white row marks the selection.
                SpriteBatch.Draw(Textures.Null, New Rectangle(0, MenuSelect * 31 + yy, 700, 30), New Color(0, 0, 255, 50))
                SpriteBatch.DrawString(Fonts.Arial_16, Entries(i).Text, New Vector2(1, i * 31 + 5 + yy), Color.Black)
            Else
                ' Enabled rows are white with black text; disabled ones are grey with maroon text.
                If Entries(i).Enabled = True Then
                    SpriteBatch.Draw(Textures.Null, New Rectangle(0, i * 31 + yy, 700, 30), Color.White)
                    SpriteBatch.DrawString(Fonts.Arial_16, Entries(i).Text, New Vector2(1, i * 31 + 5 + yy), Color.Black)
                Else
                    SpriteBatch.Draw(Textures.Null, New Rectangle(0, i * 31 + yy, 700, 30), New Color(230, 230, 230))
                    SpriteBatch.DrawString(Fonts.Arial_16, Entries(i).Text, New Vector2(1, i * 31 + 5 + yy), Color.Maroon)
                    SpriteBatch.DrawString(Fonts.Arial_16, Entries(i).Text, New Vector2(1, i * 31 + 5 + yy), Color.Maroon)
                End If
            End If
        Next
        ' Each price is right-aligned to x 699 by subtracting its measured width. It is green
        ' while the service is offered and red once it has been bought.
        If Entries(0).Enabled Then
            SpriteBatch.DrawString(Fonts.Arial_16, "$" & 10 * (PlayerShit.HPmax - PlayerShit.HP), New Vector2(700 - Fonts.Arial_16.MeasureString("$" & 10 * (PlayerShit.HPmax - PlayerShit.HP)).X - 1, 5 + yy), Color.Green)
        Else
            SpriteBatch.DrawString(Fonts.Arial_16, "$" & 10 * (PlayerShit.HPmax - PlayerShit.HP), New Vector2(700 - Fonts.Arial_16.MeasureString("$" & 10 * (PlayerShit.HPmax - PlayerShit.HP)).X - 1, 5 + yy), Color.Red)
        End If
        If Entries(1).Enabled Then
            SpriteBatch.DrawString(Fonts.Arial_16, "$100", New Vector2(700 - Fonts.Arial_16.MeasureString("$100").X - 1, 36 + yy), Color.Green)
        Else
            SpriteBatch.DrawString(Fonts.Arial_16, "$100", New Vector2(700 - Fonts.Arial_16.MeasureString("$100").X - 1, 36 + yy), Color.Red)
        End If
        If Entries(2).Enabled Then
            ' Because & binds looser than -, this shows "$" followed by 600 - probes * 100, the
            ' same price HandleInput charges.
            SpriteBatch.DrawString(Fonts.Arial_16, "$" & 600 - PlayerShit.probes * 100, New Vector2(700 - Fonts.Arial_16.MeasureString("$" & 600 - PlayerShit.probes * 100).X - 1, 66 + yy), Color.Green)
        Else
            SpriteBatch.DrawString(Fonts.Arial_16, "$" & 600 - PlayerShit.probes * 100, New Vector2(700 - Fonts.Arial_16.MeasureString("$" & 600 - PlayerShit.probes * 100).X - 1, 66 + yy), Color.Red)
        End If

        SpriteBatch.Draw(Textures.SS, New Rectangle(828, 5, 350, 20), New Rectangle(183, 1, 1, 5), Color.Black)
        ' The bar width scales with the share of hull left: HP 70 of 100 gives 0.7 * 350 = 245
        ' pixels.
        SpriteBatch.Draw(Textures.SS, New Rectangle(828, 5, CInt(PlayerShit.HP / PlayerShit.HPmax * 350), 20), New Rectangle(183, 1, 1, 5), New Color(PlayerShit.HPmax - PlayerShit.HP * 2, PlayerShit.HP * 2, 0))

        SpriteBatch.Draw(Textures.SS, New Rectangle(800, 1, 52, 28), New Rectangle(170, 0, 13, 7), Color.White)

        SpriteBatch.Draw(Textures.SS, New Rectangle(828, 30, 350, 28), New Rectangle(183, 1, 1, 5), Color.Black)
        ' The fuel bar uses the same scaling over the 350-pixel track drawn just above it.
        SpriteBatch.Draw(Textures.SS, New Rectangle(828, 30, CInt(PlayerShit.ShipFuel / PlayerShit.ShipFuelmax * 350), 28), New Rectangle(183, 1, 1, 5), Color.Brown)
        SpriteBatch.Draw(Textures.SS, New Rectangle(800, 30, 96, 28), New Rectangle(167, 16, 23, 7), Color.White)


        SpriteBatch.End()
    End Sub
End Class
