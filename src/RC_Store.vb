' A store screen that lists the ores in DataBase.OresINDEX, leaving out the last one. Up and Down
' move a selection, Right buys one of the selected ore and Left sells one, changing
' PlayerShit.Moneys and PlayerShit.Ores. The selection is kept in push as zero or a negative
' multiple of the 31 px row pitch, so HandleInput and Draw both get the row index as Abs(push /
' 31). Update only advances an angle that Draw uses to spin a stack of sprites over a fixed
' starfield on the right half. Escape goes back to TC_Main.
Imports Microsoft.Xna.Framework
Imports Microsoft.Xna.Framework.Audio
Imports Microsoft.Xna.Framework.Content
Imports Microsoft.Xna.Framework.GamerServices
Imports Microsoft.Xna.Framework.Graphics
Imports Microsoft.Xna.Framework.Input
Imports Microsoft.Xna.Framework.Media
Imports System.Collections.Generic
Imports System.Math

Public Class RC_Store
    Inherits BaseScreen

    Private AniTime As Double = 0
    Private Entries As New List(Of MenuEntry)
    Private entering As Integer = 0
    Public Sub New()
        Name = "RC_Store"
        MyBase.State = ScreenState.Active

        ' The bound Length - 2 leaves out the last OresINDEX entry. Draw loops over the same
        ' range, so row I, Entries(I) and OresINDEX(I) stay aligned.
        For I = 0 To DataBase.OresINDEX.Length - 2
            AddEntry(DataBase.OresINDEX(I).Name, True)
        Next

    End Sub
    Public Sub AddEntry(ByVal text As String, ByVal enabled As Boolean)

        ' Create the menu entry.
        Dim entry As MenuEntry = New MenuEntry()
        With entry
            .Text = text
            .Enabled = enabled

        End With
        Entries.Add(entry)
    End Sub
    Dim can As Boolean = True
    Dim push As Integer = 0
    Public Overrides Sub HandleInput()

        If Input.KeyPressed(Keys.D) Or Input.KeyPressed(Keys.Right) Then
            ' push / 31 is a Double, which Abs makes non-negative before it is used as the index;
            ' push -62 gives row 2. A purchase needs funds at least equal to the buy price, which
            ' is the same test Draw uses to colour that price green.
            If DataBase.OresINDEX(Abs(push / 31)).Value <= PlayerShit.Moneys Then
                PlayerShit.Moneys -= DataBase.OresINDEX(Abs(push / 31)).Value
                PlayerShit.Ores(Abs(push / 31)) += 1
            End If
        End If
        If Input.KeyPressed(Keys.A) Or Input.KeyPressed(Keys.Left) Then
            ' A sale needs at least one held, so the count never goes below zero. It pays the
            ' sell price shown in the right column.
            If PlayerShit.Ores(Abs(push / 31)) > 0 Then
                PlayerShit.Moneys += DataBase.OresINDEX(Abs(push / 31)).SValue
                PlayerShit.Ores(Abs(push / 31)) -= 1
            End If
        End If
        ' Up stops at push 0, which is the first row.
        If (Input.KeyPressed(Keys.W) Or Input.KeyPressed(Keys.Up)) And push < 0 Then push += 31
        ' Down stops once push reaches 31 * -(Count - 1), so the lowest row reached is the last.
        ' With 10 entries, push bottoms out at -279, which is row 9.
        If (Input.KeyPressed(Keys.S) Or Input.KeyPressed(Keys.Down)) And push > 31 * -(Entries.Count - 1) Then push -= 31
        ' TC_Main is added and its Shared entering is set to -2 before this screen unloads itself.
        ' The unload uses the Name given in the constructor.
        If Input.KeyPressed(Keys.Escape) Then
            ScreenManager.AddScreen(New TC_Main)
            TC_Main.entering = -2
            ScreenManager.UnloadScreen("RC_Store")
        End If
    End Sub
    Dim rotation As Single = 0
    Public Overrides Sub Update()
        AniTime += Globals.GameTime.ElapsedGameTime.TotalMilliseconds
        ' AniTime is reset to 0 rather than reduced by 2, so any update longer than 2 ms adds
        ' exactly one 0.025 step. The spin speed therefore follows the update rate, not the
        ' elapsed time.
        If AniTime > 2 Then
            AniTime = 0
            rotation += 0.025
        End If

    End Sub
    Public Overrides Sub Draw()
        SpriteBatch.Begin(SpriteSortMode.Immediate, BlendState.AlphaBlend, SamplerState.PointClamp, DepthStencilState.Default, RasterizerState.CullNone)

        ' A fixed seed of 700 makes Random give the same sequence every frame, so the 101
        ' one-pixel stars keep their places.
        Dim rand As New Random(700)
        SpriteBatch.Draw(Textures.Null, New Rectangle(540, 0, 740, 720), Color.Black)
        For i = 0 To 100
            SpriteBatch.Draw(Textures.Null, New Rectangle(rand.Next(540, 1280), rand.Next(0, 720), 1, 1), Color.White)
        Next
        ' Seven squares share the centre (800, 360). Square i is 400 + (i - 1) * 10 px wide, its
        ' grey level runs from 0 to 240, and it turns at rotation / i, so i = 1 spins seven times
        ' as fast as i = 7. The origin 28.5 is the middle of the 57 px source cell.
        For i = 1 To 7
            SpriteBatch.Draw(Textures.SS, New Rectangle(800, 360, 400 + (i - 1) * 10, 400 + (i - 1) * 10), New Rectangle(129, 428, 57, 57), New Color((i - 1) * 40, (i - 1) * 40, (i - 1) * 40), rotation / i, New Vector2(28.5, 28.5), 0, 0)
        Next


        SpriteBatch.Draw(Textures.Null, New Rectangle(0, 0, 540, 720), New Color(150, 150, 150))

        For I = 0 To DataBase.OresINDEX.Length - 2
            SpriteBatch.Draw(Textures.Null, New Rectangle(0, I * 31 + 30, 540, 30), Color.White)
            SpriteBatch.DrawString(Fonts.Arial_16, Entries(I).Text, New Vector2(2, I * 31 + 5 + 30), Color.Black)
            Dim buyPrice As String = (Round(DataBase.OresINDEX(I).Value, 2)).ToString("0.00")
            Dim sellPrice As String = (Round(DataBase.OresINDEX(I).SValue, 2)).ToString("0.00")



            Dim vv As Integer = 0
            If I = Abs(push / 31) Then
                ' -push equals I * 31 for the selected row, so this translucent blue band lies
                ' exactly over that row's bar.
                SpriteBatch.Draw(Textures.Null, New Rectangle(0, -push + 30, 540, 30), New Color(0, 0, 255, 50))
            End If


            If vv = 0 Then
                If DataBase.OresINDEX(I).Value <= PlayerShit.Moneys Then

                    SpriteBatch.DrawString(Fonts.Arial_14, "$" & buyPrice, New Vector2(200 - Fonts.Arial_14.MeasureString(buyPrice).X, I * 31 + 5 + 30), Color.Green)
                Else
                    SpriteBatch.DrawString(Fonts.Arial_14, "$" & buyPrice, New Vector2(200 - Fonts.Arial_14.MeasureString(buyPrice).X, I * 31 + 5 + 30), Color.Red)
                End If
                If PlayerShit.Ores(I) > 0 Then

                    SpriteBatch.DrawString(Fonts.Arial_14, "$" & sellPrice, New Vector2(490 - Fonts.Arial_14.MeasureString(sellPrice).X, I * 31 + 5 + 30), Color.Green)
                Else
                    SpriteBatch.DrawString(Fonts.Arial_14, "$" & sellPrice, New Vector2(490 - Fonts.Arial_14.MeasureString(sellPrice).X, I * 31 + 5 + 30), Color.Red)
                End If
                SpriteBatch.DrawString(Fonts.Arial_14, PlayerShit.Ores(I), New Vector2(320, I * 31 + 5 + 30), Color.Black)
            Else

                If DataBase.OresINDEX(I).Value <= PlayerShit.Moneys Then
                    SpriteBatch.DrawString(Fonts.Arial_16, "$" & buyPrice, New Vector2(200 - Fonts.Arial_16.MeasureString(buyPrice).X, I * 31 + 5 + 30), Color.Green)
                Else
                    SpriteBatch.DrawString(Fonts.Arial_16, "$" & buyPrice, New Vector2(200 - Fonts.Arial_16.MeasureString(buyPrice).X, I * 31 + 5 + 30), Color.Red)
                End If
                If PlayerShit.Ores(I) > 0 Then
                    SpriteBatch.DrawString(Fonts.Arial_16, "$" & sellPrice, New Vector2(490 - Fonts.Arial_16.MeasureString(sellPrice).X, I * 31 + 5 + 30), Color.Green)
                Else
                    SpriteBatch.DrawString(Fonts.Arial_16, "$" & sellPrice, New Vector2(490 - Fonts.Arial_16.MeasureString(sellPrice).X, I * 31 + 5 + 30), Color.Red)
                End If
                SpriteBatch.DrawString(Fonts.Arial_16, PlayerShit.Ores(I), New Vector2(320, I * 31 + 5 + 30), Color.Black)

            End If

        Next

        ' The header is drawn after the rows. Its Buy and Sell labels use the same x anchors, 200
        ' and 490, as the price columns.
        SpriteBatch.Draw(Textures.Null, New Rectangle(0, 0, 540, 29), Color.White)
        SpriteBatch.DrawString(Fonts.Arial_14, "Funds: $" & PlayerShit.Moneys.ToString("0.00"), New Vector2(1, 5), Color.Black)
        SpriteBatch.DrawString(Fonts.Arial_16, "Buy", New Vector2(200 - Fonts.Arial_16.MeasureString("Buy").X, 5), Color.Black)
        SpriteBatch.DrawString(Fonts.Arial_16, "Sell", New Vector2(490 - Fonts.Arial_16.MeasureString("Sell").X, 5), Color.Black)
        SpriteBatch.DrawString(Fonts.Arial_16, "On Ship", New Vector2(300, 5), Color.Black)
        SpriteBatch.Draw(Textures.Null, New Rectangle(540, 0, 1, 720), Color.Black)

        SpriteBatch.End()
    End Sub
End Class
