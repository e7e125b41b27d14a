Imports System.Reflection

''' <summary>
''' Walks the trading hall, its rooms and the older hall through the Play driver, starting each test
''' from the data and hall state that NewGame sets.
''' </summary>
Public Class TradeCentreTests
    ''' <summary>
    ''' The data a new game loads, and the hall's figure and doors at their start.
    ''' </summary>
    Private Shared Sub NewGame()
        ' After this, money is 100 and ores start empty, which the store and repair assertions
        ' count from.
        DataBase.LOAD_SunSS() : DataBase.ORESLOAD() : DataBase.UPGRADELOAD()
        PlayerShit.Reset() : PCInfo.Reset() : Stars.LoadDefaults()
        Stand()
    End Sub

    Private Shared Sub Stand()
        ' The hall's figure, entering and openness are Shared, so a door left open by one test
        ' would otherwise carry into the next.
        TC_Main.player = TC_Main.Standing : TC_Main.entering = 0 : TC_Main.openness = 0
    End Sub

    ''' <summary>
    ''' Opens the hall, stands in door n's zone, presses W and waits for the door; returns the top screen.
    ''' </summary>
    Private Shared Function Door(n As Integer) As BaseScreen
        Stand()
        Start(New TC_Main)
        ' Door zones are 200 apart from 160: door 1 at 160, door 2 at 360, door 5 at 960.
        TC_Main.player.X = 160 + (n - 1) * 200
        Press(Keys.W)
        ' 45 frames, 0.75 s, let the door open and its room come up, which is then the last
        ' screen.
        Frames(45)
        Return ScreenManager.Screens.Last()
    End Function

    <Fact>
    Public Sub DockingShowsTheHallAndSaves()
        NewGame()
        ' Deleting the save first means the Exists check below can only pass if docking wrote it.
        IO.File.Delete(Save.loc & "Sav.evraro")
        Start(New Enter)
        Frames(260)
        Dim hall = ScreenManager.Screens.Single()
        Assert.Equal("TC_Main", hall.Name)
        Assert.True(IO.File.Exists(Save.loc & "Sav.evraro"))
        Assert.Equal(460, TC_Main.player.Y)
        ' The ticker position stays below 1290, the value TickerRenewsItsHeadline shows it resets
        ' to.
        Assert.InRange(CInt(Field(hall, "Scroll")), 0, 1289)
        Assert.NotEqual(0, CInt(TC_Main.ScrollColour.A))
    End Sub

    <Fact>
    Public Sub StoreBuysAndSells()
        NewGame()
        Assert.IsType(Of TC_Store)(Door(2))
        ' One ore 0 costs 1 here: 100 and 0 become 99 and 1, then Shift with Enter buys ten more
        ' (89 and 11).
        Press(Keys.Enter)
        Assert.Equal({99, 1}, {PlayerShit.Moneys, PlayerShit.Ores(0)})
        ' The empty frame releases the keys, so the next Frame counts its key as a fresh press.
        Frame(Keys.RightShift, Keys.Enter) : Frame()
        Assert.Equal({89, 11}, {PlayerShit.Moneys, PlayerShit.Ores(0)})
        Press(Keys.Back)
        Assert.Equal(10, PlayerShit.Ores(0))
        ' Control with Backspace sells the rest, leaving 0 ore and 99 money.
        Frame(Keys.RightControl, Keys.Back) : Frame()
        Assert.Equal({99, 0}, {PlayerShit.Moneys, PlayerShit.Ores(0)})
        Press(Keys.Escape)
        Assert.Equal({"TC_Main"}, Names())
    End Sub

    <Fact>
    Public Sub UpgradeBought()
        NewGame()
        PlayerShit.Moneys = 20000
        Dim shop = Door(1)
        Press(Keys.Enter)
        Press(Keys.Enter)
        ' Two Enters spend 10000 of the 20000 and set both fueltype and EngineType to 1;
        ' afterwards row 1 is disabled.
        Assert.Equal({10000, 1, 1}, {PlayerShit.Moneys, PlayerShit.fueltype, PlayerShit.EngineType})
        Assert.False(CType(Field(shop, "Entries"), List(Of MenuEntry))(1).Enabled)
    End Sub

    <Fact>
    Public Sub UpgradeRowsNeedTheirOwnEngine()
        NewGame()
        PlayerShit.Moneys = 60000 : PlayerShit.Ores(10) = 35 : PlayerShit.Ores(16) = 80
        Dim shop = Door(1)
        Press(Keys.Down) : Press(Keys.Enter)
        Dim rows = CType(Field(shop, "Entries"), List(Of MenuEntry))
        Assert.False(rows(0).Enabled)
        Assert.True(rows(2).Enabled)
    End Sub

    <Fact>
    Public Sub OldHallAndStoreReachEveryDoorAndRowAndSellAtTheSellPrice()
        NewGame()
        Start(New RC_Main)
        RC_Main.player.X = 160
        Press(Keys.W)
        Assert.Equal(1, RC_Main.entering)
        Dim store As New RC_Store
        Start(store)
        ' Pressing S two more times than there are rows shows the list moving 31 per row and
        ' stopping at -31 times last; A then sells the single ore at its SValue, starting from 0
        ' money.
        Dim last As Integer = DataBase.OresINDEX.Length - 2
        PlayerShit.Ores(last) = 1 : PlayerShit.Moneys = 0
        For i = 1 To last + 2
            Press(Keys.S)
        Next
        Assert.Equal(-31 * last, Field(store, "push"))
        Press(Keys.A)
        Assert.Equal(CInt(DataBase.OresINDEX(last).SValue), PlayerShit.Moneys)
    End Sub

    <Fact>
    Public Sub RepairTakesItsPrice()
        NewGame()
        PlayerShit.HP = 70
        Assert.IsType(Of TC_Repair)(Door(4))
        Press(Keys.Enter)
        ' With 100 money the repair does not happen; at 500 it takes 300 for the missing 30 HP,
        ' and the third Enter returns to the hall with entering at -4.
        Assert.Equal({70.0F, 100.0F}, {PlayerShit.HP, PlayerShit.Moneys})
        PlayerShit.Moneys = 500
        Press(Keys.Enter)
        Assert.Equal(100.0F, PlayerShit.HP)
        Assert.Equal(200, PlayerShit.Moneys)
        Press(Keys.Enter)
        Assert.Equal({"TC_Main"}, Names())
        Assert.Equal(-4, TC_Main.entering)
    End Sub

    <Fact>
    Public Sub AlienTraderGreetsAndReturns()
        NewGame()
        Dim trader = Door(5)
        Assert.IsType(Of TradeCentre)(trader)
        Assert.InRange(TradeCentre.alien, 0, 3)
        ' The speech compared here is the screen's fallback text, so the assertion shows a
        ' greeting was chosen.
        Assert.NotEqual("There's a glitch in the matrix.", Field(trader, "speech"))
        Press(Keys.Escape)
        Assert.Equal({"TC_Main"}, Names())
        Assert.Equal(-5, TC_Main.entering)
    End Sub

    <Fact>
    Public Sub LeavingFliesOutToTheGalaxyMap()
        NewGame()
        Start(New TC_Main)
        Press(Keys.Escape)
        Assert.Equal({"Exitin"}, Names())
        ' 260 frames, about 4.33 s, for the leaving sequence to reach the galaxy map, after which
        ' the hall figure is back to Standing.
        Frames(260)
        Assert.Single(ScreenManager.Screens.OfType(Of Galaxy_Map)())
        Assert.Equal(TC_Main.Standing, TC_Main.player)
    End Sub

    <Fact>
    Public Sub DoorZonesLeadToTheirRooms()
        NewGame()
        Assert.IsType(Of TC_Upgrade)(Door(1))
        Assert.IsType(Of TC_Store)(Door(2))
        ' Door 3 opens no room: the hall stays on top and entering stays 0.
        Assert.IsType(Of TC_Main)(Door(3))
        Assert.Equal(0, TC_Main.entering)
        Assert.IsType(Of TC_Repair)(Door(4))
        Assert.IsType(Of TradeCentre)(Door(5))
    End Sub

    <Fact>
    Public Sub DoorClosesOnReturnAndOpensAgain()
        NewGame()
        Door(2)
        Press(Keys.Escape)
        ' 35 frames after returning, the door has fully closed, and W opens door 2 again.
        Frames(35)
        Assert.Equal({0, 0}, {TC_Main.entering, TC_Main.openness})
        Press(Keys.W)
        Assert.Equal(2, TC_Main.entering)
    End Sub

    <Fact>
    Public Sub StoreRefusesBuyWithoutMoneyAndSellWithoutOre()
        NewGame()
        Door(2)
        ' With no money and no ore, buying and selling in each key mode leave both at 0.
        PlayerShit.Moneys = 0
        Press(Keys.Enter)
        Frame(Keys.RightControl, Keys.Enter) : Frame()
        Press(Keys.Back)
        Frame(Keys.RightShift, Keys.Back) : Frame()
        Assert.Equal({0, 0}, {PlayerShit.Moneys, PlayerShit.Ores(0)})
    End Sub

    <Fact>
    Public Sub TickerRenewsItsHeadline()
        NewGame()
        Dim hall As New TC_Main
        Start(hall)
        TC_Main.ScrollText = "old"
        ' Scroll is a private instance field, so it is set by reflection; at -100 the next frame
        ' swaps the headline and puts Scroll back to 1290.
        GetType(TC_Main).GetField("Scroll", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(hall, -100)
        Frame()
        Assert.NotEqual("old", TC_Main.ScrollText)
        Assert.Equal(1290, Field(hall, "Scroll"))
    End Sub
End Class
