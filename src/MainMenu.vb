' Shows the four-entry main menu that slides into place once the title fade has finished, then
' lets the player move a gold highlight and open a screen. Update advances the Shared slide
' offset, Draw offsets the entries by it, and HandleInput ignores all keys until slide reaches 0.
' Choosing New Game, Options or Credits unloads TitleScreen and this menu before adding the chosen
' screen.
Imports Microsoft.Xna.Framework
Imports Microsoft.Xna.Framework.Graphics
Imports Microsoft.Xna.Framework.Input

Public Class MainMenu
    Inherits BaseScreen
    Dim Entries As List(Of MenuEntry)
    Dim MenuSelect As Integer
    Dim MenuSize As Vector2
    Dim MenuPos As Vector2
    Dim AniTime As Double
    ''' <summary>
    ''' Starts at -200 and rises by 2 per step to exactly 0. Being Shared, it keeps its value across
    ''' new MainMenu instances.
    ''' </summary>
    Public Shared slide As Integer = -200
    Public Sub New()
        Name = "MainMenu"
        Entries = New List(Of MenuEntry)
        AddEntry("New Game", True)
        AddEntry("Options", True)
        AddEntry("Credits", True)
        AddEntry("Exit", True)
    End Sub
    Public Overloads Sub AddEntry(ByVal text As String, ByVal enabled As Boolean)
        Dim entry As New MenuEntry

        With entry
            .Text = text
            .Enabled = enabled
        End With
        Entries.Add(entry)
    End Sub
    Public Overrides Sub HandleInput()
        If (Input.KeyPressed(Keys.Up) Or Input.KeyPressed(Keys.W)) And slide >= 0 Then
            MenuSelect -= 1
            If MenuSelect < 0 Then MenuSelect = Entries.Count - 1
            ' Skips disabled entries and wraps around. At least one entry must be enabled, or this
            ' loop never ends.
            Do Until Entries(MenuSelect).Enabled
                MenuSelect -= 1
                If MenuSelect < 0 Then MenuSelect = Entries.Count - 1
            Loop
        End If
        If (Input.KeyPressed(Keys.Down) Or Input.KeyPressed(Keys.S)) And slide >= 0 Then
            MenuSelect += 1
            If MenuSelect > Entries.Count - 1 Then MenuSelect = 0
            Do Until Entries(MenuSelect).Enabled
                MenuSelect += 1
                If MenuSelect > Entries.Count - 1 Then MenuSelect = 0
            Loop
        End If
        ' Keys are read with KeyPressed, while the gamepad Start button is read from its current
        ' held state.
        If (Input.KeyPressed(Keys.Enter) Or GamePad.GetState(PlayerIndex.One).Buttons.Start = ButtonState.Pressed) And slide >= 0 Then
            Select Case MenuSelect
                Case = 0
                    ' Because debug is False, New Game always opens Naming.
                    Dim debug As Boolean = False

                    ScreenManager.UnloadScreen("TitleScreen")
                    ScreenManager.UnloadScreen("MainMenu")
                    If debug = True Then
                        ScreenManager.AddScreen(New GameSelector())
                    Else
                        ScreenManager.AddScreen(New Naming())
                    End If
                Case = 1
                    ScreenManager.UnloadScreen("TitleScreen")
                    ScreenManager.UnloadScreen("MainMenu")
                    ScreenManager.AddScreen(New Options())
                Case = 2
                    ScreenManager.UnloadScreen("TitleScreen")
                    ScreenManager.UnloadScreen("MainMenu")
                    ScreenManager.AddScreen(New Credits())
                ' End stops the whole program at once, without unloading any screens.
                Case = 3
                    End
            End Select
        End If
    End Sub

    Public Overrides Sub Update()
        AniTime += Globals.GameTime.ElapsedGameTime.TotalMilliseconds

        If AniTime > 1 Then
            AniTime = 0
            ' Once fade passes 255, each update that has gathered more than 1 ms adds 2. Starting
            ' from -200, that takes 100 such updates to reach 0.
            If TitleScreen.fade > 255 And slide < 0 Then
                slide += 2
            End If
        End If
    End Sub

    Public Overrides Sub Draw()

        Globals.SpriteBatch.Begin(SpriteSortMode.Deferred, BlendState.AlphaBlend, SamplerState.PointClamp, DepthStencilState.Default, RasterizerState.CullNone)

        ' The menu only appears after slide passes -50.
        If slide > -50 Then


            ' Subtracting a negative slide pushes the block down. At slide -48, every entry sits
            ' 48 pixels below its final place.
            Dim y As Integer = MenuPos.Y + 20 - 80
            For i As Integer = 0 To Entries.Count - 1
                If i = MenuSelect Then
                    Globals.SpriteBatch.DrawString(Fonts.OCRAEXT, Entries(i).Text, New Vector2((Globals.GameSize.X / 2) - (Fonts.OCRAEXT.MeasureString(Entries(i).Text).X / 2), Globals.GameSize.Y / 5 + y - slide), Color.Gold)
                ElseIf Entries(i).Enabled Then
                    Globals.SpriteBatch.DrawString(Fonts.OCRAEXT, Entries(i).Text, New Vector2((Globals.GameSize.X / 2) - (Fonts.OCRAEXT.MeasureString(Entries(i).Text).X / 2), Globals.GameSize.Y / 5 + y - slide), Color.White)
                Else
                    Globals.SpriteBatch.DrawString(Fonts.OCRAEXT, Entries(i).Text, New Vector2((Globals.GameSize.X / 2) - (Fonts.OCRAEXT.MeasureString(Entries(i).Text).X / 2), Globals.GameSize.Y / 5 + y - slide), Color.Gray)
                End If
                y += 30
            Next


            ' The version text is drawn in the bottom-left corner, raised by its own height.
            Globals.SpriteBatch.DrawString(Fonts.OCRAEXT, GameVersion.Vers, New Vector2(0, Globals.GameSize.Y - Fonts.OCRAEXT.MeasureString(GameVersion.Vers()).Y), Color.Gold)

        End If

        ' The hint is drawn whatever the value of slide, and it is centred at the bottom of the
        ' screen.
        If PlayerShit.Hints = True Then
            Globals.SpriteBatch.DrawString(Fonts.OCRAEXT, "Hint: Press 'H' at any time to open Help", New Vector2((Globals.GameSize.X / 2) - ((Fonts.OCRAEXT.MeasureString("Hint: Press 'H' at any time to open Help").X) / 2), (Globals.GameSize.Y) - (Fonts.OCRAEXT.MeasureString("Hint: Press H to open Help").Y)), Color.Gray)
        End If

        Globals.SpriteBatch.End()
    End Sub
End Class
