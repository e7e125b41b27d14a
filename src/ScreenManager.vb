Imports Microsoft.Xna.Framework.Input

''' <summary>
''' Holds the live screens. They draw in the order added; each frame every active, unpaused screen
''' gets HandleInput then Update, bottom to top, over a snapshot of the list.
''' </summary>
Public Class ScreenManager
    Public Shared Screens As New List(Of BaseScreen)
    Public Shared Paused As New List(Of BaseScreen)
    Private Shared Added As New List(Of BaseScreen)

    Public Shared Sub AddScreen(ByVal screen As BaseScreen)
        Screens.Add(screen)
        Added.Add(screen)
    End Sub
    Public Shared Sub UnloadScreen(ByVal name As String)
        For Each screen In Screens.ToArray()
            If screen.Name = name Then screen.Unload()
        Next
    End Sub
    ''' <summary>
    ''' Unloads every screen but the named one.
    ''' </summary>
    Public Shared Sub KillAll(ByVal name As String)
        For Each screen In Screens.ToArray()
            If screen.Name <> name Then screen.Unload()
        Next
    End Sub
    ''' <summary>
    ''' Pauses every screen but the named one: they still draw, but get no input or update.
    ''' </summary>
    Public Shared Sub PauseAll(ByVal name As String)
        For Each screen In Screens
            If screen.Name <> name And Not Paused.Contains(screen) Then Paused.Add(screen)
        Next
    End Sub
    Public Shared Sub ResumeAll()
        Paused.Clear()
    End Sub

    Public Sub Update()
        Added.Clear()
        If Input.KeyPressed(Keys.H) And PlayerShit.HALP = False And Not Screens.Exists(Function(s) s.Name = "Naming") Then
            PlayerShit.HALP = True
            PauseAll("HELP")
            AddScreen(New HELP)
        End If
        For Each screen In Screens.ToArray()
            If screen.State = ScreenState.Active And Not Paused.Contains(screen) And Not Added.Contains(screen) Then
                screen.HandleInput()
                If screen.State = ScreenState.Active Then screen.Update()
            End If
        Next
        Screens.RemoveAll(Function(s) s.State = ScreenState.ShutDown)
        Paused.RemoveAll(Function(s) s.State = ScreenState.ShutDown)
    End Sub
    Public Sub Draw()
        For Each screen In Screens.ToArray()
            If screen.State <> ScreenState.Hidden And screen.State <> ScreenState.ShutDown Then screen.Draw()
        Next
    End Sub
End Class
