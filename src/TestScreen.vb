' Test screen that draws a fixed red string at TextPos and shuts itself down after about five
' seconds. TextPos is never assigned, so it stays at the top-left origin.
Imports Microsoft.Xna.Framework
Imports Microsoft.Xna.Framework.Graphics

Public Class TestScreen
    Inherits BaseScreen
    Private TestText As String = "Hello, this is a test of draw order values!", TextPos As Vector2
    Private IsAlive As Boolean = True
    Private LifeSpan As Double
    Public Overrides Sub Update()
        ' Elapsed milliseconds accumulate until they reach 5000, and the next Update clears
        ' IsAlive and sets ShutDown.
        If LifeSpan < 5000 Then
            LifeSpan += GameTime.ElapsedGameTime.TotalMilliseconds
        Else
            IsAlive = False
        End If
        If IsAlive = False Then State = ScreenState.ShutDown
    End Sub
    Public Overrides Sub Draw()
        SpriteBatch.Begin(SpriteSortMode.BackToFront, BlendState.AlphaBlend, SamplerState.PointClamp, DepthStencilState.Default, RasterizerState.CullNone)
        SpriteBatch.DrawString(Fonts.Georgia_16, TestText, TextPos, Color.Red)

        SpriteBatch.End()
    End Sub
End Class
