' Simulates and draws a field of Pluxars bodies held in one shared array. Each live body is
' stepped with Logik, and dead ones are refilled with Regen only in mode 0. Outside mode 2, Update
' advances every body at most once per frame, once stepInterval milliseconds have built up. In
' mode 2 the array grows to 100001 entries and six background threads share the stepping, while
' Update does none. HandleInput toggles pause and drawing style, adjusts the interval and can
' force a single step, and Draw renders each live body as a plain square or as a sprite chosen by
' its size.
Imports Microsoft.Xna.Framework
Imports Microsoft.Xna.Framework.Graphics
Imports Microsoft.Xna.Framework.Input

Partial Public Class Atoms
    Inherits BaseScreen

    ''' <summary>
    ''' The bound of 500 gives 501 bodies. Being Shared, this is the one array read by the worker
    ''' threads, Update, HandleInput and Draw.
    ''' </summary>
    Public Shared Bodies(500) As Pluxars
    ''' <summary>
    ''' Milliseconds gathered since the last step in Update; it is only used outside mode 2.
    ''' </summary>
    Private AniTime As Double = 0

    ''' <summary>
    ''' One handle per worker started in mode 2. Each worker is a background thread, so it does not
    ''' keep the process running on its own.
    ''' </summary>
    Public Shared thread1 As Threading.Thread
    Public Shared thread2 As Threading.Thread
    Public Shared thread3 As Threading.Thread
    Public Shared thread4 As Threading.Thread
    Public Shared thread5 As Threading.Thread
    Public Shared thread6 As Threading.Thread

    ''' <summary>
    ''' When True, Draw shows every live body as a plain square in its own colour instead of picking
    ''' a sprite by size.
    ''' </summary>
    Dim literal As Boolean = False
    ''' <summary>
    ''' Threshold in milliseconds used by Update only. The comma and period keys keep it between 45
    ''' and 1000.
    ''' </summary>
    Dim stepInterval As Integer = 60
    ''' <summary>
    ''' Read by Update and by every worker thread, so Space halts stepping in both modes.
    ''' </summary>
    Dim paused As Boolean = False
    Public Sub New()
        Name = "Atoms"
        State = ScreenState.Active
        ' ReDim without Preserve drops the first 501 entries. It runs before the Regen loop so
        ' that all 100001 slots get filled.
        If Info.Mode = 2 Then ReDim Bodies(100000)
        For i = 0 To Bodies.Length - 1
            Regen(i)
        Next

        ' Six workers, given the indexes 0 to 5, split the array by a stride of six. They start
        ' only after every body has been generated.
        If Info.Mode = 2 Then
            thread1 = New Threading.Thread(AddressOf ThrdTsk)
            thread1.IsBackground = True
            thread1.Start(0)

            thread2 = New Threading.Thread(AddressOf ThrdTsk)
            thread2.IsBackground = True
            thread2.Start(1)

            thread3 = New Threading.Thread(AddressOf ThrdTsk)
            thread3.IsBackground = True
            thread3.Start(2)

            thread4 = New Threading.Thread(AddressOf ThrdTsk)
            thread4.IsBackground = True
            thread4.Start(3)

            thread5 = New Threading.Thread(AddressOf ThrdTsk)
            thread5.IsBackground = True
            thread5.Start(4)

            thread6 = New Threading.Thread(AddressOf ThrdTsk)
            thread6.IsBackground = True
            thread6.Start(5)
        End If
    End Sub

    ''' <summary>
    ''' The step interval here is a fixed 60 ms of real time, kept by each thread's own clock, and
    ''' the speed keys have no effect on it. Thread thrd steps every sixth body from index thrd,
    ''' so each body is stepped by one thread. Dead bodies are regenerated only in mode 0; in
    ''' other modes they stay dead and are not drawn.
    ''' </summary>
    Public Sub ThrdTsk(ByVal thrd As Integer)
        Dim clock As Stopwatch = Stopwatch.StartNew()
        While True
            If Not paused Then
                If clock.ElapsedMilliseconds > 60 Then
                    clock.Restart()
                    For i = thrd To Bodies.Length - 1 Step 6
                        If Bodies(i).Dead = False Then
                            Bodies(i).Logik()
                        Else
                            If Info.Mode = 0 Then
                                Regen(i)
                            End If
                        End If
                    Next
                End If
            End If
        End While
    End Sub

    Public Overrides Sub HandleInput()
        ' Each KeyPressed branch flips its flag once per press, not on every frame the key is
        ' held.
        If Input.KeyPressed(Keys.LeftShift) Then
            If literal Then
                literal = False
            Else
                literal = True
            End If
        End If
        If Input.KeyPressed(Keys.Space) Then
            If paused Then
                paused = False
            Else
                paused = True
            End If
        End If
        ' Runs one full step over every body at once, whatever the value of paused, so stepping
        ' can be advanced by hand while paused. In mode 2 this runs on top of the worker threads'
        ' own steps.
        If Input.KeyPressed(Keys.LeftControl) Then
            For i = 0 To Bodies.Length - 1
                If Bodies(i).Dead = False Then
                    Bodies(i).Logik()
                Else
                    If Info.Mode = 0 Then
                        Regen(i)
                    End If
                End If
            Next
        End If
        ' Swaps back to the GameSelector screen. In mode 2, End then terminates the whole program,
        ' which also stops the workers.
        If Input.KeyPressed(Keys.Escape) Then
            ScreenManager.UnloadScreen("Atoms")
            ScreenManager.AddScreen(New GameSelector)
            If Info.Mode = 2 Then End
        End If
        ' KeyDown fires on every frame the key is held. Holding comma raises the interval by 1 per
        ' frame up to 1000, and holding period lowers it by 1 per frame to a floor of 45.
        If Input.KeyDown(Keys.OemComma) Then
            stepInterval += 1
            If stepInterval > 1000 Then stepInterval = 1000
        End If
        If Input.KeyDown(Keys.OemPeriod) Then
            If stepInterval > 45 Then stepInterval -= 1
        End If
        If Input.KeyPressed(Keys.T) Then
            Vsync.Switch()
        End If
    End Sub
    Public Overrides Sub Update()
        ' Not applies to the whole comparison, so this reads as not paused and mode other than 2.
        ' In mode 2 the worker threads do the stepping.
        If Not paused And Not Info.Mode = 2 Then
            AniTime += GameTime.ElapsedGameTime.TotalMilliseconds
            ' With stepInterval at 60, a step runs once more than 60 ms have built up. There is at most
            ' one step per frame, and any surplus time is discarded.
            If AniTime > stepInterval Then
                AniTime = 0
                For i = 0 To Bodies.Length - 1
                    If Bodies(i).Dead = False Then
                        Bodies(i).Logik()
                    Else
                        If Info.Mode = 0 Then
                            Regen(i)
                        End If
                    End If
                Next
            End If
        End If
    End Sub
    Public Overrides Sub Draw()
        SpriteBatch.Begin(SpriteSortMode.Immediate, BlendState.AlphaBlend, SamplerState.PointClamp, _
                          DepthStencilState.Default, RasterizerState.CullNone)
        For i = 0 To Bodies.Length - 1
            ' Dead bodies are skipped entirely, whatever the drawing style.
            If Bodies(i).Dead = False Then
                If literal Then
                    ' Each rectangle is centred on Location by subtracting half the size. A body
                    ' at X 100 with Size 10 gets a box 10 wide starting at X 95.
                    SpriteBatch.Draw(Textures.Null, New Rectangle(Bodies(i).Location.X - (Bodies(i).Size / 2), Bodies(i).Location.Y - (Bodies(i).Size / 2), _
                                                               Bodies(i).Size, Bodies(i).Size), _
                                                               Bodies(i).Colour)
                Else
                    ' Select Case takes the first matching Case, so a shared bound goes to the
                    ' earlier line. Size 20 uses the 5 To 20 sprite, 80 uses 60 To 80, and 195
                    ' uses 195 To 209 even though 80 To 195 also covers it. Sizes that match no
                    ' case, such as 3, are not drawn in this style.
                    Select Case Bodies(i).Size
                        Case 1
                            SpriteBatch.Draw(Textures.Null, New Rectangle(Bodies(i).Location.X - (Bodies(i).Size / 2), Bodies(i).Location.Y - (Bodies(i).Size / 2), _
                                                                       Bodies(i).Size, Bodies(i).Size), _
                                                                       Bodies(i).Colour)
                        Case 5 To 20
                            SpriteBatch.Draw(Textures.SS, New Rectangle(Bodies(i).Location.X - (Bodies(i).Size / 2), Bodies(i).Location.Y - (Bodies(i).Size / 2), _
                                                               Bodies(i).Size, Bodies(i).Size), New Rectangle(95, 123, 31, 31), _
                                                               Color.White)
                        Case 20 To 40
                            SpriteBatch.Draw(Textures.SS, New Rectangle(Bodies(i).Location.X - (Bodies(i).Size / 2), Bodies(i).Location.Y - (Bodies(i).Size / 2), _
                                                               Bodies(i).Size, Bodies(i).Size), New Rectangle(95, 92, 31, 31), _
                                                               Color.White)
                        Case 40 To 60
                            SpriteBatch.Draw(Textures.SS, New Rectangle(Bodies(i).Location.X - (Bodies(i).Size / 2), Bodies(i).Location.Y - (Bodies(i).Size / 2), _
                                                               Bodies(i).Size, Bodies(i).Size), New Rectangle(1, 61, 31, 31), _
                                                               Color.White)
                        Case 60 To 80
                            SpriteBatch.Draw(Textures.SS, New Rectangle(Bodies(i).Location.X - (Bodies(i).Size / 2), Bodies(i).Location.Y - (Bodies(i).Size / 2), _
                                                               Bodies(i).Size, Bodies(i).Size), New Rectangle(64, 61, 31, 31), _
                                                               Color.White)
                        ' Sizes in this range are drawn at a fixed 50 by 50, whatever their Size,
                        ' with a dark grey tint.
                        Case 195 To 209
                            SpriteBatch.Draw(Textures.SS, New Rectangle(Bodies(i).Location.X - 25, Bodies(i).Location.Y - 25, _
                                                               50, 50), New Rectangle(32, 30, 31, 31), _
                                                               New Color(20, 20, 20))
                        ' A new random tint is picked on every Draw call, so these bodies change
                        ' colour each frame.
                        Case 210 To 500
                            SpriteBatch.Draw(Textures.SS, New Rectangle(Bodies(i).Location.X - (Bodies(i).Size / 2), Bodies(i).Location.Y - (Bodies(i).Size / 2), _
                                                               Bodies(i).Size, Bodies(i).Size), New Rectangle(32, 30, 31, 31), _
                                                               New Color(GetRandom(20, 255), GetRandom(20, 255), GetRandom(20, 255)))
                        ' Because it is listed last, this case only receives sizes strictly
                        ' between 80 and 195, drawn in the body's own colour.
                        Case 80 To 195
                            SpriteBatch.Draw(Textures.SS, New Rectangle(Bodies(i).Location.X - (Bodies(i).Size / 2), Bodies(i).Location.Y - (Bodies(i).Size / 2), _
                                                               Bodies(i).Size, Bodies(i).Size), New Rectangle(32, 30, 31, 31), _
                                                               Bodies(i).Colour)
                    End Select
                End If

            End If
        Next
        SpriteBatch.End()
    End Sub
End Class
