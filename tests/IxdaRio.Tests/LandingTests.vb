Public Class LandingTests
    ''' <summary>
    ''' A new game at the Sun, in orbit of body b as CelestialBodyMenu's travel leaves it.
    ''' </summary>
    Private Sub InOrbit(b As Integer)
        DataBase.LOAD_SunSS() : Stars.LoadDefaults() : DataBase.ORESLOAD() : DataBase.UPGRADELOAD()
        PlayerShit.Reset() : PCInfo.Reset()
        PCInfo.Body = b : PCInfo.BodyName = DataBase.CB_SunSS(b).Name
        Start(New Orbit())
        Orbit.Body = b
        Frame()
    End Sub

    ''' <summary>
    ''' From Earth's orbit menu to the surface, the probe put at height h with speed v over ground
    ''' at y (flat, or rough when rough), until it touches down.
    ''' </summary>
    Private Sub Landed(y As Integer, h As Integer, v As Single, Optional rough As Boolean = False)
        InOrbit(3)
        Press(Keys.Down) : Press(Keys.Down) : Press(Keys.Enter)
        Assert.Equal({"Descend"}, Names())
        Press(Keys.Enter)
        Assert.Equal({"Landing", "Weather", "Genterr"}, Names())
        For i = Landing.exx To Landing.exx + 700
            GenerateTerrain.Terrain(i).Y = If(rough And i Mod 2 = 0, y + 12, y)
        Next
        Landing.Height = h : Landing.Vel = New Vector2(0, v)
        Until(Function() Landing.landed)
    End Sub

    ''' <summary>
    ''' Frames (holding key) until done: a slow frame may run more than one game tick.
    ''' </summary>
    Private Sub Until(done As Func(Of Boolean), Optional key As Keys = Keys.None)
        For i = 1 To 3000
            If done() Then Return
            Frame(key)
        Next
        Assert.True(done())
    End Sub

    <Fact>
    Public Sub OrbitShowsMenuMoonsAndInfo()
        InOrbit(3)
        Assert.Equal({"Orbit", "Omenu"}, Names())
        Dim ship As Point = Field(ScreenManager.Screens(0), "playerpos")
        Frames(5)
        Assert.NotEqual(ship, Field(ScreenManager.Screens(0), "playerpos"))
        ' A body that cannot be landed on still opens its list on the first moon.
        DataBase.CB_SunSS(3).landable = False
        Press(Keys.Enter)
        Assert.Equal("Moon", CType(Field(ScreenManager.Screens(1), "Sattelites"), List(Of MenuEntry))(0).Text)
        Press(Keys.Enter)
        Assert.Equal({10, 10}, {PCInfo.Body, Orbit.Body})
        Assert.Equal("Moon", PCInfo.BodyName)
        Press(Keys.Down) : Press(Keys.Down) : Press(Keys.Enter)
        Assert.True(Field(ScreenManager.Screens(1), "infoshow"))
        Press(Keys.Up) : Press(Keys.Up) : Press(Keys.Enter)
        Assert.Equal({3, 3}, {PCInfo.Body, Orbit.Body})
        Assert.Equal("Earth", PCInfo.BodyName)
        InOrbit(5)
        Assert.False(CType(Field(ScreenManager.Screens(1), "Entries"), List(Of MenuEntry))(2).Enabled)
        Press(Keys.Down)
        Assert.Equal(3, Field(ScreenManager.Screens(1), "MenuSelect"))
    End Sub

    <Fact>
    Public Sub SlowProbeLandsAndReleasesRover()
        Landed(300, 140, 1)
        Assert.Equal(0, GenerateTerrain.deathtype)
        Press(Keys.Enter)
        Assert.True(Landing.released)
        Assert.Contains("Rover", Names())
    End Sub

    <Fact>
    Public Sub FastProbeCrashesAndIsLostWithItsLoad()
        PlayerShit.Ores(100) = 7
        Landed(300, 200, 8)
        Assert.Equal(1, GenerateTerrain.deathtype)
        Until(Function() Names().SequenceEqual({"Orbit", "Omenu"}))
        Assert.Equal(5, PlayerShit.probes)
        Assert.Equal({0, 0}, {PlayerShit.Ores(100), PlayerShit.Ores(0)})
    End Sub

    <Fact>
    Public Sub RoverMinesDocksAndProbeReturnsWithCargo()
        Landed(300, 140, 1)
        Press(Keys.Enter) : Press(Keys.Enter)
        Assert.Contains("RoverMenu", Names())
        Press(Keys.Down) : Press(Keys.Enter)
        Assert.Equal(3, Rover.stait)
        Until(Function() Rover.stait = 1)
        Dim ore = Rover.Ores.Take(24).ToArray()
        Assert.True(ore.Sum() > 0)
        Frames(7, Keys.D)
        Press(Keys.Enter) : Press(Keys.Down) : Press(Keys.Down) : Press(Keys.Enter)
        Assert.False(Landing.released)
        Assert.DoesNotContain("Rover", Names())
        Assert.Equal(ore, PlayerShit.Ores.Skip(100).Take(24).ToArray())
        Assert.Equal(0, PlayerShit.Ores.Take(24).Sum())
        ' A stronger engine keeps the climb short.
        PlayerShit.Thrust = 2
        Until(Function() Names().SequenceEqual({"Ascend"}), Keys.W)
        Assert.Equal(ore, PlayerShit.Ores.Take(24).ToArray())
        Assert.Equal(0, PlayerShit.Ores.Skip(100).Sum())
        Until(Function() Names().SequenceEqual({"Orbit", "Omenu"}))
    End Sub

    <Fact>
    Public Sub ProbeFallsUnderGravityLessAirAndParachuteDrag()
        ' tyme counts the ticks run: the speed is compared with a free fall of as many ticks.
        Dim fall = Function(b As Integer, chute As Boolean)
                       InOrbit(b)
                       Start(New Landing)
                       Landing.Height = 0
                       Frames(10, If(chute, Keys.Enter, Keys.None))
                       Return Landing.Vel.Y / (Landing.tyme * DataBase.CB_SunSS(b).Gravity)
                   End Function
        Assert.Equal(1, fall(10, False), 3)
        Assert.InRange(fall(3, False), 0.8F, 0.995F)
        Assert.True(Landing.Height < 0)
        Assert.InRange(fall(3, True), 0.2F, 0.75F)
        ' Mars's chute holds the fall under half a pixel a tick, and the fall still goes on.
        fall(4, True)
        Landing.Height = 3000
        Frames(300, Keys.Enter)
        Assert.InRange(Landing.Height, 2750, 2950)
    End Sub

    <Fact>
    Public Sub OceanWorldsAreMostlyLandAroundTheStart()
        ' Earth, and the first generated ocean world: the sea fills the lows of the generated ground.
        InOrbit(3)
        PCInfo.Seed = 562121 : Stars.LoadDefaults()
        Dim ocean = 0
        Dim star = Enumerable.Range(10, 9000).First(Function(s)
                                                         DataBase.LOAD_StarModule(s)
                                                         ocean = Array.FindIndex(DataBase.CB_StarModule, Function(b) b IsNot Nothing AndAlso b.hasocean)
                                                         Return ocean > 0
                                                     End Function)
        For Each world In {"Sun", Stars.Locations(star).Name}
            PCInfo.StarName = world : PCInfo.Body = If(world = "Sun", 3, ocean)
            Dim land = 0
            For i = 1 To 60
                Dim g As New GenerateTerrain
                ' The probe's footprint at the start column meets ground above the sea.
                If Enumerable.Range(50320, 15).Min(Function(x) GenerateTerrain.Terrain(x).Y) < GenerateTerrain.sl Then land += 1
            Next
            Assert.InRange(land, 31, 59)
        Next
    End Sub

    <Fact>
    Public Sub SlowTouchdownOnRoughGroundCrashes()
        Landed(300, 140, 1, True)
        Assert.Equal(1, GenerateTerrain.deathtype)
    End Sub

    <Fact>
    Public Sub EachRoverStartsDriving()
        Landed(300, 140, 1)
        Press(Keys.Enter)
        PlayerShit.energy = 0.05
        Frames(3, Keys.D)
        Assert.False(Landing.released)
        Press(Keys.Enter)
        Dim x = Landing.exx
        Frames(3, Keys.D)
        Assert.Equal(x + 3, Landing.exx)
    End Sub
End Class
