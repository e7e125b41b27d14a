' Scrolls a side-view terrain built from three height-map chunks (left, centre, right), each drawn
' as a row of 2-pixel columns shifted by camera.X. Execute fills the chunks from a Random seeded
' per chunk. Update rebuilds all three through ShiftLeft or ShiftRight once the view has moved a
' whole chunk, then recentres camera.X. HandleInput sets camera.Y from the terrain height under
' the screen's centre column.
Imports Microsoft.Xna.Framework
Imports Microsoft.Xna.Framework.Graphics
Imports Microsoft.Xna.Framework.Input

Public Class NewGenerateTerrain
    Inherits BaseScreen

    ''' <summary>
    ''' Milliseconds since Update last checked for a shift; reset to zero once it passes 2.
    ''' </summary>
    Dim AniTime As Double

    ''' <summary>
    ''' Chunk 0 is drawn left of chunk 1 and chunk 2 to its right; all three must be filled before
    ''' HandleInput or Draw runs, as both index them without checks.
    ''' </summary>
    Dim world() As Chunk
    ''' <summary>
    ''' One field serves every chunk in a rebuild, so until its first new pick a chunk keeps the
    ''' biome left by the previous chunk.
    ''' </summary>
    Dim biome As Integer
    Dim seed As Integer
    Dim camera As Point
    ''' <summary>
    ''' Added to every chunk seed; raising it by one gives the new chunk 1 the old chunk 2's seed,
    ''' so with seed 5 both get 7 and the shape repeats.
    ''' </summary>
    Dim SeedOffset As Integer
    Dim dortero As Integer

    Public Overrides Sub HandleInput()
        If Input.KeyDown(Keys.A) Or Input.KeyDown(Keys.Left) Then
            ' The centre column of chunk 1 is 320 - camera.X / 2, so at camera.X = 700 it is -30,
            ' which falls into chunk 0 at index 960 - 350 = 610.
            camera.X += 2
            If camera.X > 0 Then
                If 321 > 320 - camera.X / 2 And 320 - camera.X / 2 >= 0 Then
                    camera.Y = 300 - (world(1).Values((320 - camera.X / 2))) + world(1).offset
                ElseIf 640 - Math.Abs((camera.X) / 2) + 320 > 320 Then
                    camera.Y = 300 - (world(0).Values(640 - Math.Abs((camera.X / 2)) + 320)) - world(0).offset
                End If
            Else
                ' With camera.X at zero or below, the centre column stays in chunk 1 until it
                ' passes index 639.
                If 320 + Math.Abs((camera.X / 2)) > 320 And 320 + Math.Abs((camera.X / 2)) <= 639 Then
                    camera.Y = 300 - (world(1).Values((320 + Math.Abs((camera.X / 2))))) + world(1).offset
                End If
            End If
        End If
        If Input.KeyDown(Keys.D) Or Input.KeyDown(Keys.Right) Then
            camera.X -= 2
            'right 
            If 320 + Math.Abs((camera.X / 2)) <= 639 Then
                camera.Y = 300 - (world(1).Values((320 - camera.X / 2))) + world(1).offset
            ElseIf 640 - Math.Abs(camera.X / 2) + 320 < 320 Then
                camera.Y = 400 - (world(1).Values(640 - Math.Abs((camera.X / 2)) + 320)) + world(1).offset
            End If
        End If
        If Input.KeyDown(Keys.W) Then
            camera.Y += 10
        End If
        If Input.KeyDown(Keys.S) Then
            camera.Y -= 10
        End If
        ' E and Q change the seed and rebuild all three chunks. dortero keeps the view's height
        ' tied to the side chunk's old offset.
        If Input.KeyPressed(Keys.E) Then
            seed += 1
            Execute(0, 2, True, True)
        End If
        If Input.KeyPressed(Keys.Q) Then
            seed -= 1
            Execute(0, 2, True, False)
        End If
    End Sub


    Sub Execute(ByVal gen0 As Integer, ByVal gen1 As Integer, ByVal useDortero As Boolean, ByVal LR As Boolean)
        If useDortero Then
            If Not LR Then
                dortero = world(0).offset
            Else
                dortero = world(2).offset
            End If
        End If

        ' Each chunk starts at height 400 and walks column by column, adding a step chosen by the
        ' current biome.
        For i = gen0 To gen1
            world(i) = New Chunk
            Dim rand As New Random(seed + i + SeedOffset)
            Dim repeating As Integer = 2
            For a = 0 To world(i).Values.Length - 1
                If a = 0 Then
                    world(i).Values(a) = 400
                Else
                    world(i).Values(a) = world(i).Values(a - 1)
                    ' When a run ends, a run length of 2 to 29 columns and a biome from 60 to 219
                    ' are drawn; biomes 200 to 219 match no branch and keep the height flat.
                    If repeating = 0 Then
                        repeating = rand.Next(2, 30)
                        biome = rand.Next(60, 220)
                    End If
                    If biome < 10 Then

                    ElseIf biome < 60 Then
                        world(i).Values(a) += Math.Log(a + 1)
                    ElseIf biome < 70 Then
                        world(i).Values(a) -= Math.Log(a + 1)
                    ElseIf biome < 80 Then
                        world(i).Values(a) += Math.Sin((a + 1) Mod repeating)
                    ElseIf biome < 90 Then
                        world(i).Values(a) -= Math.Sin((a + 1) Mod repeating)
                    ElseIf biome < 100 Then
                        world(i).Values(a) += Math.Cos((a + 1) Mod repeating)
                    ElseIf biome < 110 Then
                        world(i).Values(a) -= Math.Cos((a + 1) Mod repeating)
                    ElseIf biome < 120 Then
                        world(i).Values(a) += Math.Sin((a + 1))
                    ElseIf biome < 130 Then
                        world(i).Values(a) -= Math.Sin((a + 1))
                    ElseIf biome < 140 Then
                        world(i).Values(a) += Math.Cos((a + 1))
                    ElseIf biome < 150 Then
                        world(i).Values(a) -= Math.Cos((a + 1))
                    ElseIf biome < 190 Then
                        world(i).Values(a) += Math.Log10(a + 1)
                    ElseIf biome < 200 Then
                        world(i).Values(a) -= Math.Log10(a + 1)
                    End If
                    repeating -= 1
                End If

            Next

        Next
        ' Aligns the seams: chunk 0 shifts so its last column meets chunk 1's first, and chunk 2
        ' so its first column meets chunk 1's last.
        world(0).offset = world(1).Values(0) - world(0).Values(world(0).Values.Length - 1)
        world(2).offset = world(1).Values(world(1).Values.Length - 1) - world(2).Values(0)

        camera.Y += dortero

    End Sub
    Sub ShiftLeft()
        SeedOffset -= 1
        Execute(0, 2, True, False)
        camera.X = 0
        Console.WriteLine(world(0).offset & ", " & world(0).Values(0) & ", " & world(0).Values(639) & ", " & world(1).offset & ", " & world(1).Values(0) & ", " & world(1).Values(639) & ", " & world(2).offset & ", " & world(2).Values(0) & ", " & world(2).Values(639) & ", " & dortero)

    End Sub
    Sub ShiftRight()
        SeedOffset += 1
        Execute(0, 2, True, True)
        camera.X = 0
    End Sub

    Public Overrides Sub Update()

        AniTime += GameTime.ElapsedGameTime.TotalMilliseconds
        If AniTime > 2 Then
            AniTime = 0
            ' A chunk spans 640 columns of 2 pixels, so at ±1280 the view has scrolled exactly one
            ' chunk.
            If camera.X <= -1280 Then
                ShiftRight()
            ElseIf camera.X >= 1280 Then
                ShiftLeft()
            End If

        End If
    End Sub

    Public Overrides Sub Draw()
        SpriteBatch.Begin(SpriteSortMode.Immediate, BlendState.AlphaBlend, SamplerState.PointClamp, DepthStencilState.Default, RasterizerState.CullNone)

        SpriteBatch.Draw(Textures.Null, New Rectangle(0, 0, 1280, 720), Color.CornflowerBlue)
        For i = 0 To 2
            For y = 0 To world(i).Values.Length - 1
                SpriteBatch.Draw(Textures.Null, New Rectangle(((i - 1) * 640 + y) * 2 + camera.X, world(i).Values(y) + world(i).offset + camera.Y, 2, 20), Color.LawnGreen)
                ' Marks in red the column under the screen centre at x = 640, the same column
                ' HandleInput reads for camera.Y.
                If 320 - (camera.X / 2) = y Then
                    SpriteBatch.Draw(Textures.Null, New Rectangle(((i - 1) * 640 + y) * 2 + camera.X, world(i).Values(y) + world(i).offset + camera.Y, 2, 20), Color.Red)
                ElseIf 640 - Math.Abs(camera.X / 2) + 320 = y Then
                    SpriteBatch.Draw(Textures.Null, New Rectangle(((i - 1) * 640 + y) * 2 + camera.X, world(i).Values(y) + world(i).offset + camera.Y, 2, 20), Color.Red)
                End If
            Next
        Next
        SpriteBatch.DrawString(Fonts.Arial_8, camera.X, New Vector2(0, 0), Color.Black)
        SpriteBatch.End()
    End Sub

End Class
