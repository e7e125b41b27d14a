''' <summary>
''' Exercises the star-system screen and the battles started from it by running the real game frame
''' by frame through the Play driver. Each test first calls Arrive, which resets player and database
''' state, fixes the seed, loads the default stars, sets StarModule's shared view fields and adds a
''' fresh screen. Star picks a generated star by its aliens flag, and Bodies flattens the generated
''' body table into one string so that two systems can be compared. Because StarModule and Battle
''' keep their state in Shared fields, every test rebuilds that state before it reads them.
''' </summary>
Public Class StarTests
    ''' <summary>
    ''' A new game of seed "AB" at star n, as the hyperdrive leaves it: scene is the arrival zoom-in,
    ''' else the view is at scale 30 already (as Orbit_Menu and Battle come back).
    ''' </summary>
    Private Shared Function Arrive(n As Integer, Optional scene As Boolean = False) As StarModule
        ' With no screens given, Start clears the screen list and runs one empty frame, so nothing
        ' from the previous test is updated alongside the new StarModule.
        Start()
        PCInfo.Reset()
        PlayerShit.Reset()
        DataBase.ORESLOAD()
        DataBase.UPGRADELOAD()
        PCInfo.Seed = 562121
        Stars.LoadDefaults()
        PCInfo.StarNo = n
        PCInfo.StarName = Stars.Locations(n).Name
        ' These view fields are Shared, so they are set on every call; offset and offsetRAW go
        ' back to zero so no pan from an earlier test carries over.
        StarModule.scene = scene
        StarModule.freeze = scene
        StarModule.paused = False
        StarModule.scale = If(scene, 1, 30)
        StarModule.offset = Point.Zero
        StarModule.offsetRAW = Point.Zero
        Dim s As New StarModule
        ScreenManager.AddScreen(s)
        ' Callers read DataBase.CB_StarModule straight after this returns, so they rely on this
        ' single frame having filled it.
        Frame()
        Return s
    End Function

    ''' <summary>
    ''' Searches indices 10 to 9009 and returns the first whose Aliens flag matches, which skips low
    ''' indices such as the handmade star 3; First throws if none matches.
    ''' </summary>
    Private Shared Function Star(aliens As Boolean) As Integer
        Return Enumerable.Range(10, 9000).First(Function(i) Stars.Locations(i).Aliens = aliens)
    End Function

    ''' <summary>
    ''' Stops at the first empty slot and joins each body's name, distance, width, gas type and
    ''' packed colour, so two strings are equal only if every one of those fields matches.
    ''' </summary>
    Private Shared Function Bodies() As String
        Return String.Join(";", DataBase.CB_StarModule.TakeWhile(Function(b) b IsNot Nothing).Select(Function(b) b.Name & b.Dist & b.Size.X & b.gastype & b.Colour.PackedValue))
    End Function

    <Fact>
    Public Sub ArriveAtGeneratedStar()
        Dim n = Star(False)
        Arrive(n, True)
        ' 130 frames is about 2.17 s of fixed 1/60 s updates, long enough for the zoom-in to clear
        ' scene and freeze and reach scale 30.
        Frames(130)
        Assert.False(StarModule.scene Or StarModule.freeze)
        Assert.Equal(30, StarModule.scale)
        ' t(0) is the star and t(1) its first body; o keeps that body's orbit so the next ten
        ' frames can show that it moves.
        Dim t = DataBase.CB_StarModule, b = t(1), o = b.orbit
        Assert.Equal(Stars.Locations(n).Name, t(0).Name)
        Assert.True(t(0).satts >= 2 And t(0).Drawable And t(0).Showing And b.Showing And b.showme)
        Frames(10)
        Assert.NotEqual(o, b.orbit)
        Press(Keys.Space)
        ' Minus b's place times the scale of 30 moves the view onto b, and the following frame
        ' records b's name in PCInfo.BodyName.
        StarModule.offset = New Point(-b.Place().X * 30, -b.Place().Y * 30)
        Frame()
        Assert.Equal(b.Name, PCInfo.BodyName)
    End Sub

    <Fact>
    Public Sub HandmadeStarHasItsNamedBodies()
        Arrive(3)
        ' The parint check below shows that a moon follows its parent in the table and stores the
        ' parent's index.
        Dim t = DataBase.CB_StarModule, k = Array.FindIndex(t, Function(b) b.Name = "Kerbin")
        Assert.Equal("Kerbol", t(0).Name)
        Assert.Equal({"Moho", "Eve", "Gilly", "Kerbin", "Mun", "Minmas", "Duna", "Ike", "Dres", "Jool", "Laythe", "Vall", "Tylo", "Bop", "Pol", "Eeloo"}, t.Skip(1).Take(t(0).satts).Select(Function(b) b.Name))
        Assert.True(t(1).manual And t(k).hassatt And t(k + 1).parint = k)
        Assert.Equal({"Mun", "Minmas", "NAN"}, t(k).Sattelites.Select(Function(b) b.Name))
        Assert.Equal(PCInfo.StarName, "Kerbol")
    End Sub

    <Fact>
    Public Sub BattleWonReturnsToTheStarOnce()
        Arrive(Star(True))
        Dim count = StarModule.Aliens.Length
        ' Moves the view so the first alien sits at (640, 360); two frames later Battle has
        ' replaced the star screen.
        StarModule.offset = New Point(640 - StarModule.Aliens(0).location.X, 360 - StarModule.Aliens(0).location.Y)
        Frames(2)
        Assert.Equal({"Battle"}, Names())
        PlayerShit.Damage = 100
        Dim missiles = PlayerShit.Missile
        For Each e In Battle.enemies
            Battle.pos = e.location + New Vector2(0, 10)
            Press(Keys.Y)
            Frames(3)
        Next
        Assert.Equal(0, Battle.survivors)
        Battle.pos = New Vector2(640, 420)
        Press(Keys.Y)
        Frames(30)
        Assert.InRange(PlayerShit.Missile - missiles, 20, 40)
        Press(Keys.Enter)
        Frames(2)
        Assert.Equal({"StarModule"}, Names())
        Assert.Equal(count - 1, StarModule.Aliens.Length)
    End Sub

    <Fact>
    Public Sub BattleLostEndsInGameOver()
        Arrive(Star(True))
        ScreenManager.AddScreen(New Battle)
        ScreenManager.UnloadScreen("StarModule")
        Frame()
        PlayerShit.HP = 5
        PlayerShit.Moneys = 7
        ' A live enemy bullet on the player's position hits on the next frame; at 5 damage per
        ' hit, as in CheckforHits, HP goes from 5 to 0.
        Battle.enemies(0).Bullets(0).Inuse = True
        Battle.enemies(0).Bullets(0).loc = Battle.pos
        Frame()
        Assert.Equal({"Game Over"}, Names())
        ' The Game Over screen is updated 301 times directly with a fixed 21 ms step, about 6.3 s
        ' of its clock; the next game frame hands over to the title screens and money goes from 7
        ' back to 100.
        Globals.GameTime = New GameTime(TimeSpan.Zero, TimeSpan.FromMilliseconds(21))
        Dim over = ScreenManager.Screens(0)
        For i = 0 To 300
            over.Update()
        Next
        Frame()
        Assert.Equal({"TitleScreen", "MainMenu"}, Names())
        Assert.Equal(100, PlayerShit.Moneys)
    End Sub

    <Fact>
    Public Sub SameStarGivesSameSystem()
        ' a has no aliens and b has them, so a, b, a checks that regenerating a repeats its table
        ' instead of keeping b's.
        Dim a = Star(False), b = Star(True)
        Arrive(a)
        Dim first = Bodies()
        Arrive(b)
        Assert.NotEqual(first, Bodies())
        Arrive(a)
        Assert.Equal(first, Bodies())
    End Sub

    <Fact>
    Public Sub CheckforHitsOnlyWhatTheOwnerAims()
        Arrive(3)
        Dim bt As New Battle, e = Battle.enemies(0)
        Battle.pos = e.location
        Dim hp = e.HP
        ' Hits and misses sit on the box edges: (12, 9) is inside the fighter's half-sizes 12.5 by
        ' 9.5 while (13, 0) is out, and (9, 10) touches the player's 9 by 10 while (0, 11) is out.
        Dim mine As New Bullet With {.Inuse = True, .loc = e.location + New Vector2(12, 9)}
        mine.checkfor(e.location, 0)
        Assert.True(Not mine.Inuse And e.HP = hp - PlayerShit.Damage And e.hit = 10 And PlayerShit.HP = 100)
        Dim theirs As New Bullet With {.Owner = 0, .Inuse = True, .loc = e.location + New Vector2(9, 10)}
        theirs.checkfor(Battle.pos, 0)
        Assert.True(Not theirs.Inuse And PlayerShit.HP = 95 And e.HP = hp - PlayerShit.Damage)
        ' The boxes are the ships as Battle draws them: 25x19 a fighter, 18x20 the player.
        Dim miss As New Bullet With {.Inuse = True, .loc = e.location + New Vector2(13, 0)}
        miss.checkfor(e.location, 0)
        Dim theirMiss As New Bullet With {.Owner = 0, .Inuse = True, .loc = e.location + New Vector2(0, 11)}
        theirMiss.checkfor(Battle.pos, 0)
        ' With owner -1 the target is the large ship at (640, 360), so a hit at (66, -52) takes
        ' MS_HP from 50 by one Damage.
        Dim ms As New Bullet With {.Inuse = True, .loc = New Vector2(640 + 66, 360 - 52)}
        ms.checkfor(New Vector2(640, 360), -1)
        Assert.True(miss.Inuse And theirMiss.Inuse And PlayerShit.HP = 95 And Not ms.Inuse And Battle.MS_HP = 50 - PlayerShit.Damage)
        Assert.True(e.Bullets.All(Function(x) x.Owner = 0 And Not x.Inuse))
    End Sub

    <Fact>
    Public Sub SurvivorsCountDownAndRewardComesOnce()
        Arrive(3)
        ScreenManager.AddScreen(New Battle)
        Frame()
        Dim n = Battle.survivors
        Battle.enemies(0).HP = 0
        Frames(5)
        Assert.Equal(n - 1, Battle.survivors)
        Dim missiles = PlayerShit.Missile, iron = PlayerShit.Ores(1)
        For Each e In Battle.enemies
            e.HP = 0
        Next
        ' Twenty frames after every enemy and the large ship reach zero, the missile gain is still
        ' within 20 to 40 and the ore gain within 1 to 4, which checks that the reward is paid
        ' once and not on every frame.
        Battle.MS_HP = 0
        Frames(20)
        Assert.Equal(0, Battle.survivors)
        Assert.InRange(PlayerShit.Missile - missiles, 20, 40)
        Assert.InRange(PlayerShit.Ores(1) - iron, 1, 4)
    End Sub
End Class
