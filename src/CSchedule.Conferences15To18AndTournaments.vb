' Builds the locked regular-season conference games for conferences of 15, 16 and 18 teams and the
' seeded early-season tournaments, adding each game to ScheduleList under its day number. The
' conference routines share one path: collect the conference's team IDs from TeamList, map
' template slot numbers to teams (shuffled, or for Setup16a a season-dependent fixed order rotated
' at random), then read a template table of week, game number, home slot and away slot and turn
' each row into a game. SetupTournaments fills iTournTeams and bInTourn from a prestige ranking,
' then calls Setup16TeamTourn for tournaments 1 and 2 and Setup8TeamTourn for 3 to 19. Every game
' takes the next value of the shared iTotalCount as its GameNo, so the order in which these
' routines run decides the numbering. The tournament routines also clear entries in bAvail1,
' bAvail2 and bAvail3 for the teams they place.
Partial Public Class CSchedule

    ''' <summary>
    ''' Schedules a 15-team conference from the Sched15a template: template slots 1 to 15 are given
    ''' to the conference's teams in random order, and each template row becomes one locked,
    ''' non-tournament game on a day derived from its week and game number.
    ''' </summary>
    Private Sub Setup15a(ByVal iConf As Integer)

        ' Both arrays are used from index 1 to 15, with index 0 left unused; a conference with a
        ' 16th team would index past the end of iTeams.
        Dim iMatches(15) As Integer
        Dim iTeams(15) As Integer
        Dim iRandom As Integer
        Dim iTeamCount As Integer
        Dim bResult As Boolean
        Dim i As Integer
        Dim a As Integer
        Dim iDays(3) As Integer
        Dim iNewDate As Integer
        Dim clsNewGame As clsSchedule

        ' setup team array
        iTeamCount = 0
        ' TeamList is walked from index 1 to Count, and matching teams are packed into iTeams in
        ' list order.
        For i = 1 To TeamList.Count
            If TeamList(i).ConferenceID = iConf Then
                iTeamCount += 1
                iTeams(iTeamCount) = TeamList(i).TeamID
            End If
        Next i

        ' assign random matching
        For i = 1 To 15
            ' Redraws until the value is not already stored anywhere in iMatches, so no value is
            ' stored twice; together with the 1-to-15 draw range this fills iMatches with a
            ' shuffled order of the slots.
            bResult = False
            Do Until bResult = True
                bResult = True
                iRandom = RandomRange(1, 15)
                For a = 1 To 15
                    If iMatches(a) = iRandom Then bResult = False
                Next a
                If bResult Then iMatches(i) = iRandom
            Loop
        Next i
        For i = 1 To 15
            ' Turns each shuffled slot number into a TeamID: if iMatches(4) drew 9, template slot
            ' 4 is played by the ninth conference team found in TeamList.
            iMatches(i) = iTeams(iMatches(i))
        Next i

        ' setup game days
        iDays(1) = 44
        ' Offsets for the first, second and third game of a week; a row's day is (WeekNumber - 1)
        ' * 7 plus the offset, so week 3, game 2 lands on day 14 + 47 = 61.
        iDays(2) = 47
        iDays(3) = 49

        ' lst and dic are class-level fields shared by all these routines, so each call overwrites
        ' the rows the previous one loaded.
        lst = g_miscDB.loadDataListSQL("SELECT * FROM Sched15a")

        For Each dic In lst
            clsNewGame = New clsSchedule
            If dic("GameNumber") = 1 Then
                iNewDate = (dic("WeekNumber") - 1) * 7 + iDays(1)
            ElseIf dic("GameNumber") = 2 Then
                iNewDate = (dic("WeekNumber") - 1) * 7 + iDays(2)
            ElseIf dic("GameNumber") = 3 Then
                iNewDate = (dic("WeekNumber") - 1) * 7 + iDays(3)
            End If
            clsNewGame.GameDate = iNewDate
            ' Home and Away in the template are slot numbers, translated through iMatches to the
            ' team assigned to that slot.
            clsNewGame.Home = iMatches(CInt(dic("Home")))
            clsNewGame.HomeSeed = 0
            clsNewGame.Locked = True
            clsNewGame.Tournament = False
            clsNewGame.Visitor = iMatches(CInt(dic("Away")))
            clsNewGame.VisitorSeed = 0
            ' iTotalCount is shared by every routine in this class, so GameNo values run on from
            ' whatever was added before this call.
            iTotalCount += 1
            clsNewGame.GameNo = iTotalCount
            ' ScheduleList is indexed by day number, so the computed date must be a valid index
            ' into it.
            ScheduleList(iNewDate).Add(clsNewGame)
        Next dic

    End Sub
    ''' <summary>
    ''' Same procedure as Setup15a with the Sched15b template and offsets 44, 46 and 48, so a week's
    ''' three games fall two days apart.
    ''' </summary>
    Private Sub Setup15b(ByVal iConf As Integer)

        Dim iMatches(15) As Integer
        Dim iTeams(15) As Integer
        Dim iRandom As Integer
        Dim iTeamCount As Integer
        Dim bResult As Boolean
        Dim i As Integer
        Dim a As Integer
        Dim iDays(3) As Integer
        Dim iNewDate As Integer
        Dim clsNewGame As clsSchedule

        ' setup team array
        iTeamCount = 0
        For i = 1 To TeamList.Count
            If TeamList(i).ConferenceID = iConf Then
                iTeamCount += 1
                iTeams(iTeamCount) = TeamList(i).TeamID
            End If
        Next i

        ' assign random matching
        For i = 1 To 15
            bResult = False
            Do Until bResult = True
                bResult = True
                iRandom = RandomRange(1, 15)
                For a = 1 To 15
                    If iMatches(a) = iRandom Then bResult = False
                Next a
                If bResult Then iMatches(i) = iRandom
            Loop
        Next i
        For i = 1 To 15
            iMatches(i) = iTeams(iMatches(i))
        Next i

        ' setup game days
        iDays(1) = 44
        ' Week 1 game 3 here is day 48, and week 2 game 1 is day 7 + 44 = 51.
        iDays(2) = 46
        iDays(3) = 48

        lst = g_miscDB.loadDataListSQL("SELECT * FROM Sched15b")

        For Each dic In lst

            clsNewGame = New clsSchedule
            If dic("GameNumber") = 1 Then
                iNewDate = (dic("WeekNumber") - 1) * 7 + iDays(1)
            ElseIf dic("GameNumber") = 2 Then
                iNewDate = (dic("WeekNumber") - 1) * 7 + iDays(2)
            ElseIf dic("GameNumber") = 3 Then
                iNewDate = (dic("WeekNumber") - 1) * 7 + iDays(3)
            End If
            clsNewGame.GameDate = iNewDate
            clsNewGame.Home = iMatches(CInt(dic("Home")))
            clsNewGame.HomeSeed = 0
            clsNewGame.Locked = True
            clsNewGame.Tournament = False
            clsNewGame.Visitor = iMatches(CInt(dic("Away")))
            clsNewGame.VisitorSeed = 0
            iTotalCount += 1
            clsNewGame.GameNo = iTotalCount
            ScheduleList(iNewDate).Add(clsNewGame)
        Next dic

    End Sub
    ''' <summary>
    ''' Schedules a 16-team conference from Sched16a without shuffling: team positions come from a
    ''' fixed table chosen by season parity, rotated by a random multiple of four, and home and away
    ''' are swapped in even seasons.
    ''' </summary>
    Private Sub Setup16a(ByVal iConf As Integer)

        Dim iWeek(16) As Integer
        Dim iMatchings(16) As Integer
        Dim iTeams(16) As Integer
        Dim iTeamCount As Integer
        Dim iCase As Integer
        Dim iCount As Integer
        Dim i As Integer
        Dim iDays(2) As Integer
        Dim iNewDate As Integer
        Dim clsNewGame As clsSchedule


        ' setup team array
        iTeamCount = 0
        For i = 1 To TeamList.Count
            If TeamList(i).ConferenceID = iConf Then
                iTeamCount += 1
                iTeams(iTeamCount) = TeamList(i).TeamID
            End If
        Next i

        ' assign random matching
        If League.SeasonID Mod 2 > 0 Then
            ' odd numbered seasons
            iWeek(1) = iTeams(1)
            iWeek(2) = iTeams(2)
            iWeek(3) = iTeams(5)
            iWeek(4) = iTeams(15)
            iWeek(5) = iTeams(14)
            iWeek(6) = iTeams(7)
            iWeek(7) = iTeams(3)
            iWeek(8) = iTeams(4)
            iWeek(9) = iTeams(10)
            iWeek(10) = iTeams(11)
            iWeek(11) = iTeams(12)
            iWeek(12) = iTeams(13)
            iWeek(13) = iTeams(8)
            iWeek(14) = iTeams(6)
            iWeek(15) = iTeams(16)
            iWeek(16) = iTeams(9)
        Else
            ' even numbered seasons
            iWeek(1) = iTeams(5)
            iWeek(2) = iTeams(15)
            iWeek(3) = iTeams(1)
            iWeek(4) = iTeams(2)
            iWeek(5) = iTeams(4)
            iWeek(6) = iTeams(3)
            iWeek(7) = iTeams(7)
            iWeek(8) = iTeams(14)
            iWeek(9) = iTeams(12)
            iWeek(10) = iTeams(13)
            iWeek(11) = iTeams(10)
            iWeek(12) = iTeams(11)
            iWeek(13) = iTeams(16)
            iWeek(14) = iTeams(9)
            iWeek(15) = iTeams(6)
            iWeek(16) = iTeams(8)
        End If
        ' moving to other case
        iCount = 0
        ' iCase rotates the sixteen entries left by 0, 4, 8 or 12 places into iMatchings; for
        ' iCase 2, iMatchings(1) to (12) take iWeek(5) to (16) and iMatchings(13) to (16) take
        ' iWeek(1) to (4).
        iCase = RandomRange(1, 4)
        If iCase = 1 Then
            For i = 1 To 16
                iMatchings(i) = iWeek(i)
            Next i
        ElseIf iCase = 2 Then
            For i = 5 To 16
                iCount += 1
                iMatchings(iCount) = iWeek(i)
            Next i
            For i = 1 To 4
                iCount += 1
                iMatchings(iCount) = iWeek(i)
            Next i
        ElseIf iCase = 3 Then
            For i = 9 To 16
                iCount += 1
                iMatchings(iCount) = iWeek(i)
            Next i
            For i = 1 To 8
                iCount += 1
                iMatchings(iCount) = iWeek(i)
            Next i
        ElseIf iCase = 4 Then
            For i = 13 To 16
                iCount += 1
                iMatchings(iCount) = iWeek(i)
            Next i
            For i = 1 To 12
                iCount += 1
                iMatchings(iCount) = iWeek(i)
            Next i
        End If
        ' Scatters the rotated order back through a fixed mapping, reading from iMatchings so
        ' iWeek can be overwritten in place; with iCase 1 in an odd season, slot 15 receives
        ' iMatchings(4) = iWeek(4) = iTeams(15).
        iWeek(1) = iMatchings(1)
        iWeek(2) = iMatchings(2)
        iWeek(5) = iMatchings(3)
        iWeek(15) = iMatchings(4)
        iWeek(3) = iMatchings(5)
        iWeek(4) = iMatchings(6)
        iWeek(7) = iMatchings(7)
        iWeek(14) = iMatchings(8)
        iWeek(10) = iMatchings(9)
        iWeek(11) = iMatchings(10)
        iWeek(12) = iMatchings(11)
        iWeek(13) = iMatchings(12)
        iWeek(6) = iMatchings(13)
        iWeek(8) = iMatchings(14)
        iWeek(9) = iMatchings(15)
        iWeek(16) = iMatchings(16)

        ' setup days
        If iDaySetup(iConf) = 1 Then
            iDays(1) = 44
            iDays(2) = 47
        ElseIf iDaySetup(iConf) = 2 Then
            iDays(1) = 45
            iDays(2) = 48
        ElseIf iDaySetup(iConf) = 3 Then
            iDays(1) = 46
            iDays(2) = 49
        End If

        ' Only GameNumber 1 and 2 are handled for this table, matching the two offsets set above.
        lst = g_miscDB.loadDataListSQL("SELECT * FROM Sched16a")

        For Each dic In lst
            clsNewGame = New clsSchedule
            If dic("GameNumber") = 1 Then
                iNewDate = (dic("WeekNumber") - 1) * 7 + iDays(1)
            ElseIf dic("GameNumber") = 2 Then
                iNewDate = (dic("WeekNumber") - 1) * 7 + iDays(2)
            End If
            clsNewGame.GameDate = iNewDate
            clsNewGame.HomeSeed = 0
            clsNewGame.Locked = True
            clsNewGame.Tournament = False
            ' In even seasons the template's Away slot becomes the home team and its Home slot the
            ' visitor.
            If League.SeasonID Mod 2 > 0 Then
                clsNewGame.Home = iWeek(CInt(dic("Home")))
                clsNewGame.Visitor = iWeek(CInt(dic("Away")))
            Else
                clsNewGame.Home = iWeek(CInt(dic("Away")))
                clsNewGame.Visitor = iWeek(CInt(dic("Home")))
            End If
            clsNewGame.VisitorSeed = 0

            iTotalCount += 1
            clsNewGame.GameNo = iTotalCount

            ScheduleList(iNewDate).Add(clsNewGame)
        Next dic

    End Sub
    ''' <summary>
    ''' Like Setup15a but for 16 teams and Sched16b: a random shuffle of slots 1 to 16 replaces
    ''' Setup16a's fixed layouts, and the two weekly offsets come from iDaySetup as in Setup16a.
    ''' </summary>
    Private Sub Setup16b(ByVal iConf As Integer)

        Dim iMatches(16) As Integer
        Dim iTeams(16) As Integer
        Dim iRandom As Integer
        Dim iTeamCount As Integer
        Dim bResult As Boolean
        Dim i As Integer
        Dim a As Integer
        Dim iDays(2) As Integer
        Dim iNewDate As Integer
        Dim clsNewGame As clsSchedule

        ' setup team array
        iTeamCount = 0
        For i = 1 To TeamList.Count
            If TeamList(i).ConferenceID = iConf Then
                iTeamCount += 1
                iTeams(iTeamCount) = TeamList(i).TeamID
            End If
        Next i

        ' assign random matching
        For i = 1 To 16
            bResult = False
            Do Until bResult = True
                bResult = True
                ' The duplicate check scans all 16 entries for each draw, so the last slots can
                ' need many redraws before the one remaining value comes up.
                iRandom = RandomRange(1, 16)
                For a = 1 To 16
                    If iMatches(a) = iRandom Then bResult = False
                Next a
                If bResult Then iMatches(i) = iRandom
            Loop
        Next i
        For i = 1 To 16
            iMatches(i) = iTeams(iMatches(i))
        Next i

        ' setup days
        If iDaySetup(iConf) = 1 Then
            iDays(1) = 44
            iDays(2) = 47
        ElseIf iDaySetup(iConf) = 2 Then
            iDays(1) = 45
            iDays(2) = 48
        ElseIf iDaySetup(iConf) = 3 Then
            iDays(1) = 46
            iDays(2) = 49
        End If

        lst = g_miscDB.loadDataListSQL("SELECT * FROM Sched16b")

        For Each dic In lst
            clsNewGame = New clsSchedule
            If dic("GameNumber") = 1 Then
                iNewDate = (dic("WeekNumber") - 1) * 7 + iDays(1)
            ElseIf dic("GameNumber") = 2 Then
                iNewDate = (dic("WeekNumber") - 1) * 7 + iDays(2)
            End If
            clsNewGame.GameDate = iNewDate
            clsNewGame.Home = iMatches(CInt(dic("Home")))
            clsNewGame.HomeSeed = 0
            clsNewGame.Locked = True
            clsNewGame.Tournament = False
            clsNewGame.Visitor = iMatches(CInt(dic("Away")))
            clsNewGame.VisitorSeed = 0
            iTotalCount += 1
            clsNewGame.GameNo = iTotalCount
            ScheduleList(iNewDate).Add(clsNewGame)
        Next dic

    End Sub
    ''' <summary>
    ''' Setup15a's procedure for an 18-team conference using Sched18a and offsets 44, 46 and 48;
    ''' each draw is checked against all 18 entries.
    ''' </summary>
    Private Sub Setup18a(ByVal iConf As Integer)

        Dim iMatches(18) As Integer
        Dim iTeams(18) As Integer
        Dim iRandom As Integer
        Dim iTeamCount As Integer
        Dim bResult As Boolean
        Dim i As Integer
        Dim a As Integer
        Dim iDays(3) As Integer
        Dim iNewDate As Integer
        Dim clsNewGame As clsSchedule

        ' setup team array
        iTeamCount = 0
        For i = 1 To TeamList.Count
            If TeamList(i).ConferenceID = iConf Then
                iTeamCount += 1
                iTeams(iTeamCount) = TeamList(i).TeamID
            End If
        Next i

        ' assign random matching
        For i = 1 To 18
            bResult = False
            Do Until bResult = True
                bResult = True
                iRandom = RandomRange(1, 18)
                For a = 1 To 18
                    If iMatches(a) = iRandom Then bResult = False
                Next a
                If bResult Then iMatches(i) = iRandom
            Loop
        Next i
        For i = 1 To 18
            iMatches(i) = iTeams(iMatches(i))
        Next i

        ' setup game days
        iDays(1) = 44
        ' Week 2 game 3 here is day 7 + 48 = 55.
        iDays(2) = 46
        iDays(3) = 48

        lst = g_miscDB.loadDataListSQL("SELECT * FROM Sched18a")

        For Each dic In lst
            clsNewGame = New clsSchedule
            If dic("GameNumber") = 1 Then
                iNewDate = (dic("WeekNumber") - 1) * 7 + iDays(1)
            ElseIf dic("GameNumber") = 2 Then
                iNewDate = (dic("WeekNumber") - 1) * 7 + iDays(2)
            ElseIf dic("GameNumber") = 3 Then
                iNewDate = (dic("WeekNumber") - 1) * 7 + iDays(3)
            End If
            clsNewGame.GameDate = iNewDate
            clsNewGame.Home = iMatches(CInt(dic("Home")))
            clsNewGame.HomeSeed = 0
            clsNewGame.Locked = True
            clsNewGame.Tournament = False
            clsNewGame.Visitor = iMatches(CInt(dic("Away")))
            clsNewGame.VisitorSeed = 0
            iTotalCount += 1
            clsNewGame.GameNo = iTotalCount
            ScheduleList(iNewDate).Add(clsNewGame)
        Next dic

    End Sub
    ''' <summary>
    ''' Picks tournament fields from a prestige ranking and then builds their games; tournaments 1
    ''' and 2 hold 16 teams and 3 to 19 hold 8, so the 168 places to fill equal 2 * 16 + 17 * 8.
    ''' </summary>
    Private Sub SetupTournaments()

        Dim i As Integer
        Dim ii As Integer
        Dim iCount As Integer
        Dim iTeamCount As Integer
        Dim iTemp As Integer
        Dim iTempTeam As Integer
        Dim iTeams(363) As Integer
        Dim iPres(363) As Integer
        Dim clsNewGame As clsSchedule
        Dim iDay As Integer
        Dim iRandom As Integer
        Dim bResult As Boolean
        Dim bConfRes1 As Boolean
        Dim bConfRes2 As Boolean
        Dim iType As Integer
        Dim iCountTo As Integer

        ' iTournTeams is class-level state and is cleared first because placement below takes the
        ' first 0 entry and treats non-zero entries as occupied.
        For i = 1 To 19
            For ii = 1 To 16
                iTournTeams(i, ii) = 0
            Next ii
        Next i

        ' load team array
        For i = 1 To TeamList.Count
            ' The ranking key is current plus historical prestige; iTeams and iPres are swapped
            ' together so each team keeps its score.
            iTeams(i) = TeamList(i).TeamID
            iPres(i) = TeamList(i).CurrentPrestige + TeamList(i).HistoricalPrestige
        Next i

        ' sort team array
        For i = 1 To TeamList.Count
            For ii = 1 To TeamList.Count - 1
                If iPres(ii) < iPres(ii + 1) Then
                    iTemp = iPres(ii)
                    iPres(ii) = iPres(ii + 1)
                    iPres(ii + 1) = iTemp

                    iTempTeam = iTeams(ii)
                    iTeams(ii) = iTeams(ii + 1)
                    iTeams(ii + 1) = iTempTeam
                End If
            Next ii
        Next i

        ' slot teams into tournaments
        iCount = 168
        iTeamCount = 0
        Do While iCount > 0
            iTeamCount += 1

            ' random chance of team going to tournament
            iRandom = RandomRange(1, 100)
            If iRandom <= 90 Then
                iCount -= 1
                bInTourn(iTeams(iTeamCount)) = True

                ' setup conf conflict
                bConfRes1 = False
                bConfRes2 = False
                For i = 1 To 16
                    If iTournTeams(1, i) > 0 Then
                        If TeamList(iTournTeams(1, i)).ConferenceID = TeamList(iTeams(iTeamCount)).ConferenceID Then bConfRes1 = True
                    End If
                    If iTournTeams(2, i) > 0 Then
                        If TeamList(iTournTeams(2, i)).ConferenceID = TeamList(iTeams(iTeamCount)).ConferenceID Then bConfRes2 = True
                    End If
                Next i

                ' A draw of 1 to 30 aims at tournament 1 and 31 to 70 at tournament 2, each only
                ' if its sixteenth slot is empty and no conference clash exists; a draw of 30 or
                ' less that fails for tournament 1 can still take tournament 2 through the second
                ' test.
                iRandom = RandomRange(1, 100)
                If iRandom <= 30 And iTournTeams(1, 16) = 0 And bConfRes1 = False Then
                    iType = 1
                ElseIf iRandom <= 70 And iTournTeams(2, 16) = 0 And bConfRes2 = False Then
                    iType = 2
                Else
                    ' Otherwise random 8-team tournaments are tried until one has room (slot 8
                    ' empty); iCountTo relaxes the rules: from attempt 10 a free, clash-free
                    ' 16-team field is accepted instead, from attempt 50 a conference clash no
                    ' longer rejects, and at 100 the team is given up.
                    iCountTo = 0
                    bResult = False
                    Do Until bResult = True
                        iCountTo += 1
                        If iCountTo >= 100 Then iCountTo = 100
                        iRandom = RandomRange(3, 19)
                        If iTournTeams(iRandom, 8) = 0 Then
                            bResult = True
                            For i = 1 To 8
                                If iTournTeams(iRandom, i) > 0 Then
                                    If TeamList(iTournTeams(iRandom, i)).ConferenceID = TeamList(iTeams(iTeamCount)).ConferenceID And iCountTo < 50 Then bResult = False
                                End If
                            Next i
                            iType = iRandom
                        End If
                        If bResult = False And iCountTo >= 10 Then
                            If iTournTeams(1, 16) = 0 And bConfRes1 = False Then
                                bResult = True
                                iType = 1
                            ElseIf iTournTeams(2, 16) = 0 And bConfRes2 = False Then
                                bResult = True
                                iType = 2
                            End If
                        End If
                        ' Giving up returns the place to iCount and clears bInTourn so the next
                        ' ranked team is offered it; iType -1 skips the slotting below.
                        If bResult = False And iCountTo >= 100 Then
                            iCount += 1
                            bInTourn(iTeams(iTeamCount)) = False
                            bResult = True
                            iType = -1
                        End If
                    Loop
                End If

                ' slot team into tournament
                If iType > 0 Then
                    ' Takes the first empty slot, so entry order is seed order and earlier,
                    ' higher-ranked entrants get the lower seeds; setting i to 16 ends the loop
                    ' after one write.
                    For i = 1 To 16
                        If iTournTeams(iType, i) = 0 Then
                            iTournTeams(iType, i) = iTeams(iTeamCount)
                            i = 16
                        End If
                    Next i
                End If

            End If
        Loop

        ' setup actual tournaments
        For i = 1 To 2
            Setup16TeamTourn(i)
        Next i
        For i = 3 To 19
            Setup8TeamTourn(i)
        Next i

    End Sub
    ''' <summary>
    ''' Builds a 16-team bracket for tournament 1 or 2: eight first-round games with seeded teams,
    ''' seven later-round games with no teams yet, then clears availability flags for all sixteen
    ''' entrants.
    ''' </summary>
    Private Sub Setup16TeamTourn(ByVal iType As Integer)

        Dim clsNewGame As clsSchedule
        Dim iDay As Integer
        Dim iGameDay As Integer
        Dim iHome As Integer
        Dim iAway As Integer

        ' how many for 1-3 tourneys
        If iType = 1 Then
            iDay = 1
        ElseIf iType = 2 Then
            iDay = 2
        End If

        ' day 1
        For i = 1 To 8
            iHome = i
            iAway = 16 - i + 1
            iGameDay = iDay
            clsNewGame = New clsSchedule
            clsNewGame.GameDate = iGameDay
            clsNewGame.Home = iTournTeams(iType, iHome)
            clsNewGame.HomeSeed = iHome
            clsNewGame.Locked = True
            clsNewGame.Tournament = True
            clsNewGame.TournamentNumber = iType
            clsNewGame.Visitor = iTournTeams(iType, iAway)
            clsNewGame.VisitorSeed = iAway
            iTotalCount += 1
            clsNewGame.GameNo = iTotalCount
            ScheduleList(iGameDay).Add(clsNewGame)
        Next i

        ' day 2
        For i = 1 To 7
            ' Four games two days after the start, two after four days and one after six, so
            ' tournament 1 uses days 1, 3, 5 and 7 and tournament 2 days 2, 4, 6 and 8; Home and
            ' Visitor stay 0.
            If i <= 4 Then
                iGameDay = iDay + 2
            ElseIf i <= 6 Then
                iGameDay = iDay + 4
            Else
                iGameDay = iDay + 6
            End If
            clsNewGame = New clsSchedule
            clsNewGame.GameDate = iGameDay
            clsNewGame.Home = 0
            clsNewGame.HomeSeed = 0
            clsNewGame.Locked = True
            clsNewGame.Tournament = True
            clsNewGame.TournamentNumber = iType
            clsNewGame.Visitor = 0
            clsNewGame.VisitorSeed = 0
            iTotalCount += 1
            clsNewGame.GameNo = iTotalCount
            ScheduleList(iGameDay).Add(clsNewGame)
        Next i

        ' adjust for conferences
        For i = 1 To 16
            ' Marks each entrant unavailable in bAvail1 and bAvail2 at index 1 and in bAvail3 at
            ' indexes 1 and 2, indexing the arrays by team ID.
            bAvail1(iTournTeams(iType, i), 1) = False
            bAvail2(iTournTeams(iType, i), 1) = False
            bAvail3(iTournTeams(iType, i), 1) = False
            bAvail3(iTournTeams(iType, i), 2) = False
        Next i


    End Sub
    ''' <summary>
    ''' Builds an 8-team bracket for tournaments 3 to 19: four seeded first-round games on the start
    ''' day, two team-less games the next day and one the day after, then clears the availability
    ''' flags tied to that start day.
    ''' </summary>
    Private Sub Setup8TeamTourn(ByVal iType As Integer)

        Dim clsNewGame As clsSchedule
        Dim iDay As Integer
        Dim iGameDay As Integer
        Dim iHome As Integer
        Dim iAway As Integer

        ' Tournaments share start days in groups: 3 and 9 on day 6, and each group of three on day
        ' 9, 13, 27, 34 or 41; an iType outside 3 to 19 leaves iDay at 0.
        If iType = 3 Or iType = 9 Then
            iDay = 6
        ElseIf iType = 4 Or iType = 10 Or iType = 15 Then
            iDay = 9
        ElseIf iType = 5 Or iType = 11 Or iType = 16 Then
            iDay = 13
        ElseIf iType = 6 Or iType = 12 Or iType = 17 Then
            iDay = 27
        ElseIf iType = 7 Or iType = 13 Or iType = 18 Then
            iDay = 34
        ElseIf iType = 8 Or iType = 14 Or iType = 19 Then
            iDay = 41
        End If

        ' day 1
        For i = 1 To 4
            ' Seed i meets seed 9 - i: 1 v 8, 2 v 7, 3 v 6, 4 v 5; for tournament 11 these fall on
            ' day 13, with two games on day 14 and one on day 15.
            iHome = i
            iAway = 9 - i
            iGameDay = iDay
            clsNewGame = New clsSchedule
            clsNewGame.GameDate = iDay
            clsNewGame.Home = iTournTeams(iType, iHome)
            clsNewGame.HomeSeed = iHome
            clsNewGame.Locked = True
            clsNewGame.Tournament = True
            clsNewGame.TournamentNumber = iType
            clsNewGame.Visitor = iTournTeams(iType, iAway)
            clsNewGame.VisitorSeed = iAway
            iTotalCount += 1
            clsNewGame.GameNo = iTotalCount
            ScheduleList(iGameDay).Add(clsNewGame)
        Next i

        ' day 2
        For i = 1 To 3
            ' Later-round games carry Home and Visitor 0 and only fix their days.
            If i <= 2 Then
                iGameDay = iDay + 1
            Else
                iGameDay = iDay + 2
            End If
            clsNewGame = New clsSchedule
            clsNewGame.GameDate = iGameDay
            clsNewGame.Home = 0
            clsNewGame.HomeSeed = 0
            clsNewGame.Locked = True
            clsNewGame.Tournament = True
            clsNewGame.TournamentNumber = iType
            clsNewGame.Visitor = 0
            clsNewGame.VisitorSeed = 0
            iTotalCount += 1
            clsNewGame.GameNo = iTotalCount
            ScheduleList(iGameDay).Add(clsNewGame)
        Next i

        ' adjust for conferences
        If iType = 3 Or iType = 9 Then
            For i = 1 To 8
                bAvail2(iTournTeams(iType, i), 1) = False
                bAvail3(iTournTeams(iType, i), 2) = False
            Next i
        ElseIf iType = 4 Or iType = 10 Or iType = 15 Then
            For i = 1 To 8
                bAvail1(iTournTeams(iType, i), 2) = False
            Next i
        ElseIf iType = 5 Or iType = 11 Or iType = 16 Then
            For i = 1 To 8
                bAvail2(iTournTeams(iType, i), 2) = False
                bAvail3(iTournTeams(iType, i), 3) = False
            Next i
        ElseIf iType = 6 Or iType = 12 Or iType = 17 Then
            For i = 1 To 8
                bAvail2(iTournTeams(iType, i), 4) = False
                bAvail3(iTournTeams(iType, i), 5) = False
            Next i
        ElseIf iType = 7 Or iType = 13 Or iType = 18 Then
            For i = 1 To 8
                bAvail2(iTournTeams(iType, i), 5) = False
                bAvail3(iTournTeams(iType, i), 6) = False
            Next i
        ElseIf iType = 8 Or iType = 14 Or iType = 19 Then
            For i = 1 To 8
                bAvail2(iTournTeams(iType, i), 6) = False
                bAvail3(iTournTeams(iType, i), 7) = False
            Next i
        End If

    End Sub

End Class
