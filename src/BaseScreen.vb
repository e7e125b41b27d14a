''' <summary>
''' Every hook does nothing by default; screens override only the ones they need.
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
End Class
