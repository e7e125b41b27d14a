' A small rover menu with three actions: Solar Charge, Mine and Dock. HandleInput moves the
' selection with wrap-around, and Enter applies the chosen action through the shared Rover,
' Landing, GenerateTerrain and PlayerShit fields. After Enter, whether or not the action applied,
' the menu closes itself by name, and Escape closes it the same way without acting. Draw centers
' each entry under the screen's middle.
Imports Microsoft.Xna.Framework.Input
Imports Microsoft.Xna.Framework.Graphics
Imports Microsoft.Xna.Framework.Audio
Imports Microsoft.Xna.Framework

Public Class Rover_Menu
    Inherits BaseScreen

    Private Entries As List(Of MenuEntry)
    Private Sattelites As List(Of MenuEntry)
    Private SattMenu As List(Of MenuEntry)

    Private MenuSelect As Integer
    Private MenuSize, MenuPos As Vector2

    Public Shared type As Integer = 0

    Public Sub New()
        ' HandleInput unloads the menu by this name when it closes.
        Name = "RoverMenu"
        State = ScreenState.Active
        Entries = New List(Of MenuEntry)
        AddEntry("Solar Charge", True)
        AddEntry("Mine", True)
        AddEntry("Dock", True)
        ' Draw starts the list at MenuPos.Y + 120: three rows 30 px apart inside the panel at y 195-320.
        MenuPos = New Vector2(GameSize.X / 2, 95)
    End Sub

    Public Sub AddEntry(ByVal text As String, ByVal enabled As Boolean)
        Dim c As New MenuEntry
        With c
            .Text = text
            .Enabled = enabled
        End With
        Entries.Add(c)
    End Sub


    ''' <summary>
    ''' All three entries are enabled, so the skip loops below exit at once. The wrap keeps
    ''' MenuSelect between 0 and 2.
    ''' </summary>
    Public Overrides Sub HandleInput()
        Dim j As Integer

        If Input.KeyPressed(Keys.Up) Or Input.KeyPressed(Keys.W) Then
            MenuSelect -= 1
            If MenuSelect < 0 Then MenuSelect = Entries.Count - 1
            While Entries(MenuSelect).Enabled = False
                MenuSelect -= 1
                If MenuSelect < 0 Then MenuSelect = Entries.Count - 1
            End While
        End If
        If Input.KeyPressed(Keys.Down) Or Input.KeyPressed(Keys.S) Then
            MenuSelect += 1
            If MenuSelect > Entries.Count - 1 Then MenuSelect = 0
            While Entries(MenuSelect).Enabled = False
                MenuSelect += 1
                If MenuSelect > Entries.Count - 1 Then MenuSelect = 0
            End While
        End If

        ' Each case only sets shared state. The lines after this Select Case close the menu for
        ' every choice, even when Mine or Dock do nothing.
        If Input.KeyPressed(Keys.Enter) Then
            Select Case MenuSelect
                Case 0
                    Rover.stait = 4
                Case 1

                    ' Mining starts only if that terrain column is not already mined. Otherwise
                    ' Enter just closes the menu.
                    If Not GenerateTerrain.Terrain(Landing.exx + 325).mined Then
                        Rover.stait = 3
                    End If
                Case 2
                    ' Orbit_Menu's Land sets deathtype to 0 before Descend, and Dock does nothing
                    ' for any other value.
                    If GenerateTerrain.deathtype = 0 Then

                        ' Docking needs the lander released and Rover.LanderOffsetX within 12 of -14, so
                        ' strictly between -26 and -2. For example, LanderOffsetX = -20 gives |-6| = 6 and
                        ' is accepted.
                        If Landing.released And Math.Abs(Rover.LanderOffsetX + 14) < 12 Then

                            Landing.released = False
                            ' This reads LanderOffsetX before it is reset to 0 below. Swapping the order
                            ' would move the lander by zero.
                            Landing.exx = Landing.exx + (Rover.LanderOffsetX / 2)
                            ' These are applied only on a successful dock, together with clearing
                            ' the released flag.
                            Landing.Height = Landing.Height + 6
                            Landing.LanderOffsetY = 0

                            Rover.LanderOffsetX = 0

                            ' Moves rover ore counts into the player's ores from slot 100 on:
                            ' rover slot j adds to player slot j + 100. With a Length of 5, j runs
                            ' 0 to 3 and fills slots 100 to 103.
                            For j = 0 To Rover.Ores.Length - 2
                                PlayerShit.Ores(j + 100) += Rover.Ores(j)
                            Next
                            ' Only a successful dock removes the Rover screen. A failed dock
                            ' leaves it open behind the closed menu.
                            ScreenManager.UnloadScreen("Rover")

                        End If
                    End If
            End Select
            ' Clearing Rover.MenuOpen and roveranim together with the unload returns control to
            ' the rover. Escape repeats these three steps.
            Rover.MenuOpen = False
            ScreenManager.UnloadScreen("RoverMenu")
            GenerateTerrain.roveranim = 0
        End If

        If Input.KeyPressed(Keys.Escape) Then
            Rover.MenuOpen = False
            ScreenManager.UnloadScreen("RoverMenu")
            GenerateTerrain.roveranim = 0
        End If

    End Sub

    Public Overrides Sub Draw()

        Dim entryY As Integer
        Dim z As Integer

        With Globals.SpriteBatch
            .Begin(SpriteSortMode.Immediate, BlendState.AlphaBlend, SamplerState.PointClamp, DepthStencilState.Default, RasterizerState.CullNone)

            .Draw(Textures.Null, New Rectangle(GameSize.X / 2 - 140, 195, 280, 125), Color.Black * 0.6F)
            entryY = MenuPos.Y + 120
            For z = 0 To Entries.Count - 1
                If z = MenuSelect Then
                    ' Each row is centered: x = GameSize.X / 2 minus half the text width. For
                    ' example, with GameSize.X 1280 and a 100 px text, x = 590.
                    .DrawString(Fonts.OCRAEXT, Entries(z).Text, New Vector2((GameSize.X / 2) - (Fonts.OCRAEXT.MeasureString(Entries(z).Text).X / 2), entryY), Color.Gold)
                Else
                    If Entries(z).Enabled Then

                        .DrawString(Fonts.OCRAEXT, Entries(z).Text, New Vector2(GameSize.X / 2 - (Fonts.OCRAEXT.MeasureString(Entries(z).Text).X / 2), entryY), Color.White)
                    Else
                        .DrawString(Fonts.OCRAEXT, Entries(z).Text, New Vector2(GameSize.X / 2 - (Fonts.OCRAEXT.MeasureString(Entries(z).Text).X / 2), entryY), Color.Gray)
                    End If
                End If

                entryY += 30
            Next


            .End()
        End With
    End Sub

End Class
