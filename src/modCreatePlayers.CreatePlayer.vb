' Generates one random player for a given team and registers it in the shared PlayerList and on
' that team's roster. The team's prestige sets the odds for a star tier, kept in the module-level
' sType string. The tier sets the odds for the experience year, which is rerolled while five or
' more roster players already share it. Profile fields are filled on the module-level oPlayer,
' then the argument-less GenerateBasics, a position maker, SetInitialRatings and repeated
' DevelopPlayer calls run while oPlayer still holds the new player. After the player is added, the
' league and team counters advance, a jersey is assigned and credit values are derived from the
' rating getters.
Partial Module modCreatePlayers
    ''' <summary>
    ''' iPos 1 to 4 each pick their own maker and any other value falls to MakeC, but height and
    ''' weight are assigned only for 1 to 5; bScholarship is copied straight onto the player.
    ''' </summary>
    Public Sub CreatePlayer(iPos As Integer, iPrestige As Integer, iTeam As Integer, bScholarship As Boolean)
        'Profile
        Dim iSchoolIndex As Integer
        ' Cumulative upper bounds for a 1 to 100 roll, checked from index 1 up; index 0 is never
        ' used, and index 7 is set only for negative prestige.
        Dim iStar(7) As Integer
        Dim iRoll As Integer
        Dim iExper As Integer
        Dim iAge As Integer
        Dim iNumExper As Integer
        Dim iTempNumExper As Integer
        Dim I As Integer
        Dim iExperience As Integer
        Dim oTempList As New List(Of Dictionary(Of String, Object))

        'Atts
        Dim bPlayerDone As Boolean
        Dim iValDiff As Integer
        Dim dTemp As Double

        'New Object
        oPlayer = New clsPlayer

        ' Example: prestige 72 gives bounds 0, 1, 11, 26, 75, 100, so a roll of 1 lands in the
        ' second band, 2 to 11 the third, 12 to 26 the fourth, 27 to 75 the fifth and the rest the
        ' sixth.
        If iPrestige >= 90 Then
            iStar(1) = 3
            iStar(2) = 13
            iStar(3) = 29
            iStar(4) = 52
            iStar(5) = 95
            iStar(6) = 100
        ElseIf iPrestige >= 85 Then
            iStar(1) = 2
            iStar(2) = 9
            iStar(3) = 23
            iStar(4) = 41
            iStar(5) = 90
            iStar(6) = 100
        ElseIf iPrestige >= 80 Then
            iStar(1) = 1
            iStar(2) = 5
            iStar(3) = 18
            iStar(4) = 38
            iStar(5) = 85
            iStar(6) = 100
        ElseIf iPrestige >= 75 Then
            iStar(1) = 0
            iStar(2) = 3
            iStar(3) = 14
            iStar(4) = 32
            iStar(5) = 80
            iStar(6) = 100
        ElseIf iPrestige >= 70 Then
            iStar(1) = 0
            iStar(2) = 1
            iStar(3) = 11
            iStar(4) = 26
            iStar(5) = 75
            iStar(6) = 100
        ElseIf iPrestige >= 65 Then
            iStar(1) = 0
            iStar(2) = 0
            iStar(3) = 9
            iStar(4) = 23
            iStar(5) = 68
            iStar(6) = 100
        ElseIf iPrestige >= 60 Then
            iStar(1) = 0
            iStar(2) = 0
            iStar(3) = 8
            iStar(4) = 20
            iStar(5) = 62
            iStar(6) = 100
        ElseIf iPrestige >= 55 Then
            iStar(1) = 0
            iStar(2) = 0
            iStar(3) = 4
            iStar(4) = 13
            iStar(5) = 56
            iStar(6) = 100
        ElseIf iPrestige >= 50 Then
            iStar(1) = 0
            iStar(2) = 0
            iStar(3) = 0
            iStar(4) = 7
            iStar(5) = 50
            iStar(6) = 100
        ElseIf iPrestige >= 45 Then
            iStar(1) = 0
            iStar(2) = 0
            iStar(3) = 0
            iStar(4) = 6
            iStar(5) = 40
            iStar(6) = 100
        ElseIf iPrestige >= 40 Then
            iStar(1) = 0
            iStar(2) = 0
            iStar(3) = 0
            iStar(4) = 5
            iStar(5) = 25
            iStar(6) = 100
        ElseIf iPrestige >= 35 Then
            iStar(1) = 0
            iStar(2) = 0
            iStar(3) = 0
            iStar(4) = 2
            iStar(5) = 16
            iStar(6) = 100
        ElseIf iPrestige >= 30 Then
            iStar(1) = 0
            iStar(2) = 0
            iStar(3) = 0
            iStar(4) = 0
            iStar(5) = 8
            iStar(6) = 100
        ElseIf iPrestige >= 25 Then
            iStar(1) = 0
            iStar(2) = 0
            iStar(3) = 0
            iStar(4) = 0
            iStar(5) = 4
            iStar(6) = 100
        ElseIf iPrestige >= 20 Then
            iStar(1) = 0
            iStar(2) = 0
            iStar(3) = 0
            iStar(4) = 0
            iStar(5) = 3
            iStar(6) = 100
        ElseIf iPrestige >= 15 Then
            iStar(1) = 0
            iStar(2) = 0
            iStar(3) = 0
            iStar(4) = 0
            iStar(5) = 2
            iStar(6) = 100
        ElseIf iPrestige >= 5 Then
            iStar(1) = 0
            iStar(2) = 0
            iStar(3) = 0
            iStar(4) = 0
            iStar(5) = 1
            iStar(6) = 100
        ElseIf iPrestige >= 0 Then
            iStar(1) = 0
            iStar(2) = 0
            iStar(3) = 0
            iStar(4) = 0
            iStar(5) = 0
            iStar(6) = 100
        ElseIf iPrestige < 0 Then
            iStar(1) = 0
            iStar(2) = 0
            iStar(3) = 0
            iStar(4) = 0
            iStar(5) = 0
            iStar(6) = 0
            iStar(7) = 100
        End If

        ' A roll cannot be below 1, so a zero bound is an empty band and equal neighbouring bounds
        ' skip a band; a second roll then splits some bands in two, e.g. prestige 92 with a first
        ' roll of 10 passes 3, stops at 13, and a second roll of 30 gives "4star".
        iRoll = RandomRange(1, 100)
        If iRoll <= iStar(1) Then
            iRoll = RandomRange(1, 100)
            If iRoll <= 75 Then
                sType = "4.5star"
            Else
                sType = "5star"
            End If
        ElseIf iRoll <= iStar(2) Then
            iRoll = RandomRange(1, 100)
            If iRoll <= 42 Then
                sType = "4star"
            Else
                sType = "3.5star"
            End If
        ElseIf iRoll <= iStar(3) Then
            iRoll = RandomRange(1, 100)
            If iRoll <= 32 Then
                sType = "3star"
            Else
                sType = "2.5star"
            End If
        ElseIf iRoll <= iStar(4) Then
            iRoll = RandomRange(1, 100)
            If iRoll <= 41 Then
                sType = "2star"
            Else
                sType = "1.5star"
            End If
        ElseIf iRoll <= iStar(5) Then
            sType = "1star"
        ElseIf iRoll <= iStar(6) Then
            ' With negative prestige index 6 is 0, so every roll falls through to "sub0star".
            sType = "0star"
        Else
            sType = "sub0star"
        End If

        ' Experience is a year from 1 to 4; the two top tiers only ever get 1 or 2, and every type
        ' below "3star" shares the final table.
        iRoll = RandomRange(1, 100)
        If sType = "4.5star" Or sType = "5star" Then
            If iRoll <= 50 Then
                iExper = 1
            Else
                iExper = 2
            End If
        ElseIf sType = "4star" Then
            If iRoll <= 40 Then
                iExper = 1
            ElseIf iRoll <= 60 Then
                iExper = 2
            ElseIf iRoll <= 80 Then
                iExper = 3
            Else
                iExper = 4
            End If
        ElseIf sType = "3.5star" Then
            If iRoll <= 43 Then
                iExper = 1
            ElseIf iRoll <= 72 Then
                iExper = 2
            ElseIf iRoll <= 86 Then
                iExper = 3
            Else
                iExper = 4
            End If
        ElseIf sType = "3star" Then
            If iRoll <= 37 Then
                iExper = 1
            ElseIf iRoll <= 69 Then
                iExper = 2
            ElseIf iRoll <= 90 Then
                iExper = 3
            Else
                iExper = 4
            End If
        Else
            If iRoll <= 26 Then
                iExper = 1
            ElseIf iRoll <= 53 Then
                iExper = 2
            ElseIf iRoll <= 80 Then
                iExper = 3
            Else
                iExper = 4
            End If
        End If
        ' Rerolls uniformly from 1 to 4 until fewer than five current roster players have that
        ' experience, so the roster must have some year in 1 to 4 held by fewer than five players
        ' or the loop never ends.
        Do Until bPlayerDone = True
            iNumExper = 0
            iTempNumExper = TeamList.Item(iTeam).NumPlayers
            ' Roster slots are read from 1 to NumPlayers, the same range that the roster update at
            ' the end of this method keeps filled.
            For I = 1 To iTempNumExper
                If PlayerList.Item(TeamList.Item(iTeam).GetCurrentPlayers(I)).Experience = iExper Then
                    iNumExper = iNumExper + 1
                End If
            Next
            If iNumExper >= 5 Then
                bPlayerDone = False
                iExper = RandomRange(1, 4)
            Else
                bPlayerDone = True
            End If
        Loop

        ' Age is 17 plus experience, or 18 plus experience on a 10 percent roll, e.g. experience 3
        ' gives 20, or 21.
        iRoll = RandomRange(1, 100)
        If iRoll <= 10 Then
            iAge = 18 + iExper
        Else
            iAge = 17 + iExper
        End If
        With oPlayer
            ' The ID is taken from the list size before the add and is used later to look the
            ' player up again in PlayerList.
            .PlayerID = PlayerList.Count + 1
            .TeamID = iTeam
            .Destiny = RandomRange(1, 200)
            .SetFirstName(GetFirstName(True, "US"))
            .SetLastName(GetLastName(True, "US"))
            ' An 80 percent roll takes a model number from 1 to BlackEnd, otherwise from 1000 to
            ' 999 plus WhiteEnd (WhiteEnd 40 gives 1000 and 1039 as the bounds); a zero count in
            ' the chosen range falls back to model 0 and default.png.
            If RandomRange(1, 100) > 20 Then
                If BlackEnd > 0 Then
                    .ModelNumber = RandomRange(1, BlackEnd)
                    .SetPhoto(.ModelNumber & ".png")
                Else
                    .ModelNumber = 0
                    .SetPhoto("default.png")
                End If
            Else
                If WhiteEnd > 0 Then
                    .ModelNumber = RandomRange(1000, 999 + WhiteEnd)
                    .SetPhoto(.ModelNumber & ".png")
                Else
                    .ModelNumber = 0
                    .SetPhoto("default.png")
                End If
            End If
            ' Every depth chart and redshirt flag starts cleared, and the jersey stays 0 until the
            ' player is on the roster.
            .DepthPG = False
            .DepthSG = False
            .DepthSF = False
            .DepthPF = False
            .DepthC = False
            .Redshirt = False
            .RedshirtMed = False
            .RedshirtUsed = False
            .Scholarship = bScholarship
            .Position = iPos
            .Age = iAge
            .Experience = iExper
            .JerseyNum = 0
            ' Heights are in inches; Int(n * Rnd()) + b yields b to b + n - 1, so 7 and 65 give 65
            ' to 71; the top three star types skip the roll's bands and use RandomRange.
            If iPos = 1 Then
                iRoll = RandomRange(1, 100)
                If sType = "5star" Or sType = "4.5star" Or sType = "4star" Then
                    .Height = RandomRange(73, 80)
                    ' Feet and inches text: 77 gives Int(77 / 12) = 6 and 77 - 72 = 5, so "6-5".
                    .SetDisplayHeight(Int(.Height / 12) & "-" & (.Height - (Int(.Height / 12) * 12)))
                    .Weight = RandomRange(190, 220)
                ElseIf iRoll <= 5 Then
                    .Height = Int(7 * Rnd()) + 65
                    .SetDisplayHeight(Int(.Height / 12) & "-" & (.Height - (Int(.Height / 12) * 12)))
                    .Weight = Int(20 * Rnd()) + 155
                ElseIf iRoll <= 15 Then
                    .Height = Int(3 * Rnd()) + 72
                    .SetDisplayHeight(Int(.Height / 12) & "-" & (.Height - (Int(.Height / 12) * 12)))
                    .Weight = Int(40 * Rnd()) + 155
                ElseIf iRoll <= 58 Then
                    .Height = Int(3 * Rnd()) + 72
                    .SetDisplayHeight(Int(.Height / 12) & "-" & (.Height - (Int(.Height / 12) * 12)))
                    .Weight = Int(40 * Rnd()) + 170
                ElseIf iRoll <= 98 Then
                    .Height = Int(3 * Rnd()) + 75
                    .SetDisplayHeight(Int(.Height / 12) & "-" & (.Height - (Int(.Height / 12) * 12)))
                    .Weight = Int(50 * Rnd()) + 170
                Else
                    .Height = Int(2 * Rnd()) + 77
                    .SetDisplayHeight(Int(.Height / 12) & "-" & (.Height - (Int(.Height / 12) * 12)))
                    .Weight = Int(50 * Rnd()) + 170
                End If

            ElseIf iPos = 2 Then
                ' Guards at position 2 follow the same pattern with a taller, heavier range for
                ' the top three star types and three bands for the rest.
                iRoll = RandomRange(1, 100)
                If sType = "5star" Or sType = "4.5star" Or sType = "4star" Then
                    .Height = RandomRange(76, 80)
                    .SetDisplayHeight(Int(.Height / 12) & "-" & (.Height - (Int(.Height / 12) * 12)))
                    .Weight = RandomRange(195, 230)
                ElseIf iRoll <= 58 Then
                    .Height = Int(3 * Rnd()) + 72
                    .SetDisplayHeight(Int(.Height / 12) & "-" & (.Height - (Int(.Height / 12) * 12)))
                    .Weight = Int(40 * Rnd()) + 170
                ElseIf iRoll <= 96 Then
                    .Height = Int(3 * Rnd()) + 75
                    .SetDisplayHeight(Int(.Height / 12) & "-" & (.Height - (Int(.Height / 12) * 12)))
                    .Weight = Int(50 * Rnd()) + 170
                Else
                    .Height = Int(2 * Rnd()) + 77
                    .SetDisplayHeight(Int(.Height / 12) & "-" & (.Height - (Int(.Height / 12) * 12)))
                    .Weight = Int(50 * Rnd()) + 170
                End If
            ElseIf iPos = 3 Then
                ' Position 3 ignores star type: 17 percent are 75 to 77 inches, the rest 78 to 80.
                iRoll = RandomRange(1, 100)
                If iRoll <= 17 Then
                    .Height = Int(3 * Rnd()) + 75
                    .SetDisplayHeight(Int(.Height / 12) & "-" & (.Height - (Int(.Height / 12) * 12)))
                    .Weight = Int(50 * Rnd()) + 185
                Else
                    .Height = Int(3 * Rnd()) + 78
                    .SetDisplayHeight(Int(.Height / 12) & "-" & (.Height - (Int(.Height / 12) * 12)))
                    .Weight = Int(50 * Rnd()) + 195
                End If
            ElseIf iPos = 4 Then
                ' Position 4 is 78 to 80 inches on 92 percent of rolls, otherwise 81 to 83 with
                ' weight 210 to 249.
                iRoll = RandomRange(1, 100)
                If iRoll <= 92 Then
                    .Height = Int(3 * Rnd()) + 78
                    .SetDisplayHeight(Int(.Height / 12) & "-" & (.Height - (Int(.Height / 12) * 12)))
                    .Weight = Int(50 * Rnd()) + 190
                Else
                    .Height = Int(3 * Rnd()) + 81
                    .SetDisplayHeight(Int(.Height / 12) & "-" & (.Height - (Int(.Height / 12) * 12)))
                    .Weight = Int(40 * Rnd()) + 210
                End If
            ElseIf iPos = 5 Then
                ' Position 5 is exactly 79 inches on rolls 1 to 5, 80 to 82 up to 90, 83 to 85
                ' from 91 to 99, and 86 to 88 only on a roll of 100.
                iRoll = RandomRange(1, 100)
                If iRoll <= 5 Then
                    .Height = 79
                    .SetDisplayHeight(Int(.Height / 12) & "-" & (.Height - (Int(.Height / 12) * 12)))
                    .Weight = Int(50 * Rnd()) + 220
                ElseIf iRoll <= 90 Then
                    .Height = Int(3 * Rnd()) + 80
                    .SetDisplayHeight(Int(.Height / 12) & "-" & (.Height - (Int(.Height / 12) * 12)))
                    .Weight = Int(50 * Rnd()) + 230
                Else
                    If iRoll <= 99 Then
                        .Height = Int(3 * Rnd()) + 83
                    Else
                        .Height = Int(3 * Rnd()) + 86
                    End If
                    .SetDisplayHeight(Int(.Height / 12) & "-" & (.Height - (Int(.Height / 12) * 12)))
                    .Weight = Int(60 * Rnd()) + 250
                End If
            End If

            .Country = 1  '1 = U.S. 2 = Canada 3 = Mexico 


            ''RecruitingPower
            iRoll = RandomRange(1, 100)
            If iPrestige >= 85 Then
                If iRoll <= 45 Then
                    .SetHomeState(TeamList.Item(iTeam).GetState())
                ElseIf iRoll <= 70 Then
                    .SetHomeState(GetRegionState(iTeam))
                Else
                    .SetHomeState(GetAnyState(iTeam, "any"))
                End If
            ElseIf iPrestige >= 60 Then
                If iRoll <= 60 Then
                    .SetHomeState(TeamList.Item(iTeam).GetState())
                ElseIf iRoll <= 90 Then
                    .SetHomeState(GetRegionState(iTeam))
                Else
                    .SetHomeState(GetAnyState(iTeam, "any"))
                End If
            ElseIf iPrestige >= 25 Then
                If iRoll <= 90 Then
                    .SetHomeState(TeamList.Item(iTeam).GetState())
                Else
                    .SetHomeState(GetRegionState(iTeam))
                End If
            Else
                .SetHomeState(TeamList.Item(iTeam).GetState())
            End If

            ' One index picks both the school and the town, so the pair always comes from the same
            ' entry of the home state's table.
            iSchoolIndex = RandomRange(1, dbSplitCounts(GetStateNumber(.GetHomeState)))
            .SetHighSchool(dbSplitSchools(GetStateNumber(.GetHomeState), iSchoolIndex))
            .SetHomeTown(dbSplitTowns(GetStateNumber(.GetHomeState), iSchoolIndex))

            ' The team's academics rating sets the SAT band in steps of 10, e.g. case 12 gives
            ' Int(Rnd() * 30) * 10 + 1300, which is 1300 to 1590; a rating outside 1 to 12 matches
            ' no case and leaves SAT unassigned here.
            Select Case TeamList.Item(iTeam).Academics
                Case 12
                    .SAT = Int(Rnd() * 30) * 10 + 1300
                Case 11
                    .SAT = Int(Rnd() * 30) * 10 + 1100
                Case 10
                    .SAT = Int(Rnd() * 35) * 10 + 1050
                Case 9
                    .SAT = Int(Rnd() * 35) * 10 + 1000
                Case 8
                    .SAT = Int(Rnd() * 30) * 10 + 975
                Case 7
                    .SAT = Int(Rnd() * 25) * 10 + 950
                Case 6
                    .SAT = Int(Rnd() * 20) * 10 + 925
                Case 5
                    .SAT = Int(Rnd() * 10) * 10 + 900
                Case 4
                    .SAT = Int(Rnd() * 12) * 10 + 875
                Case 3
                    .SAT = Int(Rnd() * 15) * 10 + 850
                Case 2
                    .SAT = Int(Rnd() * 17) * 10 + 825
                Case 1
                    .SAT = Int(Rnd() * 20) * 10 + 800
            End Select

            ' GPA follows the SAT band; at 1300 or more Int(Rnd() * 8) + 1 gives 1 to 8, so 3.6 to
            ' 4.3 before the cap to 4.0, while the lowest band gives 1.8 to 2.4.
            If .SAT >= 1300 Then
                .GPA = ((Int(Rnd() * 8)) + 1) / 10 + 3.5
                If .GPA > 4.0 Then .GPA = 4.0
            ElseIf .SAT >= 1100 Then
                .GPA = ((Int(Rnd() * 10)) + 1) / 10 + 3
            ElseIf .SAT >= 1000 Then
                .GPA = ((Int(Rnd() * 5)) + 1) / 10 + 2.7
            ElseIf .SAT >= 925 Then
                .GPA = ((Int(Rnd() * 9)) + 1) / 10 + 2
            ElseIf .SAT >= 875 Then
                .GPA = ((Int(Rnd() * 5)) + 1) / 10 + 2
            ElseIf .SAT >= 825 Then
                .GPA = ((Int(Rnd() * 3)) + 1) / 10 + 2
            Else
                .GPA = ((Int(Rnd() * 7)) + 1) / 10 + 1.7
            End If

            ' Players past their first year start with both attitudes at 100; first-year players
            ' get 30 to 55 on the first and 0 on the second.
            If iExper > 1 Then
                .AttitudeC = 100
                .AttitudeT = 100
            Else
                .AttitudeC = RandomRange(30, 55)
                .AttitudeT = 0
            End If
            .Rhythm = 0
        End With

        ' These argument-less calls run in this order while oPlayer still holds the new player.
        GenerateBasics()

        If iPos = 1 Then
            MakePG()
        ElseIf iPos = 2 Then
            MakeSG()
        ElseIf iPos = 3 Then
            MakeSF()
        ElseIf iPos = 4 Then
            MakePF()
        Else
            MakeC()
        End If

        SetInitialRatings()

        ' DevelopPlayer runs once per year past the first, e.g. experience 3 runs it twice.
        If oPlayer.Experience > 1 Then
            iExperience = oPlayer.Experience
            For I = 2 To iExperience
                DevelopPlayer()
            Next
        End If

        ' The unique ID uses the league counter plus one, and the counter is raised only after the
        ' add, so consecutive players get consecutive values.
        oPlayer.UniquePID = League.TotalPIDs + 1
        PlayerList.Add(oPlayer)

        League.TotalPIDs += 1
        ' The count is raised before storing, so the new player fills the slot equal to the new
        ' NumPlayers; the jersey is made after the player is already on the roster.
        TeamList.Item(iTeam).NumPlayers = TeamList.Item(iTeam).NumPlayers + 1
        TeamList.Item(iTeam).SetCurrentPlayers(oPlayer.PlayerID, TeamList.Item(iTeam).NumPlayers)
        PlayerList.Item(oPlayer.PlayerID).JerseyNum = MakeJerseyNumber(iTeam, iPos)

        ' Each rating below 10 adds nothing, 10 to 29 adds 0.053 per point above 10, and 30 or
        ' more uses a rating-specific slope plus an offset, so 29 gives about 1.007 and 30 gives
        ' 1.0; e.g. a scoring value of 40 adds 11 * 0.4143 + 0.5857 = 5.143.
        With PlayerList.Item(oPlayer.PlayerID)
            dTemp = 0
            If .GetScoring(1) >= 30 Then
                dTemp = dTemp + ((.GetScoring(1) - 29) * 0.4143) + 0.5857
            ElseIf .GetScoring(1) >= 10 Then
                dTemp = dTemp + ((.GetScoring(1) - 10) * 0.053)

            End If
            If .GetPassing(1) >= 30 Then
                dTemp = dTemp + ((.GetPassing(1) - 29) * 0.1429) + 0.8571
            ElseIf .GetPassing(1) >= 10 Then
                dTemp = dTemp + ((.GetPassing(1) - 10) * 0.053)
            End If
            If .GetOReb(1) >= 30 Then
                dTemp = dTemp + ((.GetOReb(1) - 29) * 0.05) + 0.95
            ElseIf .GetOReb(1) >= 10 Then
                dTemp = dTemp + ((.GetOReb(1) - 10) * 0.053)
            End If

            If .GetDReb(1) >= 30 Then
                dTemp = dTemp + ((.GetDReb(1) - 29) * 0.1429) + 0.8571
            ElseIf .GetDReb(1) >= 10 Then
                dTemp = dTemp + ((.GetDReb(1) - 10) * 0.053)
            End If
            If .GetBlock(1) >= 30 Then
                dTemp = dTemp + ((.GetBlock(1) - 29) * 0.0357) + 0.9643
            ElseIf .GetBlock(1) >= 10 Then
                dTemp = dTemp + ((.GetBlock(1) - 10) * 0.053)
            End If
            If .GetSteal(1) >= 30 Then
                dTemp = dTemp + ((.GetSteal(1) - 29) * 0.0214) + 0.9786
            ElseIf .GetSteal(1) >= 10 Then
                dTemp = dTemp + ((.GetSteal(1) - 10) * 0.053)
            End If
            ' The summed value is scaled by 82, and a defender value of at least 85 adds a flat
            ' 200.
            dTemp *= 82
            If .GetDefender(1) >= 85 Then
                dTemp += 200
            End If
            iValDiff = 0
            ' With iValDiff at 0 this is Int of the scaled sum, which rounds down.
            .Credits = Int((dTemp - iValDiff))

            ' Values of 400 or more lose a flat 190 and smaller ones are halved, e.g. a sum of 6
            ' gives 492 and then 302, while 300 gives 150.
            If .Credits >= 400 Then
                .Credits = .Credits - 190
            Else
                .Credits = Int(.Credits * 0.5)
            End If


            ' The same formula is repeated on index 2 of each getter to produce CreditsPot.
            dTemp = 0
            If .GetScoring(2) >= 30 Then
                dTemp = dTemp + ((.GetScoring(2) - 29) * 0.4143) + 0.5857
            ElseIf .GetScoring(2) >= 10 Then
                dTemp = dTemp + ((.GetScoring(2) - 10) * 0.053)

            End If
            If .GetPassing(2) >= 30 Then
                dTemp = dTemp + ((.GetPassing(2) - 29) * 0.1429) + 0.8571
            ElseIf .GetPassing(2) >= 10 Then
                dTemp = dTemp + ((.GetPassing(2) - 10) * 0.053)
            End If
            If .GetOReb(2) >= 30 Then
                dTemp = dTemp + ((.GetOReb(2) - 29) * 0.05) + 0.95
            ElseIf .GetOReb(2) >= 10 Then
                dTemp = dTemp + ((.GetOReb(2) - 10) * 0.053)
            End If

            If .GetDReb(2) >= 30 Then
                dTemp = dTemp + ((.GetDReb(2) - 29) * 0.1429) + 0.8571
            ElseIf .GetDReb(2) >= 10 Then
                dTemp = dTemp + ((.GetDReb(2) - 10) * 0.053)
            End If
            If .GetBlock(2) >= 30 Then
                dTemp = dTemp + ((.GetBlock(2) - 29) * 0.0357) + 0.9643
            ElseIf .GetBlock(2) >= 10 Then
                dTemp = dTemp + ((.GetBlock(2) - 10) * 0.053)
            End If
            If .GetSteal(2) >= 30 Then
                dTemp = dTemp + ((.GetSteal(2) - 29) * 0.0214) + 0.9786
            ElseIf .GetSteal(2) >= 10 Then
                dTemp = dTemp + ((.GetSteal(2) - 10) * 0.053)
            End If
            dTemp *= 82
            If .GetDefender(2) >= 85 Then
                dTemp += 200
            End If
            iValDiff = 390
            ' CreditsPot subtracts 390 with no halving, so it goes negative for small sums, e.g. a
            ' sum of 3 gives 246 - 390 = -144.
            .CreditsPot = Int(dTemp - iValDiff)


        End With
        ' The module-level reference is cleared; the player stays reachable through PlayerList.
        oPlayer = Nothing
    End Sub

End Module
