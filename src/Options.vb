' Options menu screen with three entries: go back to the title and main menu, toggle the hints
' flag, and delete the save file. HandleInput moves MenuSelect with Up/W and Down/S, wrapping at
' both ends and skipping disabled entries. On Enter it acts by index, so the Select Case numbers
' must match the order in which the constructor calls AddEntry. Draw paints a twinkling star
' field, then the entries centred, with the selected one in gold.
Imports Microsoft.Xna.Framework
Imports Microsoft.Xna.Framework.Graphics
Imports Microsoft.Xna.Framework.Input

Public Class Options
    Inherits BaseScreen
    Private Entries As List(Of MenuEntry)
    Private MenuSelect As Integer
    Private MenuSize As Vector2
    Private MenuPos As Vector2
    Sub AddEntry(ByVal text As String, ByVal enabled As Boolean)
        Dim NewEd As New MenuEntry
        With NewEd
            .Text = text
            .Enabled = enabled
        End With
        Entries.Add(NewEd)
    End Sub
    Dim sters() As Rectangle
    Public Sub New()
        Name = "Options"
        Entries = New List(Of MenuEntry)
        AddEntry("Back", True)
        ' The label is built from the current flag so it matches PlayerShit.Hints when the screen
        ' opens, and Enter on index 1 keeps the two in step afterwards.
        AddEntry(If(PlayerShit.Hints, "Hints: On", "Hints: Off"), True)
        AddEntry("Delete Save", True)
        sters = NewSters(200)
    End Sub
    Public Overrides Sub HandleInput()
        If Input.KeyPressed(Keys.Up) Or Input.KeyPressed(Keys.W) Then
            MenuSelect -= 1
            ' Wraps to the last entry: with three entries, Up from 0 gives -1 and then 2. The loop
            ' below ends only on an enabled entry, so at least one entry must be enabled.
            If MenuSelect < 0 Then MenuSelect = Entries.Count - 1
            Do While Entries(MenuSelect).Enabled = False
                MenuSelect -= 1
                If MenuSelect < 0 Then MenuSelect = Entries.Count - 1
            Loop
        End If
        If Input.KeyPressed(Keys.Down) Or Input.KeyPressed(Keys.S) Then
            MenuSelect += 1
            If MenuSelect > Entries.Count - 1 Then MenuSelect = 0
            Do While Entries(MenuSelect).Enabled = False
                MenuSelect += 1
                If MenuSelect > Entries.Count - 1 Then MenuSelect = 0
            Loop
        End If
        If Input.KeyPressed(Keys.Enter) Then
            Select Case MenuSelect
                Case 0
                    ' Unloads itself by name and pushes new TitleScreen and MainMenu instances.
                    ScreenManager.UnloadScreen("Options")
                    ScreenManager.AddScreen(New TitleScreen)
                    ScreenManager.AddScreen(New MainMenu)
                Case 1
                    If PlayerShit.Hints = True Then
                        Entries(1).Text = "Hints: Off"
                        PlayerShit.Hints = False
                    Else
                        Entries(1).Text = "Hints: On"
                        PlayerShit.Hints = True
                    End If
                Case 2
                    Try
                        ' Any exception from the delete is swallowed and leaves the label
                        ' unchanged. The Contains check stops repeated presses from adding the
                        ' suffix twice.
                        IO.File.Delete(Save.loc & "Sav.evraro")
                        If Entries(2).Text.Contains("Deleted") = False Then
                            Entries(2).Text &= " - Deleted!"
                        End If
                    Catch ex As Exception

                    End Try
            End Select
        End If
    End Sub
    Public Overrides Sub Draw()
        SpriteBatch.Begin(SpriteSortMode.BackToFront, BlendState.AlphaBlend, SamplerState.PointClamp, DepthStencilState.Default, RasterizerState.CullNone)

        Dim Y As Integer
        For i = 0 To sters.Length - 1
            ' A star turns silver only when GetRandom returns 0 or less, which gives a rare
            ' flicker on each frame.
            If GetRandom(0, 1000) > 0 Then
                SpriteBatch.Draw(Textures.Null, sters(i), New Rectangle(0, 0, 1, 1), Color.White)
            Else
                SpriteBatch.Draw(Textures.Null, sters(i), New Rectangle(0, 0, 1, 1), Color.Silver)
            End If
        Next
        Y = MenuPos.Y + 20
        For i = 0 To Entries.Count - 1
            If i = MenuSelect Then
                ' Centred horizontally: on a 1280-wide game, a 100-pixel label starts at x 590.
                ' Rows start a quarter of the way down the screen and step down 30 pixels each.
                SpriteBatch.DrawString(Fonts.OCRAEXT, Entries(i).Text, New Vector2(GameSize.X / 2 - Fonts.OCRAEXT.MeasureString(Entries(i).Text).X / 2, GameSize.Y / 4 + Y), Color.Gold)
            Else
                If Entries(i).Enabled = True Then
                    SpriteBatch.DrawString(Fonts.OCRAEXT, Entries(i).Text, New Vector2(GameSize.X / 2 - Fonts.OCRAEXT.MeasureString(Entries(i).Text).X / 2, GameSize.Y / 4 + Y), Color.White)
                Else
                    SpriteBatch.DrawString(Fonts.OCRAEXT, Entries(i).Text, New Vector2(GameSize.X / 2 - Fonts.OCRAEXT.MeasureString(Entries(i).Text).X / 2, GameSize.Y / 4 + Y), Color.Gray)
                End If
            End If
            Y += 30
        Next

        SpriteBatch.End()
    End Sub

End Class
