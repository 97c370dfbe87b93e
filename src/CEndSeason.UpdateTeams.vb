' Closes out a season for every team, player and statistics table before the next season starts.
' UpdateTeams writes each team's final record to PastStandings, then resets budgets and roster
' slots, and may rebuild the playbook and staff roles for computer-run teams. ClearStats records
' the last season's results in TeamsLast, zeroes the running statistics and recreates the
' schedule, award, report and transfer containers. NewRecruits refills the recruit pool.
' UpdateTeams reads Wins, Losses, WinPct and the conference records, and ClearStats zeroes some of
' those fields. If ClearStats ran first, PastStandings would receive zeros for them.
Imports ElectricUI.Au.DataAccess

Partial Public Class CEndSeason
    ''' <summary>
    ''' Walks the teams in TeamList order and handles each one completely before the next: it writes
    ''' the standings, recomputes the budget, compacts the roster, sets up the playbook, assigns
    ''' staff roles and counts scholarships.
    ''' </summary>
    Private Sub UpdateTeams()
        Dim XX As Integer
        Dim YY As Integer
        Dim A As Integer
        Dim intRecruitsList(3) As Integer
        Dim intRecruitsMinutes(3) As Integer
        Dim fflag As Boolean
        Dim iBestRecruit As Integer
        Dim iBestScout As Integer
        Dim iPrevRec As Integer
        Dim iPrevNewCoach As Integer
        Dim iPrevOldCoach As Integer
        Dim LastCoachID As Integer
        Dim iPctDef As Integer
        Dim iPctOff As Integer
        Dim strSQL As String = ""
        ' A new parameter list is built for each team, so no values carry over from the previous
        ' team's insert.
        Dim lstPastStandingParams As New List(Of insertParameterSQLite)
        Dim lstPastStandingList As New List(Of Dictionary(Of String, Object))

        For XX = 1 To TeamList.Count
            With TeamList(XX)
                'setup past standings
                lstPastStandingParams = New List(Of insertParameterSQLite)
                lstPastStandingParams.Add(New insertParameterSQLite With {.name = "@Season", .value = League.SeasonID})
                lstPastStandingParams.Add(New insertParameterSQLite With {.name = "@Team", .value = TeamList(XX).GetSchoolName})
                lstPastStandingParams.Add(New insertParameterSQLite With {.name = "@TeamID", .value = TeamList(XX).TeamID})
                lstPastStandingParams.Add(New insertParameterSQLite With {.name = "@Wins", .value = TeamList(XX).Wins})
                lstPastStandingParams.Add(New insertParameterSQLite With {.name = "@Losses", .value = TeamList(XX).Losses})
                lstPastStandingParams.Add(New insertParameterSQLite With {.name = "@WinPct", .value = TeamList(XX).WinPct})
                lstPastStandingParams.Add(New insertParameterSQLite With {.name = "@ConfWins", .value = TeamList(XX).ConfWins})
                lstPastStandingParams.Add(New insertParameterSQLite With {.name = "@ConfLosses", .value = TeamList(XX).ConfLosses})
                lstPastStandingParams.Add(New insertParameterSQLite With {.name = "@ConferenceID", .value = TeamList(XX).ConferenceID})
                lstPastStandingParams.Add(New insertParameterSQLite With {.name = "@DivisionID", .value = TeamList(XX).DivisionID})
                ' The conference and division names are looked up by ID and stored as text with
                ' the IDs, so the standings row keeps the names as they were at that point.
                lstPastStandingParams.Add(New insertParameterSQLite With {.name = "@ConferenceName", .value = ConferenceList(TeamList(XX).ConferenceID).GetConfName})
                lstPastStandingParams.Add(New insertParameterSQLite With {.name = "@DivisionName", .value = ConferenceList(TeamList(XX).ConferenceID).GetDivName(TeamList(XX).DivisionID)})
                strSQL = "INSERT INTO PastStandings (Season, Team, TeamID, Wins, Losses, WinPct, ConfWins, ConfLosses, ConferenceID, DivisionID, ConferenceName, DivisionName) VALUES (@Season, @Team, @TeamID, @Wins, @Losses, @WinPct, @ConfWins, @ConfLosses, @ConferenceID, @DivisionID, @ConferenceName, @DivisionName)"
                g_gameDB.preparedInsert(strSQL, lstPastStandingParams)

                ' OrigBudget is the starting figure each season; the contracts of staff slots 2 to
                ' 4 are then taken out of it. For example, an OrigBudget of 500000 with assistant
                ' contracts of 100000, 80000 and 60000 leaves 260000. Slot 1's contract is not
                ' subtracted here.
                .NumRedshirt = 0
                .CurrentBudget = .OrigBudget
                For YY = 2 To 4
                    .CurrentBudget -= CoachList(.GetCoachID(YY)).ContractPerYear
                Next YY

                'setup and reorganize current players
                fflag = False
                ' Moves the filled roster slots to the front of the 15 slots, keeping their order.
                ' One pass can leave gaps. With slots 5,0,0,7, the shift at slot 2 moves the
                ' second zero into slot 2, and YY then steps past it to the 7. So the loop repeats
                ' until no filled slot follows an empty one.
                While fflag = False
                    For YY = 1 To 15
                        If .GetCurrentPlayers(YY) = 0 Then
                            ' Shifts every later slot down by one and empties slot 15. This keeps
                            ' the count of filled slots while closing the gap at YY.
                            For A = YY To 14
                                .SetCurrentPlayers(.GetCurrentPlayers(A + 1), A)
                            Next A
                            .SetCurrentPlayers(0, 15)
                        End If
                    Next YY

                    'move all filled slots to the top
                    fflag = True
                    ' This check only decides whether another compaction pass is needed; it
                    ' changes no data.
                    For YY = 1 To 14
                        If .GetCurrentPlayers(YY) = 0 Then
                            For A = YY + 1 To 15
                                If .GetCurrentPlayers(A) > 0 Then
                                    fflag = False
                                    ' Setting both loop variables to their last values ends the
                                    ' inner and outer loops at once, because the first gap found
                                    ' is enough to force another pass.
                                    A = 15
                                    YY = 14
                                End If
                            Next A
                        End If
                    Next YY
                End While

                'setup team assignments/critical defaults
                'Coaching Staff
                Dim lastCoach As List(Of Dictionary(Of String, Object)) = CType(g_gameDB.loadDataListSQL($"SELECT CoachID FROM CoachHistory WHERE Season = {League.SeasonID} AND TeamID = {.TeamID} ORDER BY Season DESC"), List(Of Dictionary(Of String, Object)))
                ' Takes the first CoachHistory row for this team in the current season. The query
                ' needs at least one matching row, because row 0 is read directly.
                LastCoachID = CInt(lastCoach(0)("CoachID"))
                ' The playbook is rebuilt only for teams that are not run by a human: the team is
                ' not human-owned, or auto-manage is on, or the head coach (slot 1) is not human.
                ' Even then, it is rebuilt only when slot 1 holds a coach other than the one
                ' recorded in CoachHistory, so a returning coach keeps the existing sets.
                If (.HumanOwned = False Or League.AutoManage = True Or CoachList(.GetCoachID(1)).IsHuman = False) And CoachList(.GetCoachID(1)).UniqueCID <> LastCoachID Then
                    .PressOpt = CoachList(.GetCoachID(1)).FullCtD
                    .TransOff = CoachList(.GetCoachID(1)).TransOff
                    .NormalOff = CoachList(.GetCoachID(1)).NormalOff
                    .OffFocus = CoachList(.GetCoachID(1)).OffFocus
                    .OffPace = CoachList(.GetCoachID(1)).OffPace

                    ' Clears all 10 defense sets, all 10 offense sets and all 20 practice slots
                    ' before filling them again. This means no sets from the previous coach stay
                    ' active.
                    For A = 1 To 10
                        .SetDefenseSets(0, A)
                        .SetOffenseSets(0, A)
                    Next A
                    For A = 1 To 20
                        .SetPracticeSet(0, A)
                    Next A

                    'transition vs full court/man vs half court/half court
                    If CoachList(.GetCoachID(1)).FullCtD >= 5 Then
                        ' In this tier and the next, the defense uses three sets. intRecruitsList
                        ' and intRecruitsMinutes are reused here to hold set numbers and practice
                        ' minutes, not recruits.
                        intRecruitsMinutes(1) = 20
                        intRecruitsMinutes(2) = 15
                        intRecruitsMinutes(3) = 10


                        ' MainDef takes iPctDef percent, the press set (MainPress + 5) is given
                        ' 100, and the third set takes what MainDef leaves. For example, iPctDef =
                        ' 80 gives 80 to MainDef and 20 to the third set.
                        intRecruitsList(1) = CoachList(.GetCoachID(1)).MainDef '1 or 2
                        intRecruitsList(2) = CoachList(.GetCoachID(1)).MainPress + 5 '6 or 7
                        iPctDef = RandomRange(70, 90)
                        .SetDefenseSets(iPctDef, intRecruitsList(1))
                        .SetDefenseSets(100, intRecruitsList(2))

                        ' The third set must differ from MainDef. It becomes set 1 when MainDef is
                        ' above 1; otherwise it is drawn with RandomRange(2, 5).
                        If CoachList(.GetCoachID(1)).MainDef > 1 Then
                            intRecruitsList(3) = 1
                        Else
                            intRecruitsList(3) = RandomRange(2, 5)
                        End If
                        .SetDefenseSets(100 - iPctDef, intRecruitsList(3))

                    ElseIf CoachList(.GetCoachID(1)).FullCtD >= 3 Then
                        ' A FullCtD of 3 or 4 lands here. This tier gives MainDef a larger share
                        ' (80 to 99) and practice minutes of 25/10/10.
                        intRecruitsMinutes(1) = 25
                        intRecruitsMinutes(2) = 10
                        intRecruitsMinutes(3) = 10

                        intRecruitsList(1) = CoachList(.GetCoachID(1)).MainDef '1 or 2
                        intRecruitsList(2) = CoachList(.GetCoachID(1)).MainPress + 5 '6 or 7
                        iPctDef = RandomRange(80, 99)
                        .SetDefenseSets(iPctDef, intRecruitsList(1))
                        .SetDefenseSets(100, intRecruitsList(2))

                        If CoachList(.GetCoachID(1)).MainDef > 1 Then
                            intRecruitsList(3) = 1
                        Else
                            intRecruitsList(3) = RandomRange(2, 5)
                        End If
                        .SetDefenseSets(100 - iPctDef, intRecruitsList(3))

                    ElseIf CoachList(.GetCoachID(1)).FullCtD <= 2 Then
                        ' Coaches with FullCtD of 2 or less get no press set. intRecruitsList(3)
                        ' is set to 0, so the practice loop below skips the third entry, and only
                        ' two defense sets split the 100 percent.
                        intRecruitsMinutes(1) = 30
                        intRecruitsMinutes(2) = 15
                        intRecruitsMinutes(3) = 0

                        intRecruitsList(1) = CoachList(.GetCoachID(1)).MainDef '1 or 2
                        intRecruitsList(3) = 0
                        iPctDef = RandomRange(75, 95)
                        .SetDefenseSets(iPctDef, intRecruitsList(1))

                        If CoachList(.GetCoachID(1)).MainDef > 1 Then
                            intRecruitsList(2) = 1
                        Else
                            intRecruitsList(2) = RandomRange(2, 5)
                        End If
                        .SetDefenseSets(100 - iPctDef, intRecruitsList(2))
                    End If
                    ' Defense practice drills sit 10 slots above their set number. For example,
                    ' defense set 2 is practiced in slot 12. The practice slots for defense sets
                    ' are 11 and up; offense sets use the lower slots.
                    For A = 1 To 3
                        If intRecruitsList(A) > 0 Then .SetPracticeSet(intRecruitsMinutes(A), intRecruitsList(A) + 10)
                    Next A

                    'transition vs half court/transition run & gun vs slow down
                    If CoachList(.GetCoachID(1)).TransOff >= 70 Then
                        ' Offense for transition-heavy coaches (TransOff 70 or more) uses two
                        ' different sets drawn with RandomRange(1, 7). The first gets 70 to 90
                        ' percent and the second gets the rest.
                        intRecruitsMinutes(1) = 25
                        intRecruitsMinutes(2) = 15
                        intRecruitsMinutes(3) = 0

                        fflag = False
                        iPctOff = RandomRange(70, 90)
                        intRecruitsList(1) = RandomRange(1, 7)
                        ' Redraws until the second set differs from the first, so one set is never
                        ' given two shares.
                        While fflag = False
                            intRecruitsList(2) = RandomRange(1, 7)
                            If intRecruitsList(2) = intRecruitsList(1) Then
                                fflag = False
                            Else
                                fflag = True
                            End If
                        End While
                        intRecruitsList(3) = 0
                        .SetOffenseSets(iPctOff, intRecruitsList(1))
                        .SetOffenseSets(100 - iPctOff, intRecruitsList(2))
                    ElseIf CoachList(.GetCoachID(1)).TransOff >= 30 Then
                        ' A TransOff from 30 to 69 uses three distinct sets. iPctDef is reused
                        ' here as the second offense share.
                        intRecruitsMinutes(1) = 20
                        intRecruitsMinutes(2) = 10
                        intRecruitsMinutes(3) = 10

                        fflag = False
                        iPctOff = RandomRange(60, 80)
                        ' The second set takes 65 percent of what the first leaves, rounded down
                        ' by Int. For example, iPctOff = 70 leaves 30, and 30 × 0.65 = 19.5
                        ' becomes 19. The third set then gets 100 − 70 − 19 = 11.
                        iPctDef = Int((100 - iPctOff) * 0.65)
                        intRecruitsList(1) = RandomRange(1, 7)
                        While fflag = False
                            intRecruitsList(2) = RandomRange(1, 7)
                            If intRecruitsList(2) = intRecruitsList(1) Then
                                fflag = False
                            Else
                                fflag = True
                            End If
                        End While
                        fflag = False
                        ' Draws the third set until it matches neither of the first two.
                        While fflag = False
                            intRecruitsList(3) = RandomRange(1, 7)
                            If intRecruitsList(3) = intRecruitsList(1) Or intRecruitsList(3) = intRecruitsList(2) Then
                                fflag = False
                            Else
                                fflag = True
                            End If
                        End While
                        .SetOffenseSets(iPctOff, intRecruitsList(1))
                        .SetOffenseSets(iPctDef, intRecruitsList(2))
                        .SetOffenseSets(100 - iPctOff - iPctDef, intRecruitsList(3))

                    Else
                        ' Coaches with TransOff below 30 get a flatter split. For example, iPctOff
                        ' = 50 gives 50, then Int(32.5) = 32, then 18.
                        intRecruitsMinutes(1) = 20
                        intRecruitsMinutes(2) = 15
                        intRecruitsMinutes(3) = 5

                        fflag = False
                        iPctOff = RandomRange(50, 65)
                        iPctDef = Int((100 - iPctOff) * 0.65)
                        intRecruitsList(1) = RandomRange(1, 7)
                        While fflag = False
                            intRecruitsList(2) = RandomRange(1, 7)
                            If intRecruitsList(2) = intRecruitsList(1) Then
                                fflag = False
                            Else
                                fflag = True
                            End If
                        End While
                        fflag = False
                        While fflag = False
                            intRecruitsList(3) = RandomRange(1, 7)
                            If intRecruitsList(3) = intRecruitsList(1) Or intRecruitsList(3) = intRecruitsList(2) Then
                                fflag = False
                            Else
                                fflag = True
                            End If
                        End While
                        .SetOffenseSets(iPctOff, intRecruitsList(1))
                        .SetOffenseSets(iPctDef, intRecruitsList(2))
                        .SetOffenseSets(100 - iPctOff - iPctDef, intRecruitsList(3))
                    End If
                    ' Offense sets are practiced in the slot with the same number, from 1 to 7. On
                    ' the TransOff 70+ path, intRecruitsList(3) is 0 and is skipped.
                    For A = 1 To 3
                        If intRecruitsList(A) > 0 Then .SetPracticeSet(intRecruitsMinutes(A), intRecruitsList(A))
                    Next A

                    ' Practice slots 8, 9 and 10 always get 5 minutes each when the playbook is
                    ' rebuilt.
                    .SetPracticeSet(5, 8)
                    .SetPracticeSet(5, 9)
                    .SetPracticeSet(5, 10)

                End If

                ' Staff roles are reassigned for every computer-run team each season, whether or
                ' not the head coach changed. The roles are 1, 2 and 3, and they go to assistant
                ' slots 2 to 4 (A + 1).
                If .HumanOwned = False Or League.AutoManage = True Or CoachList(.GetCoachID(1)).IsHuman = False Then
                    iPrevRec = 0
                    iPrevNewCoach = 0
                    iPrevOldCoach = 0

                    ' Picks the assistant with the highest GetRecruiting(1). Because the test is
                    ' strictly greater, a tie goes to the lower slot. If no assistant scores above
                    ' 0, iPrevRec stays 0 and slot 1 is the one passed on.
                    For A = 1 To 3
                        If CoachList(.GetCoachID(A + 1)).GetRecruiting(1) > iPrevNewCoach Then
                            iPrevNewCoach = CoachList(.GetCoachID(A + 1)).GetRecruiting(1)
                            iPrevRec = A
                        End If
                    Next A

                    iBestRecruit = iPrevRec
                    .SetAssignedCoach(iBestRecruit + 1, 1)

                    'set best scout
                    iPrevRec = 0
                    iPrevNewCoach = 0
                    ' The best scout is chosen the same way, but the assistant already picked as
                    ' best recruiter is excluded. This way one coach cannot hold both roles.
                    For A = 1 To 3
                        If A <> iBestRecruit Then
                            If CoachList(.GetCoachID(A + 1)).GetScouting(1) > iPrevNewCoach Then
                                iPrevNewCoach = CoachList(.GetCoachID(A + 1)).GetScouting(1)
                                iPrevRec = A
                            End If
                        End If
                    Next A

                    iBestScout = iPrevRec
                    .SetAssignedCoach(iBestScout + 1, 2)

                    'set last coach
                    For A = 1 To 3
                        ' Whichever assistant was picked for neither role gets assignment 3.
                        If A <> iBestRecruit And A <> iBestScout Then .SetAssignedCoach(A + 1, 3)
                    Next A

                End If
                ' Starts from 13 scholarships and subtracts one for each scholarship player in the
                ' first NumPlayers slots. The compaction above is what puts those players at the
                ' front.
                .ScholarshipsAvail = 13

                'scholarship subtractions
                For A = 1 To .NumPlayers
                    If .GetCurrentPlayers(A) > 0 Then
                        If PlayerList(.GetCurrentPlayers(A)).Scholarship = True Then .ScholarshipsAvail -= 1
                    End If
                Next A

                ' A positive NoScholYearsLeft overrides the count with 0 and uses up one season of
                ' the penalty.
                If .NoScholYearsLeft > 0 Then
                    .ScholarshipsAvail = 0
                    .NoScholYearsLeft -= 1
                End If
            End With
        Next XX
    End Sub
    ''' <summary>
    ''' Rebuilds the TeamsLast table from the season just finished, then zeroes player, tournament
    ''' and team statistics. It also replaces the schedule, award, recruit-report and transfer
    ''' containers with fresh ones and finishes with four ChooseRegion calls.
    ''' </summary>
    Private Sub ClearStats()
        Dim XX As Integer
        Dim A As Integer
        Dim B As Integer
        Dim strSQL As String = ""

        Dim lstInsertParams As New List(Of insertParameterSQLite)

        ' TeamsLast is emptied first, so after this call it holds exactly one row per team for the
        ' season just ended.
        g_gameDB.executeSQL($"DELETE FROM TeamsLast")

        For XX = 1 To PlayerList.Count
            ' CurrentStatsList and TourneyStatsList are indexed with the same XX as PlayerList.
            ' Each list therefore needs at least PlayerList.Count entries.
            With CurrentStatsList.Item(XX)
                'non player stats
                .APG = 0
                .Assists = 0
                .Blocks = 0
                .BPG = 0
                .Charges = 0
                .DoubleDoubles = 0
                .DQ = 0
                .DRebs = 0
                .DrivesFaced = 0
                .DrivesStopped = 0
                .dRPG = 0
                .Ejections = 0
                .FG3PA = 0
                .FG3PM = 0
                .FG3PPct = 0
                .FGA = 0
                .FGM = 0
                .FGPct = 0
                .Fouls = 0
                .FTA = 0
                .FTM = 0
                .FTPct = 0
                .G = 0
                .GS = 0
                .Minutes = 0
                .MPG = 0
                .OffFloor = 0
                .OnFloor = 0
                .ORebs = 0
                .ORPG = 0
                .Points = 0
                .PointsAllowed = 0
                .PPG = 0
                .RPG = 0
                .SeasonID = 0
                .ShotsFaced = 0
                .SPG = 0
                .Steals = 0
                .SetTeam(0)
                .Techs = 0
                .TOForced = 0
                .TOPG = 0
                .Touches = 0
                .TripleDoubles = 0
                .Turnovers = 0

                ' Clears shot-location attempts and makes across all 16 location slots.
                For A = 1 To 16
                    .SetFGLocA(0, A)
                    .SetFGLocM(0, A)
                Next A
                .TournamentID = 0
            End With

            ' The tournament statistics get the same reset as the season statistics above.
            With TourneyStatsList.Item(XX)
                'non player stats
                .APG = 0
                .Assists = 0
                .Blocks = 0
                .BPG = 0
                .DoubleDoubles = 0
                .DQ = 0
                .DRebs = 0
                .DrivesFaced = 0
                .DrivesStopped = 0
                .dRPG = 0
                .Ejections = 0
                .FG3PA = 0
                .FG3PM = 0
                .FG3PPct = 0
                .FGA = 0
                .FGM = 0
                .FGPct = 0
                .Fouls = 0
                .FTA = 0
                .FTM = 0
                .FTPct = 0
                .G = 0
                .GS = 0
                .Minutes = 0
                .MPG = 0
                .OffFloor = 0
                .OnFloor = 0
                .ORebs = 0
                .ORPG = 0
                .Points = 0
                .PointsAllowed = 0
                .PPG = 0
                .RPG = 0
                .SeasonID = 0
                .ShotsFaced = 0
                .SPG = 0
                .Steals = 0
                .SetTeam(0)
                .Techs = 0
                .TOForced = 0
                .TOPG = 0
                .Touches = 0
                .TripleDoubles = 0
                .Turnovers = 0

                For A = 1 To 16
                    .SetFGLocA(0, A)
                    .SetFGLocM(0, A)
                Next A
                .TournamentID = 0
            End With

            ' Drops each player's per-game statistics list and zeroes the monthly and weekly game
            ' and score totals.
            PlayerList(XX).clsGameStatsList = Nothing
            PlayerList(XX).MonthG = 0
            PlayerList(XX).MonthScore = 0
            PlayerList(XX).WeekG = 0
            PlayerList(XX).WeekScore = 0
        Next XX

        'reset html counters
        League.LastHTML = 0

        'reset awards
        AwardList = Nothing
        ' The award list is replaced with an empty one, not cleared in place.
        AwardList = New clsAwardList

        For XX = 1 To TeamList.Count
            With TeamList(XX)
                ' TeamID, Wins and Losses are captured into the insert parameters before this
                ' block zeroes them. That order is what lets TeamsLast receive the finished
                ' season's record.
                lstInsertParams = New List(Of insertParameterSQLite)
                lstInsertParams.Add(New insertParameterSQLite With {.name = "@TeamID", .value = TeamList(XX).TeamID})
                lstInsertParams.Add(New insertParameterSQLite With {.name = "@Wins", .value = TeamList(XX).Wins})
                lstInsertParams.Add(New insertParameterSQLite With {.name = "@Losses", .value = TeamList(XX).Losses})

                ' The season's wins and losses are added to the running TeamWins and TeamLosses
                ' totals before the season counters are reset.
                .TeamWins += .Wins
                .TeamLosses += .Losses
                .AwayWins = 0
                .AwayLosses = 0
                .ConfLosses = 0
                .ConfWins = 0
                .HomeLosses = 0
                .HomeWins = 0
                .Losses = 0
                .Rank = 0
                .RPI = 0
                .RPIRank = 0

                ' Clears the 50 call, watch and coach-called slots, the 12 report flags, the 9
                ' camp-visit flags and the 4 coach-offer entries.
                For A = 1 To 50
                    .SetCallList(0, A)
                    .SetWatchList(0, A)
                    .SetCoachCalled(0, A)
                Next A
                For A = 1 To 12
                    .SetRecReport(False, A)
                Next A
                For A = 1 To 9
                    .SetCampVisit(False, A)
                Next A

                For A = 1 To 4
                    .SetCoachOffering(0, A)
                    .SetCoachOfferSalary(0, A)
                    .SetCoachOfferYears(0, A)
                Next A

                .WinPct = 0
                .Wins = 0
            End With

            With TeamStatsList.Item(XX)
                ' Points scored and allowed are stored as per-game averages, computed before
                ' TeamPoints, OpponentPoints and TeamG are zeroed below. For example, 1500 points
                ' over 20 games gives 75. The division needs a nonzero TeamG.
                lstInsertParams.Add(New insertParameterSQLite With {.name = "@PtsScored", .value = TeamStatsList.Item(XX).TeamPoints / TeamStatsList.Item(XX).TeamG})
                lstInsertParams.Add(New insertParameterSQLite With {.name = "@PtsAllowed", .value = TeamStatsList.Item(XX).OpponentPoints / TeamStatsList.Item(XX).TeamG})

                .OpponentAssists = 0
                .OpponentBlocks = 0
                .OpponentFG3PA = 0
                .OpponentFG3PM = 0
                .OpponentFGA = 0
                .OpponentFGM = 0
                .OpponentFTA = 0
                .OpponentFTM = 0
                .OpponentPoints = 0
                .OpponentDefRebounds = 0
                .OpponentOffRebounds = 0
                .OpponentSteals = 0
                .OpponentTurnovers = 0

                .TeamAssists = 0
                .TeamBlocks = 0
                .TeamFG3PA = 0
                .TeamFG3PM = 0
                .TeamFGA = 0
                .TeamFGM = 0
                .TeamFTA = 0
                .TeamFTM = 0
                .TeamG = 0
                .TeamPoints = 0
                .TeamDefRebounds = 0
                .TeamOffRebounds = 0
                .TeamSteals = 0
                .TeamTurnovers = 0

                ' Clears the lineup table: 5 combo rows and 22 stat rows, each with 500 entries.
                For A = 1 To 5
                    For B = 1 To 500
                        .SetLineupCombo(0, A, B)
                    Next B
                Next A
                For A = 1 To 22
                    For B = 1 To 500
                        .SetLineupStat(0, A, B)
                    Next B
                Next A
            End With

            ' The insert runs after both With blocks. By then, the parameter list holds the values
            ' captured from the team and the team statistics before they were reset.
            strSQL = "INSERT INTO TeamsLast (TeamID, Wins, Losses, PtsScored, PtsAllowed) VALUES (@TeamID, @Wins, @Losses, @PtsScored, @PtsAllowed)"
            g_gameDB.preparedInsert(strSQL, lstInsertParams)

        Next XX

        ' All 142 schedule entries are replaced with new, empty schedule lists.
        For XX = 1 To 142
            ScheduleList(XX) = Nothing
            ScheduleList(XX) = New clsScheduleList
        Next XX

        RecruitReportList = Nothing
        RecruitReportList = New clsRecruitReportList
        Dim RR As New clsRecruitReport

        ' Builds 7 recruit reports, with IDs 1 to 7. Each has 200 player, credit and rank entries
        ' set to 0.
        For XX = 1 To 7
            RR = New clsRecruitReport
            RR.ReportID = XX
            For A = 1 To 200
                RR.SetPlayer(0, A)
                RR.SetCredits(0, A)
                RR.SetRank(0, A)
            Next A
            RecruitReportList.Add(RR)
        Next XX

        TransferList = Nothing
        TransferList = New clsTransferList
        ' ChooseRegion is called once for each value from 1 to 4.
        For XX = 1 To 4
            ChooseRegion(XX)
        Next XX
    End Sub

    ''' <summary>
    ''' Replaces the recruit list with a new one and fills it with 1800 recruits. NumPick numbers
    ''' them 1 to 1800 in creation order.
    ''' </summary>
    Private Sub NewRecruits()
        Dim XX As Integer
        Dim ZZ As Integer
        Dim NumPick As Integer = 0

        RecruitList = Nothing
        RecruitList = New clsRecruitList

        'C
        For XX = 1 To 300
            ' In every block of five calls, ZZ passes 1 to 5 in turn, so each value of ZZ gets an
            ' equal share of the recruits.
            For ZZ = 1 To 5
                NumPick += 1
                CreateRecruit(ZZ, NumPick)
            Next ZZ
        Next XX
        'G
        For XX = 1 To 30
            ' This loop and the next have the same body as the first. They add 150 recruits each,
            ' so the three loops make 300 + 30 + 30 = 360 blocks of five.
            For ZZ = 1 To 5
                NumPick += 1
                CreateRecruit(ZZ, NumPick)
            Next ZZ
        Next XX
        'walk-ons
        For XX = 1 To 30
            For ZZ = 1 To 5
                NumPick += 1
                CreateRecruit(ZZ, NumPick)
            Next ZZ
        Next XX

        ' 1800 equals the number of CreateRecruit calls made above. Changing any loop count means
        ' updating this value to match.
        Config.iRecruitPool = 1800

    End Sub
End Class
