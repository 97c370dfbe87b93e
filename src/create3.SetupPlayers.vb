' Builds the league's starting players and its recruit pool when a new game is set up.
' SetupPlayers either reads every row of a Players table from an SQLite roster file into clsPlayer
' objects, or generates fifteen players per team through CreatePlayer, scaled by the team's
' prestige. The load path attaches each player to its team in TeamList, derives credit values from
' its ratings, and advances League.TotalPIDs, which also decides whether generation runs.
' SetupRecruits fills a fresh RecruitList through 1800 CreateRecruit calls. Both methods replace
' the shared PlayerList or RecruitList outright.
Imports System.Drawing
Imports System.Windows.Forms
Imports ElectricUI
Imports ElectricUI.Au.DataAccess
Imports Steamworks
Imports System.Runtime.CompilerServices

Partial Public Class create3
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground
#Region "embedded setup functions"

    ''' <summary>
    ''' Fills PlayerList from the custom roster database when CV_CustomFile is set, and falls back
    ''' to generated rosters when that load leaves League.TotalPIDs at zero.
    ''' </summary>
    Private Sub SetupPlayers()
        Dim iCtr, iCtr2, iPosMin, iTotalPres As Integer
        Dim pTemp As New clsPlayer

        ' Discards any earlier list, so calling this again starts from an empty player set.
        PlayerList = Nothing
        PlayerList = New clsPlayerList

        Dim dTemp As Double
        Dim bCustomRoster As Boolean = False

        'now, check for CustomFile. If there, load up players from there
        If (CV_CustomFile = True) Then
            Dim sDB As String
            Dim q As List(Of Dictionary(Of String, Object))


            sDB = CV_RosterSource
            Dim rosterDB As New SQLite(sDB, True, False)
            q = New List(Of Dictionary(Of String, Object))


            ' Rows come back sorted by PlayerID, so UniquePID values are handed out in PlayerID
            ' order.
            q = rosterDB.loadDataListSQL("SELECT * FROM Players ORDER BY PlayerID")

            For Each row As Dictionary(Of String, Object) In q
                pTemp = New clsPlayer
                With pTemp
                    .PlayerID = row("PlayerID")
                    .TeamID = row("TeamID")
                    ' Destiny is not stored in the roster table; each load rolls a new value from
                    ' 1 to 200.
                    .Destiny = RandomRange(1, 200)
                    .SetFirstName(row("FirstName"))
                    .SetLastName(row("LastName"))
                    .Country = row("Country")
                    .Position = row("Position")
                    .DepthPG = row("DepthPG")
                    .DepthSG = row("DepthSG")
                    .DepthSF = row("DepthSF")
                    .DepthPF = row("DepthPF")
                    .DepthC = row("DepthC")
                    .Age = row("Age")
                    .Experience = row("Experience")
                    .JerseyNum = row("JerseyNum")
                    ' Height is kept in total inches and shown as feet-inches; for example, Feet 6
                    ' and Inches 8 gives 80 and "6-8".
                    .Height = (row("Feet") * 12) + row("Inches")
                    .SetDisplayHeight(row("Feet") & "-" & row("Inches"))
                    .Weight = row("Weight")
                    .Redshirt = False
                    .RedshirtUsed = False
                    .Scholarship = row("Scholarship")
                    .SetHighSchool(row("HighSchool"))
                    .SetHomeTown(row("HomeTown"))
                    .SetHomeState(row("HomeState"))
                    .SAT = row("SAT")
                    .GPA = row("GPA")
                    .AttitudeC = row("AttitudeC")
                    .AttitudeT = row("AttitudeT")
                    .Consistency = row("Consistency")
                    .PlayingTime = row("PlayingTime")
                    .Personality = row("Personality")
                    .Durability = row("Durability")
                    .WorkEthic = row("WorkEthic")
                    .Popularity = row("Popularity")
                    .PrefDrive = row("Drive")
                    .PrefDunk = row("Dunk")
                    .PrefPost = row("Post")
                    .PrefJumper = row("Jumper")
                    .PrefPerim = row("Three")
                    ' The second argument picks the rating set: 1 takes the plain column (current
                    ' rating) and 2 takes the matching _POT column.
                    .SetFGJ(row("FGJ"), 1)
                    .SetFT(row("FT"), 1)
                    .SetFGI(row("FGI"), 1)
                    .SetFGD(row("FGD"), 1)
                    .SetFG3(row("FG3"), 1)
                    .SetScoring(row("Scoring"), 1)
                    .SetPassing(row("Passing"), 1)
                    .SetHandling(row("Handling"), 1)
                    .SetOReb(row("OReb"), 1)
                    .SetDReb(row("DReb"), 1)
                    .SetBlock(row("Block"), 1)
                    .SetSteal(row("Steal"), 1)
                    .SetDefender(row("Defender"), 1)
                    .SetDiscipline(row("Discipline"), 1)
                    .SetDrawFoul(row("DrawFoul"), 1)
                    .SetBballIQ(row("BballIQ"), 1)
                    .SetAthletic(row("Athletic"), 1)
                    .Endurance = row("Endurance")
                    .SetFGJ(row("FGJ_POT"), 2)
                    .SetFT(row("FT_POT"), 2)
                    .SetFGI(row("FGI_POT"), 2)
                    .SetFGD(row("FGD_POT"), 2)
                    .SetFG3(row("FG3_POT"), 2)
                    .SetScoring(row("Scoring_POT"), 2)
                    .SetPassing(row("Passing_POT"), 2)
                    .SetHandling(row("Handling_POT"), 2)
                    .SetOReb(row("OReb_POT"), 2)
                    .SetDReb(row("DReb_POT"), 2)
                    .SetBlock(row("Block_POT"), 2)
                    .SetSteal(row("Steal_POT"), 2)
                    .SetDefender(row("Defender_POT"), 2)
                    .SetDiscipline(row("Discipline_POT"), 2)
                    .SetDrawFoul(row("DrawFoul_POT"), 2)
                    .SetBballIQ(row("BballIQ_POT"), 2)
                    .SetAthletic(row("Athletic_POT"), 2)
                    .TimeInjured = row("TimeInjured")
                    .InjuryID = row("InjuryID")
                    .SetOffenseAware(row("OffAware1"), 1)
                    .SetOffenseAware(row("OffAware2"), 2)
                    .SetOffenseAware(row("OffAware3"), 3)
                    .SetOffenseAware(row("OffAware4"), 4)
                    .SetOffenseAware(row("OffAware5"), 5)
                    .SetOffenseAware(row("OffAware6"), 6)
                    .SetOffenseAware(row("OffAware7"), 7)
                    .SetOffenseAware(row("OffAware8"), 8)
                    .SetOffenseAware(row("OffAware9"), 9)
                    .SetOffenseAware(row("OffAware10"), 10)
                    .SetDefenseAware(row("DefAware1"), 1)
                    .SetDefenseAware(row("DefAware2"), 2)
                    .SetDefenseAware(row("DefAware3"), 3)
                    .SetDefenseAware(row("DefAware4"), 4)
                    .SetDefenseAware(row("DefAware5"), 5)
                    .SetDefenseAware(row("DefAware6"), 6)
                    .SetDefenseAware(row("DefAware7"), 7)
                    .SetDefenseAware(row("DefAware8"), 8)
                    .SetDefenseAware(row("DefAware9"), 9)
                    .SetDefenseAware(row("DefAware10"), 10)
                    ' iCtr is reused here for the photo ID. A positive PhotoID fixes both the
                    ' photo file and the model number.
                    iCtr = row("PhotoID")
                    If (iCtr > 0) Then
                        'associate it
                        .SetPhoto(iCtr & ".png")
                        .ModelNumber = iCtr
                    Else
                        'roll a random ID #
                        If (RandomRange(1, 100) > 20) Then
                            'black model
                            If (BlackEnd > 0) Then
                                ' The two random pools use separate number ranges: this one runs
                                ' from 1 to BlackEnd, and the other starts at 1000.
                                .ModelNumber = RandomRange(1, BlackEnd)
                                .SetPhoto(.ModelNumber & ".png")
                            Else
                                ' When the chosen pool is empty, the player gets model 0 and the
                                ' shared default image.
                                .ModelNumber = 0
                                .SetPhoto("default.png")
                            End If
                        Else
                            'white model
                            If (WhiteEnd > 0) Then
                                ' For example, WhiteEnd 50 gives an upper bound of 1049, so these
                                ' numbers never overlap the 1-based pool.
                                .ModelNumber = RandomRange(1000, 999 + WhiteEnd)
                                .SetPhoto(.ModelNumber & ".png")
                            Else
                                .ModelNumber = 0
                                .SetPhoto("default.png")
                            End If
                        End If
                    End If
                    'add to team
                    TeamList(.TeamID).NumPlayers += 1
                    ' NumPlayers is incremented first, so the roster slots passed to
                    ' SetCurrentPlayers are 1-based. The row's TeamID is used directly as the
                    ' TeamList index.
                    TeamList(.TeamID).SetCurrentPlayers(.PlayerID, TeamList(.TeamID).NumPlayers)
                    ' Each of six current ratings adds a piecewise amount. Below 10 it adds
                    ' nothing. From 10 to 29 it adds 0.053 per point over 10. From 30 on, every
                    ' stat contributes exactly 1.0 at 30, then grows at its own slope. For
                    ' example, Scoring 40 gives 11 × 0.4143 + 0.5857 ≈ 5.143, and Passing 20 gives
                    ' 10 × 0.053 = 0.53.
                    dTemp = 0
                    If (.GetScoring(1) >= 30) Then
                        dTemp += ((.GetScoring(1) - 29) * 0.4143) + 0.5857
                    ElseIf (.GetScoring(1) >= 10) Then
                        dTemp += ((.GetScoring(1) - 10) * 0.053)
                    End If
                    If (.GetPassing(1) >= 30) Then
                        dTemp += ((.GetPassing(1) - 29) * 0.1429) + 0.8571
                    ElseIf (.GetPassing(1) >= 10) Then
                        dTemp += ((.GetPassing(1) - 10) * 0.053)
                    End If
                    If (.GetOReb(1) >= 30) Then
                        dTemp += ((.GetOReb(1) - 29) * 0.05) + 0.95
                    ElseIf (.GetOReb(1) >= 10) Then
                        dTemp += ((.GetOReb(1) - 10) * 0.053)
                    End If
                    If (.GetDReb(1) >= 30) Then
                        dTemp += ((.GetDReb(1) - 29) * 0.1429) + 0.8571
                    ElseIf (.GetDReb(1) >= 10) Then
                        dTemp += ((.GetDReb(1) - 10) * 0.053)
                    End If
                    If (.GetBlock(1) >= 30) Then
                        dTemp += ((.GetBlock(1) - 29) * 0.0357) + 0.9643
                    ElseIf (.GetBlock(1) >= 10) Then
                        dTemp += ((.GetBlock(1) - 10) * 0.053)
                    End If
                    If (.GetSteal(1) >= 30) Then
                        dTemp += ((.GetSteal(1) - 29) * 0.0214) + 0.9786
                    ElseIf (.GetSteal(1) >= 10) Then
                        dTemp += ((.GetSteal(1) - 10) * 0.053)
                    End If

                    ' The summed per-stat values are scaled by 82. For example, a sum of 5.0
                    ' becomes 410.
                    dTemp *= 82

                    ' An elite Defender rating of 85 or more adds a flat 200 after the scaling, so
                    ' it is not multiplied by 82.
                    If (.GetDefender(1) >= 85) Then
                        'add the average def/reb/steal/block number
                        dTemp += 200
                    End If

                    .Credits = Int(dTemp - 0) 'zero because of changed sig stat system
                    ' Totals of 400 or more lose a flat 190, and smaller totals are halved. For
                    ' example, 610 becomes 420, and 300 becomes 150.
                    If (.Credits >= 400) Then
                        .Credits -= 190
                    Else
                        .Credits = Int(.Credits * 0.5)
                    End If
                    dTemp = 0

                    ' The same formula is repeated on the potential ratings (set 2) to produce
                    ' CreditsPot.
                    If (.GetScoring(2) >= 30) Then
                        dTemp += ((.GetScoring(2) - 29) * 0.4143) + 0.5857
                    ElseIf (.GetScoring(2) >= 10) Then
                        dTemp += ((.GetScoring(2) - 10) * 0.053)
                    End If
                    If (.GetPassing(2) >= 30) Then
                        dTemp += ((.GetPassing(2) - 29) * 0.1429) + 0.8571
                    ElseIf (.GetPassing(2) >= 10) Then
                        dTemp += ((.GetPassing(2) - 10) * 0.053)
                    End If
                    If (.GetOReb(2) >= 30) Then
                        dTemp += ((.GetOReb(2) - 29) * 0.05) + 0.95
                    ElseIf (.GetOReb(2) >= 10) Then
                        dTemp += ((.GetOReb(2) - 10) * 0.053)
                    End If
                    If (.GetDReb(2) >= 30) Then
                        dTemp += ((.GetDReb(2) - 29) * 0.1429) + 0.8571
                    ElseIf (.GetDReb(2) >= 10) Then
                        dTemp += ((.GetDReb(2) - 10) * 0.053)
                    End If
                    If (.GetBlock(2) >= 30) Then
                        dTemp += ((.GetBlock(2) - 29) * 0.0357) + 0.9643
                    ElseIf (.GetBlock(2) >= 10) Then
                        dTemp += ((.GetBlock(2) - 10) * 0.053)
                    End If
                    If (.GetSteal(2) >= 30) Then
                        dTemp += ((.GetSteal(2) - 29) * 0.0214) + 0.9786
                    ElseIf (.GetSteal(2) >= 10) Then
                        dTemp += ((.GetSteal(2) - 10) * 0.053)
                    End If

                    dTemp *= 82

                    If (.GetDefender(2) >= 85) Then
                        'add the average def/reb/steal/block number
                        dTemp += 200
                    End If

                    ' Potential credits subtract a flat 390 and skip the 400 threshold step, so
                    ' low potential ratings give a negative CreditsPot.
                    .CreditsPot = Int(dTemp - 390)

                    ' UniquePID is taken before TotalPIDs is incremented after the add, giving
                    ' consecutive IDs starting at the previous count plus one.
                    .UniquePID = League.TotalPIDs + 1
                End With

                'add this player to the player list
                PlayerList.Add(pTemp)
                League.TotalPIDs += 1

            Next
            ' Generation is skipped only when the global PID count is positive after the load.
            If (League.TotalPIDs > 0) Then bCustomRoster = True
        End If

        ' Generated rosters give every team thirteen scholarship players plus two walk-ons.
        If (bCustomRoster = False) Then
            'for each team, create an appropriate roster
            For iCtr = 1 To TeamList.Count()

                'what prestige are they?
                iTotalPres = TeamList(iCtr).CurrentPrestige + TeamList(iCtr).HistoricalPrestige

                ' Slots 1 to 10 pair up on the values 1 through 5 passed to CreatePlayer. Slots 11
                ' to 13 draw theirs at random, so the last three vary from team to team.
                For iCtr2 = 1 To 13

                    'superstar 1-2, star 3-4, above avg 5-6, role 7-8, below avg 9-10, other 11-13
                    If (iCtr2 <= 2) Then
                        iPosMin = 1  '1-2
                    ElseIf (iCtr2 <= 4) Then
                        iPosMin = 2  '3-4
                    ElseIf (iCtr2 <= 6) Then
                        iPosMin = 3  '5-6
                    ElseIf (iCtr2 <= 8) Then
                        iPosMin = 4  '7-8
                    ElseIf (iCtr2 <= 10) Then
                        iPosMin = 5  '9-10
                    ElseIf (iCtr2 = 11) Then
                        iPosMin = RandomRange(1, 2) '1,2
                    ElseIf (iCtr2 = 12) Then
                        iPosMin = RandomRange(3, 4) '3,4
                    ElseIf (iCtr2 = 13) Then
                        iPosMin = RandomRange(1, 5) '1,5
                    End If

                    'now, call createplayer
                    CreatePlayer(iPosMin, iTotalPres, TeamList(iCtr).TeamID, True)

                Next

                'create two walkons
                For iCtr2 = 1 To 2
                    ' The first walk-on draws from values 4 and 5, and the second draws from 1 to
                    ' 4.
                    If (iCtr2 = 1) Then
                        iPosMin = RandomRange(4, 5) '4,5
                    Else
                        iPosMin = RandomRange(1, 4) '1,2,3,4
                    End If

                    ' Walk-ons get no share of the team's prestige: a total of 50 or more passes
                    ' 0, and anything lower passes -1. The False argument distinguishes them from
                    ' the scholarship calls above.
                    If (iTotalPres >= 50) Then
                        CreatePlayer(iPosMin, 0, TeamList(iCtr).TeamID, False)
                    Else
                        CreatePlayer(iPosMin, -1, TeamList(iCtr).TeamID, False)
                    End If
                Next
            Next
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds RecruitList with 1800 recruits by cycling CreateRecruit through the values 1 to 5.
    ''' </summary>
    Private Sub SetupRecruits()
        Dim iHighScore, iCtr, iCtr2 As Integer

        RecruitList = Nothing
        RecruitList = New clsRecruitList

        iHighScore = 0

        ' The three loop blocks run 300, 30 and 30 times, each with five inner calls: 360 × 5 =
        ' 1800 recruits. Each value from 1 to 5 therefore gets 360 recruits.
        For iCtr = 1 To 300

            For iCtr2 = 1 To 5
                ' iHighScore is never reset between blocks, so recruits receive 1 through 1800 in
                ' creation order.
                iHighScore += 1

                CreateRecruit(iCtr2, iHighScore)
            Next

        Next
        For iCtr = 1 To 30

            For iCtr2 = 1 To 5
                iHighScore += 1

                CreateRecruit(iCtr2, iHighScore)
            Next

        Next
        For iCtr = 1 To 30

            For iCtr2 = 1 To 5
                iHighScore += 1

                CreateRecruit(iCtr2, iHighScore)
            Next

        Next

        ' This hard-coded count matches the 1800 CreateRecruit calls above, so changing the loop
        ' counts requires changing it too.
        Config.iRecruitPool = 1800

    End Sub

#End Region
End Class
