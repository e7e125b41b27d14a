' Shows a screen where the player types a seed string and then either starts a new game seeded
' from it or loads the existing save. HandleInput appends at most one character per call to the
' typed text. On Enter it loads the database tables, adds the SunSS screen, resets player and PC
' state and folds the text into PCInfo.Seed. Space instead restores the save file and opens
' TC_Main, but only when that file exists. Both paths remove this screen by the name its
' constructor sets. Draw shows a fixed star field, the centred seed text and a hint that depends
' on whether the save file exists.
Imports Microsoft.Xna.Framework
Imports Microsoft.Xna.Framework.Graphics
Imports Microsoft.Xna.Framework.Input

Public Class Naming
    Inherits BaseScreen

    ''' <summary>
    ''' Holds the seed text being typed. It starts empty, and HandleInput's guard stops appends at
    ''' 20 characters. Only uppercase letters, digits and a few symbols are ever added.
    ''' </summary>
    Dim nayme As String
    ''' <summary>
    ''' Holds the star rectangles, built once from NewSters(200) and redrawn unchanged every frame
    ''' while this screen is open.
    ''' </summary>
    Dim sters() As Rectangle
    Public Sub New()
        ' This must match the string given to ScreenManager.UnloadScreen in both exit paths, or
        ' the screen would not be removed.
        Name = "Naming"
        nayme = ""
        sters = NewSters(200)
    End Sub

    Public Overrides Sub HandleInput()
        ' Once the text reaches 20 characters no key appends any more. Backspace, Delete, Enter
        ' and Space still work because they sit outside this block.
        If nayme.Length < 20 Then
            ' With either Shift held, the digit keys (top row or numpad) give the shifted symbols
            ' of a US layout, and OemQuestion gives "?". Letters are uppercase in both branches.
            If Input.KeyDown(Keys.LeftShift) Or Input.KeyDown(Keys.RightShift) Then
                ' Because this is one ElseIf chain, each call adds at most one character, and
                ' earlier branches win. Pressing 1 and A in the same frame under Shift adds only
                ' "!".
                If Input.KeyPressed(Keys.NumPad0) Or Input.KeyPressed(Keys.D0) Then
                    nayme = nayme + ")"
                ElseIf Input.KeyPressed(Keys.NumPad1) Or Input.KeyPressed(Keys.D1) Then
                    nayme = nayme + "!"
                ElseIf Input.KeyPressed(Keys.NumPad2) Or Input.KeyPressed(Keys.D2) Then
                    nayme = nayme + "@"
                ElseIf Input.KeyPressed(Keys.NumPad3) Or Input.KeyPressed(Keys.D3) Then
                    nayme = nayme + "#"
                ElseIf Input.KeyPressed(Keys.NumPad4) Or Input.KeyPressed(Keys.D4) Then
                    nayme = nayme + "$"
                ElseIf Input.KeyPressed(Keys.NumPad5) Or Input.KeyPressed(Keys.D5) Then
                    nayme = nayme + "%"
                ElseIf Input.KeyPressed(Keys.NumPad6) Or Input.KeyPressed(Keys.D6) Then
                    nayme = nayme + "^"
                ElseIf Input.KeyPressed(Keys.NumPad7) Or Input.KeyPressed(Keys.D7) Then
                    nayme = nayme + "&"
                ElseIf Input.KeyPressed(Keys.NumPad8) Or Input.KeyPressed(Keys.D8) Then
                    nayme = nayme + "*"
                ElseIf Input.KeyPressed(Keys.NumPad9) Or Input.KeyPressed(Keys.D9) Then
                    nayme = nayme + "("
                ElseIf Input.KeyPressed(Keys.A) Then
                    nayme = nayme + "A"
                ElseIf Input.KeyPressed(Keys.B) Then
                    nayme = nayme + "B"
                ElseIf Input.KeyPressed(Keys.C) Then
                    nayme = nayme + "C"
                ElseIf Input.KeyPressed(Keys.D) Then
                    nayme = nayme + "D"
                ElseIf Input.KeyPressed(Keys.E) Then
                    nayme = nayme + "E"
                ElseIf Input.KeyPressed(Keys.F) Then
                    nayme = nayme + "F"
                ElseIf Input.KeyPressed(Keys.G) Then
                    nayme = nayme + "G"
                ElseIf Input.KeyPressed(Keys.H) Then
                    nayme = nayme + "H"
                ElseIf Input.KeyPressed(Keys.I) Then
                    nayme = nayme + "I"
                ElseIf Input.KeyPressed(Keys.J) Then
                    nayme = nayme + "J"
                ElseIf Input.KeyPressed(Keys.K) Then
                    nayme = nayme + "K"
                ElseIf Input.KeyPressed(Keys.L) Then
                    nayme = nayme + "L"
                ElseIf Input.KeyPressed(Keys.M) Then
                    nayme = nayme + "M"
                ElseIf Input.KeyPressed(Keys.N) Then
                    nayme = nayme + "N"
                ElseIf Input.KeyPressed(Keys.O) Then
                    nayme = nayme + "O"
                ElseIf Input.KeyPressed(Keys.P) Then
                    nayme = nayme + "P"
                ElseIf Input.KeyPressed(Keys.Q) Then
                    nayme = nayme + "Q"
                ElseIf Input.KeyPressed(Keys.R) Then
                    nayme = nayme + "R"
                ElseIf Input.KeyPressed(Keys.S) Then
                    nayme = nayme + "S"
                ElseIf Input.KeyPressed(Keys.T) Then
                    nayme = nayme + "T"
                ElseIf Input.KeyPressed(Keys.U) Then
                    nayme = nayme + "U"
                ElseIf Input.KeyPressed(Keys.V) Then
                    nayme = nayme + "V"
                ElseIf Input.KeyPressed(Keys.W) Then
                    nayme = nayme + "W"
                ElseIf Input.KeyPressed(Keys.X) Then
                    nayme = nayme + "X"
                ElseIf Input.KeyPressed(Keys.Y) Then
                    nayme = nayme + "Y"
                ElseIf Input.KeyPressed(Keys.Z) Then
                    nayme = nayme + "Z"
                ElseIf Input.KeyPressed(Keys.OemQuestion) Then
                    nayme = nayme + "?"
                End If
            Else
                ' The unshifted branch also yields uppercase letters. OemQuestion and the numpad
                ' Divide key both give "/", and the other numpad operators give their own symbols.
                If Input.KeyPressed(Keys.A) Then
                    nayme = nayme + "A"
                ElseIf Input.KeyPressed(Keys.B) Then
                    nayme = nayme + "B"
                ElseIf Input.KeyPressed(Keys.C) Then
                    nayme = nayme + "C"
                ElseIf Input.KeyPressed(Keys.D) Then
                    nayme = nayme + "D"
                ElseIf Input.KeyPressed(Keys.E) Then
                    nayme = nayme + "E"
                ElseIf Input.KeyPressed(Keys.F) Then
                    nayme = nayme + "F"
                ElseIf Input.KeyPressed(Keys.G) Then
                    nayme = nayme + "G"
                ElseIf Input.KeyPressed(Keys.H) Then
                    nayme = nayme + "H"
                ElseIf Input.KeyPressed(Keys.I) Then
                    nayme = nayme + "I"
                ElseIf Input.KeyPressed(Keys.J) Then
                    nayme = nayme + "J"
                ElseIf Input.KeyPressed(Keys.K) Then
                    nayme = nayme + "K"
                ElseIf Input.KeyPressed(Keys.L) Then
                    nayme = nayme + "L"
                ElseIf Input.KeyPressed(Keys.M) Then
                    nayme = nayme + "M"
                ElseIf Input.KeyPressed(Keys.N) Then
                    nayme = nayme + "N"
                ElseIf Input.KeyPressed(Keys.O) Then
                    nayme = nayme + "O"
                ElseIf Input.KeyPressed(Keys.P) Then
                    nayme = nayme + "P"
                ElseIf Input.KeyPressed(Keys.Q) Then
                    nayme = nayme + "Q"
                ElseIf Input.KeyPressed(Keys.R) Then
                    nayme = nayme + "R"
                ElseIf Input.KeyPressed(Keys.S) Then
                    nayme = nayme + "S"
                ElseIf Input.KeyPressed(Keys.T) Then
                    nayme = nayme + "T"
                ElseIf Input.KeyPressed(Keys.U) Then
                    nayme = nayme + "U"
                ElseIf Input.KeyPressed(Keys.V) Then
                    nayme = nayme + "V"
                ElseIf Input.KeyPressed(Keys.W) Then
                    nayme = nayme + "W"
                ElseIf Input.KeyPressed(Keys.X) Then
                    nayme = nayme + "X"
                ElseIf Input.KeyPressed(Keys.Y) Then
                    nayme = nayme + "Y"
                ElseIf Input.KeyPressed(Keys.Z) Then
                    nayme = nayme + "Z"
                ElseIf Input.KeyPressed(Keys.NumPad0) Or Input.KeyPressed(Keys.D0) Then
                    nayme = nayme + "0"
                ElseIf Input.KeyPressed(Keys.NumPad1) Or Input.KeyPressed(Keys.D1) Then
                    nayme = nayme + "1"
                ElseIf Input.KeyPressed(Keys.NumPad2) Or Input.KeyPressed(Keys.D2) Then
                    nayme = nayme + "2"
                ElseIf Input.KeyPressed(Keys.NumPad3) Or Input.KeyPressed(Keys.D3) Then
                    nayme = nayme + "3"
                ElseIf Input.KeyPressed(Keys.NumPad4) Or Input.KeyPressed(Keys.D4) Then
                    nayme = nayme + "4"
                ElseIf Input.KeyPressed(Keys.NumPad5) Or Input.KeyPressed(Keys.D5) Then
                    nayme = nayme + "5"
                ElseIf Input.KeyPressed(Keys.NumPad6) Or Input.KeyPressed(Keys.D6) Then
                    nayme = nayme + "6"
                ElseIf Input.KeyPressed(Keys.NumPad7) Or Input.KeyPressed(Keys.D7) Then
                    nayme = nayme + "7"
                ElseIf Input.KeyPressed(Keys.NumPad8) Or Input.KeyPressed(Keys.D8) Then
                    nayme = nayme + "8"
                ElseIf Input.KeyPressed(Keys.NumPad9) Or Input.KeyPressed(Keys.D9) Then
                    nayme = nayme + "9"
                ElseIf Input.KeyPressed(Keys.Divide) Or Input.KeyPressed(Keys.OemQuestion) Then
                    nayme = nayme + "/"
                ElseIf Input.KeyPressed(Keys.Multiply) Then
                    nayme = nayme + "*"
                ElseIf Input.KeyPressed(Keys.Add) Then
                    nayme = nayme + "+"
                ElseIf Input.KeyPressed(Keys.Subtract) Then
                    nayme = nayme + "-"
                End If
            End If
        End If

        ' Enter starts a new game. The database tables are loaded before the SunSS screen is
        ' created and added.
        If Input.KeyPressed(Keys.Enter) Then
            DataBase.LOAD_SunSS()
            DataBase.ORESLOAD()
            DataBase.UPGRADELOAD()
            ScreenManager.AddScreen(New SunSS())
            SunSS.scene = True
            SunSS.freeze = True
            ' A new game's views start over the Sun, and a star's, zoomed out, as the first game's do.
            SunSS.scale = 0 : SunSS.offset = Point.Zero : SunSS.offsetRAW = Point.Zero : StarModule.scale = 0 : StarModule.offset = Point.Zero : StarModule.offsetRAW = Point.Zero
            ' Both resets run before the seed loop, so the loop adds onto whatever seed
            ' PCInfo.Reset leaves. An empty name leaves that seed unchanged.
            PlayerShit.Reset()
            PCInfo.Reset()
            ' The seed gains the cube of each character's code. For "AB" it gains 65^3 + 66^3 =
            ' 274625 + 287496 = 562121. Order is ignored, so "BA" gives the same seed. The ^
            ' operator yields a Double, which CInt turns back into an Integer.
            For b As Integer = 0 To nayme.Length - 1
                PCInfo.Seed = CInt(PCInfo.Seed + (AscW(nayme(b)) ^ 3))
            Next
            ' Stars.LoadDefaults runs only after PCInfo.Seed has its final value for this name.
            Stars.LoadDefaults()
            ScreenManager.UnloadScreen("Naming")
        End If

        ' The length check keeps Remove from getting -1 on empty text. Backspace still works at
        ' the 20-character cap.
        If Input.KeyPressed(Keys.Back) And nayme.Length > 0 Then nayme = nayme.Remove(nayme.Length - 1)

        ' Delete clears the whole text in one press.
        If Input.KeyPressed(Keys.Delete) Then nayme = ""

        ' The file test is the same one Draw uses to choose its hint, so the Space prompt shows
        ' exactly when Space will work. The typed seed plays no part in this path.
        If Input.KeyPressed(Keys.Space) And IO.File.Exists(Save.loc + "Sav.evraro") Then
            DataBase.LOAD_SunSS()
            DataBase.ORESLOAD()
            DataBase.UPGRADELOAD()
            ' PlayerShit.Reset runs before Save.Load, so values set by the load are not wiped by
            ' the reset.
            PlayerShit.Reset()
            Save.Load()
            Stars.LoadDefaults()
            ' The TC_Main screen is opened here instead of SunSS, yet the SunSS scene and freeze
            ' flags are still set below.
            ScreenManager.AddScreen(New TC_Main())
            ' These are set after Save.Load, so the loaded game always resumes at the Sun and
            ' Earth with Body 3, whatever the save held for them.
            PCInfo.StarName = "Sun"
            SunSS.scene = True
            SunSS.freeze = True
            PCInfo.BodyName = "Earth"
            PCInfo.Body = 3
            ScreenManager.UnloadScreen("Naming")
        End If

    End Sub

    ''' <summary>
    ''' Left empty: all of this screen's work happens in HandleInput and Draw.
    ''' </summary>
    Public Overrides Sub Update()

    End Sub

    Public Overrides Sub Draw()
        ' Immediate sort mode draws sprites in call order, and PointClamp scales them without
        ' smoothing.
        Globals.SpriteBatch.Begin(SpriteSortMode.Immediate, BlendState.AlphaBlend, SamplerState.PointClamp, DepthStencilState.Default, RasterizerState.CullNone)
        For i As Integer = 0 To sters.Length - 1
            ' Each star is the Textures.Null sprite stretched to fill its rectangle and tinted
            ' white.
            Globals.SpriteBatch.Draw(Textures.Null, sters(i), Color.White)
        Next
        ' The label is centred on the point (640, 360) by subtracting half its measured size. A
        ' string 300 wide and 20 high starts at (490, 350). It is re-measured every frame, so the
        ' centring follows the text as it grows.
        Globals.SpriteBatch.DrawString(Fonts.OCRAEXT, "Your Universe's Seed: " + nayme, New Vector2(640 - (Fonts.OCRAEXT.MeasureString("Your Universe's Seed: " + nayme).X / 2), 360 - (Fonts.OCRAEXT.MeasureString("Your Universe's Seed: " + nayme).Y / 2)), Color.Yellow)
        ' Both hints are centred the same way on (640, 700). The branch repeats HandleInput's file
        ' test, so the text and the Space key agree.
        If IO.File.Exists(Save.loc + "Sav.evraro") Then
            Globals.SpriteBatch.DrawString(Fonts.OCRAEXT, "Press Space Bar to load your last save", New Vector2(640 - (Fonts.OCRAEXT.MeasureString("Press Space Bar to load your last save").X / 2), 700 - (Fonts.OCRAEXT.MeasureString("Press Space Bar to load your last save").Y / 2)), Color.Yellow)
        Else
            Globals.SpriteBatch.DrawString(Fonts.OCRAEXT, "At any time, go to the 'Space Centre' to save your game!", New Vector2(640 - (Fonts.OCRAEXT.MeasureString("At any time, go to the 'Space Centre' to save your game!").X / 2), 700 - (Fonts.OCRAEXT.MeasureString("At any time, go to the 'Space Centre' to save your game!").Y / 2)), Color.Yellow)
        End If

        Globals.SpriteBatch.End()
    End Sub
End Class
