' A full-screen orbit menu with three modes, held in `which`: 0 is the main list, 1 lists the
' current body's satellites, and 2 is a small menu for the satellite just picked. HandleInput
' moves MenuSelect over the list for the current mode, and Enter either switches mode or changes
' bodies. Land and Leave Orbit instead add a new screen and unload "Omenu" and "Orbit".
' PCInfo.StarName chooses whether the DataBase.CB_SunSS or the DataBase.CB_StarModule table is
' read, and PCInfo.Body indexes that table. Draw renders the list for the current mode, plus a top
' info bar while infoshow is set.
Imports Microsoft.Xna.Framework.Input
Imports Microsoft.Xna.Framework.Graphics
Imports Microsoft.Xna.Framework.Audio
Imports Microsoft.Xna.Framework

''' <summary>
''' HandleInput and Draw both branch on `which`. The one MenuSelect index serves all three lists, so
''' each mode switch resets it to stay in range of the new list.
''' </summary>
Public Class Orbit_Menu
    Inherits BaseScreen

    ''' <summary>
    ''' Main list. HandleInput acts by index: 0 Satellites, 1 Info, 2 Land, 3 Leave Orbit.
    ''' Reordering the AddEntry calls changes which action each entry runs.
    ''' </summary>
    Private Entries As List(Of MenuEntry)
    ''' <summary>
    ''' Names of the current body's satellites, rebuilt by loadsatts. Every entry is added enabled.
    ''' </summary>
    Private Sattelites As List(Of MenuEntry)
    ''' <summary>
    ''' Menu for a chosen satellite. HandleInput matches index 0 Back, 1 Land and 2 Info.
    ''' </summary>
    Private SattMenu As List(Of MenuEntry)

    Private MenuSelect As Integer
    Private MenuSize, MenuPos As Vector2

    Public Shared type As Integer = 0

    Private tempval As Integer
    ''' <summary>
    ''' Mode selector: 0 main list, 1 satellite list, 2 satellite menu.
    ''' </summary>
    Private which As Integer

    ''' <summary>
    ''' Name of the last satellite chosen in mode 1; it is copied into PCInfo.BodyName.
    ''' </summary>
    Private naame As String

    ''' <summary>
    ''' Toggled by the Info entry in modes 0 and 2. Draw shows the top message bar while it is True.
    ''' </summary>
    Private infoshow As Boolean

    ''' <summary>
    ''' Reads PCInfo.Body (the callers set Orbit.Body after creating Orbit). Entry 2 (land) is
    ''' enabled only on a landable body, and the selection starts on the first enabled entry.
    ''' </summary>
    Public Sub New()
        ' HandleInput looks this name up with ScreenManager.UnloadScreen("Omenu") to close the
        ' menu.
        Name = "Omenu"
        State = ScreenState.Active
        Entries = New List(Of MenuEntry)
        Sattelites = New List(Of MenuEntry)
        SattMenu = New List(Of MenuEntry)
        AddEntry("Satellites", True)
        AddEntry("Info", True)
        AddEntry("Land", True)
        AddEntry("Leave Orbit", True)
        AddSattMenu("Back", True)
        AddSattMenu("Land", True)
        AddSattMenu("Info", True)
        ' The box Draw puts behind the list starts at y 270, where the first entry goes.
        MenuPos = New Vector2(570, 250)
        ' loadsatts sets Entries(0).Enabled, so it must run after the AddEntry calls have built
        ' the list.
        loadsatts()
        Select Case PCInfo.StarName
            Case "Sun"
                Entries(2).Enabled = DataBase.CB_SunSS(PCInfo.Body).landable
            Case Else
                Entries(2).Enabled = DataBase.CB_StarModule(PCInfo.Body).landable
        End Select
        ' Entries 1 and 3 are never disabled here, so this loop stops by index 1. For example,
        ' with no satellites Entries(0) is disabled and MenuSelect ends at 1, on Info.
        While Not Entries(MenuSelect).Enabled
            MenuSelect += 1
        End While
    End Sub

    Public Sub AddEntry(ByVal text As String, ByVal enabled As Boolean)
        Dim c As New MenuEntry
        With c
            .Text = text
            .Enabled = enabled
        End With
        Entries.Add(c)
    End Sub

    ''' <summary>
    ''' The list position of each satellite follows the order of these calls, and loadsatts clears
    ''' the list before refilling it.
    ''' </summary>
    Public Sub AddSatt(ByVal text As String, ByVal enabled As Boolean)
        Dim c As New MenuEntry
        With c
            .Text = text
            .Enabled = enabled
        End With
        Sattelites.Add(c)
    End Sub
    Public Sub AddSattMenu(ByVal text As String, ByVal enabled As Boolean)
        Dim c As New MenuEntry
        With c
            .Text = text
            .Enabled = enabled
        End With
        SattMenu.Add(c)
    End Sub

    ''' <summary>
    ''' Refills Sattelites from the current body's record and enables Entries(0) only when that body
    ''' has satellites. Names equal to "NAN" are skipped, so the list can hold fewer names than
    ''' satts.
    ''' </summary>
    Public Sub loadsatts()
        Sattelites.Clear()

        Dim z As Integer
        Dim p As Integer

        Select Case PCInfo.StarName
            Case "Sun"

                ' And evaluates both sides. Satellites are listed only when hassatt is set and
                ' satts is above zero.
                If DataBase.CB_SunSS(PCInfo.Body).hassatt And DataBase.CB_SunSS(PCInfo.Body).satts > 0 Then
                    which = 0
                    ' For a Sun body the loop bound comes from the array length: with 4 slots it
                    ' reads indexes 0 to 2. The other branch reads the first satts slots.
                    For z = 0 To DataBase.CB_SunSS(PCInfo.Body).Sattelites.Length - 2
                        ' The empty Then branch leaves "NAN" slots out of the list.
                        If DataBase.CB_SunSS(PCInfo.Body).Sattelites(z).Name = "NAN" Then
                        Else
                            AddSatt(DataBase.CB_SunSS(PCInfo.Body).Sattelites(z).Name, True)
                        End If
                    Next
                    Entries(0).Enabled = True
                Else
                    Entries(0).Enabled = False
                End If
            Case Else
                ' The same rule as the Sun branch, read from the CB_StarModule table.
                If DataBase.CB_StarModule(PCInfo.Body).hassatt And DataBase.CB_StarModule(PCInfo.Body).satts > 0 Then
                    which = 0
                    For p = 0 To DataBase.CB_StarModule(PCInfo.Body).satts - 1
                        If DataBase.CB_StarModule(PCInfo.Body).Sattelites(p).Name = "NAN" Then
                        Else
                            AddSatt(DataBase.CB_StarModule(PCInfo.Body).Sattelites(p).Name, True)
                        End If
                    Next
                    Entries(0).Enabled = True
                Else
                    Entries(0).Enabled = False
                End If
        End Select

    End Sub

    Public Overrides Sub HandleInput()
        Dim selectedName As String
        Dim t As Integer
        Dim parstar As Integer
        Dim parcb As Integer

        ' The PlayerShit.InvOpen check stops a second Inventory screen from being added while one
        ' is open.
        If Input.KeyPressed(Keys.I) And PlayerShit.InvOpen = False Then
            PlayerShit.InvOpen = True
            ScreenManager.AddScreen(New Inventory)
        End If

        Select Case which
            Case 0
                ' Up and W step back and wrap from 0 to the last entry, then keep stepping over
                ' disabled entries. For example, from 1 with Entries(0) disabled, the index goes
                ' 0, is skipped, then wraps to 3.
                If Input.KeyPressed(Keys.Up) Or Input.KeyPressed(Keys.W) Then
                    MenuSelect -= 1
                    If MenuSelect < 0 Then MenuSelect = Entries.Count - 1
                    While Entries(MenuSelect).Enabled = False
                        MenuSelect -= 1
                        If MenuSelect < 0 Then MenuSelect = Entries.Count - 1
                    End While
                End If
                ' Down and S mirror Up. For example, from 1 with Land disabled, the index goes 2,
                ' is skipped, then lands on 3.
                If Input.KeyPressed(Keys.Down) Or Input.KeyPressed(Keys.S) Then
                    MenuSelect += 1
                    If MenuSelect > Entries.Count - 1 Then MenuSelect = 0
                    While Entries(MenuSelect).Enabled = False
                        MenuSelect += 1
                        If MenuSelect > Entries.Count - 1 Then MenuSelect = 0
                    End While
                End If

                ' Enter runs the action for the highlighted index. Index 0 can be chosen only
                ' while satellites exist, because it is disabled otherwise.
                If Input.KeyPressed(Keys.Enter) Then
                    Select Case MenuSelect
                        Case 0
                            ' Entering the satellite list re-checks entries 0 and 2 for the
                            ' current body. MenuSelect then indexes the satellite list, so it
                            ' starts on its first entry.
                            which = 1
                            tempval = PCInfo.Body
                            Select Case PCInfo.StarName
                                Case "Sun"
                                    ' This check uses satts alone, unlike loadsatts, which also
                                    ' requires hassatt.
                                    If DataBase.CB_SunSS(PCInfo.Body).satts > 0 Then
                                        Entries(0).Enabled = True
                                        MenuSelect = 0
                                    Else
                                        Entries(0).Enabled = False
                                        MenuSelect = 1
                                    End If

                                    If DataBase.CB_SunSS(PCInfo.Body).landable Then
                                        Entries(2).Enabled = True
                                        MenuSelect = 0
                                    Else
                                        Entries(2).Enabled = False
                                        MenuSelect = 1
                                    End If

                                Case Else
                                    If DataBase.CB_StarModule(PCInfo.Body).satts > 0 Then
                                        Entries(0).Enabled = True
                                        MenuSelect = 0
                                    Else
                                        Entries(0).Enabled = False
                                        MenuSelect = 1
                                    End If

                                    If DataBase.CB_StarModule(PCInfo.Body).landable Then
                                        Entries(2).Enabled = True
                                        MenuSelect = 0
                                    Else
                                        Entries(2).Enabled = False
                                        MenuSelect = 1
                                    End If

                            End Select
                            MenuSelect = 0
                        ' Flips the info bar on or off. Draw shows the change on the next frame.
                        Case 1
                            If infoshow = False Then
                                infoshow = True
                            Else
                                infoshow = False
                            End If
                        Case 2
                            ' Landing resets deathtype to 0. Rover_Menu's Dock only proceeds while
                            ' it is 0.
                            GenerateTerrain.deathtype = 0
                            ' Descend is added, then both orbit screens are removed by name.
                            ScreenManager.AddScreen(New Descend)
                            ScreenManager.UnloadScreen("Omenu")
                            ScreenManager.UnloadScreen("Orbit")
                        ' Returns to the system map for the current star. The shared offset, scale
                        ' and paused values are set after the screen is constructed, so they
                        ' override anything its constructor assigned to them.
                        Case 3
                            Select Case PCInfo.StarName
                                Case "Sun"
                                    ScreenManager.AddScreen(New SunSS)
                                    SunSS.offset = PCInfo.POS_CB
                                    SunSS.scale = 30
                                    SunSS.paused = False
                                Case Else
                                    ScreenManager.AddScreen(New StarModule)
                                    StarModule.offset = PCInfo.POS_CB
                                    StarModule.scale = 30
                                    StarModule.paused = False
                            End Select
                            ScreenManager.UnloadScreen("Orbit")
                            ScreenManager.UnloadScreen("Omenu")
                    End Select
                End If

            ' Navigation for the satellite list. Every satellite entry is enabled, so each skip
            ' loop exits at once.
            Case 1

                If Input.KeyPressed(Keys.Up) Or Input.KeyPressed(Keys.W) Then
                    MenuSelect -= 1
                    If MenuSelect < 0 Then MenuSelect = Sattelites.Count - 1
                    While Sattelites(MenuSelect).Enabled = False
                        MenuSelect -= 1
                        If MenuSelect < 0 Then MenuSelect = Sattelites.Count - 1
                    End While
                End If

                If Input.KeyPressed(Keys.Down) Or Input.KeyPressed(Keys.S) Then
                    MenuSelect += 1
                    If MenuSelect > Sattelites.Count - 1 Then MenuSelect = 0
                    While Sattelites(MenuSelect).Enabled = False
                        MenuSelect += 1
                        If MenuSelect > Sattelites.Count - 1 Then MenuSelect = 0
                    End While
                End If

                ' Searches the whole body table by name, and the first matching index wins when
                ' names repeat. That index becomes the current body for both Orbit and PCInfo, and
                ' the menu moves to mode 2. If no name matches, nothing changes and the menu stays
                ' in mode 1.
                If Input.KeyPressed(Keys.Enter) Then
                    selectedName = Sattelites(MenuSelect).Text

                    Select Case PCInfo.StarName
                        Case "Sun"
                            For t = 0 To DataBase.CB_SunSS.Length - 1
                                If selectedName = DataBase.CB_SunSS(t).Name Then
                                    Orbit.Body = t
                                    PCInfo.Body = t
                                    naame = selectedName
                                    PCInfo.BodyName = naame
                                    which = 2
                                    MenuSelect = 0
                                    Exit For
                                End If
                            Next
                        Case Else
                            For t = 0 To DataBase.CB_StarModule.Length - 1
                                If selectedName = DataBase.CB_StarModule(t).Name Then
                                    Orbit.Body = t
                                    PCInfo.Body = t
                                    naame = selectedName
                                    PCInfo.BodyName = naame
                                    which = 2
                                    MenuSelect = 0
                                    Exit For
                                End If
                            Next
                    End Select

                End If

            ' Navigation for the satellite menu, which has three entries that are always enabled.
            Case 2

                If Input.KeyPressed(Keys.Up) Or Input.KeyPressed(Keys.W) Then
                    MenuSelect -= 1
                    If MenuSelect < 0 Then MenuSelect = SattMenu.Count - 1
                    While SattMenu(MenuSelect).Enabled = False
                        MenuSelect -= 1
                        If MenuSelect < 0 Then MenuSelect = SattMenu.Count - 1
                    End While
                End If

                If Input.KeyPressed(Keys.Down) Or Input.KeyPressed(Keys.S) Then
                    MenuSelect += 1
                    If MenuSelect > SattMenu.Count - 1 Then MenuSelect = 0
                    While SattMenu(MenuSelect).Enabled = False
                        MenuSelect += 1
                        If MenuSelect > SattMenu.Count - 1 Then MenuSelect = 0
                    End While
                End If

                If Input.KeyPressed(Keys.Enter) Then
                    Select Case MenuSelect
                        ' Back moves up to the parent body through parint and returns to the main
                        ' list. loadsatts then lists the parent's satellites and sets Entries(0).
                        ' Land is set here from the parent's landable flag. The selection ends on
                        ' 0 when the parent is landable, otherwise on 1 (Info).
                        Case 0
                            Select Case PCInfo.StarName
                                Case "Sun"
                                    parcb = DataBase.CB_SunSS(PCInfo.Body).parint
                                    Orbit.Body = parcb
                                    PCInfo.Body = parcb
                                    PCInfo.BodyName = DataBase.CB_SunSS(parcb).Name
                                    which = 0
                                    MenuSelect = 0
                                    loadsatts()
                                    If DataBase.CB_SunSS(parcb).landable Then
                                        Entries(2).Enabled = True
                                        MenuSelect = 0
                                    Else
                                        Entries(2).Enabled = False
                                        MenuSelect = 1
                                    End If

                                Case Else
                                    parstar = DataBase.CB_StarModule(PCInfo.Body).parint
                                    Orbit.Body = parstar
                                    PCInfo.Body = parstar
                                    PCInfo.BodyName = DataBase.CB_StarModule(parstar).Name
                                    which = 0
                                    MenuSelect = 0
                                    loadsatts()
                                    If DataBase.CB_StarModule(parstar).landable Then
                                        Entries(2).Enabled = True
                                        MenuSelect = 0
                                    Else
                                        Entries(2).Enabled = False
                                        MenuSelect = 1
                                    End If


                            End Select

                        ' The same descent as the main list's Land, now for the satellite chosen
                        ' in mode 1, because PCInfo.Body already points at it.
                        Case 1
                            GenerateTerrain.deathtype = 0
                            ScreenManager.AddScreen(New Descend)
                            ScreenManager.UnloadScreen("Omenu")
                            ScreenManager.UnloadScreen("Orbit")
                        ' Info toggle, shared with the main list through infoshow.
                        Case 2
                            If infoshow = False Then
                                infoshow = True
                            Else
                                infoshow = False
                            End If
                    End Select
                End If

        End Select
    End Sub

    ''' <summary>
    ''' Draws one immediate-mode batch per frame. The highlighted row is gold even if it is
    ''' disabled, other enabled rows are white, and disabled rows are gray.
    ''' </summary>
    Public Overrides Sub Draw()

        Dim entryY As Integer
        Dim z As Integer

        With Globals.SpriteBatch
            .Begin(SpriteSortMode.Immediate, BlendState.AlphaBlend, SamplerState.PointClamp, DepthStencilState.Default, RasterizerState.CullNone)

            .Draw(Textures.Null, New Rectangle(570, 270, 142, 131), Color.Black * 0.6F)

            entryY = MenuPos.Y + 20

            Select Case which
                Case 0
                    ' Main list rows are 30 px apart: 270, 300, 330, 360.
                    For z = 0 To Entries.Count - 1
                        If z = MenuSelect Then
                            .DrawString(Fonts.OCRAEXT, Entries(z).Text, New Vector2(0, entryY), Color.Gold)
                        Else
                            If Entries(z).Enabled Then
                                .DrawString(Fonts.OCRAEXT, Entries(z).Text, New Vector2(0, entryY), Color.White)
                            Else
                                .DrawString(Fonts.OCRAEXT, Entries(z).Text, New Vector2(0, entryY), Color.Gray)
                            End If
                        End If

                        entryY += 30
                    Next
                Case 1
                    ' Satellite rows are 20 px apart, so 5 names fill y 270 to 350.
                    For z = 0 To Sattelites.Count - 1
                        If z = MenuSelect Then
                            .DrawString(Fonts.OCRAEXT, Sattelites(z).Text, New Vector2(0, entryY), Color.Gold)
                        Else
                            If Sattelites(z).Enabled Then
                                .DrawString(Fonts.OCRAEXT, Sattelites(z).Text, New Vector2(0, entryY), Color.White)
                            Else
                                .DrawString(Fonts.OCRAEXT, Sattelites(z).Text, New Vector2(0, entryY), Color.Gray)
                            End If
                        End If

                        entryY += 20
                    Next
                Case 2
                    ' The three menu rows sit at 270, 290 and 310.
                    For z = 0 To SattMenu.Count - 1
                        If z = MenuSelect Then
                            .DrawString(Fonts.OCRAEXT, SattMenu(z).Text, New Vector2(0, entryY), Color.Gold)
                        Else
                            If SattMenu(z).Enabled Then
                                .DrawString(Fonts.OCRAEXT, SattMenu(z).Text, New Vector2(0, entryY), Color.White)
                            Else
                                .DrawString(Fonts.OCRAEXT, SattMenu(z).Text, New Vector2(0, entryY), Color.Gray)
                            End If
                        End If

                        entryY += 20
                    Next

            End Select

            ' A 1280 by 30 strip at the top, drawn at 0.87 alpha, with the message at (1, 1). The
            ' text is the same for either star.
            If infoshow Then
                .Draw(Textures.Null, New Rectangle(0, 0, 1280, 30), Color.Black * 0.87F)

                Select Case PCInfo.StarName
                    Case "Sun"
                        .DrawString(Fonts.Arial_8, "ERROR: NO INSTRUMENTS INSTALLED", New Vector2(1, 1), Color.White)
                    Case Else
                        .DrawString(Fonts.Arial_8, "ERROR: NO INSTRUMENTS INSTALLED", New Vector2(1, 1), Color.White)
                End Select
            End If

            .End()
        End With
    End Sub

End Class
