''' <summary>
''' Writes one value per line to Sav.evraro. Load reads the lines by fixed index, so any line
''' added or moved here must be matched in Load.
''' </summary>
Public Class Save
    Public Shared gam As String = "\EvraroGames\SpaceGame\"
    ''' <summary>
    ''' Holds the save folder path, ending in a backslash so that "Sav.evraro" can be appended
    ''' directly; gam supplies the part under the roaming application data folder.
    ''' </summary>
    Public Shared loc As String = "C:\Users\" & Environment.UserName & "\AppData\Roaming" & gam

    Public Shared Sub Write()

        ' Rebuilt from the current user name on each Write, so the shared field always matches the
        ' folder written to.
        loc = "C:\Users\" + Environment.UserName + "\AppData\Roaming" & gam

        ' CreateDirectory also makes any missing parent folders, so the first save on a machine
        ' succeeds.
        If Not IO.Directory.Exists(loc) Then
            IO.Directory.CreateDirectory(loc)
        End If
        ' Create makes the file or empties an existing one, and Dispose releases the handle so
        ' WriteAllText can open it.
        IO.File.Create(loc & "Sav.evraro").Dispose()
        Dim str As String = ""
        str += PlayerShit.fuel & vbNewLine
        str += PlayerShit.fuelmax & vbNewLine
        str += PlayerShit.fueltype & vbNewLine
        str += PlayerShit.consumption & vbNewLine
        str += PlayerShit.HP & vbNewLine
        str += PlayerShit.HPmax & vbNewLine
        str += PlayerShit.probes & vbNewLine
        str += PlayerShit.maxsped & vbNewLine
        str += PlayerShit.GalaxySped & vbNewLine
        str += PlayerShit.Thrust & vbNewLine
        str += PlayerShit.ShipFuel & vbNewLine
        str += PlayerShit.ShipFuelmax & vbNewLine
        str += PlayerShit.Missile & vbNewLine
        str += PlayerShit.Damage & vbNewLine
        str += PlayerShit.Moneys & vbNewLine
        ' One line of 0 and 1 digits, one per upgrade. Load turns "1" into True and "0" into
        ' False.
        For i = 0 To PlayerShit.Upgrades.Length - 1
            ' For example, upgrades True, False, True produce the line "101".
            If PlayerShit.Upgrades(i) Then
                str += "1"
            Else
                str += "0"
            End If
        Next
        str += vbNewLine

        str += PlayerShit.EngineType & vbNewLine
        str += PlayerShit.Weapon & vbNewLine
        str += PlayerShit.Parachutu & vbNewLine

        For i = 0 To 23
            str += PlayerShit.Ores(i).ToString & vbNewLine
        Next
        ' Line numbering resumes at 43 after the ore block.
        str += PlayerShit.energy & vbNewLine
        str += PlayerShit.emax & vbNewLine
        str += PlayerShit.HasFloatie & vbNewLine
        str += PlayerShit.Chargerate & vbNewLine
        str += PlayerShit.MiningMult & vbNewLine
        str += PlayerShit.UsageRate & vbNewLine

        str += PlayerShit.Hints & vbNewLine
        str += PCInfo.Seed.ToString & vbNewLine
        str += PCInfo.POS_GM.X & vbNewLine
        str += PCInfo.POS_GM.Y & vbNewLine
        str += PCInfo.POS_SS.X & vbNewLine
        str += PCInfo.POS_SS.Y & vbNewLine
        str += PCInfo.CurrentStarNo & vbNewLine
        str += PCInfo.StarNo & vbNewLine
        str += PCInfo.StarName & vbNewLine
        str += PCInfo.BodyName & vbNewLine
        ' Load takes one character per upgrade from this line, so each Uses value must be a single
        ' digit for later positions to line up.
        For y = 0 To DataBase.Upgrades.Length - 1
            ' The digit for upgrade 19 is left out of this line.
            If Not y = 19 Then
                str += DataBase.Upgrades(y).Uses.ToString
            End If
        Next
        str += vbNewLine
        ' The achievements form the last line, 60, with no trailing newline, and Load also reads
        ' each one as a single digit.
        For q = 0 To PlayerShit.Achievements.Length - 1
            str += PlayerShit.Achievements(q).ToString
        Next


        IO.File.WriteAllText(loc & "Sav.evraro", str)




    End Sub
    Public Shared Sub Load()
        ' Builds its own local path and leaves the shared loc unchanged.
        Dim loc As String = "C:\Users\" + Environment.UserName + "\AppData\Roaming" & gam
        ' Any failure, such as a missing file, too few lines or a bad value, ends loading
        ' silently. Values already assigned stay in place.
        Try


            ' ReadAllLines splits on the newlines Write added, so st(i) holds the i-th written
            ' value.
            Dim st() As String = IO.File.ReadAllLines(loc & "Sav.evraro")
            PlayerShit.fuel = st(0)
            PlayerShit.fuelmax = st(1)
            PlayerShit.fueltype = st(2)
            PlayerShit.consumption = st(3)
            PlayerShit.HP = st(4)
            PlayerShit.HPmax = st(5)
            PlayerShit.probes = st(6)
            PlayerShit.maxsped = st(7)
            PlayerShit.GalaxySped = st(8)
            PlayerShit.Thrust = st(9)
            PlayerShit.ShipFuel = st(10)
            PlayerShit.ShipFuelmax = st(11)
            PlayerShit.Missile = st(12)
            PlayerShit.Damage = st(13)
            PlayerShit.Moneys = st(14)
            ' Runs over the saved line's length, so upgrades beyond a shorter line keep their
            ' current values.
            For i = 0 To st(15).Length - 1
                PlayerShit.Upgrades(i) = CType(st(15).Substring(i, 1), Boolean)
            Next
            PlayerShit.EngineType = st(16)
            PlayerShit.Weapon = st(17)
            PlayerShit.Parachutu = st(18)
            For i = 0 To 23
                PlayerShit.Ores(i) = CType(st(i + 19), Integer)
            Next
            PlayerShit.energy = st(43)
            ' Index 44 must match the emax line in Write, one after energy at 43.
            PlayerShit.emax = CType(st(44), Integer)
            PlayerShit.HasFloatie = CType(st(45), Boolean)
            PlayerShit.Chargerate = CType(st(46), Single)
            PlayerShit.MiningMult = CType(st(47), Single)
            PlayerShit.UsageRate = CType(st(48), Single)

            PlayerShit.Hints = CType(st(49), Boolean)
            PCInfo.Seed = CType(st(50), Integer)
            PCInfo.POS_GM.X = CType(st(51), Integer)
            PCInfo.POS_GM.Y = CType(st(52), Integer)
            PCInfo.POS_SS.X = CType(st(53), Integer)
            PCInfo.POS_SS.Y = CType(st(54), Integer)
            PCInfo.CurrentStarNo = CType(st(55), Integer)
            PCInfo.StarNo = CType(st(56), Integer)
            PCInfo.StarName = st(57)
            PCInfo.BodyName = st(58)
            For y = 0 To DataBase.Upgrades.Length - 1
                If Not y = 19 Then
                    ' Upgrade 19 has no digit, so later upgrades shift left by one: y = 18 reads
                    ' character 18, while y = 20 reads character 19.
                    DataBase.Upgrades(y).Uses = CType(st(59).Substring(If(y > 19, y - 1, y), 1), Integer)
                End If

            Next
            For y = 0 To PlayerShit.Achievements.Length - 1
                PlayerShit.Achievements(y) = CType(st(60).Substring(y, 1), Integer)
            Next
        Catch ex As Exception

        End Try
    End Sub
End Class
