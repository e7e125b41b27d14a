Imports System.Reflection

' One game for the whole run (a process runs one game); tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives the real Game1 one frame at a time with the keys a test holds down.
''' </summary>
Public Module Play
    Private ReadOnly CurrentKeys As FieldInfo = GetType(Input).GetField("CurrentKeyState", BindingFlags.NonPublic Or BindingFlags.Static)
    Private ReadOnly GameTimer As FieldInfo = GetType(Game).GetField("_gameTimer", BindingFlags.NonPublic Or BindingFlags.Instance)
    Private ReadOnly PreviousTicks As FieldInfo = GetType(Game).GetField("_previousTicks", BindingFlags.NonPublic Or BindingFlags.Instance)
    Private ReadOnly Accumulated As FieldInfo = GetType(Game).GetField("_accumulatedElapsedTime", BindingFlags.NonPublic Or BindingFlags.Instance)
    Private Game As Game1

    ''' <summary>
    ''' Starts the game on first use and leaves only the given screens running.
    ''' </summary>
    Public Sub Start(ParamArray screens As BaseScreen())
        If Game Is Nothing Then
            Game = New Game1()
            Game.RunOneFrame()
        End If
        ' A fresh batch, in case a failed test left the last one open.
        Globals.SpriteBatch = New Graphics.SpriteBatch(Globals.Graphics.GraphicsDevice)
        ScreenManager.Screens.Clear()
        ScreenManager.Paused.Clear()
        PlayerShit.HALP = False
        Frame()
        For Each screen In screens
            ScreenManager.AddScreen(screen)
        Next
    End Sub

    ''' <summary>
    ''' Runs one frame with keys held; a key held now and not in the frame before is a press.
    ''' The game's clock is set one step behind, so the frame is exactly one fixed 1/60 s update.
    ''' </summary>
    Public Sub Frame(ParamArray keys As Keys())
        CurrentKeys.SetValue(Nothing, New KeyboardState(keys))
        PreviousTicks.SetValue(Game, DirectCast(GameTimer.GetValue(Game), Stopwatch).Elapsed.Ticks - Game.TargetElapsedTime.Ticks)
        Accumulated.SetValue(Game, TimeSpan.Zero)
        Game.RunOneFrame()
    End Sub

    ''' <summary>
    ''' Presses and releases a key: one frame down, one frame up.
    ''' </summary>
    Public Sub Press(key As Keys)
        Frame(key)
        Frame()
    End Sub

    Public Sub Frames(count As Integer, ParamArray keys As Keys())
        For i = 1 To count
            Frame(keys)
        Next
    End Sub

    Public Function Names() As String()
        Return ScreenManager.Screens.Select(Function(s) s.Name).ToArray()
    End Function

    ''' <summary>
    ''' Reads a private field of a screen.
    ''' </summary>
    Public Function Field(target As Object, name As String) As Object
        Return target.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(target)
    End Function
End Module
