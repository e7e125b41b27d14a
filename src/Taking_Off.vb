' Lift-off scene: a ship waits on a launch pad until Enter is pressed, then the ground, pad,
' tower, sky and stars slide downward around the fixed ship to suggest climbing, and SunSS takes
' over. Update only advances height and the flame counter once takenoff is set; Draw derives every
' position and colour from height.
Imports System
Imports Microsoft.Xna.Framework
Imports Microsoft.Xna.Framework.Audio
Imports Microsoft.Xna.Framework.Content
Imports Microsoft.Xna.Framework.GamerServices
Imports Microsoft.Xna.Framework.Graphics
Imports Microsoft.Xna.Framework.Input
Imports Microsoft.Xna.Framework.Net
Imports Microsoft.Xna.Framework.Storage

Public Class Taking_Off
    Inherits BaseScreen
    Private Music As SoundEffect
    Dim AniTime As Double
    Dim ground() As Integer
    Dim stars() As Vector4
    Dim takenoff As Boolean
    ''' <summary>
    ''' Climb progress in steps; it passes 1000 after 1001 steps, ending the scene.
    ''' </summary>
    Dim height As Integer
    Dim aminate As Integer
    Public Overrides Sub HandleInput()
        If Input.KeyPressed(Microsoft.Xna.Framework.Input.Keys.Enter) Then takenoff = True
    End Sub


    Public Overrides Sub Update()
        AniTime += Globals.GameTime.ElapsedGameTime.TotalMilliseconds
        ' The timer keeps accumulating before Enter, so the first step after take-off runs at
        ' once.
        If AniTime > 5 And takenoff Then
            AniTime = 0
            height += 1
            aminate += 1
            ' Cycles 0 to 7; Draw adds the flame frame on 5, 6 and 7.
            If aminate > 7 Then aminate = 0
            If height > 1000 Then
                ScreenManager.UnloadScreen("TakingOff")
                ScreenManager.AddScreen(New SunSS)
            End If
        End If
    End Sub

    Public Overrides Sub Draw()
        Globals.SpriteBatch.Begin(SpriteSortMode.Immediate, BlendState.AlphaBlend, SamplerState.PointClamp, DepthStencilState.Default, RasterizerState.CullNone)

        For c = 0 To stars.Length - 1
            ' Parallax: each star falls by height*Z/10, so larger stars (bigger Z) move faster;
            ' the -100 starts them above their stored Y.
            Globals.SpriteBatch.Draw(Textures.Null, New Rectangle(stars(c).X, (stars(c).Y + (height * stars(c).Z / 10)) - 100, stars(c).Z, stars(c).Z), Color.White)
        Next

        ' Components clamp to 0-255, so the sky stays opaque until height 395 and clears at 650;
        ' height 500, for example, gives green 0, blue 200, alpha 150, letting the stars show
        ' through.
        Globals.SpriteBatch.Draw(Textures.Null, New Rectangle(0, 0, 1280, 720), New Color(0, (400 - height), (700 - height), (650 - height)))

        If takenoff Then
            Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(627, 620, 26, 78), New Rectangle(207, 96, 13, 39), Color.White)
            If aminate > 4 Then
                Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(627, 620, 26, 78), New Rectangle(207, 135, 13, 39), Color.White)
            End If
        Else
            Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(629, 620, (11 * 2), 60), New Rectangle(208, 96, 11, 30), Color.White)
        End If

        For c = 0 To ground.Length - 1
            ' Ground is 4-pixel columns, each raised or lowered by ground(c), pushed down by
            ' height while the ship stays at y 620.
            Globals.SpriteBatch.Draw(Textures.Null, New Rectangle(c * 4, 680 + height + ground(c), 4, 200), Color.Lime)
        Next
        Globals.SpriteBatch.Draw(Textures.Null, New Rectangle(620, 680 + height, 66, 10), Color.Gray)

        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(651, 620 + height, 26, 60), New Rectangle(189, 96, 13, 29), Color.White)

        ' The sun sinks only height/100 pixels, about 10 over the whole climb, so it reads as far
        ' away.
        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(100, 20 + (height / 100), 60, 60), New Rectangle(32, 30, 31, 31), Color.Yellow)

        Globals.SpriteBatch.End()
    End Sub
End Class
