Imports Microsoft.Xna.Framework
Imports Microsoft.Xna.Framework.Audio
Imports Microsoft.Xna.Framework.Content
Imports Microsoft.Xna.Framework.GamerServices
Imports Microsoft.Xna.Framework.Graphics
Imports Microsoft.Xna.Framework.Input
Imports Microsoft.Xna.Framework.Media
Public Class Shop

End Class
''' <summary>
''' Rover mode drives while energy lasts and shows carried ore counts. It hands back to the landing
''' state when stait drops to 0.
''' </summary>
Public Class Rover
    Inherits BaseScreen

    Public Sub New()
        MyBase.Name = "Rover"
        MyBase.State = ScreenState.Active
        ' stait is Shared and the last rover left it at 0.
        stait = 1

        ' Ores and OresINT are shared, so every new Rover zeroes the counts left by the last one.
        ' Both hold 25 entries, 0 to 24.
        For I = 0 To Ores.Length - 1
            Ores(I) = 0
            OresINT(I) = Ores(I)
        Next

    End Sub
    Public Shared stait As Integer = 1
    Public Shared MenuOpen As Boolean = False
    Public Shared OnLevelGround As Boolean = False
    Public Shared Ores(24) As Integer
    Public Shared OresINT(24) As Integer

    Public Overrides Sub HandleInput()

        If (Input.KeyDown(Keys.D) Or Input.KeyDown(Keys.Right)) And PlayerShit.energy > 0 And stait > 0 And MenuOpen = False Then
            ' Only stait 1 or 7 moves. Any other positive stait switches to 1, and that frame
            ' still costs energy.
            If stait = 1 Or stait = 7 Then

                Landing.exx += 1
                ' LanderOffsetX moves by 2 per step while exx moves by 1, so LanderOffsetX stays even and LanderOffsetX / 2 is
                ' whole. The exit adds LanderOffsetX / 2 to exx, which cancels these steps: 10 steps right
                ' give exx +10 and LanderOffsetX -20, then exx -10.
                LanderOffsetX -= 2
            Else : stait = 1
            End If
            GenerateTerrain.facedir = SpriteEffects.None
            GenerateTerrain.flep = 1
            ' KeyDown fires on every held frame, about 4.2 energy a second at 60 frames per
            ' second. Holding both directions costs 0.14 a frame.
            PlayerShit.energy -= 0.07
        End If
        If (Input.KeyDown(Keys.A) Or Input.KeyDown(Keys.Left)) And PlayerShit.energy > 0 And stait > 0 And MenuOpen = False Then
            If stait = 1 Or stait = 7 Then
                Landing.exx -= 1
                LanderOffsetX += 2
            Else : stait = 1
            End If
            GenerateTerrain.facedir = SpriteEffects.FlipHorizontally
            GenerateTerrain.flep = -1
            PlayerShit.energy -= 0.07
        End If
        ' MenuOpen also blocks driving, so the rover stays still while the menu is up.
        If Input.KeyPressed(Keys.Enter) And MenuOpen = False And OnLevelGround Then
            ScreenManager.AddScreen(New Rover_Menu)
            MenuOpen = True
        End If
    End Sub
    Public Shared offset As Single
    Public Shared LanderOffsetX As Integer

    Dim AniTime As Double = 0
    Public Overrides Sub Update()

        If stait = 0 Then
            Landing.released = False
            Landing.exx += LanderOffsetX / 2
            ' LanderOffsetY is read here before being cleared on the next line.
            Landing.Height += (Landing.LanderOffsetY - 18)
            Landing.LanderOffsetY = 0
            LanderOffsetX = 0
            ScreenManager.UnloadScreen("Rover")
        End If
        ' Running out of energy ends the mode on the next Update, through stait = 0.
        If PlayerShit.energy <= 0 Then
            stait = 0
        End If

    End Sub

    Public Overrides Sub Draw()
        SpriteBatch.Begin(SpriteSortMode.Immediate, BlendState.AlphaBlend,
                          SamplerState.PointClamp, DepthStencilState.Default, RasterizerState.CullNone)
        SpriteBatch.Draw(Textures.Null, New Rectangle(0, 0, 202, 142), Color.White)
        SpriteBatch.Draw(Textures.Null, New Rectangle(0, 0, 200, 140), Color.Black)

        ' The left column shows indices 0 to 12 and the right column 13 to 20. Thirteen rows of 10
        ' px fit the 140 px panel.
        For I = 0 To 12
            SpriteBatch.DrawString(Fonts.Arial_8, DataBase.OresINDEX(I).Name & ": ", New Vector2(0, I * 10), Color.White)
            SpriteBatch.DrawString(Fonts.Arial_8, OresINT(I).ToString, New Vector2(60, I * 10), Color.White)
            If I < 8 Then

                SpriteBatch.DrawString(Fonts.Arial_8, DataBase.OresINDEX(I + 13).Name & ": ", New Vector2(100, I * 10), Color.White)
                SpriteBatch.DrawString(Fonts.Arial_8, OresINT(I + 13).ToString, New Vector2(162, I * 10), Color.White)
            End If

        Next

        SpriteBatch.End()
    End Sub
End Class
