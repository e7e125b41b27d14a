''' <summary>
''' Base for game screens: subclasses override the empty HandleInput, Update and Draw hooks, and
''' Unload marks the screen ShutDown. NewSters builds the random star field that screens draw as a
''' backdrop.
''' </summary>
Public MustInherit Class BaseScreen
    Public Name As String = ""
    Public State As ScreenState = ScreenState.Active
    Public Position As Single
    Public Focused As Boolean = False
    Public GrabFocus As Boolean = True
    Public Overridable Sub HandleInput()

    End Sub
    Public Overridable Sub Update()

    End Sub
    Public Overridable Sub Draw()

    End Sub
    Public Overridable Sub Unload()
        State = ScreenState.ShutDown
    End Sub
    ''' <summary>
    ''' A star field: count one- or two-pixel stars at random places of the 1280x720 screen.
    ''' </summary>
    Protected Shared Function NewSters(ByVal count As Integer) As Microsoft.Xna.Framework.Rectangle()
        ' The array holds exactly count rectangles, indexes 0 to count - 1, so a count of 0 gives
        ' an empty array.
        Dim sters(count - 1) As Microsoft.Xna.Framework.Rectangle
        For i = 0 To count - 1
            Dim size As Integer = Randomz.GetRandom(1, 3)
            sters(i) = New Microsoft.Xna.Framework.Rectangle(Randomz.GetRandom(0, 1280), Randomz.GetRandom(0, 720), size, size)
        Next
        Return sters
    End Function
End Class
