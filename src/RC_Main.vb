' Runs a side-view screen where a figure walks along a floor line, chooses one of five door zones
' and sees a headline strip. The constructor grows the shared player rectangle from
' TC_Main.Standing to floor size, and HandleInput moves it only while its Y is 460. HandleInput
' sets walking and the shared entering value. Draw reads both, and uses the absolute value of
' entering to choose which door gets an opening panel. player, entering, openness, ScrollText and
' ScrollColour are Shared, so all instances share the same values.
Imports System
Imports Microsoft.Xna.Framework
Imports Microsoft.Xna.Framework.Audio
Imports Microsoft.Xna.Framework.Content
Imports Microsoft.Xna.Framework.Graphics
Imports Microsoft.Xna.Framework.GamerServices
Imports Microsoft.Xna.Framework.Input
Imports Microsoft.Xna.Framework.Media

Public Class RC_Main
    Inherits BaseScreen

    Dim AniTime As Double = 0
    ''' <summary>
    ''' Integer used as a flag: assigning True stores -1 and False stores 0, and Draw's If treats
    ''' any nonzero value as true.
    ''' </summary>
    Dim walking As Integer = 0
    ''' <summary>
    ''' 0 means no door chosen; 1 to 5 name a zone from left to right; a negative value is the same
    ''' door after S or Down flips the sign.
    ''' </summary>
    Public Shared entering As Integer
    ''' <summary>
    ''' 1290 is 10 pixels past the right edge of the 1280-wide backdrop, so the text starts off
    ''' screen.
    ''' </summary>
    Dim Scroll As Integer = 1290 ' Store the current scroller location
    Public Shared ScrollText As String

    Dim amination As Integer = 0
    Public Shared openness As Integer
    ' The figure starts standing as in TC_Main, so it fits the 150-wide door zones.
    Public Shared player As Rectangle = TC_Main.Standing

    Public Shared ScrollColour As Color
    Sub New()
        Me.Name = "RC_Main"
        Me.State = ScreenState.Active

        ' Player is Shared and starts as TC_Main.Standing, so 10 passes give Y 460, Width 44 and
        ' Height 116, as each Integer add of 2.2 rounds to 2.
        Do
            player.Y += 2
            player.Width += 1
            player.Height += 2.2
        Loop Until player.Y = 460
        ' Draw writes the headline every frame, so it must not be Nothing.
        ScrollText = News_Generic.TradeCentre()
        ScrollColour = Color.Yellow
    End Sub

    Public Overrides Sub HandleInput()

        If (Input.KeyPressed(Keys.D) Or Input.KeyPressed(Keys.Right)) And player.X < 1260 And player.Y = 460 Then
            ' With Width 44 each press moves 2 + (44 - 40) / 2 = 4 pixels; the Y = 460 check
            ' blocks walking off the floor line.
            player.X += 2 + ((player.Width - 40) / 2)
            walking = True
        End If


        If (Input.KeyPressed(Keys.A) Or Input.KeyPressed(Keys.Left)) And player.X > 0 And player.Y = 460 Then
            player.X -= 2 + ((player.Width - 40) / 2)
            walking = True
        End If

        'entering door checks--------------------------------------------------------------
        If (Input.KeyPressed(Keys.W) Or Input.KeyPressed(Keys.Up)) And player.Y > TC_Main.Standing.Y And entering = 0 Then ' See if we should start moving the player
            ' Zones are 150 wide every 200 pixels from 140, matching the doors drawn at 50 + doorShift.
            If player.X > 140 And (player.X + player.Width) < 290 Then
                entering = 1
            ElseIf player.X > 340 And (player.X + player.Width) < 490 Then
                entering = 2
            ElseIf player.X > 540 And (player.X + player.Width) < 690 Then
                entering = 3
            ElseIf player.X > 740 And (player.X + player.Width) < 890 Then
                entering = 4
            ElseIf player.X > 940 And (player.X + player.Width) < 1090 Then
                entering = 5
            End If
        End If

        ' Y must be under 437, above the 460 floor line, so this acts only once the figure has
        ' left the floor. Each press flips the sign, and 0 stays 0.
        If (Input.KeyPressed(Keys.S) Or Input.KeyPressed(Keys.Down)) And player.Y < 437 Then
            entering *= -1
        End If

        ' Walking is cleared only when no horizontal key is pressed, so holding either one keeps
        ' the walk frames.
        If Not (Input.KeyPressed(Keys.A) Or Input.KeyPressed(Keys.Left)) And Not (Input.KeyPressed(Keys.D) Or Input.KeyPressed(Keys.Right)) Then
            walking = False
        End If
    End Sub

    Public Overrides Sub Draw()
        ' Immediate mode draws in call order, so later items cover earlier ones. PointClamp keeps
        ' the scaled-up sprite pixels as hard blocks.
        Globals.SpriteBatch.Begin(SpriteSortMode.Immediate, BlendState.AlphaBlend, SamplerState.PointClamp, DepthStencilState.Default, RasterizerState.CullNone)
        ' The floor band from Y 520 down and the wall band above meet at 520, where the door
        ' bottoms sit (370 + 150).
        Globals.SpriteBatch.Draw(Textures.Null, New Rectangle(0, 520, 1280, 200), New Color(187, 187, 187))
        Globals.SpriteBatch.Draw(Textures.Null, New Rectangle(0, 0, 1280, 520), New Color(211, 211, 211))

        Dim doorShift As Integer = 90
        ' Each door scales a 15 by 15 source tenfold to 150 by 150, at X 140, 340, 740 and 940.
        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(50 + doorShift, 370, 150, 150), New Rectangle(281, 16, 15, 15), Color.White)
        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(250 + doorShift, 370, 150, 150), New Rectangle(281, 16, 15, 15), Color.White)
        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(650 + doorShift, 370, 150, 150), New Rectangle(281, 16, 15, 15), Color.White)
        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(850 + doorShift, 370, 150, 150), New Rectangle(281, 16, 15, 15), Color.White)

        ' Abs lets a negative entering still open the same door.
        Select Case Math.Abs(entering) 'abs is a whole thing - even i don't know
            Case 1
                ' The panel is centred on the door's middle: for openness 40 at door 1, X = 50 +
                ' (75 - 20) + 90 = 195, so it spans 195 to 235 around 215.
                Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(50 + (75 - (openness / 2)) + doorShift, 370, openness, 150), New Rectangle(297, 16, 3, 15), Color.White)
            Case 2
                Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(250 + (75 - (openness / 2)) + doorShift, 370, openness, 150), New Rectangle(297, 16, 3, 15), Color.White)
            Case 4
                Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(650 + (75 - (openness / 2)) + doorShift, 370, openness, 150), New Rectangle(297, 16, 3, 15), Color.White)

            Case 5
                Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(850 + (75 - (openness / 2)) + doorShift, 370, openness, 150), New Rectangle(297, 16, 3, 15), Color.White)
        End Select

        ' Each sign is 70 wide and sits 40 pixels in from its door's left edge, since (150 - 70) /
        ' 2 = 40 centres it.
        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(90 + doorShift, 300, 70, 60), New Rectangle(301, 32, 7, 6), Color.White)
        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(290 + doorShift, 300, 70, 60), New Rectangle(293, 32, 7, 6), Color.White)
        ' This sign scales a 14 by 14 source fivefold, so it is 70 high and ends at 363, beside
        ' the others' 360.
        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(690 + doorShift, 293, 70, 70), New Rectangle(329, 0, 14, 14), Color.White)
        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(890 + doorShift, 300, 70, 60), New Rectangle(309, 32, 7, 6), Color.White)

        If walking Then
            ' The frames alternate every 10 counts of amination over a 20-count cycle. The 11 by
            ' 29 sources scale fourfold to the 44 by 116 player.
            If amination Mod 20 < 10 Then
                Globals.SpriteBatch.Draw(Textures.SS, player, New Rectangle(302, 85, 11, 29), Color.White)
            Else
                Globals.SpriteBatch.Draw(Textures.SS, player, New Rectangle(314, 85, 11, 29), Color.White)
            End If
        Else
            Globals.SpriteBatch.Draw(Textures.SS, player, New Rectangle(364, 55, 11, 29), Color.White)
        End If

        'backboard for scroller
        Globals.SpriteBatch.Draw(Textures.Null, New Rectangle(0, 205, 1280, 25), Color.Black)
            ' The text is drawn after the backboard so it lies on top. Its top at Y 200 is 5
            ' pixels above the board.
            Globals.SpriteBatch.DrawString(Fonts.Quartz, ScrollText, New Vector2(Scroll, 200), ScrollColour)


        Globals.SpriteBatch.End()
    End Sub

End Class
