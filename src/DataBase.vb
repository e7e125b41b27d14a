Imports Microsoft.Xna.Framework
Imports Microsoft.Xna.Framework.Graphics

Public Class DataBase
    'Contains classes, and their sets of elements after loading.
    '----------------------------------------------------------------
    Public Shared CB_SunSS(5000) As SolarBody
    ''' <summary>
    ''' VB array bounds give the highest index, so each table holds one more slot than the number
    ''' shown. CB_SunSS has 5001 slots.
    ''' </summary>
    Public Shared CB_αCentauriASS(200) As SolarBody
    Public Shared CB_αCentauriBSS(200) As SolarBody
    Public Shared CB_ProximaCentauriSS(50) As SolarBody

    Public Shared CB_StarModule(6000) As SolarBody

    Public Shared Photigropho(100) As Texture2D

    ''' <summary>
    ''' OresINDEX has 22 slots. ORESLOAD names only 0-20, so slot 21 gets a Value and SValue but no
    ''' Name.
    ''' </summary>
    Public Shared OresINDEX(21) As Inxedi
    ''' <summary>
    ''' Upgrades has 25 slots. UPGRADELOAD fills 0-23 and leaves slot 24 as freshly constructed.
    ''' </summary>
    Public Shared Upgrades(24) As Ship_Upgrade

    Public Shared Sub UPGRADELOAD()
        ' Every slot gets a new instance before the table is filled, so calling this again
        ' discards any earlier changes to the upgrades.
        For i = 0 To Upgrades.Length - 1

            Upgrades(i) = New Ship_Upgrade()
            ' This also clears every owned flag in PlayerShit.Upgrades, which needs at least as
            ' many slots as Upgrades.
            PlayerShit.Upgrades(i) = False

        Next

        ' Properties an entry does not assign keep Ship_Upgrade's defaults. Engines (Type 0) set
        ' FuelType, and batteries and wiring set EngineReq instead.
        Upgrades(0).Name = "Sulpher Enhanced Fuel Engine"
        Upgrades(0).Consumption = 1.0F
        Upgrades(0).FuelMax = 1.1F
        Upgrades(0).Cost = 10000
        Upgrades(0).FuelType = 1
        Upgrades(0).Type = 0
        Upgrades(0).Uses = 1
        Upgrades(0).Material = 0
        Upgrades(0).Material_ = 0

        Upgrades(1).Name = "Solar Engine"
        Upgrades(1).Consumption = 0.5F
        Upgrades(1).FuelMax = 0.3F
        Upgrades(1).Cost = 67000
        Upgrades(1).FuelType = 2
        Upgrades(1).Type = 0
        ' Material numbers line up with OresINDEX indices: Gold Wiring uses 16 (Gold) and Titanium
        ' Drill uses 15 (Titanium).
        Upgrades(1).Material = 6
        Upgrades(1).Material_ = 20
        Upgrades(1).Uses = 1

        Upgrades(2).Name = "Nuclear Engine"
        Upgrades(2).Consumption = 0.7F
        Upgrades(2).FuelMax = 10.0F
        Upgrades(2).Cost = 1120000
        Upgrades(2).FuelType = 3
        Upgrades(2).Type = 0
        Upgrades(2).Uses = 1
        Upgrades(2).Material = 0
        Upgrades(2).Material_ = 0

        Upgrades(3).Name = "InterGalactic Engine"
        Upgrades(3).Consumption = 1.0F
        Upgrades(3).FuelMax = 1.0F
        Upgrades(3).Cost = 0
        Upgrades(3).FuelType = 4
        Upgrades(3).Type = 0
        Upgrades(3).Uses = 1
        Upgrades(3).Material = 0
        Upgrades(3).Material_ = 0

        Upgrades(4).Name = "Li-ion Battery"
        Upgrades(4).Consumption = 0.8F
        Upgrades(4).FuelMax = 1.3F
        Upgrades(4).Cost = 52000
        Upgrades(4).Material = 10
        Upgrades(4).Material_ = 35
        Upgrades(4).EngineReq = 2
        Upgrades(4).Uses = 1

        Upgrades(5).Name = "Lead Based Battery"
        Upgrades(5).Consumption = 1.0F
        Upgrades(5).FuelMax = 1.5F
        Upgrades(5).Cost = 49000
        Upgrades(5).Material = 13
        Upgrades(5).Material_ = 60
        Upgrades(5).EngineReq = 1
        Upgrades(5).Uses = 1

        Upgrades(6).Name = "Gold Wiring"
        Upgrades(6).Consumption = 0.99F
        Upgrades(6).FuelMax = 1.0F
        Upgrades(6).Cost = 12000
        Upgrades(6).Material = 16
        Upgrades(6).Material_ = 80
        Upgrades(6).EngineReq = 0
        Upgrades(6).Uses = 1

        Upgrades(7).Name = "Custom ASICs"
        Upgrades(7).Consumption = 0.5F
        Upgrades(7).FuelMax = 1.0F
        Upgrades(7).Cost = 230000
        Upgrades(7).Material = 18
        Upgrades(7).Material_ = 20
        Upgrades(7).EngineReq = 0
        Upgrades(7).Uses = 1

        ' Uses is 1 for most entries. Reinforcement has 5 and Missiles has -1.
        Upgrades(8).Name = "Reinforcement"
        Upgrades(8).Speed = 1.2F
        Upgrades(8).Cost = 3000
        Upgrades(8).Material = 2
        Upgrades(8).Material_ = 12
        Upgrades(8).Uses = 5

        Upgrades(9).Name = "Heat Shield"
        Upgrades(9).Speed = 1.1F
        Upgrades(9).Cost = 11000
        Upgrades(9).Material = 6
        Upgrades(9).Material_ = 10
        Upgrades(9).Uses = 1

        Upgrades(10).Name = "Advanced Heat Shield"
        Upgrades(10).Speed = 2.1F
        Upgrades(10).Cost = 14000
        Upgrades(10).Material = 12
        Upgrades(10).Material_ = 11
        Upgrades(10).Uses = 1

        Upgrades(11).Name = "Premium Heat Shield"
        Upgrades(11).Speed = 4.2F
        Upgrades(11).Cost = 16000
        Upgrades(11).Material = 15
        Upgrades(11).Material_ = 10
        Upgrades(11).Uses = 1

        Upgrades(12).Name = "Advanced Deployment System"
        Upgrades(12).Speed = 1.4F
        Upgrades(12).Cost = 7000
        Upgrades(12).Material = 18
        Upgrades(12).Material_ = 4
        Upgrades(12).Uses = 1

        Upgrades(13).Name = "Iron Drill"
        Upgrades(13).Gainz = 1.4F
        Upgrades(13).Power = 1.1F
        Upgrades(13).Cost = 2000
        Upgrades(13).Material = 1
        Upgrades(13).Material_ = 5
        Upgrades(13).Uses = 1

        Upgrades(14).Name = "Electrical Shielding"
        Upgrades(14).Gainz = 1.0F
        Upgrades(14).Power = 0.9F
        Upgrades(14).Cost = 1500
        Upgrades(14).Material = 3
        Upgrades(14).Material_ = 3
        Upgrades(14).Uses = 1

        Upgrades(15).Name = "Nickel Plating"
        Upgrades(15).Gainz = 2.4F
        Upgrades(15).Power = 1.0F
        Upgrades(15).Cost = 3000
        Upgrades(15).Material = 7
        Upgrades(15).Material_ = 5
        Upgrades(15).Uses = 1

        Upgrades(16).Name = "Magnesium Alloy Drill"
        Upgrades(16).Gainz = 3.3F
        Upgrades(16).Power = 0.7F
        Upgrades(16).Cost = 5000
        Upgrades(16).Material = 11
        Upgrades(16).Material_ = 5
        Upgrades(16).Uses = 1

        Upgrades(17).Name = "Titanium Drill"
        Upgrades(17).Gainz = 5.0F
        Upgrades(17).Power = 0.8F
        Upgrades(17).Cost = 21000
        Upgrades(17).Material = 15
        Upgrades(17).Material_ = 5
        Upgrades(17).Uses = 1

        Upgrades(18).Name = "Cobalt Alloy Drill"
        Upgrades(18).Gainz = 1.5F
        Upgrades(18).Power = 0.9F
        Upgrades(18).Cost = 35000
        Upgrades(18).Material = 17
        Upgrades(18).Material_ = 5
        Upgrades(18).Uses = 1

        Upgrades(19).Name = "Missiles (x5)"
        Upgrades(19).Cost = 500
        Upgrades(19).Uses = -1

        ' Gun damage doubles with each tier: 2, 4, 8, 16.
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
    ''' This must run before any Value or SValue is read, and it replaces all 22 entries.
    ''' </summary>
    Public Shared Sub ORESLOAD()
        For i = 0 To OresINDEX.Length - 1
            OresINDEX(i) = New Inxedi()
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

        ' Value grows steeply with index: Iron (1) is 16, Aluminium (2) about 22, Ouranosium (20)
        ' about 4409.
        For i = 1 To OresINDEX.Length - 1
            OresINDEX(i).Value = (i ^ 2.8) + 15
        Next
        ' Rock is set after the loop, which starts at 1, so index 0 never takes the formula (which
        ' would give 15).
        OresINDEX(0).Value = 1
        '-------------------------------------------------
        For i = 0 To OresINDEX.Length - 1
            ' This runs after every Value is final, including Rock, so each SValue is 90% of it:
            ' Iron's 16 gives 14.4 as a Double and Rock gives 0.9.
            OresINDEX(i).SValue = OresINDEX(i).Value * 0.9
        Next
    End Sub


End Class
