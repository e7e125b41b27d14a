' Shows a three-entry pop-up menu (Travel, Info, Close) over a star-system screen.
' `PCInfo.StarName` chooses the system screen: "Sun" means `SunSS`, anything else means
' `StarModule`. Up/W and Down/S move a wrapping selection. Enter runs the selected entry, and
' Escape or Close unfreezes both system screens and unloads only this menu. Travel opens the
' galaxy map when the shared `type` is 0. Otherwise it opens the orbit screen, first copying the
' body's type, position and index, then unloading the system screen.
Imports Microsoft.Xna.Framework
Public Class CelestialBodyMenu : Inherits BaseScreen
    Private Entries As List(Of MenuEntry)
    ''' <summary>
    ''' Index into `Entries` and the value HandleInput's `Select Case` dispatches on. It starts at
    ''' 0, so Travel is highlighted first.
    ''' </summary>
    Private MenuSelect As Integer
    Private MenuSize As Vector2
    Private MenuPos As Vector2
    ''' <summary>
    ''' Toggled by Info; while it is True, Draw adds the banner across the top of the screen.
    ''' </summary>
    Private infoshow As Boolean
    ''' <summary>
    ''' Shared, so the value outlasts any one menu. Enter on Travel reads it: 0 leads to the galaxy
    ''' map, and any other value leads to the orbit screen.
    ''' </summary>
    Public Shared type As Integer = 0

    Public Sub New()
        Name = "CBMenu"
        Entries = New List(Of MenuEntry)
        AddEntry("Travel", True)
        AddEntry("Info", True)
        AddEntry("Close", True)
        ' Puts the entries at y 300, 330 and 360, inside the dark panel Draw paints at y 300.
        MenuPos.Y = 70
    End Sub

    ''' <summary>
    ''' The call order in New fixes each entry's index, and the Enter handler maps 0, 1 and 2 to
    ''' Travel, Info and Close. Reordering or inserting entries changes which action a line
    ''' triggers.
    ''' </summary>
    Public Sub AddEntry(ByVal text As String, ByVal enabled As Boolean)
        Dim NewEntry As New MenuEntry()

        With NewEntry
            .Text = text
            .Enabled = enabled
        End With

        Entries.Add(NewEntry)
    End Sub

    Public Overrides Sub HandleInput()
        If Input.KeyPressed(Microsoft.Xna.Framework.Input.Keys.Up) Or Input.KeyPressed(Microsoft.Xna.Framework.Input.Keys.W) Then
            MenuSelect -= 1

            ' Wraps upward, so pressing Up on Travel (0) lands on Close (2).
            If MenuSelect < 0 Then
                MenuSelect = Entries.Count() - 1
            End If

            ' Keeps stepping in the same direction until it reaches an enabled entry. All three
            ' entries are enabled here, so the loop ends at once.
            While Not Entries(MenuSelect).Enabled
                MenuSelect -= 1

                If MenuSelect < 0 Then
                    MenuSelect = Entries.Count() - 1
                End If
            End While
        End If

        If Input.KeyPressed(Microsoft.Xna.Framework.Input.Keys.Down) Or Input.KeyPressed(Microsoft.Xna.Framework.Input.Keys.S) Then
            MenuSelect += 1

            If MenuSelect > Entries.Count() - 1 Then
                MenuSelect = 0
            End If

            While Not Entries(MenuSelect).Enabled
                MenuSelect += 1

                If MenuSelect > Entries.Count() - 1 Then
                    MenuSelect = 0
                End If
            End While
        End If

        ' Both freeze flags are cleared because the menu does not record which system screen
        ' opened it.
        If Input.KeyPressed(Microsoft.Xna.Framework.Input.Keys.Escape) Then
            SunSS.freeze = False
            StarModule.freeze = False
            ScreenManager.UnloadScreen("CBMenu")
        End If

        If Input.KeyPressed(Microsoft.Xna.Framework.Input.Keys.Enter) Then
            Select Case MenuSelect
                Case 0
                    If type = 0 Then
                        ' The new screen is added first. The system screen's scale is reset to 1
                        ' before unloading, so the next load starts unzoomed.
                        ScreenManager.AddScreen(New Galaxy_Map())
                        Select Case PCInfo.StarName
                            Case "Sun"
                                SunSS.freeze = False
                                SunSS.scale = 1
                                ScreenManager.UnloadScreen("SunSS")
                            Case Else
                                StarModule.freeze = False
                                StarModule.scale = 1
                                ScreenManager.UnloadScreen("StarModule")
                        End Select
                        ScreenManager.UnloadScreen("CBMenu")
                    Else
                        ScreenManager.AddScreen(New Orbit())
                        Select Case PCInfo.StarName
                            Case "Sun"
                                Orbit_Menu.type = DataBase.CB_SunSS(PCInfo.Body).Type
                                ' Copied before the system screen is unloaded so the orbit screen
                                ' can start from the body's position, as the offset at scale 30,
                                ' the scale leaving orbit restores.
                                PCInfo.POS_CB = New Point(SunSS.offset.X * 30 / SunSS.scale, SunSS.offset.Y * 30 / SunSS.scale)
                                SunSS.freeze = False
                                SunSS.scale = 1
                                ScreenManager.UnloadScreen("SunSS")
                            Case Else
                                Orbit_Menu.type = DataBase.CB_StarModule(PCInfo.Body).Type
                                ' Example: offset.X 10 at scale 3 gives 10 × 30 / 3 = 100.
                                PCInfo.POS_CB = New Point(StarModule.offset.X * 30 / StarModule.scale, StarModule.offset.Y * 30 / StarModule.scale)
                                StarModule.freeze = False
                                StarModule.scale = 1
                                ScreenManager.UnloadScreen("StarModule")
                        End Select
                        ' Copies the body index for the orbit screen after that screen has already
                        ' been added.
                        Orbit.Body = PCInfo.Body
                        ScreenManager.UnloadScreen("CBMenu")
                    End If
                Case 1
                    ' Pressing Enter on Info again hides the banner.
                    If Not infoshow Then
                        infoshow = True
                    Else
                        infoshow = False
                    End If
                Case 2
                    SunSS.freeze = False
                    StarModule.freeze = False
                    ScreenManager.UnloadScreen("CBMenu")
            End Select
        End If
    End Sub

    Public Overrides Sub Draw()
        ' Immediate sorting draws each call in order, and point sampling keeps the 1×1 texture's
        ' edges sharp when it is stretched.
        SpriteBatch.Begin(Microsoft.Xna.Framework.Graphics.SpriteSortMode.Immediate, Microsoft.Xna.Framework.Graphics.BlendState.AlphaBlend, Microsoft.Xna.Framework.Graphics.SamplerState.PointClamp, Microsoft.Xna.Framework.Graphics.DepthStencilState.Default, Microsoft.Xna.Framework.Graphics.RasterizerState.CullNone)

        ' The panel is fixed in pixels (x 590–692, y 300–401), while entries are placed relative
        ' to `GameSize`.
        SpriteBatch.Draw(Textures.Null, New Microsoft.Xna.Framework.Rectangle(590, 300, 102, 101), Color.Black * 0.6F)

        ' Vertical offset added to a quarter of the screen height; it grows by 30 per entry.
        Dim height As Integer = MenuPos.Y + 50

        For i As Integer = 0 To Entries.Count - 1
            ' Highlighting is checked before `Enabled`, so a selected entry is gold even if
            ' disabled. Other entries are white when enabled and gray otherwise.
            If i = MenuSelect Then
                ' Centres the text: half the screen width minus half the measured string width.
                SpriteBatch.DrawString(Fonts.OCRAEXT, Entries(i).Text, New Vector2(GameSize.X / 2 - Fonts.OCRAEXT.MeasureString(Entries(i).Text).X / 2, GameSize.Y / 4 + height), Color.Gold)
            Else
                If Entries(i).Enabled Then
                    SpriteBatch.DrawString(Fonts.OCRAEXT, Entries(i).Text, New Vector2(GameSize.X / 2 - Fonts.OCRAEXT.MeasureString(Entries(i).Text).X / 2, GameSize.Y / 4 + height), Color.White)
                Else
                    SpriteBatch.DrawString(Fonts.OCRAEXT, Entries(i).Text, New Vector2(GameSize.X / 2 - Fonts.OCRAEXT.MeasureString(Entries(i).Text).X / 2, GameSize.Y / 4 + height), Color.Gray)
                End If
            End If
            height += 30
        Next

        If infoshow Then
            ' Dark strip 1280 × 20 at the top, behind the one-line message.
            SpriteBatch.Draw(Textures.Null, New Microsoft.Xna.Framework.Rectangle(0, 0, 1280, 20), Color.Black * 0.87F)
            SpriteBatch.DrawString(Fonts.Arial_16, "ERROR: NO INSTRUMENTS INSTALLED", New Vector2(1, 1), Color.White)
        End If

        SpriteBatch.End()
    End Sub
End Class
