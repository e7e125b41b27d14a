' Hyperspace travel screen between the two stars given by the shared Route. Update accelerates a
' scroll offset that slides the departure star off to the left and brings the arrival star in from
' far right, while streaking star rectangles scroll past; Draw renders them around a fixed ship in
' the centre. On arrival, on Enter, or when both Route values match, it opens SunSS if
' PCInfo.StarName is "Sun" and StarModule otherwise, unloads itself and stores Route.Y as the
' current star.
Imports System
Imports Microsoft.Xna.Framework
Imports Microsoft.Xna.Framework.Audio
Imports Microsoft.Xna.Framework.Content
Imports Microsoft.Xna.Framework.GamerServices
Imports Microsoft.Xna.Framework.Graphics
Imports Microsoft.Xna.Framework.Input
Imports Microsoft.Xna.Framework.Net
Imports Microsoft.Xna.Framework.Storage

Public Class HyperDrive
    Inherits BaseScreen
    Dim AniTime As Double
    ''' <summary>
    ''' X is the origin star index and Y the destination index, both into Stars.Locations.
    ''' </summary>
    Public Shared Route As Point
    Private offset As Integer
    Private sped As Integer
    Private sters As Rectangle()
    ''' <summary>
    ''' X is the glow intensity and Y the direction flag: 1 means falling, 0 rising.
    ''' </summary>
    Dim brightness As Point

    Public Sub New()
        Name = "HyperDrive"
        sters = NewSters(200)
    End Sub

    Public Overrides Sub HandleInput()
        If Input.KeyPressed(Microsoft.Xna.Framework.Input.Keys.Enter) Then
            Select Case PCInfo.StarName
                Case "Sun"
                    ScreenManager.AddScreen(New SunSS)
                    ScreenManager.UnloadScreen("HyperDrive")
                Case Else
                    ScreenManager.AddScreen(New StarModule)
                    ScreenManager.UnloadScreen("HyperDrive")
            End Select
            PCInfo.CurrentStarNo = Route.Y
        End If
    End Sub

    Public Overrides Sub Update()
        ' Same origin and destination: hand over at once without animating.
        If Route.X = Route.Y Then
            Select Case PCInfo.StarName
                Case "Sun"
                    ScreenManager.AddScreen(New SunSS)
                    ScreenManager.UnloadScreen("HyperDrive")
                Case Else
                    ScreenManager.AddScreen(New StarModule)
                    ScreenManager.UnloadScreen("HyperDrive")
            End Select
            PCInfo.CurrentStarNo = Route.Y
        End If

        AniTime += Globals.GameTime.ElapsedGameTime.TotalMilliseconds
        If AniTime > 10 Then
            AniTime = 0
            ' Starting from 0, the glow first climbs to 255, then bounces between 220 and 255 one
            ' unit per step.
            If brightness.Y = 1 Then
                brightness.X -= 1
            Else
                brightness.X += 1
            End If
            If brightness.X >= 255 Then
                brightness.Y = 1
            ElseIf brightness.X <= 220 Then
                brightness.Y = 0
            End If

            ' Accelerate by 1 per step up to 20 until offset passes -7500, then brake by 1 per
            ' step. Traced: 20 steps reach speed 20 at offset -190, 366 more reach -7510, and
            ' braking subtracts 20+19+...+1 = 210, stopping at -7720, so the destination star
            ' drawn at offset+8200 rests at x 480, near where the origin star began at 500.
            If offset > (-7500) Then
                offset -= sped
                sped += 1
                If sped > 20 Then sped = 20
            Else
                offset -= sped
                sped -= 1
                If sped < 1 Then
                    sped = 0
                    ' On this path offset is at most -7500, so the hand-over happens as soon as
                    ' the ship stops.
                    If offset < 7600 Then
                        Select Case PCInfo.StarName
                            Case "Sun"
                                ScreenManager.AddScreen(New SunSS)
                                ScreenManager.UnloadScreen("HyperDrive")
                            Case Else
                                ScreenManager.AddScreen(New StarModule)
                                ScreenManager.UnloadScreen("HyperDrive")
                        End Select
                        PCInfo.CurrentStarNo = Route.Y
                    End If
                End If
            End If

            For c = 0 To sters.Length - 1
                ' Stars stretch into streaks one pixel longer than the speed and move left by it,
                ' wrapping to a random x from GetRandom(1281, 1300), just off the right side.
                sters(c).Width = sped + 1
                sters(c).X -= sped
                If sters(c).X < 0 Then sters(c).X = Randomz.GetRandom(1281, 1300)
            Next
        End If
    End Sub

    Public Overrides Sub Draw()
        Globals.SpriteBatch.Begin(SpriteSortMode.Immediate, BlendState.AlphaBlend, SamplerState.PointClamp, DepthStencilState.Default, RasterizerState.CullNone)

        For c = 0 To sters.Length - 1
            Globals.SpriteBatch.Draw(Textures.Null, sters(c), Color.White)
        Next
        ' Origin star, tinted by its Locations colour, starts at x 500 and scrolls left with
        ' offset.
        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(offset + 500, ((Globals.GameSize.Y / 2) - 155), 310, 310), New Rectangle(129, 333, 62, 62), Stars.Locations(Route.X).colour)
        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(offset + 8200, ((Globals.GameSize.Y / 2) - 155), 310, 310), New Rectangle(129, 333, 62, 62), Stars.Locations(Route.Y).colour)
        ' Glow over the destination star; with zero alpha under XNA's premultiplied AlphaBlend it
        ' adds its brightness to what lies beneath, so it pulses with brightness.X.
        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle((offset + 8200), ((Globals.GameSize.Y / 2) - 155), 310, 310), New Rectangle(192, 333, 62, 62), New Color(brightness.X, brightness.X, brightness.X, 0))
        ' Ship stays centred, drawn at twice its 22x18 source size.
        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle((Globals.GameSize.X / 2) - 22, ((Globals.GameSize.Y / 2) - 18), 44, 36), New Rectangle(197, 313, 22, 18), Color.White)


        Globals.SpriteBatch.End()
    End Sub

End Class
