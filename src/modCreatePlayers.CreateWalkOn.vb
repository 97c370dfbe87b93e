' Creates one new player for a team and writes it into the shared player and team tables. A
' working clsPlayer held in the module-level oPlayer is given a random class year, age, photo,
' size by position, home state, high school, SAT and GPA. It is then passed through the shared
' generation routines: basics, the position builder, initial ratings, and one development pass per
' year of experience. Its values are copied into PlayerList at the given ID, after which the
' league player counter and the team roster are advanced and a jersey is assigned. Current and
' potential credits are then recomputed from the copied ratings, and oPlayer is released.
Option Strict Off
Option Explicit On

Partial Module modCreatePlayers

    ''' <summary>
    ''' iPID picks the PlayerList entry that gets overwritten and iTeam indexes TeamList. iPos is
    ''' expected to be 1 to 5, and iPrestige selects the star tier and home-state spread.
    ''' </summary>
    Public Sub CreateWalkOn(ByVal iPos As Integer, ByVal iPrestige As Integer, ByVal iTeam As Integer, ByVal bScholarship As Boolean, ByVal iPID As Integer)

        Dim i As Integer
        Dim j As Integer
        Dim iRand As Integer
        Dim aSet(7) As Integer
        Dim iYear As Integer
        Dim iAge As Integer
        Dim iExp As Integer
        Dim iJersey As Integer
        Dim sHeight As String
        Dim sPhoto As String
        Dim iRank As Integer
        Dim iSAT As Integer
        Dim dGPA As Double

        ' oPlayer is shared module state, not a local, so each call replaces whatever player it
        ' held before.
        oPlayer = New clsPlayer

        ' Only aSet(5) and aSet(6) are read below, as cumulative cut-offs on a 1 to 100 roll. At
        ' prestige 20 or more, a roll of 1 gives 1star and any other roll 0star. From 0 to 19,
        ' rolls of 1 to 50 give 0star and the rest sub0star. Below 0, every roll gives sub0star.
        If iPrestige >= 20 Then
            aSet(1) = 0
            aSet(2) = 0
            aSet(3) = 0
            aSet(4) = 0
            aSet(5) = 1
            aSet(6) = 100
        ElseIf iPrestige >= 0 Then
            aSet(1) = 0
            aSet(2) = 0
            aSet(3) = 0
            aSet(4) = 0
            aSet(5) = 0
            aSet(6) = 50
            aSet(7) = 50
        ElseIf iPrestige < 0 Then
            aSet(1) = 0
            aSet(2) = 0
            aSet(3) = 0
            aSet(4) = 0
            aSet(5) = 0
            aSet(6) = 0
            aSet(7) = 100
        End If
        ' sType is not declared in this method, so the chosen tier is left in shared state rather
        ' than passed on.
        iRand = RandomRange(1, 100)
        If iRand <= aSet(5) Then
            sType = "1star"
        ElseIf iRand <= aSet(6) Then
            sType = "0star"
        Else
            sType = "sub0star"
        End If
        ' Each experience value from 1 to 4 has a 25% chance. The value later sets both Experience
        ' and the number of DevelopPlayer passes.
        iRand = RandomRange(1, 100)
        If iRand <= 25 Then
            iExp = 1
        ElseIf iRand <= 50 Then
            iExp = 2
        ElseIf iRand <= 75 Then
            iExp = 3
        Else
            iExp = 4
        End If

        ' Age is 17 plus experience, or 18 plus experience on a roll of 10 or less. For example,
        ' iExp 3 usually gives 20 and gives 21 one time in ten.
        iRand = RandomRange(1, 100)
        If iRand <= 10 Then
            iAge = 18 + iExp
        Else
            iAge = 17 + iExp
        End If

        With oPlayer

            .PlayerID = iPID

            .TeamID = iTeam

            .SetFirstName(GetFirstName(True, "US"))
            .SetLastName(GetLastName(True, "US"))

            ' Rolls above 20 (80%) draw from photos 1 to BlackEnd, and the rest draw from a block
            ' starting at 1000. For example, WhiteEnd 30 gives 1000 to 1029. A count of zero falls
            ' back to default.png. The name is only stored later, on the PlayerList entry.
            If RandomRange(1, 100) > 20 Then
                If BlackEnd > 0 Then
                    sPhoto = RandomRange(1, BlackEnd) & ".png"
                Else
                    sPhoto = "default.png"
                End If
            Else
                If WhiteEnd > 0 Then
                    sPhoto = RandomRange(1000, 999 + WhiteEnd) & ".png"
                Else
                    sPhoto = "default.png"
                End If
            End If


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
            .Experience = iExp
            ' Zero is a placeholder; the real number comes from MakeJerseyNumber after the player
            ' joins the roster.
            .JerseyNum = 0

            ' Int(n * Rnd()) + base yields base to base+n-1 inches, and weight uses the same
            ' pattern. Display height is feet, a dash and leftover inches: 74 gives Int(74/12) = 6
            ' and 74 - 72 = 2, so "6-2".
            If iPos = 1 Then
                iRand = RandomRange(1, 100)
                If iRand <= 15 Then
                    .Height = Int((7) * Rnd()) + 65
                    .SetDisplayHeight(Int(.Height / 12) & "-" & .Height - (Int(.Height / 12) * 12))
                    .Weight = Int((20) * Rnd()) + 155
                ElseIf iRand <= 58 Then
                    .Height = Int((3) * Rnd()) + 72
                    .SetDisplayHeight(Int(.Height / 12) & "-" & .Height - (Int(.Height / 12) * 12))
                    .Weight = Int((40) * Rnd()) + 170
                ElseIf iRand <= 98 Then
                    .Height = Int((3) * Rnd()) + 75
                    .SetDisplayHeight(Int(.Height / 12) & "-" & .Height - (Int(.Height / 12) * 12))
                    .Weight = Int((50) * Rnd()) + 170
                Else
                    .Height = Int((2) * Rnd()) + 77
                    .SetDisplayHeight(Int(.Height / 12) & "-" & .Height - (Int(.Height / 12) * 12))
                    .Weight = Int((50) * Rnd()) + 170
                End If
            ElseIf iPos = 2 Then
                ' Shooting guard bands: 58% are 72 to 74 inches, 38% are 75 to 77, and 4% are 77
                ' to 78.
                iRand = RandomRange(1, 100)
                If iRand <= 58 Then
                    .Height = Int((3) * Rnd()) + 72
                    .SetDisplayHeight(Int(.Height / 12) & "-" & .Height - (Int(.Height / 12) * 12))
                    .Weight = Int((40) * Rnd()) + 170
                ElseIf iRand <= 96 Then
                    .Height = Int((3) * Rnd()) + 75
                    .SetDisplayHeight(Int(.Height / 12) & "-" & .Height - (Int(.Height / 12) * 12))
                    .Weight = Int((50) * Rnd()) + 170
                Else
                    .Height = Int((2) * Rnd()) + 77
                    .SetDisplayHeight(Int(.Height / 12) & "-" & .Height - (Int(.Height / 12) * 12))
                    .Weight = Int((50) * Rnd()) + 170
                End If
            ElseIf iPos = 3 Then
                ' Small forward: 17% are 75 to 77 inches at 185 to 234 lb, and the rest are 78 to
                ' 80 inches at 195 to 244 lb.
                iRand = RandomRange(1, 100)
                If iRand <= 17 Then
                    .Height = Int((3) * Rnd()) + 75
                    .SetDisplayHeight(Int(.Height / 12) & "-" & .Height - (Int(.Height / 12) * 12))
                    .Weight = Int((50) * Rnd()) + 185
                Else
                    .Height = Int((3) * Rnd()) + 78
                    .SetDisplayHeight(Int(.Height / 12) & "-" & .Height - (Int(.Height / 12) * 12))
                    .Weight = Int((50) * Rnd()) + 195
                End If
            ElseIf iPos = 4 Then
                ' Power forward: 92% are 78 to 80 inches and 8% are 81 to 83 inches, with the
                ' taller group heavier at 210 to 249 lb.
                iRand = RandomRange(1, 100)
                If iRand <= 92 Then
                    .Height = Int((3) * Rnd()) + 78
                    .SetDisplayHeight(Int(.Height / 12) & "-" & .Height - (Int(.Height / 12) * 12))
                    .Weight = Int((50) * Rnd()) + 190
                Else
                    .Height = Int((3) * Rnd()) + 81
                    .SetDisplayHeight(Int(.Height / 12) & "-" & .Height - (Int(.Height / 12) * 12))
                    .Weight = Int((40) * Rnd()) + 210
                End If
            ElseIf iPos = 5 Then
                ' Center: 5% are exactly 79 inches, 85% are 80 to 82, rolls 91 to 99 give 83 to
                ' 85, and a roll of 100 gives 86 to 88. Both of the top two bands weigh 250 to 309
                ' lb.
                iRand = RandomRange(1, 100)
                If iRand <= 5 Then
                    .Height = 79
                    .SetDisplayHeight(Int(.Height / 12) & "-" & .Height - (Int(.Height / 12) * 12))
                    .Weight = Int((50) * Rnd()) + 220
                ElseIf iRand <= 90 Then
                    .Height = Int((3) * Rnd()) + 80
                    .SetDisplayHeight(Int(.Height / 12) & "-" & .Height - (Int(.Height / 12) * 12))
                    .Weight = Int((50) * Rnd()) + 230
                Else
                    If iRand <= 99 Then
                        .Height = Int((3) * Rnd()) + 83
                    Else
                        .Height = Int((3) * Rnd()) + 86
                    End If
                    .SetDisplayHeight(Int(.Height / 12) & "-" & .Height - (Int(.Height / 12) * 12))
                    .Weight = Int((60) * Rnd()) + 250
                End If

            End If

            ' Higher prestige spreads recruiting wider. At 85 or more it is 45% team state, 25%
            ' regional and 30% any. At 60 to 84 it is 60/30/10. At 25 to 59 it is 90/10 with no
            ' "any". Below 25 it is always the team's own state.
            iRand = RandomRange(1, 100)

            If iPrestige >= 85 Then
                If iRand <= 45 Then
                    .SetHomeState(TeamList(iTeam).GetState())
                ElseIf iRand <= 70 Then
                    .SetHomeState(GetRegionState(iTeam))
                Else
                    .SetHomeState(GetAnyState(iTeam, "any"))
                End If
            ElseIf iPrestige >= 60 Then
                If iRand <= 60 Then
                    .SetHomeState(TeamList(iTeam).GetState())
                ElseIf iRand <= 90 Then
                    .SetHomeState(GetRegionState(iTeam))
                Else
                    .SetHomeState(GetAnyState(iTeam, "any"))
                End If
            ElseIf iPrestige >= 25 Then
                If iRand <= 90 Then
                    .SetHomeState(TeamList(iTeam).GetState())
                Else
                    .SetHomeState(GetRegionState(iTeam))
                End If
            Else
                .SetHomeState(TeamList(iTeam).GetState())
            End If

            ' One index picks both the school and the town from the same state row, so the two
            ' stay paired. The index runs from 1 to that state's entry count.
            iRand = RandomRange(1, dbSplitCounts(GetStateNumber(.GetHomeState())))
            .SetHighSchool(dbSplitSchools(GetStateNumber(.GetHomeState()), iRand))
            .SetHomeTown(dbSplitTowns(GetStateNumber(.GetHomeState()), iRand))

            ' SAT is base plus a multiple of 10. Academics 12 gives 1300 to 1590, and Academics 1
            ' gives 800 to 990. Only Academics values 1 to 12 assign SAT here.
            If TeamList(iTeam).Academics = 12 Then
                .SAT = Int(Rnd() * 30) * 10 + 1300
            ElseIf TeamList(iTeam).Academics = 11 Then
                .SAT = Int(Rnd() * 30) * 10 + 1100
            ElseIf TeamList(iTeam).Academics = 10 Then
                .SAT = Int(Rnd() * 35) * 10 + 1050
            ElseIf TeamList(iTeam).Academics = 9 Then
                .SAT = Int(Rnd() * 35) * 10 + 1000
            ElseIf TeamList(iTeam).Academics = 8 Then
                .SAT = Int(Rnd() * 30) * 10 + 975
            ElseIf TeamList(iTeam).Academics = 7 Then
                .SAT = Int(Rnd() * 25) * 10 + 950
            ElseIf TeamList(iTeam).Academics = 6 Then
                .SAT = Int(Rnd() * 20) * 10 + 925
            ElseIf TeamList(iTeam).Academics = 5 Then
                .SAT = Int(Rnd() * 10) * 10 + 900
            ElseIf TeamList(iTeam).Academics = 4 Then
                .SAT = Int(Rnd() * 12) * 10 + 875
            ElseIf TeamList(iTeam).Academics = 3 Then
                .SAT = Int(Rnd() * 15) * 10 + 850
            ElseIf TeamList(iTeam).Academics = 2 Then
                .SAT = Int(Rnd() * 17) * 10 + 825
            ElseIf TeamList(iTeam).Academics = 1 Then
                .SAT = Int(Rnd() * 20) * 10 + 800
            End If

            ' GPA follows the SAT band just set, in tenths. For example, SAT 1100 to 1299 gives
            ' 3.1 to 4.0, and SAT below 825 gives 1.8 to 2.4.
            If .SAT >= 1300 Then
                ' This band yields 3.6 to 4.3, so the cap folds the top four results onto 4.0.
                .GPA = ((Int(Rnd() * 8)) + 1) / 10 + 3.5
                If .GPA > 4 Then
                    .GPA = 4
                End If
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

            ' Only first-year players (iExp = 1) get a reduced AttitudeC of 80 to 89. AttitudeT is
            ' 100 in both branches.
            If iExp > 1 Then
                .AttitudeC = 100
                .AttitudeT = 100
            Else
                .AttitudeC = Int(Rnd() * 10) + 80
                .AttitudeT = 100
            End If

            .Rhythm = 0

        End With

        ' These routines take no arguments, so they act only through shared state. The copy below
        ' runs after all of them, so it captures the post-development values of oPlayer.
        GenerateBasics()

        ' Any iPos other than 1 to 4 takes the center builder.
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

        ' Experience is always 1 to 4 here, so DevelopPlayer runs one to four times.
        If oPlayer.Experience > 0 Then
            For i = 1 To oPlayer.Experience
                DevelopPlayer()
            Next i

        End If

        ' Every field is written explicitly, so the entry at iPID is fully reset rather than
        ' merged with an earlier occupant. Season stats, awards, injuries and depth flags all
        ' start at zero or False.
        With PlayerList(iPID)
            .Age = oPlayer.Age
            .AttitudeC = oPlayer.AttitudeC
            .AttitudeT = oPlayer.AttitudeT
            .Consistency = oPlayer.Consistency
            .Credits = oPlayer.Credits
            .CreditsPot = oPlayer.CreditsPot
            .DayInjured = 0
            .Declaring = False
            .DepthC = False
            .DepthPF = False
            .DepthPG = False
            .DepthSF = False
            .DepthSG = False
            ' Destiny is rolled fresh here (1 to 200) instead of being taken from oPlayer.
            .Destiny = RandomRange(1, 200)
            .DoubleDoubles = 0
            .Durability = oPlayer.Durability
            .Endurance = oPlayer.Endurance
            .Experience = iExp
            .GPA = oPlayer.GPA
            .HasTransferred = False
            .Height = oPlayer.Height
            .HighAssists = 0
            .HighBlocks = 0
            .HighPoints = 0
            .HighRebounds = 0
            .HighSteals = 0
            .InjuryID = 0
            .InjuryLength = 0
            .JerseyNum = 0
            .MonthG = 0
            .MonthScore = 0
            .Personality = oPlayer.Personality
            .PlayerOfGame = 0
            .PlayerOfMonth = 0
            .PlayerOfWeek = 0
            .PlayingTime = oPlayer.PlayingTime
            .Popularity = oPlayer.Popularity
            .Position = iPos
            .PrefDrive = oPlayer.PrefDrive
            .PrefDunk = oPlayer.PrefDunk
            .PrefJumper = oPlayer.PrefJumper
            .PrefPerim = oPlayer.PrefPerim
            .PrefPost = oPlayer.PrefPost
            .Redshirt = False
            .RedshirtMed = False
            .RedshirtUsed = False
            .Rhythm = 0
            .RookieOfMonth = 0
            .SAT = oPlayer.SAT
            .Scholarship = bScholarship
            ' Rating slots 1 and 2 are the ones copied. They are the slots the credit and
            ' potential formulas below read.
            For i = 1 To 2
                .SetAthletic(oPlayer.GetAthletic(CInt(i)), CInt(i))
                .SetBballIQ(oPlayer.GetBballIQ(CInt(i)), CInt(i))
                .SetBlock(oPlayer.GetBlock(CInt(i)), CInt(i))
                .SetDefender(oPlayer.GetDefender(CInt(i)), CInt(i))
                .SetDiscipline(oPlayer.GetDiscipline(CInt(i)), CInt(i))
                .SetDrawFoul(oPlayer.GetDrawFoul(CInt(i)), CInt(i))
                .SetDReb(oPlayer.GetDReb(CInt(i)), CInt(i))
                .SetFG3(oPlayer.GetFG3(CInt(i)), CInt(i))
                .SetFGD(oPlayer.GetFGD(CInt(i)), CInt(i))
                .SetFGI(oPlayer.GetFGI(CInt(i)), CInt(i))
                .SetFGJ(oPlayer.GetFGJ(CInt(i)), CInt(i))
                .SetFT(oPlayer.GetFT(CInt(i)), CInt(i))
                .SetHandling(oPlayer.GetHandling(CInt(i)), CInt(i))
                .SetOReb(oPlayer.GetOReb(CInt(i)), CInt(i))
                .SetPassing(oPlayer.GetPassing(CInt(i)), CInt(i))
                .SetScoring(oPlayer.GetScoring(CInt(i)), CInt(i))
                .SetSteal(oPlayer.GetSteal(CInt(i)), CInt(i))
            Next i
            ' Slots 3 and 4 are cleared rather than copied.
            For i = 3 To 4
                .SetAthletic(0, CInt(i))
                .SetBballIQ(0, CInt(i))
                .SetBlock(0, CInt(i))
                .SetDefender(0, CInt(i))
                .SetDiscipline(0, CInt(i))
                .SetDrawFoul(0, CInt(i))
                .SetDReb(0, CInt(i))
                .SetFG3(0, CInt(i))
                .SetFGD(0, CInt(i))
                .SetFGI(0, CInt(i))
                .SetFGJ(0, CInt(i))
                .SetFT(0, CInt(i))
                .SetHandling(0, CInt(i))
                .SetOReb(0, CInt(i))
                .SetPassing(0, CInt(i))
                .SetScoring(0, CInt(i))
                .SetSteal(0, CInt(i))
            Next i
            .SetDisplayHeight(oPlayer.GetDisplayHeight())
            .SetFirstName(oPlayer.GetFirstName())
            .SetHighSchool(oPlayer.GetHighSchool())
            .SetHomeState(oPlayer.GetHomeState())
            .SetHomeTown(oPlayer.GetHomeTown())
            .SetLastName(oPlayer.GetLastName())
            For i = 1 To 10
                .SetDefenseAware(oPlayer.GetDefenseAware(CInt(i)), CInt(i))
                .SetOffenseAware(oPlayer.GetOffenseAware(CInt(i)), CInt(i))
            Next i
            .SetPhoto(sPhoto)
            ' Scouted credits and potential start unknown (zero) in all four slots.
            For i = 1 To 4
                .SetScoutedCredits(0, CInt(i))
                .SetScoutedPotential(0, CInt(i))
            Next i
            .SubOut = 0
            .TeamID = iTeam
            .TimeInjured = 0
            .TripleDoubles = 0
            .WeekG = 0
            .WeekScore = 0
            .Weight = oPlayer.Weight
            .WorkEthic = oPlayer.WorkEthic
            ' The unique ID is the counter plus one, and the counter is bumped only after this
            ' block. Reordering these two steps would reuse an ID.
            .UniquePID = (League.TotalPIDs + 1)

        End With

        ' Keep this increment paired with the UniquePID assignment above, so the next created
        ' player gets the next ID.
        League.TotalPIDs = League.TotalPIDs + 1
        ' The player is appended as the new last roster slot; a team of 12 becomes 13 with iPID in
        ' slot 13. The jersey is assigned after this step, once Position is already on the entry.
        TeamList(iTeam).NumPlayers = TeamList(iTeam).NumPlayers + 1
        TeamList(iTeam).SetCurrentPlayers(iPID, TeamList(iTeam).NumPlayers)
        'new jersey numbers
        PlayerList(iPID).JerseyNum = MakeJerseyNumber(iTeam, PlayerList(iPID).Position)
        'set credits
        With PlayerList(iPID)
            Dim dblCredit As Double
            Dim dblCPot As Double

            dblCredit = 0
            dblCPot = 0

            'first the credit
            If .GetScoring(1) >= 30 Then
                ' Each stat adds a piecewise amount. Ratings under 10 add 0, and 10 to 29 add
                ' 0.053 per point above 10, about 1.0 at 29. From 30 up, each term is exactly 1.0
                ' at 30 plus a stat-specific slope, with scoring weighted most (0.4143) and steals
                ' least (0.0214).
                dblCredit += (((.GetScoring(1) - 29) * 0.4143) + 0.5857)
            ElseIf .GetScoring(1) >= 10 Then
                dblCredit += ((.GetScoring(1) - 10) * 0.053)
            End If
            If .GetPassing(1) >= 30 Then
                dblCredit += (((.GetPassing(1) - 29) * 0.1429) + 0.8571)
            ElseIf .GetPassing(1) >= 10 Then
                dblCredit += ((.GetPassing(1) - 10) * 0.053)
            End If
            If .GetOReb(1) >= 30 Then
                dblCredit += (((.GetOReb(1) - 29) * 0.05) + 0.95)
            ElseIf .GetOReb(1) >= 10 Then
                dblCredit += ((.GetOReb(1) - 10) * 0.053)
            End If
            If .GetDReb(1) >= 30 Then
                dblCredit += (((.GetDReb(1) - 29) * 0.1429) + 0.8571)
            ElseIf .GetDReb(1) >= 10 Then
                dblCredit += ((.GetDReb(1) - 10) * 0.053)
            End If
            If .GetBlock(1) >= 30 Then
                dblCredit += (((.GetBlock(1) - 29) * 0.0357) + 0.9643)
            ElseIf .GetBlock(1) >= 10 Then
                dblCredit += ((.GetBlock(1) - 10) * 0.053)
            End If
            If .GetSteal(1) >= 30 Then
                dblCredit += (((.GetSteal(1) - 29) * 0.0214) + 0.9786)
            ElseIf .GetSteal(1) >= 10 Then
                dblCredit += ((.GetSteal(1) - 10) * 0.053)
            End If

            ' The per-stat sum is scaled by 82. For example, scoring 40 (5.143) plus passing 20
            ' (0.53) gives 5.673, and 5.673 × 82 = 465.19.
            dblCredit = dblCredit * 82

            ' Elite defenders get a flat 200 on top of the scaled sum.
            If .GetDefender(1) >= 85 Then
                dblCredit += 200
            End If

            .Credits = Int(dblCredit)
            ' Totals of 400 or more lose 190, and smaller totals are halved. 465 becomes 275,
            ' while 164 becomes 82.
            If .Credits >= 400 Then
                .Credits = .Credits - 190
            Else
                .Credits = Int(.Credits * 0.5)
            End If

            'then the potential
            If .GetScoring(2) >= 30 Then
                ' Potential uses the same per-stat curves and weights as the credit above, applied
                ' to rating slot 2.
                dblCPot += (((.GetScoring(2) - 29) * 0.4143) + 0.5857)
            ElseIf .GetScoring(2) >= 10 Then
                dblCPot += ((.GetScoring(2) - 10) * 0.053)
            End If
            If .GetPassing(2) >= 30 Then
                dblCPot += (((.GetPassing(2) - 29) * 0.1429) + 0.8571)
            ElseIf .GetPassing(2) >= 10 Then
                dblCPot += ((.GetPassing(2) - 10) * 0.053)
            End If
            If .GetOReb(2) >= 30 Then
                dblCPot += (((.GetOReb(2) - 29) * 0.05) + 0.95)
            ElseIf .GetOReb(2) >= 10 Then
                dblCPot += ((.GetOReb(2) - 10) * 0.053)
            End If
            If .GetDReb(2) >= 30 Then
                dblCPot += (((.GetDReb(2) - 29) * 0.1429) + 0.8571)
            ElseIf .GetDReb(2) >= 10 Then
                dblCPot += ((.GetDReb(2) - 10) * 0.053)
            End If
            If .GetBlock(2) >= 30 Then
                dblCPot += (((.GetBlock(2) - 29) * 0.0357) + 0.9643)
            ElseIf .GetBlock(2) >= 10 Then
                dblCPot += ((.GetBlock(2) - 10) * 0.053)
            End If
            If .GetSteal(2) >= 30 Then
                dblCPot += (((.GetSteal(2) - 29) * 0.0214) + 0.9786)
            ElseIf .GetSteal(2) >= 10 Then
                dblCPot += ((.GetSteal(2) - 10) * 0.053)
            End If

            dblCPot = dblCPot * 82

            If .GetDefender(2) >= 85 Then
                dblCPot += 200
            End If

            ' Potential is offset by 390 with no halving branch. A scaled total of 465.19 gives
            ' 75, and any total under 390 gives a negative value.
            .CreditsPot = Int(dblCPot - 390)

        End With
        ' The working object is dropped, so code running after this call cannot read the new
        ' player through oPlayer.
        oPlayer = Nothing
    End Sub


End Module
