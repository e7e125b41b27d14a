' Shows a scrollable map of the stars and a trade centre, lets the player aim a fixed crosshair at
' the centre of the screen and starts travel to the target. The view offset loc is kept in
' PCInfo.POS_GM between visits: the constructor restores it and Enter saves it. Update marks stars
' outside the 1280x720 view as offscreen and writes the name under the crosshair into
' PCInfo.StarName, with its index in goingto. On Enter, HandleInput reads both. Draw skips
' offscreen stars and labels the named target.
Imports Microsoft.Xna.Framework
Imports Microsoft.Xna.Framework.Graphics
Imports Microsoft.Xna.Framework.Input

Public Class Galaxy_Map
    Inherits BaseScreen


    Private AniTime As Double
    Dim goingto As Integer
    Dim zoom As Integer
    Private isit As Boolean
    Dim curr As Integer
    ''' <summary>
    ''' Shared, so the offset outlives this screen. Every star and the trade centre are drawn at
    ''' their map position plus loc.
    ''' </summary>
    Public Shared loc As Point
    ''' <summary>
    ''' Half-width of the selection square. A target is picked when its box overlaps the 10x10
    ''' square centred on the screen.
    ''' </summary>
    Dim EC As Integer

    Dim TradeCentre As Point
    Dim tradeCentreSize As Integer

    Public Sub New()
        Name = "Galaxy Map"
        zoom = 1
        EC = 5
        ' The trade centre sits just left of the Sun, drawn from its 23x23 sprite cell.
        TradeCentre = New Point(540, 400)
        tradeCentreSize = 23
        loc = PCInfo.POS_GM
    End Sub


    Public Overrides Sub HandleInput()


        ' Keys move the offset, not the view. W raises loc.Y, so everything slides down and the
        ' map seems to scroll up. Each axis moves one unit per frame and stops at ±11000.
        If (Input.KeyDown(Keys.W) Or Input.KeyDown(Keys.Up)) And loc.Y < 11000 Then
            loc.Y += 1
        End If

        If (Input.KeyDown(Keys.A) Or Input.KeyDown(Keys.Left)) And loc.X < 11000 Then
            loc.X += 1
        End If


        If (Input.KeyDown(Keys.S) Or Input.KeyDown(Keys.Down)) And loc.Y > -11000 Then
            loc.Y -= 1
        End If

        If (Input.KeyDown(Keys.D) Or Input.KeyDown(Keys.Right)) And loc.X > -11000 Then
            loc.X -= 1
        End If


        If Input.KeyPressed(Keys.Enter) Then
            ' StarNo takes goingto, which is -1 when the trade centre is picked.
            PCInfo.POS_GM = loc
            PCInfo.StarNo = goingto
            ' The name is the one Update last wrote, and "None Selected" makes Enter do nothing.
            ' For the Sun, Route.Y is 0 and SunSS is flagged. Other stars use their index and flag
            ' StarModule. Each route starts from PCInfo.CurrentStarNo.
            Select Case PCInfo.StarName
                Case "Sun"
                    ScreenManager.AddScreen(New HyperDrive)
                    HyperDrive.Route.X = PCInfo.CurrentStarNo
                    HyperDrive.Route.Y = 0
                    SunSS.scene = True
                    SunSS.freeze = True

                    ScreenManager.UnloadScreen("Galaxy Map")
                Case "None Selected"
                Case "TradeCentre*"
                    ScreenManager.AddScreen(New Enter)

                    ScreenManager.UnloadScreen("Galaxy Map")
                Case Else
                    ScreenManager.AddScreen(New HyperDrive)
                    HyperDrive.Route.X = PCInfo.CurrentStarNo
                    HyperDrive.Route.Y = goingto
                    StarModule.scene = True
                    StarModule.freeze = True

                    ScreenManager.UnloadScreen("Galaxy Map")
            End Select

        End If



        ' Setting InvOpen stops a second press from stacking another inventory while one is
        ' flagged open.
        If Input.KeyPressed(Keys.I) And InvOpen = False Then
            ScreenManager.AddScreen(New Inventory)
            InvOpen = True
        End If


    End Sub

    Public Overrides Sub Update()


        ' Reset every frame, so the label and Enter only see a target while it is under the
        ' crosshair.
        PCInfo.StarName = "None Selected"

        For i = 0 To Stars.Locations.Length - 1
            Dim MinX As Integer = Stars.Locations(i).loca.X + loc.X
            Dim MinY As Integer = Stars.Locations(i).loca.Y + loc.Y

            Dim maxX As Integer = MinX + Stars.Locations(i).Size
            Dim maxY As Integer = MinY + Stars.Locations(i).Size

            ' A star counts as offscreen only once it is wholly past an edge. With Size 31, a MinX
            ' of -31 is still drawn but -32 is not.
            If MinX > 1280 Or MinY > 720 Or MinX < -Stars.Locations(i).Size Or MinY < -Stars.Locations(i).Size Then
                Stars.Locations(i).Offscreen = True
            Else
                Stars.Locations(i).Offscreen = False
            End If

            ' With GameSize 1280x720 the centre is (640,360). A size-31 star at MinX 610 has maxX
            ' 641 > 635 and 610 < 645, so it overlaps in X. If a later star in the array also
            ' overlaps, it replaces the earlier one.
            If MinX < GameSize.X / 2 + EC And maxX > GameSize.X / 2 - EC And MinY < GameSize.Y / 2 + EC And maxY > GameSize.Y / 2 - EC Then
                PCInfo.StarName = Stars.Locations(i).Name
                goingto = i

            End If

            ' This test runs after the star test on every pass, so the trade centre wins over any
            ' star under the crosshair.
            If TradeCentre.X + loc.X < GameSize.X / 2 + EC And TradeCentre.X + loc.X + tradeCentreSize > GameSize.X / 2 - EC And TradeCentre.Y + loc.Y < GameSize.Y / 2 + EC And TradeCentre.Y + loc.Y + tradeCentreSize > GameSize.Y / 2 - EC Then
                PCInfo.StarName = "TradeCentre*"
                goingto = -1
            End If
        Next

    End Sub

    Public Overrides Sub Draw()

        SpriteBatch.Begin(SpriteSortMode.Immediate, BlendState.AlphaBlend, SamplerState.PointClamp, DepthStencilState.Default, RasterizerState.CullNone)


        For i = 0 To Stars.Locations.Length - 1

            If Stars.Locations(i).Offscreen = False Then
                SpriteBatch.Draw(Textures.SS, New Rectangle(Stars.Locations(i).loca.X * zoom + loc.X * zoom, (Stars.Locations(i).loca.Y) * zoom + loc.Y * zoom, Stars.Locations(i).Size * zoom, Stars.Locations(i).Size * zoom), New Rectangle(32, 30, 31, 31), Stars.Locations(i).colour)

                If Stars.Locations(i).Aliens = True Then

                    ' The 41x43 alien marker is centred on the star by subtracting half its width
                    ' and height from loca plus Size/2. The marker is not scaled by zoom.
                    SpriteBatch.Draw(Textures.SS, New Rectangle((Stars.Locations(i).loca.X - 20.5 + Stars.Locations(i).Size / 2) * zoom + loc.X * zoom, (Stars.Locations(i).loca.Y - 21.5 + Stars.Locations(i).Size / 2) * zoom + loc.Y * zoom, 41, 43), New Rectangle(187, 456, 41, 43), Color.White)
                End If
            End If


        Next

        SpriteBatch.Draw(Textures.SS, New Rectangle((TradeCentre.X) * zoom + loc.X * zoom, (TradeCentre.Y) * zoom + loc.Y * zoom, tradeCentreSize * zoom, tradeCentreSize * zoom), New Rectangle(193, 396, 23, 23), Color.White)

        SpriteBatch.Draw(Textures.SS, New Rectangle(GameSize.X / 2 - 7, GameSize.Y / 2 - 7, 14, 14), New Rectangle(57, 1, 14, 14), Color.Red)


        If PCInfo.StarName <> "None Selected" Then
            SpriteBatch.Draw(Textures.Null, New Rectangle(GameSize.X / 2 - Fonts.TNR.MeasureString(PCInfo.StarName).X / 2 - 5, GameSize.Y / 2 + 7, Fonts.TNR.MeasureString(PCInfo.StarName).X + 10, 19), Color.White)
            SpriteBatch.DrawString(Fonts.TNR, PCInfo.StarName, New Vector2(GameSize.X / 2 - Fonts.TNR.MeasureString(PCInfo.StarName).X / 2, GameSize.Y / 2 + 7), Color.Black)
            SpriteBatch.DrawString(Fonts.TNR, PCInfo.StarName, New Vector2(GameSize.X / 2 - Fonts.TNR.MeasureString(PCInfo.StarName).X / 2 + 1, GameSize.Y / 2 + 7), Color.Black)
        End If


        SpriteBatch.Draw(Textures.Null, New Rectangle(1140, 0, 140, 16), Color.White)
        ' Reads "635, 355" at loc (0,0). The numbers rise as D or S push loc below zero.
        SpriteBatch.DrawString(Fonts.OCRAEXT8, "coords: " & 635 - loc.X & ", " & 355 - loc.Y, New Vector2(1142, 0), Color.Black)

        SpriteBatch.End()
    End Sub


End Class
