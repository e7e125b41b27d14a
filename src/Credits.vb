' Shows a list of credit lines that scrolls slowly upward over a random star field, and returns to
' the title and main menu on Escape. Update raises the scroll offset over time, Draw subtracts it
' from every line's height, and HandleInput swaps this screen out for TitleScreen followed by
' MainMenu.
Imports Microsoft.Xna.Framework
Imports Microsoft.Xna.Framework.Graphics
Imports Microsoft.Xna.Framework.Input

Public Class Credits
    Inherits BaseScreen
    Dim Entries As List(Of MenuEntry)
    Dim MenuSelect As Integer
    Dim MenuSize As Vector2
    Dim MenuPos As Vector2
    Dim scroll As Integer
    Dim AniTime As Double
    Dim sters() As Rectangle
    Public Sub New()
        Name = "Credits"
        sters = NewSters(50)
        Entries = New List(Of MenuEntry)
        For Each line In {GameVersion.GameName, "", "A 2D space game", "", "Programming, art and design", "The IxdaRio developers", "", "Built with MonoGame", "Fonts: DejaVu and Liberation", "", "Thanks for playing!"}
            AddEntry(line, True)
        Next
    End Sub
    Public Overloads Sub AddEntry(text As String, ByVal enabled As Boolean)
        Dim entry As New MenuEntry
        With entry
            .Text = text
            .Enabled = enabled
        End With
        Entries.Add(entry)
    End Sub

    Public Overrides Sub HandleInput()
        ' MainMenu.slide is Shared, so a MainMenu made here keeps the slide value it already
        ' reached and takes input without sliding in again.
        If Input.KeyPressed(Keys.Escape) Then
            ScreenManager.UnloadScreen("Credits")
            ScreenManager.AddScreen(New TitleScreen())
            ScreenManager.AddScreen(New MainMenu())
        End If
    End Sub

    Public Overrides Sub Update()
        AniTime += Globals.GameTime.ElapsedGameTime.TotalMilliseconds

        If AniTime > 2 Then
            AniTime = 0
            ' Scrolling stops after one font line height times (Entries.Count - 6). With the 11
            ' lines set in New, that is five line heights. AniTime is zeroed, not reduced, so
            ' scroll grows by at most one pixel per update.
            If scroll < Fonts.OCRAEXT.MeasureString("F").Y * (Entries.Count - 6) Then
                scroll += 1
            End If
        End If
    End Sub
    Public Overrides Sub Draw()
        Globals.SpriteBatch.Begin(SpriteSortMode.Deferred, BlendState.AlphaBlend, SamplerState.PointClamp, DepthStencilState.Default, RasterizerState.CullNone)

        For j As Integer = 0 To sters.Length - 1
            ' A star is silver only when the random draw is 0, so a few stars flicker on each
            ' frame.
            If Randomz.GetRandom(0, 1000) > 0 Then
                Globals.SpriteBatch.Draw(Textures.Null, sters(j), New Rectangle(0, 0, 1, 1), Color.White)
            Else
                Globals.SpriteBatch.Draw(Textures.Null, sters(j), New Rectangle(0, 0, 1, 1), Color.Silver)

            End If
        Next


        Dim y As Integer = MenuPos.Y + 20
        For i As Integer = 0 To Entries.Count - 1
            ' Each line is centred on its measured width and placed 30 pixels below the one
            ' before, shifted up by scroll.
            Globals.SpriteBatch.DrawString(Fonts.OCRAEXT, Entries(i).Text, New Vector2((Globals.GameSize.X / 2) - (Fonts.OCRAEXT.MeasureString(Entries(i).Text).X / 2), Globals.GameSize.Y / 4 + y - (scroll)), Color.Gold)
            y += 30
        Next

        Globals.SpriteBatch.End()
    End Sub

End Class
