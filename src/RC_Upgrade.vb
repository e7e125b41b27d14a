' An upgrade screen with the same push-based selection as the store: Up and Down step push by the
' 31 px row pitch, and Escape returns to TC_Main with entering set to -1. The constructor adds no
' entries. With an empty list the down limit is 31 * -(0 - 1) = 31, which push never exceeds, so
' push stays 0. Update advances rotation, which Draw uses to turn a sprite on the blue right half.
Imports Microsoft.Xna.Framework
Imports Microsoft.Xna.Framework.Audio
Imports Microsoft.Xna.Framework.Content
Imports Microsoft.Xna.Framework.GamerServices
Imports Microsoft.Xna.Framework.Graphics
Imports Microsoft.Xna.Framework.Input
Imports Microsoft.Xna.Framework.Media

Imports System.Collections.Generic
Imports System.Math

Public Class RC_Upgrade
    Inherits BaseScreen

    Private AniTime As Double = 0
    Private Entries As New List(Of MenuEntry)
    Private entering As Integer = 0
    Public Sub New()
        Name = "RC_Upgrade"
        MyBase.State = ScreenState.Active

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

    Dim push As Integer = 0
    Public Overrides Sub HandleInput()

        If Input.KeyPressed(Keys.D) Or Input.KeyPressed(Keys.Right) Then

        End If
        If Input.KeyPressed(Keys.A) Or Input.KeyPressed(Keys.Left) Then

        End If
        If (Input.KeyPressed(Keys.W) Or Input.KeyPressed(Keys.Up)) And push < 0 Then push += 31
        If (Input.KeyPressed(Keys.S) Or Input.KeyPressed(Keys.Down)) And push > 31 * -(Entries.Count - 1) Then push -= 31
        If Input.KeyPressed(Keys.Escape) Then
            ScreenManager.AddScreen(New TC_Main)
            TC_Main.entering = -1
            ScreenManager.UnloadScreen("RC_Upgrade")
        End If
    End Sub
    Dim rotation As Single = 0
    Public Overrides Sub Update()
        AniTime += Globals.GameTime.ElapsedGameTime.TotalMilliseconds
        If AniTime > 2 Then
            AniTime = 0
            ' This uses the same 2 ms gate as the store but adds 0.01 per step, so it turns at 40%
            ' of the store's rate per update.
            rotation += 0.01
        End If
    End Sub
    Public Overrides Sub Draw()
        SpriteBatch.Begin(SpriteSortMode.Immediate, BlendState.AlphaBlend, SamplerState.PointClamp, DepthStencilState.Default, RasterizerState.CullNone)
        SpriteBatch.Draw(Textures.Null, New Rectangle(0, 0, 640, 720), New Color(150, 150, 150))
        SpriteBatch.Draw(Textures.Null, New Rectangle(640, 0, 640, 720), New Color(57, 70, 191))

        For I = 0 To Entries.Count - 1
            ' Here the rows scroll with push instead of the highlight moving. The selected row is
            ' the one whose top lands at y = 0, which the check below tests.
            SpriteBatch.Draw(Textures.Null, New Rectangle(0, I * 31 + push, 640, 30), Color.White)
            If I * 31 + push = 0 Then
                SpriteBatch.Draw(Textures.Null, New Rectangle(0, I * 31 + push, 640, 30), New Color(0, 0, 255, 50))
            End If

            SpriteBatch.DrawString(Fonts.Arial_16, Entries(I).Text, New Vector2(0, I * 31 + push), Color.Black)
        Next

        ' These grey panels are drawn after the list, so any row that scrolls to y 520 or lower is
        ' hidden under them.
        SpriteBatch.Draw(Textures.Null, New Rectangle(0, 520, 640, 300), New Color(221, 221, 221))
        SpriteBatch.Draw(Textures.Null, New Rectangle(640, 520, 640, 300), New Color(221, 221, 221))

        ' The 21 x 18 source cell is drawn ten times larger at (960, 260) and turned about its own
        ' centre (10.5, 9).
        SpriteBatch.Draw(Textures.SS, New Rectangle(960, 260, 210, 180), New Rectangle(198, 275, 21, 18), Color.White, rotation, New Vector2(10.5, 9), 0, 0)

        SpriteBatch.Draw(Textures.Null, New Rectangle(0, 520, 1280, 1), Color.Black)
        SpriteBatch.Draw(Textures.Null, New Rectangle(640, 0, 1, 720), Color.Black)
        SpriteBatch.End()
    End Sub
End Class
