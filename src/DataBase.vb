' Holds the game's shared tables of star-system bodies, ship upgrades and ores, and the routines
' that fill them. UPGRADELOAD and ORESLOAD set fixed catalogues by index. LOAD_SunSS builds the
' home system from parallel arrays, and LOAD_StarModule builds any star's system, either from the
' Worlds text specs or generated from a seeded Random. Both system loaders make each body through
' HomeBody, which seeds its own Random from a number, and then pass the filled array and its last
' index to SolarBody.Advance. LOAD_StarModule reads PCInfo.Seed, Stars.Locations and
' Globals.SpriteBatch, so those must be set before it runs.
Imports Microsoft.Xna.Framework
Imports Microsoft.Xna.Framework.Graphics

Public Class DataBase
    'Contains classes, and their sets of elements after loading.
    '----------------------------------------------------------------
    Public Shared CB_SunSS(5000) As SolarBody
    ''' <summary>
    ''' Array bounds are upper indexes, so (200) gives 201 slots, indexes 0 to 200.
    ''' </summary>
    Public Shared CB_αCentauriASS(200) As SolarBody
    Public Shared CB_αCentauriBSS(200) As SolarBody
    Public Shared CB_ProximaCentauriSS(50) As SolarBody

    ''' <summary>
    ''' Each LOAD_StarModule call reallocates this array, so it holds only the most recently loaded
    ''' star.
    ''' </summary>
    Public Shared CB_StarModule(6000) As SolarBody

    ''' <summary>
    ''' LOAD_StarModule stores the picture of body i of CB_StarModule in slot i, starting at 1, so
    ''' slot 0 is not filled there.
    ''' </summary>
    Public Shared BodyPictures(100) As Texture2D

    ''' <summary>
    ''' Holds 22 slots, 0 to 21. ORESLOAD names slots 0 to 20, while slot 21 gets only a Value and
    ''' an SValue.
    ''' </summary>
    Public Shared OresINDEX(21) As OreInfo
    ''' <summary>
    ''' Holds 25 slots. UPGRADELOAD sets fields on entries 0 to 23, so entry 24 keeps whatever a new
    ''' Ship_Upgrade starts with.
    ''' </summary>
    Public Shared Upgrades(24) As Ship_Upgrade

    ''' <summary>
    ''' Replaces every entry with a fresh Ship_Upgrade and clears the player's owned flag at the
    ''' same index, so calling this again resets ownership. PlayerShit.Upgrades needs at least as
    ''' many slots as Upgrades. Entries 0 to 3 set Type and FuelType, entries 4 to 7 set EngineReq,
    ''' entries 8 to 12 set Speed, entries 13 to 18 set Gainz and Power, and entries 20 to 23 set
    ''' Damage. Any field an entry does not set keeps its constructor value.
    ''' </summary>
    Public Shared Sub UPGRADELOAD()
        For i = 0 To Upgrades.Length - 1

            Upgrades(i) = New Ship_Upgrade()
            ' Runs in the same loop as the new entry, so each index starts unowned.
            PlayerShit.Upgrades(i) = False

        Next

        Upgrades(0).Name = "Sulpher Enhanced Fuel Engine"
        Upgrades(0).Consumption = 1.0F
        Upgrades(0).FuelMax = 1.1F
        Upgrades(0).Cost = 10000
        Upgrades(0).FuelType = 1
        Upgrades(0).Type = 0
        Upgrades(0).Uses = 1
        Upgrades(0).Material = 0
        Upgrades(0).MaterialCost = 0

        Upgrades(1).Name = "Solar Engine"
        Upgrades(1).Consumption = 0.5F
        Upgrades(1).FuelMax = 0.3F
        Upgrades(1).Cost = 67000
        Upgrades(1).FuelType = 2
        Upgrades(1).Type = 0
        Upgrades(1).Material = 6
        Upgrades(1).MaterialCost = 20
        Upgrades(1).Uses = 1

        Upgrades(2).Name = "Nuclear Engine"
        Upgrades(2).Consumption = 0.7F
        Upgrades(2).FuelMax = 10.0F
        Upgrades(2).Cost = 1120000
        Upgrades(2).FuelType = 3
        Upgrades(2).Type = 0
        Upgrades(2).Uses = 1
        Upgrades(2).Material = 0
        Upgrades(2).MaterialCost = 0

        Upgrades(3).Name = "InterGalactic Engine"
        Upgrades(3).Consumption = 1.0F
        Upgrades(3).FuelMax = 1.0F
        ' The only engine here with a Cost of 0.
        Upgrades(3).Cost = 0
        Upgrades(3).FuelType = 4
        Upgrades(3).Type = 0
        Upgrades(3).Uses = 1
        Upgrades(3).Material = 0
        Upgrades(3).MaterialCost = 0

        Upgrades(4).Name = "Li-ion Battery"
        Upgrades(4).Consumption = 0.8F
        Upgrades(4).FuelMax = 1.3F
        Upgrades(4).Cost = 52000
        Upgrades(4).Material = 10
        Upgrades(4).MaterialCost = 35
        Upgrades(4).EngineReq = 2
        Upgrades(4).Uses = 1

        Upgrades(5).Name = "Lead Based Battery"
        Upgrades(5).Consumption = 1.0F
        Upgrades(5).FuelMax = 1.5F
        Upgrades(5).Cost = 49000
        Upgrades(5).Material = 13
        Upgrades(5).MaterialCost = 60
        Upgrades(5).EngineReq = 1
        Upgrades(5).Uses = 1

        Upgrades(6).Name = "Gold Wiring"
        Upgrades(6).Consumption = 0.99F
        Upgrades(6).FuelMax = 1.0F
        Upgrades(6).Cost = 12000
        Upgrades(6).Material = 16
        Upgrades(6).MaterialCost = 80
        Upgrades(6).EngineReq = 0
        Upgrades(6).Uses = 1

        Upgrades(7).Name = "Custom ASICs"
        Upgrades(7).Consumption = 0.5F
        Upgrades(7).FuelMax = 1.0F
        Upgrades(7).Cost = 230000
        Upgrades(7).Material = 18
        Upgrades(7).MaterialCost = 20
        Upgrades(7).EngineReq = 0
        Upgrades(7).Uses = 1

        Upgrades(8).Name = "Reinforcement"
        Upgrades(8).Speed = 1.2F
        Upgrades(8).Cost = 3000
        Upgrades(8).Material = 2
        Upgrades(8).MaterialCost = 12
        ' The only entry with more than one Use.
        Upgrades(8).Uses = 5

        Upgrades(9).Name = "Heat Shield"
        Upgrades(9).Speed = 1.1F
        Upgrades(9).Cost = 11000
        Upgrades(9).Material = 6
        Upgrades(9).MaterialCost = 10
        Upgrades(9).Uses = 1

        Upgrades(10).Name = "Advanced Heat Shield"
        Upgrades(10).Speed = 2.1F
        Upgrades(10).Cost = 14000
        Upgrades(10).Material = 12
        Upgrades(10).MaterialCost = 11
        Upgrades(10).Uses = 1

        Upgrades(11).Name = "Premium Heat Shield"
        Upgrades(11).Speed = 4.2F
        Upgrades(11).Cost = 16000
        Upgrades(11).Material = 15
        Upgrades(11).MaterialCost = 10
        Upgrades(11).Uses = 1

        Upgrades(12).Name = "Advanced Deployment System"
        Upgrades(12).Speed = 1.4F
        Upgrades(12).Cost = 7000
        Upgrades(12).Material = 18
        Upgrades(12).MaterialCost = 4
        Upgrades(12).Uses = 1

        Upgrades(13).Name = "Iron Drill"
        Upgrades(13).Gainz = 1.4F
        Upgrades(13).Power = 1.1F
        Upgrades(13).Cost = 2000
        Upgrades(13).Material = 1
        Upgrades(13).MaterialCost = 5
        Upgrades(13).Uses = 1

        Upgrades(14).Name = "Electrical Shielding"
        Upgrades(14).Gainz = 1.0F
        Upgrades(14).Power = 0.9F
        Upgrades(14).Cost = 1500
        Upgrades(14).Material = 3
        Upgrades(14).MaterialCost = 3
        Upgrades(14).Uses = 1

        Upgrades(15).Name = "Nickel Plating"
        Upgrades(15).Gainz = 2.4F
        Upgrades(15).Power = 1.0F
        Upgrades(15).Cost = 3000
        Upgrades(15).Material = 7
        Upgrades(15).MaterialCost = 5
        Upgrades(15).Uses = 1

        Upgrades(16).Name = "Magnesium Alloy Drill"
        Upgrades(16).Gainz = 3.3F
        Upgrades(16).Power = 0.7F
        Upgrades(16).Cost = 5000
        Upgrades(16).Material = 11
        Upgrades(16).MaterialCost = 5
        Upgrades(16).Uses = 1

        Upgrades(17).Name = "Titanium Drill"
        Upgrades(17).Gainz = 5.0F
        Upgrades(17).Power = 0.8F
        Upgrades(17).Cost = 21000
        Upgrades(17).Material = 15
        Upgrades(17).MaterialCost = 5
        Upgrades(17).Uses = 1

        Upgrades(18).Name = "Cobalt Alloy Drill"
        Upgrades(18).Gainz = 1.5F
        Upgrades(18).Power = 0.9F
        Upgrades(18).Cost = 35000
        Upgrades(18).Material = 17
        Upgrades(18).MaterialCost = 5
        Upgrades(18).Uses = 1

        Upgrades(19).Name = "Missiles (x5)"
        Upgrades(19).Cost = 500
        ' The only entry whose Uses is negative.
        Upgrades(19).Uses = -1

        Upgrades(20).Name = "Basic Gun"
        Upgrades(20).Cost = 1000
        Upgrades(20).Uses = 1
        Upgrades(20).Damage = 2.0F

        Upgrades(21).Name = "Advanced Gun"
        Upgrades(21).Cost = 7000
        Upgrades(21).Uses = 1
        Upgrades(21).Damage = 4.0F

        Upgrades(22).Name = "Railgun"
        Upgrades(22).Cost = 23000
        Upgrades(22).Uses = 1
        Upgrades(22).Damage = 8.0F

        Upgrades(23).Name = "Laser Gun"
        Upgrades(23).Cost = 56000
        Upgrades(23).Uses = 1
        Upgrades(23).Damage = 16.0F

    End Sub

    ''' <summary>
    ''' Creates all 22 OreInfo entries first, so every slot, including the unnamed last one, gets a
    ''' Value and an SValue.
    ''' </summary>
    Public Shared Sub ORESLOAD()
        For i = 0 To OresINDEX.Length - 1
            OresINDEX(i) = New OreInfo()
        Next
        '--------------

        OresINDEX(0).Name = "Rock"
        OresINDEX(1).Name = "Iron"
        OresINDEX(2).Name = "Aluminium"
        OresINDEX(3).Name = "Tin"
        OresINDEX(4).Name = "Sulpher"
        OresINDEX(5).Name = "Potassium"
        OresINDEX(6).Name = "Copper"
        OresINDEX(7).Name = "Nickel"
        OresINDEX(8).Name = "Silver"
        OresINDEX(9).Name = "Phosphor"
        OresINDEX(10).Name = "Lithium"
        OresINDEX(11).Name = "Magnesium"
        OresINDEX(12).Name = "Chromite"
        OresINDEX(13).Name = "Lead"
        OresINDEX(14).Name = "Platinum"
        OresINDEX(15).Name = "Titanium"
        OresINDEX(16).Name = "Gold"
        OresINDEX(17).Name = "Cobalt"
        OresINDEX(18).Name = "Silicon"
        OresINDEX(19).Name = "Uranium"
        OresINDEX(20).Name = "Ouranosium"

        For i = 1 To OresINDEX.Length - 1
            ' Value rises steeply with the index, before any conversion to Value's type. Iron (1)
            ' gets 1 + 15 = 16, index 10 gets about 631 + 15 = 646, and index 20 gets about 4408.
            OresINDEX(i).Value = (i ^ 2.8) + 15
        Next
        ' Rock is set after the loop because the loop starts at 1. The formula would otherwise
        ' give Rock 0 + 15 = 15.
        OresINDEX(0).Value = 1
        '-------------------------------------------------
        For i = 0 To OresINDEX.Length - 1
            ' SValue is always 90% of Value, so Iron gets 16 * 0.9 = 14.4.
            OresINDEX(i).SValue = OresINDEX(i).Value * 0.9
        Next
    End Sub

    ''' <summary>
    ''' Fills CB_SunSS with the home system: 0 the Sun, 1-9 the planets, 10 Earth's Moon, 11-90 the
    ''' asteroid belt and 91 Ceres. Distances and sizes are in world units (a scale-1 pixel); Speed is
    ''' the orbit angle gained per 10 ms tick.
    ''' </summary>
    Public Shared Sub LOAD_SunSS()
        ' Shrinks the array to 92 slots, 0 to 91, and discards any earlier contents.
        ReDim CB_SunSS(91)
        ' These eleven arrays run in parallel by body number 0 to 10, so adding a body means
        ' extending every one of them.
        Dim names() As String = {"Sun", "Mercury", "Venus", "Earth", "Mars", "Jupiter", "Saturn", "Uranus", "Neptune", "Pluto", "Moon"}
        Dim dists() As Integer = {0, 80, 120, 170, 230, 420, 600, 850, 1100, 1350, 14}
        Dim sizes() As Point = {New Point(50, 50), New Point(4, 4), New Point(7, 7), New Point(8, 8), New Point(5, 5), New Point(22, 22), New Point(36, 18), New Point(12, 14), New Point(12, 12), New Point(3, 3), New Point(3, 3)}
        Dim colours() As Color = {Color.Yellow, Color.Gray, Color.Khaki, Color.RoyalBlue, Color.OrangeRed, Color.SandyBrown, Color.Wheat, Color.PaleTurquoise, Color.Blue, Color.Tan, Color.LightGray}
        Dim landable() As Boolean = {False, True, True, True, True, False, False, False, False, True, True}
        Dim gravity() As Single = {0, 0.04, 0.09, 0.1, 0.04, 0, 0, 0, 0, 0.01, 0.02}
        Dim air() As Single = {0, 0, 0.03, 0.01, 0.003, 0, 0, 0, 0, 0, 0}
        Dim weather() As Integer = {0, 0, 1, 2, 1, 0, 0, 0, 0, 4, 0}
        Dim info() As String = {"The Sun: the star of the home system.", "Mercury: small, airless and scorched.", "Venus: crushing clouds of acid.", "Earth: home, with its oceans and its Moon.", "Mars: the red desert planet.", "Jupiter: the largest gas giant.", "Saturn: the ringed gas giant.", "Uranus: an ice giant on its side.", "Neptune: the windy blue ice giant.", "Pluto: a frozen dwarf far out.", "Moon: Earth's grey satellite."}
        For i = 0 To 10
            ' The Sun gets type 0, the Moon type 2 and the planets type 1. Only the Moon uses
            ' parent 3 (Earth), at distance 14 from it. The body number i is the seed, so each
            ' body is rebuilt the same way on every load.
            CB_SunSS(i) = HomeBody(names(i), If(i = 0, 0, If(i = 10, 2, 1)), If(i = 10, 3, 0), dists(i), sizes(i), colours(i), info(i), i)
            With CB_SunSS(i)
                .landable = landable(i)
                .Gravity = gravity(i)
                .AirFriction = air(i)
                ' Only bodies with a nonzero air value count as having an atmosphere, here Venus,
                ' Earth and Mars.
                .atmosphere = air(i) > 0
                .weather = weather(i)
                ' Saturn (6) and Uranus (7), the two bodies with non-square sizes, get their own
                ' RotDr, and every other body gets (15.5, 15.5).
                .RotDr = If(i = 6, New Vector2(29.5F, 15.5F), If(i = 7, New Vector2(15.5F, 17.5F), New Vector2(15.5F, 15.5F)))
            End With
        Next
        ' These ocean colours overwrite slots 0 to 2 of the bands that HomeBody derived from
        ' RoyalBlue.
        With CB_SunSS(3)
            .hasocean = True
            .oceanH = 640
            .Colous(0) = Color.SkyBlue
            .Colous(1) = Color.DodgerBlue
            .Colous(2) = Color.RoyalBlue
            .hassatt = True
            .satts = 1
            ' Uses two slots: the Moon, then a placeholder named "NAN". satts counts only the real
            ' moon, which matches the layout that LOAD_StarModule builds.
            ReDim .Sattelites(1)
            .Sattelites(0) = CB_SunSS(10)
            .Sattelites(1) = New SolarBody With {.Name = "NAN"}
        End With
        CB_SunSS(10).issatt = True
        For i = 11 To 90
            ' Mod binds tighter than +, so the distance is 300 plus a value from 0 to 59. For i =
            ' 11, 407 Mod 60 = 47 gives 347 and a size of 1 + 2 = 3. The names run from "Asteroid
            ' 1" to "Asteroid 80".
            CB_SunSS(i) = HomeBody("Asteroid " & (i - 10), 3, 0, 300 + (i * 37) Mod 60, New Point(1 + i Mod 3, 1 + i Mod 3), Color.Silver, "An asteroid of the main belt.", i)
            CB_SunSS(i).landable = True
            CB_SunSS(i).Gravity = 0.005
        Next
        ' Ceres sits at 330, inside the 300 to 359 belt.
        CB_SunSS(91) = HomeBody("Ceres", 3, 0, 330, New Point(4, 4), Color.DarkKhaki, "Ceres: the dwarf planet of the asteroid belt.", 91)
        CB_SunSS(91).landable = True
        CB_SunSS(91).Gravity = 0.01
        ' Passes 91 as the last filled index.
        SolarBody.Advance(CB_SunSS, 91)
    End Sub

    ''' <summary>
    ''' One home-system body on its orbit round parint, with its landing fields filled from n (the
    ''' same n always gives the same body).
    ''' </summary>
    Friend Shared Function HomeBody(ByVal name As String, ByVal type As Integer, ByVal parint As Integer, ByVal dist As Integer, ByVal size As Point, ByVal colour As Color, ByVal info As String, ByVal n As Integer) As SolarBody
        ' Every random field below comes from this Random seeded with n. The order of the Next
        ' calls is part of the result, so adding or moving a call changes every later value.
        Dim rnd As New Random(n)
        Dim b As New SolarBody
        With b
            .Name = name
            .Type = type
            .parint = parint
            .Dist = dist
            .Size = size
            .Colour = colour
            .Info = info
            ' A random start angle in radians, from 0 up to 2π.
            .orbit = rnd.NextDouble() * Math.PI * 2
            ' Moons (type 2) get a fixed 0.005. Other bodies scale from 0.00025 at distance 170 by
            ' (170/dist)^1.5, so distance 680 gives 0.00025 * 0.125 = 0.00003125. A distance of 0
            ' gives 0 and so avoids dividing by zero.
            .Speed = If(type = 2, 0.005, If(dist > 0, 0.00025 * (170 / dist) ^ 1.5, 0))
            ' The angle is turned into a position dist away from the origin, with CInt rounding
            ' each coordinate.
            .StartPOS = New Point(CInt(dist * Math.Cos(.orbit)), CInt(dist * Math.Sin(.orbit)))
            ' Spin is drawn from -0.01 up to, but not including, 0.01.
            .RotationSpeed = CSng(rnd.NextDouble() * 0.02 - 0.01)
            .gastype = -1
            .timescale = 1
            ' Next's upper bound is exclusive, so LandValue is 1, 2 or 3.
            .LandValue = rnd.Next(1, 4)
            ' Slot 0 is black. Slots 1 to 10 scale the body's colour by 1.1 - 0.07c, which goes
            ' from 1.03 for c = 1 down to 0.4 for c = 10.
            ReDim .Colous(10)
            .Colous(0) = Color.Black
            For c = 1 To 10
                .Colous(c) = New Color(colour.ToVector3() * CSng(1.1 - c * 0.07))
            Next
            ReDim .Ores(24)
            For o = 0 To 24
                ' Ore o appears with a chance of (60 - 2o)%, for example 60% for ore 0 and 12% for
                ' ore 24, and with an amount of 1 to 3.
                .Ores(o) = If(rnd.Next(0, 100) < 60 - o * 2, rnd.Next(1, 4), 0)
            Next
            ' Ore 0 is always present, replacing the chance result drawn above.
            .Ores(0) = rnd.Next(1, 4)
        End With
        Return b
    End Function

    ''' <summary>
    ''' The named bodies of the handmade stars, by their index in Stars.Handmade: "name,parent,dist,size"
    ''' separated by "|", the parent an index in this list (0 the star). Size 12 or more is a gas giant.
    ''' </summary>
    Private Shared Worlds() As String = {"", "Polyphemus,0,320,18|Pandora,1,24,5", "Proxima Centauri b,0,90,6",
        "Moho,0,60,3|Eve,0,110,7|Gilly,2,9,1|Kerbin,0,160,6|Mun,4,9,2|Minmas,4,14,1|Duna,0,240,4|Ike,7,7,2|Dres,0,330,3|Jool,0,520,20|Laythe,10,16,4|Vall,10,22,3|Tylo,10,29,4|Bop,10,35,1|Pol,10,40,1|Eeloo,0,800,3",
        "Hel,0,200,6", "Octopopoulos,0,180,7", "Sovyett,0,220,8", "Blob,0,150,9", "Home,0,170,8", "Mann,0,140,6|Ekzerra,0,400,8"}

    ''' <summary>
    ''' Fills CB_StarModule with the system of Stars.Locations(star): 0 the star, whose satts counts
    ''' the bodies 1 to satts (moons after their parent), then the asteroid belt, drawn as rocks.
    ''' Handmade stars get their named bodies; the others are generated from the seed and the star's
    ''' index, so a star is the same on every visit. BodyPictures gets the pictures of bodies 1 to 100.
    ''' Returns the last index filled.
    ''' </summary>
    Public Shared Function LOAD_StarModule(ByVal star As Integer) As Integer
        ' Discards the previously loaded star.
        ReDim CB_StarModule(6000)
        ' The same PCInfo.Seed and star index always give the same sequence, so a star comes out
        ' identical on each visit, as long as the order of rnd calls below stays the same.
        Dim rnd As New Random(PCInfo.Seed + star * 6007)
        Dim st As Star = Stars.Locations(star)
        Dim specs As New List(Of String)
        ' Handmade stars read Worlds by the same index as Stars.Locations, so the two lists must
        ' stay aligned.
        If st.Handmade Then
            specs.AddRange(Worlds(star).Split("|"c))
        Else
            ' Makes 2 to 8 planets, each 70 to 169 units beyond the last, starting past 40, so the
            ' first planet sits at 110 to 209.
            Dim d As Integer = 40
            For p = 0 To rnd.Next(2, 9) - 1
                d += rnd.Next(70, 170)
                ' There is a 35% chance of a gas giant of size 12 to 29, and otherwise a rocky
                ' size of 3 to 9.
                Dim sz As Integer = If(rnd.Next(0, 100) < 35, rnd.Next(12, 30), rnd.Next(3, 10))
                ' This is the planet's 1-based index in CB_StarModule, used as its moons' parent.
                Dim at As Integer = specs.Count + 1
                ' ChrW(98 + p) names the planets with letters starting at 'b'.
                specs.Add(st.Name & " " & ChrW(98 + p) & ",0," & d & "," & sz)
                ' Gas giants get up to 4 moons and other planets up to 2, which stays within the
                ' four numerals.
                For m = 0 To rnd.Next(0, If(sz >= 12, 5, 3)) - 1
                    ' A moon's distance grows with the planet's size and with the moon's order.
                    ' Size 20 gives 15, 22, 29 and 36.
                    specs.Add(st.Name & " " & ChrW(98 + p) & " " & {"I", "II", "III", "IV"}(m) & "," & at & "," & (sz \ 2 + 5 + m * 7) & "," & rnd.Next(1, 4))
                Next
            Next
        End If
        Dim n As Integer = specs.Count
        ' The star itself is seeded only by its index and given size 50.
        CB_StarModule(0) = HomeBody(st.Name, 0, 0, 0, New Point(50, 50), st.colour, st.Name & ": the star of this system.", star)
        ' satts counts every named body, planets and moons alike.
        CB_StarModule(0).satts = n
        CB_StarModule(0).showme = True
        For i = 1 To n
            Dim f() As String = specs(i - 1).Split(","c)
            ' Relies on implicit string-to-Integer conversion. The same conversion applies to the
            ' parent and distance fields below.
            Dim sz As Integer = f(3)
            ' A parent of "0" makes a planet (type 1), and any other parent makes a moon (type 2).
            ' The colour is drawn from the shared rnd even for handmade stars, so it also shifts
            ' the later draws.
            Dim b As SolarBody = HomeBody(f(0), If(f(1) = "0", 1, 2), f(1), f(2), New Point(sz, sz), New Color(rnd.Next(60, 256), rnd.Next(60, 256), rnd.Next(60, 256)), f(0) & ": a world of " & st.Name & ".", PCInfo.Seed + star * 6007 + i)
            b.manual = st.Handmade
            b.showme = True
            ' Size 12 or more is a gas giant and cannot be landed on.
            b.landable = sz < 12
            ' Handmade gas giants keep HomeBody's gastype of -1 and its derived colours.
            If sz >= 12 And Not st.Handmade Then
                b.gastype = rnd.Next(0, 4)
                For c = 0 To 2
                    b.Colous(c) = New Color(rnd.Next(40, 256), rnd.Next(40, 256), rnd.Next(40, 256))
                Next
            ElseIf b.landable Then
                ' Gravity rises 0.012 per unit of size, so size 6 gives 0.072.
                b.Gravity = sz * 0.012F
                ' Half of rocky worlds get an atmosphere. Only those draw AirFriction (0.001 to
                ' 0.029), weather (1 to 4), sky and water colours, and an ocean.
                b.atmosphere = rnd.Next(0, 2) = 1
                If b.atmosphere Then
                    b.AirFriction = rnd.Next(1, 30) / 1000
                    b.weather = rnd.Next(1, 5)
                    b.Colous(0) = New Color(rnd.Next(60, 200), rnd.Next(100, 220), rnd.Next(150, 256))
                    b.hasocean = rnd.Next(0, 2) = 1
                    b.oceanH = rnd.Next(610, 670)
                    b.Colous(1) = New Color(rnd.Next(0, 60), rnd.Next(60, 160), rnd.Next(150, 256))
                    ' The deep-water colour is 70% of the shallow-water colour.
                    b.Colous(2) = b.Colous(1) * 0.7F
                End If
            End If
            CB_StarModule(i) = b
        Next
        ' Each body lists its moons, with the trailing "NAN" slot of the home table.
        For i = 1 To n
            Dim j As Integer = i
            ' Collects the bodies among 1..n whose parent is body j, then appends the "NAN" slot.
            ' j is copied so the lambda reads this pass's value. Planets have parent 0, so they
            ' never appear here as moons.
            CB_StarModule(i).Sattelites = CB_StarModule.Skip(1).Take(n).Where(Function(m) m.parint = j).Concat({New SolarBody With {.Name = "NAN"}}).ToArray()
            ' The trailing placeholder is not counted.
            CB_StarModule(i).satts = CB_StarModule(i).Sattelites.Length - 1
            CB_StarModule(i).hassatt = CB_StarModule(i).satts > 0
            ' Any body whose parent is not the star is marked as a satellite.
            CB_StarModule(i).issatt = CB_StarModule(i).parint > 0
        Next
        ' last becomes the highest filled index, which grows past n when asteroids are added.
        Dim last As Integer = n
        If Not st.Handmade Then
            ' Generated stars get a belt at a radius of 250 to 1299 with 0 to 39 rocks, each
            ' within 25 units of that radius.
            Dim belt As Integer = rnd.Next(250, 1300)
            For k = 1 To rnd.Next(0, 40)
                last += 1
                ' Each rock's seed continues the per-body numbering past n, so it never repeats a
                ' planet's seed.
                CB_StarModule(last) = HomeBody("Asteroid " & k, 3, 0, belt + rnd.Next(-25, 26), New Point(1 + k Mod 3, 1 + k Mod 3), Color.Silver, "An asteroid of " & st.Name & ".", PCInfo.Seed + star * 6007 + last)
                CB_StarModule(last).landable = True
                CB_StarModule(last).Gravity = 0.005
            Next
        End If
        ' A 31x31 round picture of each body from its ground bands (and water).
        For i = 1 To Math.Min(n, BodyPictures.Length - 1)
            Dim px(31 * 31 - 1) As Color
            For p = 0 To px.Length - 1
                ' Pixel p sits at column p Mod 31 and row p \ 31. Only pixels within radius 15 of
                ' (15, 15) are painted, and the rest keep Color's default of transparent black.
                ' With an ocean, about a third of pixels take water colour 1. Otherwise bands
                ' change every 4 rows (124 = 4 * 31), using slots 3 to 10. For p = 500, 500 \ 124
                ' = 4, so the pixel takes slot 7 or 8.
                If (p Mod 31 - 15) ^ 2 + (p \ 31 - 15) ^ 2 <= 225 Then px(p) = CB_StarModule(i).Colous(If(CB_StarModule(i).hasocean And rnd.Next(0, 3) = 0, 1, 3 + (p \ 124 + rnd.Next(0, 2)) Mod 8))
            Next
            ' The texture needs Globals.SpriteBatch and its device to exist.
            BodyPictures(i) = New Texture2D(Globals.SpriteBatch.GraphicsDevice, 31, 31)
            BodyPictures(i).SetData(px)
        Next
        ' Passes the highest filled index, including any asteroids.
        SolarBody.Advance(CB_StarModule, last)
        Return last
    End Function

End Class
