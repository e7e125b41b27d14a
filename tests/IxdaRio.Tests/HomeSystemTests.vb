''' <summary>
''' Drives the home star system through frames and key presses. Each test runs Home first, which
''' resets the shared database, galaxy and player statics and starts a SunSS at scale 30. The tests
''' then check the shared fields that SunSS and the screens it opens leave behind. Over centres a
''' body by setting the offset to minus its place times 30. That matches the drawing rule Drawpt =
''' 640 + place.X * 30 only at scale 30. SunSS keeps scale, offset and its scene flags in shared
''' fields, so skipping Home would carry one test's view into the next.
''' </summary>
Public Class HomeSystemTests
    ''' <summary>
    ''' A fresh game in the home system at scale 30, controls free, the Sun under the ship.
    ''' </summary>
    Private Shared Function Home() As SunSS
        DataBase.LOAD_SunSS() : Stars.LoadDefaults() : PlayerShit.Reset() : PCInfo.Reset()
        SunSS.scene = False : SunSS.freeze = False : SunSS.paused = False
        SunSS.scale = 30 : SunSS.offset = Point.Zero : SunSS.offsetRAW = Point.Zero
        Dim s As New SunSS
        Start(s)
        Return s
    End Function

    Private Shared Sub Over(n As Integer)
        Dim p As Point = DataBase.CB_SunSS(n).Place()
        SunSS.offset = New Point(-p.X * 30, -p.Y * 30)
    End Sub

    <Fact>
    Public Sub OpeningSceneThenFlyAndHoverEarth()
        Home()
        ' The opening scene starts at scale 1 and frozen, and within 140 frames it must reach
        ' scale 30 and free the controls.
        SunSS.scale = 1 : SunSS.scene = True : SunSS.freeze = True
        Frames(140)
        Assert.Equal(30, SunSS.scale)
        Assert.False(SunSS.freeze)
        Dim y As Integer = SunSS.offset.Y
        Frames(5, Keys.Up)
        ' Holding Up raises offset.Y, which moves the view and not the bodies.
        Assert.True(SunSS.offset.Y > y)
        Dim orbit As Double = DataBase.CB_SunSS(3).orbit
        Frame()
        Assert.True(DataBase.CB_SunSS(3).orbit > orbit)
        ' Space pauses the system, so Earth's orbit angle stops changing.
        Press(Keys.Space)
        orbit = DataBase.CB_SunSS(3).orbit
        Frames(3)
        Assert.Equal(orbit, DataBase.CB_SunSS(3).orbit)
        Over(3)
        Frame()
        Assert.Equal("Earth", PCInfo.BodyName)
        Assert.Equal(3, PCInfo.Body)
    End Sub

    <Fact>
    Public Sub BodyMenuClosesAndTravelsFromTheSunToTheGalaxyMap()
        Home()
        Frame()
        ' Enter over the Sun opens CBMenu and freezes SunSS. Two Enters from SunSS travel on to
        ' the galaxy map at scale 1.
        Press(Keys.Enter)
        Assert.Equal({"SunSS", "CBMenu"}, Names())
        Assert.True(SunSS.freeze)
        Press(Keys.Escape)
        Assert.Equal({"SunSS"}, Names())
        Assert.False(SunSS.freeze)
        Press(Keys.Enter)
        Press(Keys.Enter)
        Assert.Equal({"Galaxy Map"}, Names())
        Assert.Equal(1, SunSS.scale)
    End Sub

    <Fact>
    Public Sub OrbitEnteredAtAnyZoomIsLeftOverTheBody()
        Home()
        SunSS.scale = 3
        Dim p As Point = DataBase.CB_SunSS(3).Place()
        ' This is the same centring as Over but at scale 3, which checks that entering orbit does
        ' not depend on zoom.
        SunSS.offset = New Point(-p.X * 3, -p.Y * 3)
        Frame()
        Press(Keys.Enter) : Press(Keys.Enter)
        Frame()
        Assert.Equal({"Orbit", "Omenu"}, Names())
        Press(Keys.Up) : Press(Keys.Enter)
        Frame()
        Assert.Equal({"SunSS"}, Names())
        Assert.Equal("Earth", PCInfo.BodyName)
    End Sub

    <Fact>
    Public Sub GalaxyMapHyperdrivesToAStarAndBackToTheSun()
        Home()
        Dim a As Star = Stars.Locations(1)
        ' This centres star 1 under the 640x360 screen centre, so it is selected. HyperDrive.Route
        ' then holds star 0 to star 1.
        PCInfo.POS_GM = New Point(640 - a.loca.X - a.Size \ 2, 360 - a.loca.Y - a.Size \ 2)
        Start(New Galaxy_Map)
        Frame()
        Assert.Equal("Alpha Centauri A", PCInfo.StarName)
        Press(Keys.Enter)
        Assert.Equal({"HyperDrive"}, Names())
        Assert.Equal(New Point(0, 1), HyperDrive.Route)
        ' Coming back from star 1, Enter on the Sun flies the whole way to SunSS.
        PCInfo.CurrentStarNo = 1
        PCInfo.POS_GM = Point.Zero
        Start(New Galaxy_Map)
        Frame()
        Press(Keys.Enter)
        ' The hyperdrive takes some frames, so the loop waits up to 600 for SunSS to appear.
        For i = 1 To 600
            If Names().Contains("SunSS") Then Exit For
            Frame()
        Next
        Assert.Equal({"SunSS"}, Names())
        Assert.Equal(0, PCInfo.CurrentStarNo)
        Assert.True(SunSS.scene)
    End Sub

    <Fact>
    Public Sub GalaxyMapEnterOnNothingDoesNothing()
        Home()
        ' This view lies beyond every star, since the galaxy keeps each star within 11000 of the
        ' centre.
        PCInfo.POS_GM = New Point(-11000, -11000)
        Start(New Galaxy_Map)
        Frame()
        Assert.Equal("None Selected", PCInfo.StarName)
        Press(Keys.Enter)
        Assert.Equal({"Galaxy Map"}, Names())
    End Sub

    <Fact>
    Public Sub BodiesOrbitTheirParentAndArePlacedFromOffsetAndScale()
        Home()
        Frames(3)
        Dim earth As SolarBody = DataBase.CB_SunSS(3), moon As SolarBody = DataBase.CB_SunSS(10)
        Dim p As Point = earth.Place()
        ' Earth orbits at radius 170 in place units, and the Moon orbits 13 to 15 units from it.
        Assert.Equal(New Point(CInt(170 * Math.Cos(earth.orbit)), CInt(170 * Math.Sin(earth.orbit))), p)
        Assert.Equal(p, moon.Parent)
        Assert.InRange(Vector2.Distance(p.ToVector2(), moon.Place().ToVector2()), 13, 15)
        Assert.Equal(New Point(640 + p.X * 30, 360 + p.Y * 30), earth.Drawpt)
        ' The draw size of 240 is 8 place units times scale 30.
        Assert.Equal(New Point(240, 240), earth.DrawSz)
        Frame(Keys.A)
        ' One frame of A moves the drawn position 30 pixels right.
        Assert.Equal(640 + 30 + earth.Place().X * 30, earth.Drawpt.X)
    End Sub

    <Fact>
    Public Sub HoverNeedsTheCentreStrictlyInsideTheBox()
        Home()
        SunSS.paused = True
        Over(3)
        ' Earth's box is 240 wide, so its half-width is 120. Moving 119 from the centre still
        ' counts as inside, while 121 in total is outside.
        SunSS.offset.X -= 119
        Frame()
        Assert.Equal("Earth", PCInfo.BodyName)
        SunSS.offset.X -= 2
        Frame()
        Assert.Equal("None", PCInfo.BodyName)
        ' The Sun's box is 50 * scale wide.
        SunSS.offset = New Point(749, 0)
        Frame()
        Assert.Equal("Sun", PCInfo.BodyName)
    End Sub

    <Fact>
    Public Sub ZoomKeepsTheDistanceFlown()
        Home()
        Frame()
        Frames(5, Keys.Up)
        Frames(20)
        Dim flown As Point = SunSS.offset
        Assert.True(flown.Y > 0)
        Press(Keys.O)
        ' O zooms out by one step, and the offset is scaled by 29/30, so the spot flown to stays
        ' in view.
        Assert.Equal(29, SunSS.scale)
        Assert.Equal(CInt(flown.Y * 29 / 30), SunSS.offset.Y)
    End Sub

    <Fact>
    Public Sub ShipStopsAtTheEdgeWithAWarning()
        Dim s As SunSS = Home()
        SunSS.offset = New Point(49990, 0)
        Frames(10, Keys.Left)
        ' The offset stops at 50000 on the X axis, shows the out-of-bounds warning, and clears it
        ' back at 47000.
        Assert.Equal(50000, SunSS.offset.X)
        Assert.True(Field(s, "outofb"))
        Assert.True(Field(s, "fade") > 0)
        SunSS.offset = New Point(47000, 0)
        Frame()
        Assert.False(Field(s, "outofb"))
    End Sub

    <Fact>
    Public Sub MissilesAreSpentAndBurstOnABody()
        Dim s As SunSS = Home()
        SunSS.paused = True
        Over(3)
        PlayerShit.Missile = 1
        Frame()
        Press(Keys.Y)
        ' A missile fired over Earth uses up the only one and records body 3 as its target. A
        ' second Y with none left launches nothing.
        Assert.Equal(0, PlayerShit.Missile)
        Dim m As Missile = CType(Field(s, "missilea"), Missile())(0)
        Assert.False(m.goin)
        Assert.False(m.ready)
        Assert.Equal(3, m.hitBody)
        Press(Keys.Y)
        Assert.Equal(0, PlayerShit.Missile)
        Assert.False(CType(Field(s, "missilea"), Missile())(1).goin)
        Frames(200)
        ' After its burst, the missile becomes ready again within 200 frames.
        Assert.True(m.ready)
    End Sub
End Class
