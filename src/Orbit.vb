' Shows the orbit view: a flickering starfield, a large sprite of the selected body, and a ship
' marker that circles it. Update moves the marker one angle step at a time and makes sure the
' orbit menu screen exists. Draw renders everything in one SpriteBatch pass, and later draws land
' on top of earlier ones. Which body is drawn depends on the shared Body index and
' PCInfo.StarName. The "Sun" system uses fixed sprite-sheet cells for each index, and other
' systems look the body up in DataBase.CB_StarModule.
Imports System
Imports Microsoft.Xna.Framework
Imports Microsoft.Xna.Framework.Audio
Imports Microsoft.Xna.Framework.Graphics
Imports Microsoft.Xna.Framework.Input

Public Class Orbit : Inherits BaseScreen

    ''' <summary>
    ''' Milliseconds gathered since the last orbit step; Update sets it back to 0 once it passes 2.
    ''' </summary>
    Private AniTime As Double
    ''' <summary>
    ''' Marker angle in whole degrees, kept in 0..359 by the Mod in Update.
    ''' </summary>
    Private degrees As Long
    ''' <summary>
    ''' The same angle in radians, as Math.Cos and Math.Sin need.
    ''' </summary>
    Private rota As Single
    ''' <summary>
    ''' Degrees added per step; set to 1 in the constructor and not changed elsewhere in this class.
    ''' </summary>
    Private speed As Integer
    ''' <summary>
    ''' Top-left of the 36x40 ship marker, placed so the marker's centre lies on the orbit circle.
    ''' </summary>
    Private playerpos As Point
    ''' <summary>
    ''' Top-left of the 200x200 box the body is drawn in; its centre, pos + (100,100), is the centre
    ''' of the orbit.
    ''' </summary>
    Private pos As Point
    ''' <summary>
    ''' Star rectangles, each filled by stretching a single texel of Textures.Null to its size.
    ''' </summary>
    Private sters() As Rectangle

    ''' <summary>
    ''' Index of the body to show, 0 by default. It is Shared, so it is set from outside this
    ''' instance and keeps its value across Orbit instances.
    ''' </summary>
    Public Shared Body As Integer = 0

    Public Sub New()
        Name = "Orbit"
        State = ScreenState.Active
        sters = NewSters(300)
        pos = New Point(540, 260)
        ' Starts the marker where Update would put it at 0 degrees: X = 540+100+200-18 = 822, Y =
        ' 260+100+0-20 = 340, so the first step does not jump.
        playerpos = New Point(pos.X + 282, pos.Y + 80)
        speed = 1
    End Sub

    ''' <summary>
    ''' Brings up the orbit menu on the first Update, so it is added, and drawn, after this screen.
    ''' The ship marker goes round the body one step per tick, 200 px from its centre.
    ''' </summary>
    Public Overrides Sub Update()
        ' This check runs on every Update, so the menu is added once, and added again if no screen
        ' named "Omenu" exists while this screen updates.
        If Not ScreenManager.Screens.Exists(Function(s) s.Name = "Omenu") Then ScreenManager.AddScreen(New Orbit_Menu)
        AniTime += Globals.GameTime.ElapsedGameTime.TotalMilliseconds
        ' Steps are tied to Update calls more than to time. AniTime is reset to 0 rather than
        ' reduced by 2, so any frame longer than 2 ms gives exactly one step and the rest of the
        ' time is dropped.
        If AniTime > 2 Then
            AniTime = 0
            degrees = (degrees + speed) Mod 360
            rota = degrees * Math.PI / 180
            ' Orbit centre plus a 200 px radius vector, minus half the marker size (18, 20) so the
            ' marker is centred on the circle. At 90 degrees: X = 540+100+0-18 = 622, Y =
            ' 260+100+200-20 = 540. The Double results are narrowed to Integer by rounding.
            playerpos = New Point(pos.X + 100 + Math.Cos(rota) * 200 - 18, pos.Y + 100 + Math.Sin(rota) * 200 - 20)
        End If
    End Sub

    Public Overrides Sub Draw()

        ' Immediate mode draws each sprite as it is submitted, so stars, then body layers, then
        ' the marker stack in call order. PointClamp keeps the small sheet cells sharp when they
        ' are scaled up about 6.5 times.
        Globals.SpriteBatch.Begin(SpriteSortMode.Immediate, _
                            BlendState.AlphaBlend, _
                            SamplerState.PointClamp, _
                            DepthStencilState.Default, _
                            RasterizerState.CullNone)

        For i As Integer = 0 To sters.Length - 1
            ' Each star is tested on its own every frame. Only when GetRandom returns 0 or less is
            ' the star dimmed to DarkGray for that frame, which gives a sparse twinkle.
            If Randomz.GetRandom(0, 1000) > 0 Then
                Globals.SpriteBatch.Draw(Textures.Null, sters(i), New Rectangle(0, 0, 1, 1), Color.White)
            Else
                Globals.SpriteBatch.Draw(Textures.Null, sters(i), New Rectangle(0, 0, 1, 1), Color.DarkGray)
            End If
        Next

        ' The "Sun" system maps Body indices straight to sheet cells. Any other star name goes
        ' through the CB_StarModule records.
        Select Case PCInfo.StarName
            Case "Sun"
                Select Case Body
                    Case 1
                        ' Sheet cells here are 31x31, stretched to fill the 200x200 box.
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, 200, 200), New Rectangle(64, 30, 31, 31), Color.White)
                    Case 2
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, 200, 200), New Rectangle(95, 30, 31, 31), Color.White)
                    Case 3
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, 200, 200), New Rectangle(1, 61, 31, 31), Color.White)
                    Case 4
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, 200, 200), New Rectangle(32, 61, 31, 31), Color.White)
                    Case 5
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, 200, 200), New Rectangle(64, 61, 31, 31), Color.White)
                    Case 6
                        ' This cell is wider, 59x31. At the same scale, 59*200/31 is about 380.6,
                        ' so it is drawn 381 wide. It is shifted left by (381-200)/2 = 90.5, which
                        ' rounds to X = 450, to stay centred on the box.
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X - 90.5, pos.Y, 381, 200), New Rectangle(158, 195, 59, 31), Color.White)
                    Case 7
                        ' This cell is 31x35. 35*200/31 is about 226, so it is drawn 226 tall and
                        ' moved up 13 px, half of the extra 26, to stay centred.
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y - 13, 200, 226), New Rectangle(148, 296, 31, 35), Color.White)
                    Case 8
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, 200, 200), New Rectangle(32, 92, 31, 31), Color.White)
                    Case 9
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, 200, 200), New Rectangle(95, 216, 31, 31), Color.White)
                    Case 10
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, 200, 200), New Rectangle(95, 92, 31, 31), Color.White)
                    Case Else
                        ' Fallback for any index without its own cell, including the default Body
                        ' of 0. A 20x24 cell is drawn at 150x180, the same 1.2 aspect, and inset
                        ' by (200-150)/2 = 25 and (200-180)/2 = 10 to centre it. It is tinted by
                        ' the CB_SunSS entry's colour.
                        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X + 25, pos.Y + 10, 150, 180), New Rectangle(31, 2, 20, 24), DataBase.CB_SunSS(Body).Colour)
                End Select

            Case Else
                ' Only indices up to the satts value of record 0 get specific art. Larger indices
                ' fall through to the generic tinted sprite at the end.
                If Body <= DataBase.CB_StarModule(0).satts Then
                    ' Records flagged manual pick a fixed sheet cell by body name. Unknown names
                    ' get the generic tinted sprite.
                    If DataBase.CB_StarModule(Body).manual Then
                        Select Case DataBase.CB_StarModule(Body).Name
                            Case "Ekzerra"
                                Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, 200, 200), New Rectangle(32, 247, 31, 31), Color.White)
                            Case "Moho"
                                Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, 200, 200), New Rectangle(95, 123, 31, 31), Color.White)
                            Case "Eve"
                                Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, 200, 200), New Rectangle(1, 154, 31, 31), Color.White)
                            Case "Gilly"
                                ' Gilly, Minmas and Bop share this small cell, and Ike's cell is
                                ' also tinted. Their look comes from the record's Colour rather
                                ' than from the artwork.
                                Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, 200, 200), New Rectangle(3, 8, 21, 18), DataBase.CB_StarModule(Body).Colour)
                            Case "Kerbin"
                                Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, 200, 200), New Rectangle(32, 154, 31, 31), Color.White)
                            Case "Mun"
                                Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, 200, 200), New Rectangle(64, 154, 31, 31), Color.White)
                            Case "Minmas"
                                Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, 200, 200), New Rectangle(3, 8, 21, 18), DataBase.CB_StarModule(Body).Colour)
                            Case "Duna"
                                Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, 200, 200), New Rectangle(95, 154, 31, 31), Color.White)
                            Case "Ike"
                                Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, 200, 200), New Rectangle(64, 92, 31, 31), DataBase.CB_StarModule(Body).Colour)
                            Case "Dres"
                                Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, 200, 200), New Rectangle(1, 185, 31, 31), Color.White)
                            Case "Jool"
                                Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, 200, 200), New Rectangle(32, 185, 31, 31), Color.White)
                            Case "Vall"
                                Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, 200, 200), New Rectangle(95, 185, 31, 31), Color.White)
                            Case "Laythe"
                                Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, 200, 200), New Rectangle(64, 185, 31, 31), Color.White)
                            Case "Tylo"
                                Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, 200, 200), New Rectangle(1, 216, 31, 31), Color.White)
                            Case "Pol"
                                Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, 200, 200), New Rectangle(32, 216, 31, 31), Color.White)
                            Case "Bop"
                                Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, 200, 200), New Rectangle(3, 8, 21, 18), DataBase.CB_StarModule(Body).Colour)
                            Case "Eeloo"
                                Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, 200, 200), New Rectangle(64, 216, 31, 31), Color.White)
                            Case "Mann"
                                Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, 200, 200), New Rectangle(64, 247, 31, 31), Color.White)
                            Case "Pandora"
                                Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, 200, 200), New Rectangle(1, 247, 31, 31), Color.White)
                            Case "Hel"
                                Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, 200, 200), New Rectangle(95, 247, 31, 31), Color.White)
                            Case "Octopopoulos"
                                Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, 200, 200), New Rectangle(1, 278, 31, 31), Color.White)
                            Case "Sovyett"
                                Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, 200, 200), New Rectangle(32, 278, 31, 31), Color.White)
                            Case "Blob"
                                Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, 200, 200), New Rectangle(64, 278, 31, 31), Color.White)
                            Case "Home"
                                Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, 200, 200), New Rectangle(95, 278, 31, 31), Color.White)
                            Case "Proxima Centauri b"
                                Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, 200, 200), New Rectangle(1, 309, 31, 31), Color.White)
                            Case Else
                                Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X + 25, pos.Y + 10, 150, 180), New Rectangle(31, 2, 20, 24), DataBase.CB_StarModule(Body).Colour)
                        End Select
                    Else
                        ' Generated bodies are built from stacked 29x29 layers. The base layer is
                        ' tinted with Colour, and each later layer with the next Colous entry. The
                        ' layer order sets which colour shows on top.
                        If DataBase.CB_StarModule(Body).gastype > -1 Then
                            Select Case DataBase.CB_StarModule(Body).gastype
                                Case 0
                                    Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, 200, 200), New Rectangle(287, 332, 29, 29), DataBase.CB_StarModule(Body).Colour)
                                    Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, 200, 200), New Rectangle(318, 332, 29, 29), DataBase.CB_StarModule(Body).Colous(0))
                                    Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, 200, 200), New Rectangle(349, 332, 29, 29), DataBase.CB_StarModule(Body).Colous(1))
                                    Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, 200, 200), New Rectangle(380, 332, 29, 29), DataBase.CB_StarModule(Body).Colous(2))
                                Case 1
                                    Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, 200, 200), New Rectangle(411, 332, 29, 29), DataBase.CB_StarModule(Body).Colour)
                                    Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, 200, 200), New Rectangle(442, 332, 29, 29), DataBase.CB_StarModule(Body).Colous(0))
                                Case 2
                                    Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, 200, 200), New Rectangle(256, 332, 29, 29), DataBase.CB_StarModule(Body).Colour)
                                    Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, 200, 200), New Rectangle(473, 332, 29, 29), DataBase.CB_StarModule(Body).Colous(0))
                                    Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, 200, 200), New Rectangle(256, 363, 29, 29), DataBase.CB_StarModule(Body).Colous(1))
                                Case 3
                                    Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, 200, 200), New Rectangle(256, 332, 29, 29), DataBase.CB_StarModule(Body).Colour)
                                    Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, 200, 200), New Rectangle(287, 332, 29, 29), DataBase.CB_StarModule(Body).Colous(0))
                                    Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, 200, 200), New Rectangle(442, 332, 29, 29), DataBase.CB_StarModule(Body).Colous(1))
                            End Select
                            ' Overlay drawn last in White for every gastype above -1. A gastype
                            ' with no matching Case shows only this overlay.
                            Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, 200, 200), New Rectangle(130, 397, 29, 29), Color.White)
                        Else
                            ' Bodies without a gastype use their own texture from BodyPictures,
                            ' drawn whole with no source rectangle, then a 31x31 overlay cell on
                            ' top.
                            Globals.SpriteBatch.Draw(DataBase.BodyPictures(Body), New Rectangle(pos.X, pos.Y, 200, 200), Color.White)
                            Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X, pos.Y, 200, 200), New Rectangle(129, 396, 31, 31), Color.White)
                        End If
                    End If
                Else
                    ' Same generic 20x24 sprite and centring as the Sun fallback, tinted by this
                    ' index's CB_StarModule colour.
                    Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(pos.X + 25, pos.Y + 10, 150, 180), New Rectangle(31, 2, 20, 24), DataBase.CB_StarModule(Body).Colour)
                End If

        End Select

        'Draw the player location
        Globals.SpriteBatch.Draw(Textures.SS, New Rectangle(playerpos.X, playerpos.Y, 36, 40), New Rectangle(129, 108, 18, 20), Color.White)

        ' Closes the batch opened at the top of Draw. The marker drawn just before it is an 18x20
        ' cell doubled to 36x40, the size Update centres on the orbit. Because it is drawn last,
        ' it sits above the body.
        Globals.SpriteBatch.End()
    End Sub

End Class
