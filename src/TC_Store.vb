' Runs an ore shop screen that lists every ore but the last entry of OresINDEX, each with a buy
' price, the count on the ship and a sell price, beside a spinning backdrop. HandleInput moves a
' selection through the rows and trades between PlayerShit.Moneys and PlayerShit.Ores. Update
' advances the rotation that Draw uses for the backdrop. The selection is held only as the pixel
' offset push. Row index is Abs(push / 31) in HandleInput and Draw, so push must stay a
' non-positive multiple of 31.
Imports Microsoft.Xna.Framework
Imports Microsoft.Xna.Framework.Graphics
Imports Microsoft.Xna.Framework.Input

Public Class TC_Store
    Inherits BaseScreen

#Region " Properties "
    ''' <summary>
    ''' Milliseconds gathered since the last rotation step.
    ''' </summary>
    Dim AniTime As Double = 0
    Dim Entries As List(Of MenuEntry) = New List(Of MenuEntry)
    Dim entering As Integer = 0
    Dim can As Boolean = True
    ''' <summary>
    ''' Selection offset in pixels: 0 for the top row, minus 31 for each row down, so row 3 is push
    ''' = -93.
    ''' </summary>
    Dim push As Integer = 0
    Dim rotation As Single = 0
    ''' <summary>
    ''' Builds one entry per ore from index 0 to Length - 2, so Entries(a) matches OresINDEX(a) for
    ''' every row that Draw shows.
    ''' </summary>
    Sub New()
        MyBase.New()
        Me.Name = "TC_Store"
        MyBase.State = ScreenState.Active
        For i = 0 To OresINDEX.Length - 2
            AddEntry(OresINDEX(i).Name, True)
        Next
    End Sub
    Public Sub AddEntry(ByVal text As String, ByVal enabled As Boolean)
        Dim menuEntry As MenuEntry = New MenuEntry
        With menuEntry
            .Text = text
            .Enabled = enabled
        End With
        Entries.Add(menuEntry)
    End Sub
#End Region

#Region " Input Handling "
    Public Overrides Sub HandleInput()
        ' The InvOpen check keeps repeated presses from stacking more Inventory screens.
        If Input.KeyPressed(Keys.I) And PlayerShit.InvOpen = False Then
            ScreenManager.AddScreen(New Inventory)
            PlayerShit.InvOpen = True
        End If
        ' Enter buys from the selected row: one unit, ten units with RightShift, or as many as
        ' funds allow with RightControl. Single and ten-unit buys only go ahead if the full cost
        ' is affordable.
        If Input.KeyPressed(Keys.Enter) Then
            If Input.KeyDown(Keys.RightShift) Then
                If OresINDEX(Math.Abs(push / 31)).Value * 10 <= PlayerShit.Moneys Then
                    PlayerShit.Moneys -= OresINDEX(Math.Abs(push / 31)).Value * 10
                    PlayerShit.Ores(Math.Abs(push / 31)) += 10
                End If
            ElseIf Input.KeyDown(Keys.RightControl) Then
                ' Max purchase is funds divided by unit price, rounded down. For example, 25 funds
                ' at price 4 gives a = 6, costs 24 and leaves 1.
                Dim a As Integer = CInt(Math.Floor(PlayerShit.Moneys / OresINDEX(Math.Abs(push / 31)).Value))
                PlayerShit.Ores(Math.Abs(push / 31)) += a
                PlayerShit.Moneys -= OresINDEX(Math.Abs(push / 31)).Value * a
            Else
                If OresINDEX(Math.Abs(push / 31)).Value <= PlayerShit.Moneys Then
                    PlayerShit.Moneys -= OresINDEX(Math.Abs(push / 31)).Value
                    PlayerShit.Ores(Math.Abs(push / 31)) += 1
                End If
            End If

        End If
        ' Backspace sells at SValue: one unit, ten with RightShift, or the whole stock with
        ' RightControl. The count checks stop the held amount from going negative.
        If Input.KeyPressed(Keys.Back) Then
            If Input.KeyDown(Keys.RightShift) Then
                If PlayerShit.Ores(Math.Abs(push / 31)) > 9 Then
                    PlayerShit.Moneys += OresINDEX(Math.Abs(push / 31)).SValue * 10
                    PlayerShit.Ores(Math.Abs(push / 31)) -= 10
                End If
            ElseIf Input.KeyDown(Keys.RightControl) Then
                PlayerShit.Moneys += OresINDEX(Math.Abs(push / 31)).SValue * PlayerShit.Ores(Math.Abs(push / 31))
                PlayerShit.Ores(Math.Abs(push / 31)) = 0
            Else
                If PlayerShit.Ores(Math.Abs(push / 31)) > 0 Then
                    PlayerShit.Moneys += OresINDEX(Math.Abs(push / 31)).SValue
                    PlayerShit.Ores(Math.Abs(push / 31)) -= 1
                End If

            End If

        End If
        ' Up stops at push = 0 and down stops at -31 * (Count - 1), which keeps the row index
        ' between 0 and Count - 1.
        If (Input.KeyPressed(Keys.W) Or Input.KeyPressed(Keys.Up)) And push < 0 Then push += 31
        If (Input.KeyPressed(Keys.S) Or Input.KeyPressed(Keys.Down)) And push > 31 * -(Entries.Count - 1) Then push -= 31
        ' Returns to TC_Main with its entering flag set to -2, then unloads this screen by name.
        If Input.KeyPressed(Keys.Escape) Then
            ScreenManager.AddScreen(New TC_Main)
            TC_Main.entering = -2
            ScreenManager.UnloadScreen("TC_Store")
        End If
    End Sub
#End Region

#Region " Update "
    Public Overrides Sub Update()
        ' Rotation steps by a fixed 0.025 per Update once over 2 ms has passed. At about 16.7 ms
        ' per frame, every call steps, so spin speed follows update rate, not elapsed time.
        AniTime += GameTime.ElapsedGameTime.TotalMilliseconds
        If AniTime > 2 Then
            AniTime = 0
            rotation += 0.025
        End If
    End Sub
#End Region

#Region " Draw "
    Public Overrides Sub Draw()
        SpriteBatch.Begin(SpriteSortMode.Immediate, BlendState.AlphaBlend, SamplerState.PointClamp, DepthStencilState.Default, RasterizerState.CullNone)
        ' A fixed seed of 700 gives the same sequence each frame, so the 101 one-pixel stars stay
        ' put instead of flickering.
        Dim rng As System.Random = New Random(700)
        SpriteBatch.Draw(Textures.Null, New Rectangle(540, 0, 740, 720), Color.Black)
        For a = 0 To 100
            SpriteBatch.Draw(Textures.Null, New Rectangle(rng.Next(540, 1280), rng.Next(0, 720), 1, 1), Color.White)
        Next
        For i = 1 To 7
            ' Draws seven layers sized 400 to 460 and shaded from black toward grey 240, each
            ' rotated by rotation / i, so the first layer turns fastest. An origin of 28.5 is the
            ' centre of the 57 by 57 source rectangle, so they spin about (800, 360).
            SpriteBatch.Draw(Textures.SS, New Rectangle(800, 360, 400 + (i - 1) * 10, 400 + (i - 1) * 10), New Rectangle(129, 428, 57, 57), New Color((i - 1) * 40, (i - 1) * 40, (i - 1) * 40), (rotation / i), New Vector2(28.5, 28.5), SpriteEffects.None, 0)
        Next

        SpriteBatch.Draw(Textures.Null, New Rectangle(0, 0, 540, 720), New Color(150, 150, 150))
        For a = 0 To OresINDEX.Length - 2

            ' Rows are 30 pixels tall on a 31-pixel pitch, starting below the 30-pixel header,
            ' which leaves a one-pixel grey line between them.
            SpriteBatch.Draw(Textures.Null, New Rectangle(0, a * 31 + 30, 540, 30), Color.White)
            SpriteBatch.DrawString(Fonts.Arial_16, Entries(a).Text, New Vector2(2, a * 31 + 5 + 30), Color.Black)
            Dim ovalue As String = Math.Round(OresINDEX(a).Value, 2).ToString("0.00")
            Dim ssvalue As String = Math.Round(OresINDEX(a).SValue, 2).ToString("0.00")
            Dim i = 0
            If a = (Math.Abs(push / 31)) Then
                ' Since -push equals index * 31, this places the translucent blue highlight on the
                ' selected row.
                SpriteBatch.Draw(Textures.Null, New Rectangle(0, -push + 30, 540, 30), New Color(0, 0, 255, 50))

            End If
            If i = 0 Then
                ' A green buy price means one unit is affordable. A green sell price means at
                ' least one unit is held.
                If OresINDEX(a).Value <= PlayerShit.Moneys Then
                    ' Subtracting the measured width right-aligns prices at x = 200 and x = 490.
                    ' Only the number is measured, so the "$" sits just left of that edge.
                    SpriteBatch.DrawString(Fonts.Arial_14, "$" + ovalue, New Vector2(200 - Fonts.Arial_14.MeasureString(ovalue).X, a * 31 + 5 + 30), Color.Green)
                Else
                    SpriteBatch.DrawString(Fonts.Arial_14, "$" + ovalue, New Vector2(200 - Fonts.Arial_14.MeasureString(ovalue).X, a * 31 + 5 + 30), Color.Red)
                End If
                If PlayerShit.Ores(a) > 0 Then
                    SpriteBatch.DrawString(Fonts.Arial_14, "$" + ssvalue, New Vector2(490 - Fonts.Arial_14.MeasureString(ssvalue).X, a * 31 + 5 + 30), Color.Green)
                Else
                    SpriteBatch.DrawString(Fonts.Arial_14, "$" + ssvalue, New Vector2(490 - Fonts.Arial_14.MeasureString(ssvalue).X, a * 31 + 5 + 30), Color.Red)
                End If
                SpriteBatch.DrawString(Fonts.Arial_14, PlayerShit.Ores(a), New Vector2(320, a * 31 + 5 + 30), Color.Black)
            Else
                If OresINDEX(a).Value <= PlayerShit.Moneys Then
                    SpriteBatch.DrawString(Fonts.Arial_16, "$" + ovalue, New Vector2(200 - Fonts.Arial_16.MeasureString(ovalue).X, a * 31 + 5 + 30), Color.Green)
                Else
                    SpriteBatch.DrawString(Fonts.Arial_16, "$" + ovalue, New Vector2(200 - Fonts.Arial_16.MeasureString(ovalue).X, a * 31 + 5 + 30), Color.Red)
                End If
                If PlayerShit.Ores(a) > 0 Then
                    SpriteBatch.DrawString(Fonts.Arial_16, "$" + ssvalue, New Vector2(490 - Fonts.Arial_16.MeasureString(ssvalue).X, a * 31 + 5 + 30), Color.Green)
                Else
                    SpriteBatch.DrawString(Fonts.Arial_16, "$" + ssvalue, New Vector2(490 - Fonts.Arial_16.MeasureString(ssvalue).X, a * 31 + 5 + 30), Color.Red)
                End If
                SpriteBatch.DrawString(Fonts.Arial_16, PlayerShit.Ores(a), New Vector2(320, a * 31 + 5 + 30), Color.Black)
            End If


        Next
        ' The header bar is drawn after the rows and holds the funds and the column titles that
        ' line up with the row values.
        SpriteBatch.Draw(Textures.Null, New Rectangle(0, 0, 540, 29), Color.White)
        SpriteBatch.DrawString(Fonts.Arial_14, "Funds: $" + PlayerShit.Moneys.ToString("0.00"), New Vector2(1, 5), Color.Black)
        SpriteBatch.DrawString(Fonts.Arial_16, "Buy", New Vector2(200 - Fonts.Arial_16.MeasureString("Buy").X, 5), Color.Black)
        SpriteBatch.DrawString(Fonts.Arial_16, "Sell", New Vector2(490 - Fonts.Arial_16.MeasureString("Sell").X, 5), Color.Black)
        SpriteBatch.DrawString(Fonts.Arial_16, "On Ship", New Vector2(300, 5), Color.Black)
        SpriteBatch.Draw(Textures.Null, New Rectangle(540, 0, 1, 720), Color.Black)
        SpriteBatch.End()
    End Sub
#End Region

End Class
