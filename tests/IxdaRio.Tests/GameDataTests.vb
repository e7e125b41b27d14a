''' <summary>
''' Issue "New game, load game and the data they read".
''' </summary>
Public Class GameDataTests
    ''' <summary>
    ''' Save.Write writes to this path, and Options deletes it. Deleting it first makes the Naming
    ''' test start with no save.
    ''' </summary>
    Private Shared ReadOnly SaveFile As String = Save.loc & "Sav.evraro"

    Private Shared Sub TypeSeed(seed As String)
        For Each ch In seed
            ' XNA letter keys share their values with upper-case character codes, so AscW("A"c) =
            ' 65 = Keys.A. The shift-only frame after it releases the letter, which lets a
            ' repeated letter such as "HH" count as a new press.
            Frame(Keys.LeftShift, CType(AscW(ch), Keys))
            Frame(Keys.LeftShift)
        Next
    End Sub

    <Fact>
    Public Sub NewGameFromATypedSeedStartsAtTheSunWithEverythingReset()
        ' These values are set dirty on purpose, so the asserts below prove that a new game resets
        ' each of them.
        PlayerShit.Moneys = 5 : PlayerShit.fuel = 1 : PlayerShit.Upgrades(2) = True : PCInfo.StarName = "Kerbol"
        ' Stale zoom values are left here for the reset check at the end of the test.
        StarModule.scale = 30 : StarModule.offset = New Point(900, -400) : StarModule.offsetRAW = New Point(30, -13)
        Dim naming As New Naming
        Start(naming)
        TypeSeed("AB")
        Press(Keys.Enter)
        Assert.Equal({"SunSS"}, Names())
        ' This is the seed Naming gives "AB". GalaxyFollowsTheSeed uses the same number.
        Assert.Equal(562121, PCInfo.Seed)
        Assert.Equal(100, PlayerShit.Moneys)
        Assert.Equal(100.0, PlayerShit.fuel)
        Assert.False(PlayerShit.Upgrades(2))
        Assert.Equal("Sun", PCInfo.StarName)
        Assert.Equal("Earth", DataBase.CB_SunSS(3).Name)
        ' The first arrival at a star zooms in on it, whatever the last game left.
        Assert.Equal({0, 0, 0, 0, 0}, {StarModule.scale, StarModule.offset.X, StarModule.offset.Y, StarModule.offsetRAW.X, StarModule.offsetRAW.Y})
    End Sub

    <Fact>
    Public Sub SeedTypingTakesHStopsAtTwentyAndBackspaceOnEmptyDoesNothing()
        Dim naming As New Naming
        Start(naming)
        ' Backspace on an empty name must leave it empty and not throw.
        Press(Keys.Back)
        Assert.Equal("", CStr(Field(naming, "nayme")))
        ' H is a seed letter here, not the help key.
        TypeSeed("SHH")
        Assert.Equal("SHH", CStr(Field(naming, "nayme")))
        Assert.Equal({"Naming"}, Names())
        ' 25 Qs are typed, but the name keeps at most 20 characters.
        TypeSeed(New String("Q"c, 25))
        Assert.Equal(20, CStr(Field(naming, "nayme")).Length)
    End Sub

    <Fact>
    Public Sub SaveLoadsBackThroughNamingAndOptionsDeletesIt()
        IO.File.Delete(SaveFile)
        Start(New Naming)
        ' With no save file, Space stays on Naming.
        Press(Keys.Space)
        Assert.Equal({"Naming"}, Names())

        DataBase.LOAD_SunSS() : DataBase.ORESLOAD() : DataBase.UPGRADELOAD()
        PlayerShit.Reset() : PCInfo.Reset()
        PCInfo.Seed = 4242
        PlayerShit.Moneys = 1234 : PlayerShit.Ores(5) = 7 : PlayerShit.Upgrades(21) = True
        ' Upgrade uses 20 and 23 are zeroed before writing, so the load must restore these values
        ' and not the table defaults.
        DataBase.Upgrades(20).Uses = 0 : DataBase.Upgrades(23).Uses = 0 : PlayerShit.Achievements(3) = 1
        Save.Write()
        Stars.LoadDefaults()
        ' Star 500's name under seed 4242 is captured before the reset, so the load must rebuild
        ' the galaxy from the saved seed.
        Dim galaxy = Stars.Locations(500).Name
        PlayerShit.Reset() : PCInfo.Reset() : Stars.LoadDefaults()

        Start(New Naming)
        Press(Keys.Space)
        Assert.Contains("TC_Main", Names())
        Assert.Equal(4242, PCInfo.Seed)
        Assert.Equal(1234, PlayerShit.Moneys)
        Assert.Equal(7, PlayerShit.Ores(5))
        Assert.True(PlayerShit.Upgrades(21))
        ' The saved uses in order: 21 is 1, 20 is 0, 22 is 1, 24 is 1 and 23 is 0.
        Assert.Equal({1, 0, 1, 1, 0}, {21, 20, 22, 24, 23}.Select(Function(u) DataBase.Upgrades(u).Uses).ToArray())
        Assert.Equal(1, PlayerShit.Achievements(3))
        Assert.Equal(galaxy, Stars.Locations(500).Name)

        Start(New Options)
        ' The third Options entry, index 2, deletes the save file.
        Press(Keys.Down) : Press(Keys.Down)
        Press(Keys.Enter)
        Assert.False(IO.File.Exists(SaveFile))
    End Sub

    <Fact>
    Public Sub HomeTableHasEarthItsMoonAndEverySlotFilled()
        DataBase.LOAD_SunSS()
        Dim earth = DataBase.CB_SunSS(3)
        ' Only slot 0 has Type 0. Every later body has some other type.
        Assert.Equal(0, DataBase.CB_SunSS(0).Type)
        Assert.True(DataBase.CB_SunSS.Skip(1).All(Function(b) b.Type <> 0))
        Assert.True(DataBase.CB_SunSS.Length > 91 And DataBase.CB_SunSS.All(Function(b) b IsNot Nothing))
        Assert.Equal("Moon", DataBase.CB_SunSS(10).Name)
        ' Earth, at index 3, has exactly one satellite, and its parint of 3 points back at Earth's
        ' own slot.
        Assert.True(earth.hassatt And earth.satts = 1)
        Assert.Equal("Moon", earth.Sattelites(0).Name)
        Assert.Equal(3, earth.Sattelites(0).parint)
        ' Each ore amount is either 0 or at least 1, with nothing between them.
        Assert.True(DataBase.CB_SunSS.All(Function(b) b.Colous.Length = 11 And b.Ores.Length >= 25 And b.Ores.All(Function(o) o = 0 Or o >= 1)))
        Assert.Contains("Asteroid", DataBase.CB_SunSS(11).Name)
    End Sub

    <Fact>
    Public Sub GalaxyFollowsTheSeedAndHoldsTheNamedStars()
        PCInfo.Seed = 562121
        Stars.LoadDefaults()
        Dim first = Stars.Locations.Select(Function(s) s.Name & s.loca.ToString()).ToArray()
        ' Loading twice with the same seed must rebuild names and positions exactly.
        Stars.LoadDefaults()
        Assert.Equal(first, Stars.Locations.Select(Function(s) s.Name & s.loca.ToString()).ToArray())
        Assert.Equal("Sun", Stars.Locations(0).Name)
        For Each name In {"Kerbol", "Alpha Centauri A", "Thanatos", "Kalamari", "Proletaria", "Blob", "Bramenia", "Autnagrag"}
            Assert.Contains(Stars.Locations, Function(s) s.Name = name And s.Handmade)
        Next
        ' Every star lies within 11000 of the screen centre (640, 360) on each axis, and no star
        ' keeps a placeholder name.
        Assert.True(Stars.Locations.All(Function(s) s.Name <> "None Selected" And s.Name <> "TradeCentre*" And Math.Abs(s.loca.X - 640) < 11000 And Math.Abs(s.loca.Y - 360) < 11000))
        Assert.Contains(Stars.Locations, Function(s) s.Aliens)
        ' A different seed must give a different galaxy.
        PCInfo.Seed = 1
        Stars.LoadDefaults()
        Assert.NotEqual(first, Stars.Locations.Select(Function(s) s.Name & s.loca.ToString()).ToArray())
    End Sub
End Class
