' Runs an upgrade shop screen with a left-hand menu of categories and items, a preview of the
' selected item's effect, and a right-hand panel of the player's current stats. The menu field
' chooses which list reloadMenu builds into Entries. HandleInput moves MenuSelect, opens
' categories, and on Enter writes a purchase straight into PlayerShit and DataBase.Upgrades, then
' rebuilds the list so affordability and ownership are checked again. Purchases are blocked only
' through the Enabled flags that reloadMenu sets, because HandleInput skips disabled rows but
' never checks funds or ore itself. Draw reads the same menu, MenuSelect and costs state every
' frame, and Update only turns the ship sprite.
Imports Microsoft.Xna.Framework
Imports Microsoft.Xna.Framework.Graphics
Imports Microsoft.Xna.Framework.Input

Public Class TC_Upgrade
    Inherits BaseScreen
    ''' <summary>
    ''' Milliseconds gathered by Update since the rotation was last advanced.
    ''' </summary>
    Dim AniTime As Double = 0
    ''' <summary>
    ''' Values 1 to 5 pick a category. The category sets both the rows reloadMenu builds and the
    ''' offset into DataBase.Upgrades that HandleInput and Draw add to a row index: 0, 4, 8, 13 and
    ''' 19.
    ''' </summary>
    Dim menu As Integer = 0 '0 = main  1 = 1st main option 2 = 2nd if any
    ''' <summary>
    ''' Price of each visible item row, indexed by row rather than by upgrade number, and refilled
    ''' by reloadMenu. The largest row used is 5, so the 21 slots leave room to spare.
    ''' </summary>
    Dim costs(20) As Single
    'my actual variables
    Private Entries As New List(Of MenuEntry)
    ''' <summary>
    ''' Cursor row, kept within 0 to Entries.Count - 1 by the wrap-around in HandleInput and reset
    ''' to 0 when a category opens or closes.
    ''' </summary>
    Private MenuSelect As Integer = 0
    Private entering As Integer = 0
    ''' <summary>
    ''' Vertical offset added to every row's y position in Draw.
    ''' </summary>
    Private push As Integer = 0
    ''' <summary>
    ''' Angle in radians for the spinning ship sprite, advanced by Update.
    ''' </summary>
    Private rotation As Single = 0

    ''' <summary>
    ''' Starts on the main menu with the same eight rows that reloadMenu builds for menu 0. It sets
    ''' Name to the value that the Go Back path later passes to UnloadScreen.
    ''' </summary>
    Public Sub New()
        'sets the screen where it needs to be
        Me.Name = "TC_Upgrade"
        State = ScreenState.Active
        'fills up the menu
        AddEntry("Ship & Probe Engines", True)
        AddEntry("Ship & Probe Upgrades", True)
        AddEntry("Probe Parachute Upgrades", True)
        AddEntry("Rover Drill Upgrades", True)
        AddEntry("Ship Weapons", True)
        ' Rows added as disabled can never be opened, because Enter is ignored on disabled rows.
        AddEntry("Ship Types", False)
        AddEntry("Map Additions", False)
        AddEntry("Go Back", True)
    End Sub

    ''' <summary>
    ''' Appends one row. Enabled decides both whether Enter acts on it and whether Draw shows it in
    ''' green or red.
    ''' </summary>
    Public Sub AddEntry(text As String, enabled As Boolean)
        ' Create a new menu entry and specify its text.
        Dim entry As New MenuEntry
        entry.Text = text
        entry.Enabled = enabled
        ' Add the entry to the list.
        Entries.Add(entry)
    End Sub

    ''' <summary>
    ''' Runs once per input pass. The same call can handle the inventory key, a cursor move and an
    ''' Enter press.
    ''' </summary>
    Public Overrides Sub HandleInput()
        ' InvOpen stops a second Inventory screen being stacked while one is open. The rest of
        ' this method still runs in the same call.
        If Input.KeyPressed(Keys.I) = True And PlayerShit.InvOpen = False Then
            ScreenManager.AddScreen(New Inventory)
            PlayerShit.InvOpen = True
        End If

        ' Move to the previous menu entry?
        If Input.KeyPressed(Keys.W) = True Or Input.KeyPressed(Keys.Up) = True Then
            MenuSelect -= 1

            ' Wraps to the bottom. With the eight main rows, Up on row 0 moves to row 7, Go Back.
            If MenuSelect < 0 Then MenuSelect = Entries.Count - 1
        End If

        ' Move to the next menu entry?
        If Input.KeyPressed(Keys.S) = True Or Input.KeyPressed(Keys.Down) = True Then
            MenuSelect += 1

            ' Wraps to the top. Down on the last row goes back to row 0.
            If MenuSelect > Entries.Count - 1 Then MenuSelect = 0
        End If

        ' Enter acts only when the selected row is Enabled. That flag is the only guard against
        ' buying something owned, unaffordable or short of ore.
        If Input.KeyPressed(Keys.Enter) = True Then
            'buy that bullshit
            If Entries(MenuSelect).Enabled Then
                ' In every category branch below, the "MenuSelect < N" limit equals the index of
                ' Go Back. Rows before it buy, and Go Back returns to menu 0.
                Select Case menu
                    Case 0
                        ' Main rows 0 to 6 would open menus 1 to 7. Rows 5 and 6 are disabled, so
                        ' only categories 1 to 5 are ever reached, and row 7 is Go Back.
                        If MenuSelect < 7 Then
                            menu = MenuSelect + 1
                            reloadMenu(True)

                        Else
                            'what to do when leaving so you don't get a loop
                            ScreenManager.AddScreen(New TC_Main)
                            TC_Main.entering = -1
                            ' Unloads by name, so this relies on the constructor's Name staying
                            ' "TC_Upgrade".
                            ScreenManager.UnloadScreen("TC_Upgrade")
                        End If
                    Case 1
                        ' Engine rows 0 to 3 match DataBase.Upgrades 0 to 3 directly, and row 4 is
                        ' Go Back.
                        If MenuSelect < 4 Then
                            'buy this upgrade
                            PlayerShit.Upgrades(MenuSelect) = True
                            ' Engine effects compound by multiplication, so each purchase scales
                            ' the current values rather than setting them. For example,
                            ' consumption 2.0 with a factor of 0.75 becomes 1.5, and a second
                            ' factor of 0.75 would make it 1.125. The engine sets the fuel type.
                            PlayerShit.consumption *= DataBase.Upgrades(MenuSelect).Consumption
                            PlayerShit.fuelmax *= DataBase.Upgrades(MenuSelect).FuelMax
                            PlayerShit.ShipFuelmax *= DataBase.Upgrades(MenuSelect).FuelMax
                            PlayerShit.fueltype = DataBase.Upgrades(MenuSelect).FuelType
                            ' Money and ore are taken without any balance check. That is sound
                            ' only because reloadMenu disabled rows the player could not pay for.
                            PlayerShit.Moneys -= DataBase.Upgrades(MenuSelect).Cost
                            ' Stock drops on every engine purchase, but engine rows are locked by
                            ' the owned flag, not by Uses.
                            DataBase.Upgrades(MenuSelect).Uses -= 1
                            PlayerShit.Ores(DataBase.Upgrades(MenuSelect).Material) -= DataBase.Upgrades(MenuSelect).MaterialCost
                            ' The engine number is the row plus one. Buying row 1 gives EngineType
                            ' 2, which unlocks menu 2 items whose EngineReq is 2 or less.
                            PlayerShit.EngineType = MenuSelect + 1

                            ' Both tanks are refilled to the new maxima just changed above, so a
                            ' purchase always leaves the player fully fuelled.
                            PlayerShit.fuel = PlayerShit.fuelmax
                            PlayerShit.ShipFuel = PlayerShit.ShipFuelmax
                        Else
                            menu = 0
                            reloadMenu(True)
                        End If
                    Case 2
                        ' Rows 0 to 3 map to DataBase.Upgrades 4 to 7, and row 4 is Go Back. These
                        ' purchases change the fuel stats like engines do, but leave the fuel type
                        ' and EngineType alone.
                        If MenuSelect < 4 Then
                            'buy this upgrade
                            PlayerShit.Upgrades(MenuSelect + 4) = True
                            PlayerShit.Moneys -= DataBase.Upgrades(MenuSelect + 4).Cost
                            PlayerShit.consumption *= DataBase.Upgrades(MenuSelect + 4).Consumption
                            PlayerShit.fuelmax *= DataBase.Upgrades(MenuSelect + 4).FuelMax
                            PlayerShit.ShipFuelmax *= DataBase.Upgrades(MenuSelect + 4).FuelMax
                            PlayerShit.Ores(DataBase.Upgrades(MenuSelect + 4).Material) -= DataBase.Upgrades(MenuSelect + 4).MaterialCost

                            ' Refills to the new maxima, as in the engine branch.
                            PlayerShit.fuel = PlayerShit.fuelmax
                            PlayerShit.ShipFuel = PlayerShit.ShipFuelmax
                        Else
                            menu = 0
                            reloadMenu(True)
                        End If
                    Case 3
                        ' Rows 0 to 4 map to DataBase.Upgrades 8 to 12, and row 5 is Go Back.
                        If MenuSelect < 5 Then
                            'buy this upgrade
                            PlayerShit.Upgrades(MenuSelect + 8) = True
                            PlayerShit.Moneys -= DataBase.Upgrades(MenuSelect + 8).Cost
                            ' Drag compounds like the engine stats. For example, 1.0 times a Speed
                            ' of 1.5 gives 1.5, and buying another 1.5 item makes it 2.25.
                            PlayerShit.Parachutu *= DataBase.Upgrades(MenuSelect + 8).Speed
                            PlayerShit.Ores(DataBase.Upgrades(MenuSelect + 8).Material) -= DataBase.Upgrades(MenuSelect + 8).MaterialCost
                            ' For item 8 this count is what reloadMenu checks, so it can be bought
                            ' again until its stock reaches 0. Items 9 to 12 lock after one
                            ' purchase through their owned flag.
                            DataBase.Upgrades(MenuSelect + 8).Uses -= 1
                        Else
                            menu = 0
                            reloadMenu(True)
                        End If
                    Case 4
                        ' Rows 0 to 5 map to DataBase.Upgrades 13 to 18, and row 6 is Go Back.
                        If MenuSelect < 6 Then
                            'buy this upgrade
                            PlayerShit.Upgrades(MenuSelect + 13) = True
                            PlayerShit.Moneys -= DataBase.Upgrades(MenuSelect + 13).Cost
                            PlayerShit.Ores(DataBase.Upgrades(MenuSelect + 13).Material) -= DataBase.Upgrades(MenuSelect + 13).MaterialCost
                            DataBase.Upgrades(MenuSelect + 13).Uses -= 1
                            ' Both drill stats compound multiplicatively, as the Draw preview
                            ' assumes when it shows the current value times the item's factor.
                            PlayerShit.MiningMult *= DataBase.Upgrades(MenuSelect + 13).Gainz
                            PlayerShit.UsageRate *= DataBase.Upgrades(MenuSelect + 13).Power

                        Else
                            menu = 0
                            reloadMenu(True)
                        End If
                    Case 5
                        ' Rows 0 to 4 map to DataBase.Upgrades 19 to 23, and row 5 is Go Back. Row
                        ' 0, index 19, buys ammo instead of a weapon.
                        If MenuSelect < 5 Then
                            'buy this upgrade
                            If Not MenuSelect + 19 = 19 Then
                                PlayerShit.Upgrades(MenuSelect + 19) = True
                                PlayerShit.Moneys -= DataBase.Upgrades(MenuSelect + 19).Cost
                                ' Weapon stores the row number, so the four weapons are 1 to 4.
                                PlayerShit.Weapon = MenuSelect
                                ' Damage only rises. With damage 10, buying a weapon rated 6
                                ' switches Weapon but keeps damage at 10.
                                If PlayerShit.Damage < DataBase.Upgrades(MenuSelect + 19).Damage Then
                                    PlayerShit.Damage = DataBase.Upgrades(MenuSelect + 19).Damage
                                End If
                            Else
                                'buy ammo for gun
                                PlayerShit.Missile += 5
                                ' The ammo row never sets an owned flag, so it stays buyable while
                                ' funds allow. Each purchase adds 5 missiles.
                                PlayerShit.Moneys -= DataBase.Upgrades(MenuSelect + 19).Cost
                            End If
                        Else
                            menu = 0
                            reloadMenu(True)
                        End If
                End Select
                ' Rebuilds whichever category is now current without moving the cursor, so new
                ' funds, ore and owned flags show on the same row. After a category switch this
                ' repeats the rebuild just done, and the cursor stays at 0.
                reloadMenu(False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds Entries for the current menu value and refills costs for the item rows. It always
    ''' finishes with an enabled Go Back row.
    ''' </summary>
    Sub reloadMenu(ByVal resetSelection As Boolean)
        ' The old rows must be cleared first, or the new category's rows would pile up behind the
        ' old ones.
        Entries.Clear()
        'removes all entries
        Select Case menu
            ' Matches the constructor's list. Go Back is added after the Select like in every
            ' category.
            Case 0
                AddEntry("Ship & Probe Engines", True)
                AddEntry("Ship & Probe Upgrades", True)
                AddEntry("Probe Parachute Upgrades", True)
                AddEntry("Rover Drill Upgrades", True)
                AddEntry("Ship Weapons", True)
                AddEntry("Ship Types", False)
                AddEntry("Map Additions", False)
                'main
            Case 1
                'engines
                For i As Integer = 0 To 3
                    ' A row is enabled only if it is not owned, its cost is no more than Moneys
                    ' and the player has enough of its ore. Row 3 is always disabled, so it can
                    ' never be bought here. Example: cost 500 with Moneys 400 gives a red row.
                    If PlayerShit.Upgrades(i) = True Or DataBase.Upgrades(i).Cost > PlayerShit.Moneys Or DataBase.Upgrades(i).MaterialCost > PlayerShit.Ores(DataBase.Upgrades(i).Material) Or i = 3 Then
                        AddEntry(DataBase.Upgrades(i).Name, False)
                    Else
                        AddEntry(DataBase.Upgrades(i).Name, True)
                    End If
                    ' The row and the upgrade index are the same here because this category's
                    ' offset is 0.
                    costs(i) = DataBase.Upgrades(i).Cost
                Next
            Case 2
                'upgrades
                For i As Integer = 4 To 7
                    ' Each row in this category is gated on its own EngineReq against the current
                    ' EngineType.
                    If PlayerShit.Upgrades(i) = True Or DataBase.Upgrades(i).Cost > PlayerShit.Moneys Or DataBase.Upgrades(i).MaterialCost > PlayerShit.Ores(DataBase.Upgrades(i).Material) Or DataBase.Upgrades(i).EngineReq > PlayerShit.EngineType Then
                        AddEntry(DataBase.Upgrades(i).Name, False)
                    Else
                        AddEntry(DataBase.Upgrades(i).Name, True)
                    End If
                    ' Subtracting 4 turns upgrade 4 to 7 into rows 0 to 3. For example, with
                    ' EngineType 1 an item whose EngineReq is 2 stays disabled.
                    costs(i - 4) = DataBase.Upgrades(i).Cost
                Next
            Case 3
                'parachutes
                If DataBase.Upgrades(8).Uses > 0 And
                    DataBase.Upgrades(8).Cost < PlayerShit.Moneys And
                    DataBase.Upgrades(8).MaterialCost < PlayerShit.Ores(DataBase.Upgrades(8).Material) Then
                    ' Item 8 is judged on stock rather than ownership, using strict comparisons,
                    ' so a cost exactly equal to Moneys or ore exactly equal to MaterialCost
                    ' disables it.
                    AddEntry(DataBase.Upgrades(8).Name, True)
                Else
                    AddEntry(DataBase.Upgrades(8).Name, False)
                End If
                ' Item 8 is row 0, so its price goes in costs(0).
                costs(0) = DataBase.Upgrades(8).Cost
                ' Items 9 to 12 become rows 1 to 4, after the stock-based item 8.
                For i As Integer = 9 To 12
                    If PlayerShit.Upgrades(i) = True Or DataBase.Upgrades(i).Cost > PlayerShit.Moneys Or DataBase.Upgrades(i).MaterialCost > PlayerShit.Ores(DataBase.Upgrades(i).Material) Then
                        AddEntry(DataBase.Upgrades(i).Name, False)
                    Else
                        AddEntry(DataBase.Upgrades(i).Name, True)
                    End If
                    ' Subtracting 8 gives the row number. For example, item 12 goes in costs(4).
                    costs(i - 8) = DataBase.Upgrades(i).Cost
                Next
            Case 4
                'drills
                For i As Integer = 13 To 18
                    ' Drill items have no engine requirement. Only ownership, funds and ore decide
                    ' whether they are enabled.
                    If PlayerShit.Upgrades(i) = True Or DataBase.Upgrades(i).Cost > PlayerShit.Moneys Or DataBase.Upgrades(i).MaterialCost > PlayerShit.Ores(DataBase.Upgrades(i).Material) Then
                        AddEntry(DataBase.Upgrades(i).Name, False)
                    Else
                        AddEntry(DataBase.Upgrades(i).Name, True)
                    End If
                    ' Subtracting 13 gives rows 0 to 5.
                    costs(i - 13) = DataBase.Upgrades(i).Cost
                Next
            Case 5
                'weaps
                'gun
                If DataBase.Upgrades(19).Cost < PlayerShit.Moneys Then
                    AddEntry(DataBase.Upgrades(19).Name, True)
                Else
                    AddEntry(DataBase.Upgrades(19).Name, False)
                End If
                costs(0) = DataBase.Upgrades(19).Cost
                'missile
                For i As Integer = 20 To 23
                    ' Weapon rows check ownership and funds only. HandleInput charges no ore for
                    ' them either.
                    If PlayerShit.Upgrades(i) = True Or DataBase.Upgrades(i).Cost > PlayerShit.Moneys Then
                        AddEntry(DataBase.Upgrades(i).Name, False)
                    Else
                        AddEntry(DataBase.Upgrades(i).Name, True)
                    End If
                    ' Subtracting 19 gives rows 1 to 4, after the ammo row at costs(0).
                    costs(i - 19) = DataBase.Upgrades(i).Cost
                Next

        End Select

        ' Always last and enabled. The Go Back limits in HandleInput and the price and preview
        ' checks in Draw all rely on it being at Entries.Count - 1.
        AddEntry("Go Back", True)


        ' A rebuild after a purchase passes False, so the cursor stays on the bought row.
        If resetSelection = True Then MenuSelect = 0
    End Sub

    ''' <summary>
    ''' Turns the ship sprite by 0.01 radians each time more than 2 ms have built up.
    ''' </summary>
    Public Overrides Sub Update()
        AniTime += GameTime.ElapsedGameTime.TotalMilliseconds
        ' Leftover time is dropped on reset, so the turn rate follows the update rate. At about
        ' 16.7 ms per update, each call adds 0.01, about 0.6 radians a second at 60 updates per
        ' second.
        If AniTime > 2 Then
            AniTime = 0
            rotation += 0.01
        End If
    End Sub

    ''' <summary>
    ''' Draws the menu and the item preview on the left half, and the funds, current stats and
    ''' spinning ship on the right half, for a 1280 by 720 layout.
    ''' </summary>
    Public Overrides Sub Draw()
        ' Immediate mode draws in call order, so the selection tint and strike lines drawn after a
        ' row appear on top of it. PointClamp keeps the enlarged ship sprite pixel-sharp.
        SpriteBatch.Begin(SpriteSortMode.Immediate,
            BlendState.AlphaBlend,
            SamplerState.PointClamp,
            DepthStencilState.Default,
            RasterizerState.CullNone)

        ' Textures.Null is stretched and tinted to fill the two half-screen backgrounds and every
        ' box below.
        SpriteBatch.Draw(Textures.Null, New Rectangle(0, 0, 640, 720), New Color(150, 150, 150))
        SpriteBatch.Draw(Textures.Null, New Rectangle(640, 0, 640, 720), New Color(57, 70, 191))

        Dim i As Integer

        For i = 0 To Entries.Count - 1


            If Entries(i).Enabled Then

                ' Each row is 30 px tall on a 31 px pitch, leaving a 1 px gap. For example, row 3
                ' starts at y = 93 + push and its text at 98 + push.
                SpriteBatch.Draw(Textures.Null, New Rectangle(0, (i * 31) + push, 640, 30), Color.White)
                SpriteBatch.DrawString(Fonts.Arial_16, Entries(i).Text, New Vector2(0, (i * 31) + push + 5), Color.Green)

                If menu > 0 And i < Entries.Count - 1 Then
                    ' The price is right-aligned by subtracting its measured width from 640, so it
                    ' ends at the panel edge. Prices are skipped on the main menu and on the Go
                    ' Back row.
                    SpriteBatch.DrawString(Fonts.Arial_16, "  $" & costs(i) & ".00", New Vector2(640 - Fonts.Arial_16.MeasureString("  $" & costs(i) & ".00").X, (i * 31) + push + 5), Color.Green)
                End If


            Else
                ' Disabled rows get a light grey background and red text.
                SpriteBatch.Draw(Textures.Null, New Rectangle(0, (i * 31) + push, 640, 30), New Color(200, 200, 200))
                SpriteBatch.DrawString(Fonts.Arial_16, Entries(i).Text, New Vector2(0, (i * 31) + push + 5), Color.Red)

                If menu > 0 And i < Entries.Count - 1 Then
                    SpriteBatch.DrawString(Fonts.Arial_16, "  $" & costs(i) & ".00", New Vector2(640 - Fonts.Arial_16.MeasureString("  $" & costs(i) & ".00").X, (i * 31) + push + 5), Color.Red)
                End If

                ' Draws a strike line through rows that are owned, using the same per-category
                ' offsets as HandleInput. Go Back is always enabled, so its index never reaches
                ' this lookup.
                Select Case menu
                    Case 1
                        If PlayerShit.Upgrades(i) Then
                            SpriteBatch.Draw(Textures.Null, New Rectangle(0, (i * 31) + push + 14, 640, 2), Color.Black)
                        End If
                    Case 2
                        If PlayerShit.Upgrades(i + 4) Then
                            SpriteBatch.Draw(Textures.Null, New Rectangle(0, (i * 31) + push + 14, 640, 2), Color.Black)
                        End If
                    Case 3
                        If PlayerShit.Upgrades(i + 8) Then
                            SpriteBatch.Draw(Textures.Null, New Rectangle(0, (i * 31) + push + 14, 640, 2), Color.Black)
                        End If
                    Case 4
                        If PlayerShit.Upgrades(i + 13) Then
                            SpriteBatch.Draw(Textures.Null, New Rectangle(0, (i * 31) + push + 14, 640, 2), Color.Black)
                        End If
                    Case 5
                        If PlayerShit.Upgrades(i + 19) Then
                            SpriteBatch.Draw(Textures.Null, New Rectangle(0, (i * 31) + push + 14, 640, 2), Color.Black)
                        End If
                End Select


            End If


            ' Drawn after the row, so the translucent blue tints it without hiding the text.
            If i = MenuSelect Then
                SpriteBatch.Draw(Textures.Null, New Rectangle(0, (i * 31) + push, 640, 30), New Color(0, 0, 255, 50))
            End If

        Next

        'big box of text
        SpriteBatch.Draw(Textures.Null, New Rectangle(0, 520, 640, 300), New Color(221, 221, 221))

        ' The preview shows only for item rows. On Go Back, or in menu 0, which has no case below,
        ' only the empty grey box is drawn.
        If MenuSelect < Entries.Count - 1 Then



            Select Case menu
                Case 1
                    ' The material line is red when the player lacks the ore and green otherwise.
                    ' This is the same ore test reloadMenu uses to disable the row.
                    If DataBase.Upgrades(MenuSelect).MaterialCost > PlayerShit.Ores(DataBase.Upgrades(MenuSelect).Material) Then
                        SpriteBatch.DrawString(Fonts.Arial_16, "Material Cost: " & DataBase.Upgrades(MenuSelect).MaterialCost & " " & DataBase.OresINDEX(DataBase.Upgrades(MenuSelect).Material).Name, New Vector2(0, 520), Color.Red)
                    Else
                        SpriteBatch.DrawString(Fonts.Arial_16, "Material Cost: " & DataBase.Upgrades(MenuSelect).MaterialCost & " " & DataBase.OresINDEX(DataBase.Upgrades(MenuSelect).Material).Name, New Vector2(0, 520), Color.Green)
                    End If
                    ' Previews show the current stat times the selected item's factor, rounded to
                    ' 2 places. For example, consumption 1.5 with a factor of 0.8 shows 1.2, and
                    ' owned items are previewed the same way.
                    SpriteBatch.DrawString(Fonts.Arial_16, "Fuel Consumption: " & Math.Round(PlayerShit.consumption * DataBase.Upgrades(MenuSelect).Consumption, 2), New Vector2(0, 540), Color.Black)
                    SpriteBatch.DrawString(Fonts.Arial_16, "Maximum Probe Fuel: " & Math.Round(PlayerShit.fuelmax * DataBase.Upgrades(MenuSelect).FuelMax, 2), New Vector2(0, 560), Color.Black)
                    SpriteBatch.DrawString(Fonts.Arial_16, "Maximum Ship Fuel: " & Math.Round(PlayerShit.ShipFuelmax * DataBase.Upgrades(MenuSelect).FuelMax, 2), New Vector2(0, 580), Color.Black)
                    ' FuelType codes 0 to 4 are shown by name. A code outside that range draws no
                    ' fuel line.
                    Select Case DataBase.Upgrades(MenuSelect).FuelType
                        Case 0
                            SpriteBatch.DrawString(Fonts.Arial_16, "Fuel Type: Liquid Fuel", New Vector2(0, 600), Color.Black)
                        Case 1
                            SpriteBatch.DrawString(Fonts.Arial_16, "Fuel Type: Sulpher Enriched", New Vector2(0, 600), Color.Black)
                        Case 2
                            SpriteBatch.DrawString(Fonts.Arial_16, "Fuel Type: Electricity (Solar)", New Vector2(0, 600), Color.Black)
                        Case 3
                            SpriteBatch.DrawString(Fonts.Arial_16, "Fuel Type: Uranium", New Vector2(0, 600), Color.Black)
                        Case 4
                            SpriteBatch.DrawString(Fonts.Arial_16, "Fuel Type: Ouranosium", New Vector2(0, 600), Color.Black)
                    End Select
                Case 2
                    If DataBase.Upgrades(MenuSelect + 4).MaterialCost > PlayerShit.Ores(DataBase.Upgrades(MenuSelect + 4).Material) Then
                        SpriteBatch.DrawString(Fonts.Arial_16, "Material Cost: " & DataBase.Upgrades(MenuSelect + 4).MaterialCost & " " & DataBase.OresINDEX(DataBase.Upgrades(MenuSelect + 4).Material).Name, New Vector2(0, 520), Color.Red)
                    Else
                        SpriteBatch.DrawString(Fonts.Arial_16, "Material Cost: " & DataBase.Upgrades(MenuSelect + 4).MaterialCost & " " & DataBase.OresINDEX(DataBase.Upgrades(MenuSelect + 4).Material).Name, New Vector2(0, 520), Color.Green)
                    End If
                    SpriteBatch.DrawString(Fonts.Arial_16, "Fuel Consumption: " & Math.Round(PlayerShit.consumption * DataBase.Upgrades(MenuSelect + 4).Consumption, 2), New Vector2(0, 540), Color.Black)
                    SpriteBatch.DrawString(Fonts.Arial_16, "Maximum Probe Fuel: " & Math.Round(PlayerShit.fuelmax * DataBase.Upgrades(MenuSelect + 4).FuelMax, 2), New Vector2(0, 560), Color.Black)
                    SpriteBatch.DrawString(Fonts.Arial_16, "Maximum Ship Fuel: " & Math.Round(PlayerShit.ShipFuelmax * DataBase.Upgrades(MenuSelect + 4).FuelMax, 2), New Vector2(0, 580), Color.Black)
                    ' Shows the engine a menu 2 item needs, by the same EngineReq number that
                    ' reloadMenu compares with EngineType.
                    Select Case DataBase.Upgrades(MenuSelect + 4).EngineReq
                        Case 0
                            SpriteBatch.DrawString(Fonts.Arial_16, "Engine Required: Liquid Fuel Engine (Default)", New Vector2(0, 600), Color.Black)
                        Case 1
                            SpriteBatch.DrawString(Fonts.Arial_16, "Engine Required: Sulpher Enhanced Fuel Engine", New Vector2(0, 600), Color.Black)
                        Case 2
                            SpriteBatch.DrawString(Fonts.Arial_16, "Engine Required: Solar Engine", New Vector2(0, 600), Color.Black)
                        Case 3
                            SpriteBatch.DrawString(Fonts.Arial_16, "Engine Required: Nuclear Engine", New Vector2(0, 600), Color.Black)
                        Case 4
                            SpriteBatch.DrawString(Fonts.Arial_16, "Engine Required: InterGalactic Engine", New Vector2(0, 600), Color.Black)
                    End Select
                Case 3
                    If DataBase.Upgrades(MenuSelect + 8).MaterialCost > PlayerShit.Ores(DataBase.Upgrades(MenuSelect + 8).Material) Then
                        SpriteBatch.DrawString(Fonts.Arial_16, "Material Cost: " & DataBase.Upgrades(MenuSelect + 8).MaterialCost & " " & DataBase.OresINDEX(DataBase.Upgrades(MenuSelect + 8).Material).Name, New Vector2(0, 520), Color.Red)
                    Else
                        SpriteBatch.DrawString(Fonts.Arial_16, "Material Cost: " & DataBase.Upgrades(MenuSelect + 8).MaterialCost & " " & DataBase.OresINDEX(DataBase.Upgrades(MenuSelect + 8).Material).Name, New Vector2(0, 520), Color.Green)
                    End If
                    SpriteBatch.DrawString(Fonts.Arial_16, "Parachute Drag: " & Math.Round(PlayerShit.Parachutu * DataBase.Upgrades(MenuSelect + 8).Speed, 2), New Vector2(0, 540), Color.Black)
                    ' Shows the remaining Uses, which for item 8 is what keeps its row enabled.
                    SpriteBatch.DrawString(Fonts.Arial_16, "In Stock: " & DataBase.Upgrades(MenuSelect + 8).Uses, New Vector2(0, 560), Color.Black)
                Case 4
                    If DataBase.Upgrades(MenuSelect + 13).MaterialCost > PlayerShit.Ores(DataBase.Upgrades(MenuSelect + 13).Material) Then
                        SpriteBatch.DrawString(Fonts.Arial_16, "Material Cost: " & DataBase.Upgrades(MenuSelect + 13).MaterialCost & " " & DataBase.OresINDEX(DataBase.Upgrades(MenuSelect + 13).Material).Name, New Vector2(0, 520), Color.Red)
                    Else
                        SpriteBatch.DrawString(Fonts.Arial_16, "Material Cost: " & DataBase.Upgrades(MenuSelect + 13).MaterialCost & " " & DataBase.OresINDEX(DataBase.Upgrades(MenuSelect + 13).Material).Name, New Vector2(0, 520), Color.Green)
                    End If

                    ' Both drill previews multiply the current value by the item's factor, the
                    ' same step HandleInput applies on purchase.
                    SpriteBatch.DrawString(Fonts.Arial_16, "Mining Ore Rarity: " & Math.Round(PlayerShit.MiningMult * DataBase.Upgrades(MenuSelect + 13).Gainz, 2), New Vector2(0, 540), Color.Black)
                    SpriteBatch.DrawString(Fonts.Arial_16, "Drill Power Usage: " & Math.Round(PlayerShit.UsageRate * DataBase.Upgrades(MenuSelect + 13).Power, 2), New Vector2(0, 560), Color.Black)
                Case 5
                    ' Weapons preview only raw damage, without comparing it to the current damage.
                    SpriteBatch.DrawString(Fonts.Arial_16, "Weapon Damage: " & DataBase.Upgrades(MenuSelect + 19).Damage, New Vector2(0, 520), Color.Black)

            End Select

        End If


        ' The white backing box is sized to the measured text plus 20 px, so it grows with the
        ' number of digits. Funds always show two decimals.
        SpriteBatch.Draw(Textures.Null, New Rectangle(640, 0, CInt(Fonts.Arial_16.MeasureString("Funds: $" & PlayerShit.Moneys.ToString("0.00")).X + 20), 20), Color.White)
        SpriteBatch.DrawString(Fonts.Arial_16, "Funds: $" & PlayerShit.Moneys.ToString("0.00"), New Vector2(640 + 10, 1), Color.Black)

        'big box of text
        SpriteBatch.Draw(Textures.Null, New Rectangle(640, 520, 640, 300), New Color(221, 221, 221))
        SpriteBatch.DrawString(Fonts.Arial_16, "Current Ship Stats: ", New Vector2(640 + 10, 520), Color.Black)
        ' Engines bought here set EngineType to at most 3 because row 3 is never enabled, so cases
        ' 0 to 3 cover them.
        Select Case PlayerShit.EngineType
            Case 0
                SpriteBatch.DrawString(Fonts.Arial_16, "Engine: Liquid Fuel Engine (Default) ", New Vector2(640 + 10, 540), Color.Black)
            Case 1
                SpriteBatch.DrawString(Fonts.Arial_16, "Engine: Sulpher Enhanced Fuel Engine", New Vector2(640 + 10, 540), Color.Black)
            Case 2
                SpriteBatch.DrawString(Fonts.Arial_16, "Engine: Solar Engine", New Vector2(640 + 10, 540), Color.Black)
            Case 3
                SpriteBatch.DrawString(Fonts.Arial_16, "Engine: Nuclear Engine", New Vector2(640 + 10, 540), Color.Black)
        End Select

        ' These are the live values that the left-hand preview multiplies by the selected item's
        ' factors.
        SpriteBatch.DrawString(Fonts.Arial_16, "Fuel Consumption: " & Math.Round(PlayerShit.consumption, 2), New Vector2(640 + 10, 560), Color.Black)
        SpriteBatch.DrawString(Fonts.Arial_16, "Maximum Probe Fuel: " & Math.Round(PlayerShit.fuelmax, 2), New Vector2(640 + 10, 580), Color.Black)
        SpriteBatch.DrawString(Fonts.Arial_16, "Maximum Ship Fuel: " & Math.Round(PlayerShit.ShipFuelmax, 2), New Vector2(640 + 10, 600), Color.Black)
        Select Case PlayerShit.fueltype
            Case 0
                SpriteBatch.DrawString(Fonts.Arial_16, "Fuel Type: Liquid Fuel", New Vector2(640 + 10, 620), Color.Black)
            Case 1
                SpriteBatch.DrawString(Fonts.Arial_16, "Fuel Type: Sulpher Enriched", New Vector2(640 + 10, 620), Color.Black)
            Case 2
                SpriteBatch.DrawString(Fonts.Arial_16, "Fuel Type: Electricity (Solar)", New Vector2(640 + 10, 620), Color.Black)
            Case 3
                SpriteBatch.DrawString(Fonts.Arial_16, "Fuel Type: Uranium", New Vector2(640 + 10, 620), Color.Black)
            Case 4
                SpriteBatch.DrawString(Fonts.Arial_16, "Fuel Type: Ouranosium", New Vector2(640 + 10, 620), Color.Black)
        End Select

        SpriteBatch.DrawString(Fonts.Arial_16, "Parachute Drag: " & Math.Round(PlayerShit.Parachutu, 2), New Vector2(640 + 10, 640), Color.Black)
        SpriteBatch.DrawString(Fonts.Arial_16, "Mining Ore Rarity: " & Math.Round(PlayerShit.MiningMult, 2), New Vector2(640 + 10, 660), Color.Black)
        SpriteBatch.DrawString(Fonts.Arial_16, "Drill Power Usage: " & Math.Round(PlayerShit.UsageRate, 2), New Vector2(640 + 10, 680), Color.Black)
        SpriteBatch.DrawString(Fonts.Arial_16, "Weapon Damage: " & PlayerShit.Damage, New Vector2(640 + 10, 700), Color.Black)

        ' Scales the 21 by 18 source region ten times into 210 by 180. The origin (10.5, 9) is the
        ' region's centre, so the sprite spins in place with its centre at (960, 260), the middle
        ' of the right half across.
        SpriteBatch.Draw(Textures.SS, New Rectangle(960, 260, 210, 180), New Rectangle(198, 275, 21, 18), Color.White, rotation, New Vector2(10.5, 9), SpriteEffects.None, 0)
        ' One-pixel dividers separating the preview and stats boxes from the panels above and the
        ' left half from the right.
        SpriteBatch.Draw(Textures.Null, New Rectangle(0, 520, 1280, 1), Color.Black)
        SpriteBatch.Draw(Textures.Null, New Rectangle(640, 0, 1, 720), Color.Black)

        ' Ends the batch begun above. It must pair with Begin every frame or the next Begin fails.
        SpriteBatch.End()
    End Sub


End Class
