''' <summary>
''' Issue "Build, CI and start": the start, the front menus, help and the screen manager's rules.
''' </summary>
Public Class FrontTests
    ''' <summary>
    ''' Records the calls the screen manager makes.
    ''' </summary>
    Private Class Probe
        Inherits BaseScreen
        ''' <summary>
        ''' Holds "input" and "update" in call order, so a test can see whether a paused, newly
        ''' added or unloaded screen was reached.
        ''' </summary>
        Public Calls As New List(Of String)
        ''' <summary>
        ''' Runs inside HandleInput, which lets a test change the screen list in the middle of the
        ''' manager's pass.
        ''' </summary>
        Public OnInput As Action
        Sub New(name As String)
            Me.Name = name
        End Sub
        Public Overrides Sub HandleInput()
            Calls.Add("input")
            If OnInput IsNot Nothing Then OnInput()
        End Sub
        Public Overrides Sub Update()
            Calls.Add("update")
        End Sub
    End Class

    <Fact>
    Public Sub NoticeHandsOverToTitleAndMenuOnEnterOrAfterFiveSeconds()
        Start(New Notice)
        Press(Keys.Enter)
        ' Enter on the notice replaces it with the title and main menu in that order.
        Assert.Equal({"TitleScreen", "MainMenu"}, Names())
        Start(New Notice)
        ' 320 frames leaves a margin past the five-second hand-over.
        Frames(320)
        Assert.Equal({"TitleScreen", "MainMenu"}, Names())
    End Sub

    <Fact>
    Public Sub MenuWrapsAndOptionsFlipsHintsThenBackReturns()
        ' slide is shared, so it is reset here to keep an earlier test from moving the menu.
        MainMenu.slide = 0
        Dim menu As New MainMenu
        Start(New TitleScreen, menu)
        ' Up from entry 0 wraps to the last index, 3, so the menu has four entries; two Downs then
        ' go 3 to 0 to 1, which opens Options.
        Press(Keys.Up)
        Assert.Equal(3, Field(menu, "MenuSelect"))
        Press(Keys.Down)
        Press(Keys.Down)
        Assert.Equal(1, Field(menu, "MenuSelect"))
        Press(Keys.Enter)
        Assert.Equal({"Options"}, Names())
        Dim options = ScreenManager.Screens(0)
        ' hints is read before the toggle, so each Enter on entry 1 must flip it and relabel the
        ' entry, and the second Enter restores it.
        Dim hints = PlayerShit.Hints
        Press(Keys.Down)
        Press(Keys.Enter)
        Assert.Equal(Not hints, PlayerShit.Hints)
        Assert.Equal(If(hints, "Hints: Off", "Hints: On"), DirectCast(Field(options, "Entries"), List(Of MenuEntry))(1).Text)
        Press(Keys.Enter)
        Assert.Equal(hints, PlayerShit.Hints)
        ' Up moves back to entry 0, which closes Options and brings back the title and menu.
        Press(Keys.Up)
        Press(Keys.Enter)
        Assert.Equal({"TitleScreen", "MainMenu"}, Names())
    End Sub

    <Fact>
    Public Sub CreditsScrollAndEscapeReturns()
        Dim credits As New Credits
        Start(credits)
        Frames(30)
        Assert.True(Field(credits, "scroll") > 0)
        Press(Keys.Escape)
        Assert.Equal({"TitleScreen", "MainMenu"}, Names())
    End Sub

    <Fact>
    Public Sub HelpOpensOnceOverPausedScreensAndEscapeResumes()
        Dim below As New Probe("Below")
        Start(below)
        ' ScreenManager opens HELP only while PlayerShit.HALP is False, so the second H adds no
        ' second HELP screen.
        Press(Keys.H)
        Press(Keys.H)
        Assert.Equal({"Below", "HELP"}, Names())
        below.Calls.Clear()
        Frames(2)
        ' Below is paused by PauseAll, so it gets neither input nor update while HELP is up.
        Assert.Empty(below.Calls)
        Press(Keys.Escape)
        ' Below comes before HELP in the list, so it can only get input on a pass after the one
        ' that handles Escape.
        Frame()
        Assert.Equal({"Below"}, Names())
        Assert.Contains("input", below.Calls)
    End Sub

    <Fact>
    Public Sub GameSelectorStartsTheSimulation()
        Start(New GameSelector)
        Press(Keys.Enter)
        Assert.Equal({"Atoms"}, Names())
        Assert.Equal(0, Info.Mode)
        Frames(5)
        ' Regen gives each body a positive size, and a Color built from three channels is opaque.
        Assert.True(Atoms.Bodies.All(Function(b) b.Size >= 1 And b.Colour.A > 0))
        Press(Keys.Escape)
        Assert.Equal({"GameSelector"}, Names())
    End Sub

    <Fact>
    Public Sub PullLiesAlongTheLongerSide()
        ' Bodies is shared, so the list is saved here and put back after the check.
        Dim kept = Atoms.Bodies
        ' With a at (100,100) and the other body at (100,200), the offset is purely vertical, so
        ' the pull must leave HVEL at 0 and make VVEL positive, towards y = 200.
        Dim a As New Pluxars With {.Index = 0, .Size = 10, .LouX = 100, .Louy = 100, .HVEL = 0, .VVEL = 0}
        Atoms.Bodies = {a, New Pluxars With {.Index = 1, .Size = 10, .LouX = 100, .Louy = 200}}
        a.Logik()
        Assert.Equal(0.0F, a.HVEL)
        Assert.True(a.VVEL > 0)
        Atoms.Bodies = kept
    End Sub

    <Fact>
    Public Sub TestScreenLivesFiveSecondsThenShutsDown()
        Dim t As New TestScreen
        Start(t)
        Frames(2)
        Assert.Contains(t, ScreenManager.Screens)
        Frames(305)
        Assert.DoesNotContain(t, ScreenManager.Screens)
    End Sub

    <Fact>
    Public Sub AddedScreenWaitsAFrameAndUnloadedScreenIsRemovedAfterThePass()
        Dim late As New Probe("Late")
        Dim first As New Probe("First") With {.OnInput = Sub()
                                                            ScreenManager.AddScreen(late)
                                                            ScreenManager.UnloadScreen("Second")
                                                        End Sub}
        Dim second As New Probe("Second")
        Start(first, second)
        ' late is in Added during this pass and is skipped. Second is unloaded in first's
        ' HandleInput before its own turn, so it gets no calls, and RemoveAll drops it after the
        ' loop.
        Frame()
        Assert.Empty(late.Calls)
        Assert.Empty(second.Calls)
        Assert.Equal({"First", "Late"}, Names())
        first.OnInput = Nothing
        ' On the next pass Added has been cleared, so late gets input and then update.
        Frame()
        Assert.Equal({"input", "update"}, late.Calls)
    End Sub

    <Fact>
    Public Sub KillAllKeepsOnlyTheNamedAndPauseAllSparesIt()
        Dim a As New Probe("A"), b As New Probe("B"), c As New Probe("C")
        Start(a, b, c)
        Frame()
        ' A and C go into Paused, and B is the only screen still served.
        ScreenManager.PauseAll("B")
        a.Calls.Clear() : b.Calls.Clear()
        Frame()
        Assert.Empty(a.Calls)
        Assert.NotEmpty(b.Calls)
        ScreenManager.ResumeAll()
        Frame()
        Assert.NotEmpty(a.Calls)
        ' KillAll unloads A and C at once, but they leave Screens only in the RemoveAll at the end
        ' of the next Frame.
        ScreenManager.KillAll("B")
        Frame()
        Assert.Equal({"B"}, Names())
    End Sub
End Class
