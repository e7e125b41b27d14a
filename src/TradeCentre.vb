' Shows a trade-centre dialogue screen: a bottom panel with an alien portrait on the left and that
' alien's sales pitch beside it, both chosen by the shared alien index. Update gathers elapsed
' time, and on each tick (whose length is held in change) it picks a portrait frame and steps the
' words countdown that turns the speaking flag on and off. Draw renders that frame and the speech
' text. Enter reloads the pitch and arms a new talk, while Escape adds TC_Main and unloads this
' screen by name.
Imports System.Math
Imports Microsoft.Xna.Framework.Input
Imports Microsoft.Xna.Framework.Graphics
Imports Microsoft.Xna.Framework
Imports System.Threading.Timer
Imports System
Imports Microsoft.VisualBasic

Public Class TradeCentre
    Inherits BaseScreen
    Public Sub New()
        Name = "TradeCentre"
        State = ScreenState.Active
        ' The pitch is read once here from the current alien. Changing alien later shows no new
        ' text until Enter calls PickSpeech again.
        PickSpeech()
    End Sub
    Public Overrides Sub HandleInput()
        If Input.KeyPressed(Keys.Enter) Then
            PickSpeech()
            ' spek is only consumed when the words countdown next reaches -1 in Update, so
            ' pressing Enter mid-speech does not restart the count until the current one runs out.
            spek = True
        End If
        If Input.KeyPressed(Keys.Escape) Then
            ScreenManager.AddScreen(New TC_Main)
            TC_Main.entering = -5
            ' Unloading goes by the Name set in the constructor, so that string must stay
            ' "TradeCentre" for Escape to remove this screen.
            ScreenManager.UnloadScreen("TradeCentre")
        End If
    End Sub
    ''' <summary>
    ''' An alien value outside 0 to 3 matches no case, so speech keeps its previous text, which on a
    ''' fresh screen is the default set on the field.
    ''' </summary>
    Public Sub PickSpeech()
        Select Case alien

            Case 0
                speech = Djelv_Speech.Sellin

            Case 1
                speech = Ourti_Speech.Sellin

            Case 2
                speech = Blob_Speech.Sellin

            Case 3
                speech = "***WARNING: TRANSLATOR FAILURE***"
        End Select
    End Sub

    ''' <summary>
    ''' Milliseconds gathered since the last tick; compared against change in Update.
    ''' </summary>
    Private AniTime As Double = 0
    ''' <summary>
    ''' Length of the current tick in milliseconds; alien 1 never reassigns it, so it keeps its
    ''' starting 100.
    ''' </summary>
    Private change As Integer = 100
    ''' <summary>
    ''' Frame index that Draw turns into a sprite column; only 0 to 4 have a matching case there, so
    ''' any other value draws no sprite.
    ''' </summary>
    Private amination As Integer = 0
    ''' <summary>
    ''' Countdown of ticks left in the current speech, with -1 meaning idle. It starts at 0, so the
    ''' first tick drops it to -1, and the second tick starts the opening speech because spek starts
    ''' True.
    ''' </summary>
    Private words As Integer = 0
    Private speech As String = "There's a glitch in the matrix."
    Private speaking As Boolean = True
    Private spek As Boolean = True
    Public Overrides Sub Update()
        AniTime += Globals.GameTime.ElapsedGameTime.TotalMilliseconds
        ' The strict comparison and the reset to 0 discard any overshoot, so a tick lasts at least
        ' change milliseconds.
        If AniTime > change Then
            AniTime = 0
            ' The frame is chosen from speaking as it stood before this tick's countdown step
            ' below, so a newly started speech shows talking frames only from the following tick.
            Select Case alien
                Case 0 'djelv
                    If speaking Then
                        amination = Randomz.GetRandom(2, 5)
                        change = Randomz.GetRandom(100, 250)
                    Else
                        ' While Djelv is idle, frame 0 holds for 100 to 200 ms and any other frame
                        ' holds for one to two seconds.
                        amination = Randomz.GetRandom(0, 2)
                        If amination = 0 Then
                            change = Randomz.GetRandom(100, 200)
                        Else

                            change = Randomz.GetRandom(1000, 2000)
                        End If
                    End If

                Case 1 'ourti
                    amination = 3
                Case 2 'blob
                    If speaking Then
                        amination = Randomz.GetRandom(0, 5)
                        change = Randomz.GetRandom(100, 250)
                    Else
                        amination = 0
                    End If

                Case 3 'null
                    amination = Randomz.GetRandom(0, 5)
                    change = Randomz.GetRandom(500, 2500)

            End Select
            ' For a 30-character speech, words is set to 30 and then falls by one per tick,
            ' reaching -1 on the 31st tick. The tick after that sees -1 and either starts again
            ' (if Enter armed spek) or clears speaking.
            If words = -1 Then
                If spek Then
                    words = speech.Length
                    speaking = True
                    spek = False
                Else
                    speaking = False
                End If
            Else

                words -= 1
            End If

        End If
    End Sub
    ''' <summary>
    ''' Shared across instances and read by the constructor, PickSpeech, Update and Draw; it must be
    ''' set before the screen is built for the pitch to match. The default 3 selects the
    ''' translator-failure case.
    ''' </summary>
    Public Shared alien As Int32 = 3

    Public Overrides Sub Draw()
        ' PointClamp keeps the 7x9-pixel sprite frames hard-edged when they are stretched into the
        ' 105x145 portrait slot, which is 15 times as wide and about 16 times as tall.
        Globals.SpriteBatch.Begin(SpriteSortMode.Immediate, BlendState.AlphaBlend, SamplerState.PointClamp, DepthStencilState.Default, RasterizerState.CullNone)
        Globals.SpriteBatch.Draw(Textures.Null, New Rectangle(0, 0, 1280, 720), Color.WhiteSmoke)
        Globals.SpriteBatch.Draw(Textures.Null, New Rectangle(0, 500, 1280, 220), Color.LightGray)
        Globals.SpriteBatch.Draw(Textures.Null, New Rectangle(125, 510, 1145, 200), Color.White)
        ' The whole speech is drawn on every frame; the words counter only drives the speaking
        ' flag, not how much of the text shows.
        Globals.SpriteBatch.DrawString(Fonts.OCRAEXT, speech, New Vector2(130, 515), Color.Black)
        'Start text
        Select Case alien
            Case 0 'Djelv
                ' The portrait slot is filled with a per-alien colour first, and the sprite frame
                ' is then drawn over the same rectangle.
                Globals.SpriteBatch.Draw(Textures.Null, New Rectangle(10, 510, 105, 145), Color.Black)
                Globals.SpriteBatch.DrawString(Fonts.OCRAEXT, "Djelv", New Vector2(30, 660), Color.Black)
                ' Frames sit side by side in the sheet 8 pixels apart starting at x 253, so frame
                ' n comes from x = 253 + 8n, e.g. frame 3 from x 277. Each alien uses its own row:
                ' y 45, 75, 85 or 95.
                Select Case amination
                    Case 0
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(10, 510, 105, 145), New Rectangle(253, 45, 7, 9), Color.White)
                    Case 1
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(10, 510, 105, 145), New Rectangle(261, 45, 7, 9), Color.White)
                    Case 2
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(10, 510, 105, 145), New Rectangle(269, 45, 7, 9), Color.White)
                    Case 3
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(10, 510, 105, 145), New Rectangle(277, 45, 7, 9), Color.White)
                    Case 4
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(10, 510, 105, 145), New Rectangle(285, 45, 7, 9), Color.White)
                End Select
            Case 1 'Ourti

                Globals.SpriteBatch.Draw(Textures.Null, New Rectangle(10, 510, 105, 145), Color.CornflowerBlue)
                Globals.SpriteBatch.DrawString(Fonts.OCRAEXT, "Ourti", New Vector2(30, 660), Color.Black)
                Select Case amination
                    Case 0
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(10, 510, 105, 145), New Rectangle(253, 75, 7, 9), Color.White)
                    Case 1
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(10, 510, 105, 145), New Rectangle(261, 75, 7, 9), Color.White)
                    Case 2
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(10, 510, 105, 145), New Rectangle(269, 75, 7, 9), Color.White)
                    Case 3
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(10, 510, 105, 145), New Rectangle(277, 75, 7, 9), Color.White)
                    Case 4
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(10, 510, 105, 145), New Rectangle(285, 75, 7, 9), Color.White)
                End Select

            Case 2 'Blob
                Globals.SpriteBatch.Draw(Textures.Null, New Rectangle(10, 510, 105, 145), Color.LightSeaGreen)
                Globals.SpriteBatch.DrawString(Fonts.OCRAEXT, "Blob", New Vector2(35, 660), Color.Black)
                Select Case amination
                    Case 0
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(10, 510, 105, 145), New Rectangle(253, 85, 7, 9), Color.White)
                    Case 1
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(10, 510, 105, 145), New Rectangle(261, 85, 7, 9), Color.White)
                    Case 2
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(10, 510, 105, 145), New Rectangle(269, 85, 7, 9), Color.White)
                    Case 3
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(10, 510, 105, 145), New Rectangle(277, 85, 7, 9), Color.White)
                    Case 4
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(10, 510, 105, 145), New Rectangle(285, 85, 7, 9), Color.White)
                End Select

            Case 3 'NULL
                Globals.SpriteBatch.Draw(Textures.Null, New Rectangle(10, 510, 105, 145), Color.White)
                Globals.SpriteBatch.DrawString(Fonts.OCRAEXT, "????", New Vector2(35, 660), Color.Black)
                Select Case amination
                    Case 0
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(10, 510, 105, 145), New Rectangle(253, 95, 7, 9), Color.White)
                    Case 1
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(10, 510, 105, 145), New Rectangle(261, 95, 7, 9), Color.White)
                    Case 2
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(10, 510, 105, 145), New Rectangle(269, 95, 7, 9), Color.White)
                    Case 3
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(10, 510, 105, 145), New Rectangle(277, 95, 7, 9), Color.White)
                    Case 4
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(10, 510, 105, 145), New Rectangle(285, 95, 7, 9), Color.White)
                End Select


        End Select
        'End Text

        Globals.SpriteBatch.End()
    End Sub
End Class
Public Class Trading

End Class
