' Presents a menu screen of three game modes. HandleInput moves the highlighted index with the
' arrow or W/S keys, skipping disabled entries and wrapping at both ends. Enter records the chosen
' mode in Info.Mode, adds a new Atoms screen and unloads this one by name. Draw centres each entry
' horizontally and stacks the entries downward, colouring them by selection and enabled state.
Imports Microsoft.Xna.Framework
Imports Microsoft.Xna.Framework.Audio
Imports Microsoft.Xna.Framework.Content
Imports Microsoft.Xna.Framework.Graphics
Imports Microsoft.Xna.Framework.Input
Imports Microsoft.Xna.Framework.Media

Public Class GameSelector
    Inherits BaseScreen

    Dim Entries As List(Of MenuEntry)
    ''' <summary>
    ''' Starts at 0, the first entry.
    ''' </summary>
    Dim MenuSelect As Int32

    Dim MenuSize As Vector2
    Dim MenuPos As Vector2

    Public Sub New()
        ' Must match the name that HandleInput passes to UnloadScreen.
        Name = "GameSelector"
        Entries = New List(Of MenuEntry)
        AddEntry("Mode 0: Regenerating", True)
        AddEntry("Mode 1: Single Run", True)
        AddEntry("Mode 2: Threaded", True)
    End Sub

    Public Sub AddEntry(ByVal text As String, ByVal enabled As Boolean)
        Dim entry As New MenuEntry()
        With entry
            .Text = text
            .Enabled = enabled
        End With
        Entries.Add(entry)
    End Sub

    Public Overrides Sub HandleInput()

        If Input.KeyPressed(Keys.Up) Or Input.KeyPressed(Keys.W) Then
            MenuSelect -= 1
            If MenuSelect < 0 Then
                MenuSelect = Entries.Count - 1
            End If
            ' Requires at least one enabled entry, or this loop never ends. The same holds for the
            ' downward loop.
            Do While Entries(MenuSelect).Enabled = False
                MenuSelect -= 1
                If MenuSelect < 0 Then
                    MenuSelect = Entries.Count - 1
                End If
            Loop
        End If
        If Input.KeyPressed(Keys.Down) Or Input.KeyPressed(Keys.S) Then
            MenuSelect += 1
            If MenuSelect > Entries.Count - 1 Then
                MenuSelect = 0
            End If
            Do While Entries(MenuSelect).Enabled = False
                MenuSelect += 1
                If MenuSelect > Entries.Count - 1 Then
                    MenuSelect = 0
                End If
            Loop
        End If

        If Input.KeyPressed(Keys.Enter) Then
            ' Each case differs only in the mode number, which is stored before the Atoms screen
            ' is created.
            Select Case MenuSelect
                Case 0
                    Info.Mode = 0
                    ScreenManager.AddScreen(New Atoms())
                    ScreenManager.UnloadScreen("GameSelector")

                Case 1
                    Info.Mode = 1
                    ScreenManager.AddScreen(New Atoms())
                    ScreenManager.UnloadScreen("GameSelector")

                Case 2
                    Info.Mode = 2
                    ScreenManager.AddScreen(New Atoms())
                    ScreenManager.UnloadScreen("GameSelector")
            End Select
        End If
    End Sub

    Public Overrides Sub Draw()
        ' Immediate mode draws each string as it is issued, and PointClamp keeps the font's pixels
        ' unblurred.
        Globals.SpriteBatch.Begin(SpriteSortMode.Immediate, BlendState.AlphaBlend, SamplerState.PointClamp, DepthStencilState.Default, RasterizerState.CullNone)
        ' Entry i is drawn at GameSize.Y / 4 + MenuPos.Y + 20 + 30i. With MenuPos.Y at 0 and
        ' GameSize.Y at 720, the entries land at 200, 230 and 260.
        Dim YO As Int32 = MenuPos.Y + 20
        For i As Int32 = 0 To Entries.Count - 1

            If i = MenuSelect Then
                'GOLD ENTRY
                Globals.SpriteBatch.DrawString(Fonts.OCRAEXT, Entries.Item(i).Text, New Vector2((Globals.GameSize.X / 2) - (Fonts.OCRAEXT.MeasureString(Entries(i).Text).X / 2), (Globals.GameSize.Y / 4) + YO), Color.Gold)
            Else
                If Entries(i).Enabled = True Then
                    'WHITE ENTRY
                    Globals.SpriteBatch.DrawString(Fonts.OCRAEXT, Entries.Item(i).Text, New Vector2((Globals.GameSize.X / 2) - (Fonts.OCRAEXT.MeasureString(Entries(i).Text).X / 2), (Globals.GameSize.Y / 4) + YO), Color.White)
                Else
                    'GRAY ENTRY
                    Globals.SpriteBatch.DrawString(Fonts.OCRAEXT, Entries.Item(i).Text, New Vector2((Globals.GameSize.X / 2) - (Fonts.OCRAEXT.MeasureString(Entries(i).Text).X / 2), (Globals.GameSize.Y / 4) + YO), Color.Gray)
                End If
            End If
            YO += 30
        Next
        Globals.SpriteBatch.[End]()
    End Sub
End Class
