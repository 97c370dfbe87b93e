' Advances the post-season brackets one simulated day at a time. On particular values of
' League.GameDate it reads the finished games in the previous day's schedule list and picks each
' winner by score. It then writes the winning teams and their seeds into open placeholder games in
' a later day's list. Schedule lists are indexed by GameDate minus 196, so date 319 reads list 122
' and may write lists 123, 124 or 129. Three independent If chains cover tournament 92,
' tournaments 91 and 93, and tournament 90, so one date can advance several brackets in one call.
' A final pass rates players of human-coached teams in today's eligible tournament games, then
' sets g_iProgress to 1.
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Math
Imports Steamworks


Partial Module modProcesses

	''' <summary>
	''' Expects to be called once per date, after the previous day's games have final scores.
	''' Results are read only from the list at GameDate - 1 - 196. Each branch fills the first open
	''' placeholder it finds, so the order of regions and pairings decides which placeholder game
	''' each matchup lands in.
	''' </summary>
	Private Sub UpdatePostSeasonTournaments()

		Dim t As Integer
		Dim i As Integer
		Dim j As Integer
		' L is set only in the rating pass at the end. It holds the list index of a round, and a
		' tournament game triggers rating only once the date is past L + 196.
		Dim L As Integer

        '90 - Regular-Season Tournament
        '91 - Round 1 Post-Season Tournament
        '92 - Conference Tournaments
        '93 - Round 2 Post-Season Tournament

        Dim iWinnerID(8) As Integer
        ' Together with iWinnerID, only slots 1 to 8 are used, never slot 0. iWinnerID holds a
        ' team id and iWinnerSeed that team's seed, and the two are always written as a pair.
        Dim iWinnerSeed(8) As Integer
        ' Used in two ways. In the Region 5 branches it counts matching games so each winner takes
        ' the next slot. In the rating pass it holds the opponent's team id.
        Dim winner As Integer
        ' Decided per game in the rating pass. It stays True only for tournament games whose round
        ' has been reached.
        Dim proceed As Boolean
        ' Caches the list's Count before each loop. The loop's upper bound is then fixed, which
        ' the early-exit assignments to the loop variable rely on to end the loop.
        Dim lastGame As Integer

        'handle the conference tournament.  move on to championship round, etc.
        If League.GameDate = 319 Or League.GameDate = 320 Then            'day of the conference tournament games
            For i = 1 To 2                     '2 conferences
                For j = 1 To 4
                    ' Only slots 1 to 4 are cleared. Each conference here has four games, and
                    ' their home seeds are used as slot numbers 1 to 4.
                    iWinnerID(j) = 0
                    iWinnerSeed(j) = 0
                Next j
                ' The list for the day before today holds the games whose scores decide who
                ' advances.
                lastGame = ScheduleList(League.GameDate - 1 - 196).Count
                For j = 1 To lastGame
                    If ScheduleList(League.GameDate - 1 - 196).Item(j).TournamentNumber = 92 And ScheduleList(League.GameDate - 1 - 196).Item(j).Region = i Then     'all-star game
                        ' Equal scores are not a home win, so a tie advances the visitor. The
                        ' winner is filed under the home team's seed, not its own seed, so a slot
                        ' stands for a game rather than a team. Example: if home seed 2 loses to
                        ' visitor seed 7, slot 2 holds the visitor's id and seed 7.
                        If ScheduleList(League.GameDate - 1 - 196).Item(j).HomeScore > ScheduleList(League.GameDate - 1 - 196).Item(j).VisitorScore Then
                            ' HomeSeed is used directly as an array index. It must lie between 1
                            ' and 8 or the assignment raises an index error.
                            iWinnerID(ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed) = ScheduleList(League.GameDate - 1 - 196).Item(j).Home
                            iWinnerSeed(ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed) = ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed
                        Else
                            iWinnerID(ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed) = ScheduleList(League.GameDate - 1 - 196).Item(j).Visitor
                            iWinnerSeed(ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed) = ScheduleList(League.GameDate - 1 - 196).Item(j).VisitorSeed
                        End If
                    End If
                Next j
                'put into championship round
                For j = 1 To 2
                    ' Slot j meets slot 5 - j. With j = 1, the winners of the games hosted by
                    ' seeds 1 and 4 are paired; with j = 2, those hosted by seeds 2 and 3. The
                    ' lower slot number becomes the home side.
                    lastGame = ScheduleList(League.GameDate + 6 - 196).Count
                    For t = 1 To lastGame
                        ' An open placeholder is a tournament 92 game in this conference whose
                        ' HomeSeed is still 0. Region must match i, so each conference only fills
                        ' its own games.
                        If ScheduleList(League.GameDate + 6 - 196).Item(t).TournamentNumber = 92 And _
                                ScheduleList(League.GameDate + 6 - 196).Item(t).Region = i And _
                                ScheduleList(League.GameDate + 6 - 196).Item(t).HomeSeed = 0 Then
                            ScheduleList(League.GameDate + 6 - 196).Item(t).Home = iWinnerID(j)
                            ' Writing a nonzero seed here closes this placeholder. The next j then
                            ' skips it and takes the following open game. A winner whose seed were
                            ' 0 would leave the game open to be overwritten.
                            ScheduleList(League.GameDate + 6 - 196).Item(t).HomeSeed = iWinnerSeed(j)
                            ScheduleList(League.GameDate + 6 - 196).Item(t).Visitor = iWinnerID(5 - j)
                            ScheduleList(League.GameDate + 6 - 196).Item(t).VisitorSeed = iWinnerSeed(5 - j)
                            ' Setting t to Count makes Next step past lastGame, so only the first
                            ' open placeholder is filled for each pairing.
                            t = ScheduleList(League.GameDate + 6 - 196).Count
                        End If
                    Next t
                Next j
            Next i
        ElseIf League.GameDate = 326 Or League.GameDate = 327 Then            'day of the conference semi-final games
            For i = 1 To 2                     '2 conferences
                For j = 1 To 2
                    ' Only two slots matter here, one per bracket half of the conference.
                    iWinnerID(j) = 0
                    iWinnerSeed(j) = 0
                Next j
                lastGame = ScheduleList(League.GameDate - 1 - 196).Count
                For j = 1 To lastGame
                    If ScheduleList(League.GameDate - 1 - 196).Item(j).TournamentNumber = 92 And ScheduleList(League.GameDate - 1 - 196).Item(j).Region = i Then     'the game
                        If ScheduleList(League.GameDate - 1 - 196).Item(j).HomeScore > ScheduleList(League.GameDate - 1 - 196).Item(j).VisitorScore Then
                            ' Home seeds 1, 8, 4 and 5 belong to the half fed by the 1-versus-4
                            ' pairing, and any other home seed goes to slot 2. Only the home seed
                            ' is tested, because both teams of a game come from the same half.
                            ' Example: if home seed 8 loses to visitor seed 4, slot 1 holds the
                            ' visitor with seed 4.
                            If ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 1 Or ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 8 Or _
                                        ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 4 Or ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 5 Then
                                iWinnerID(1) = ScheduleList(League.GameDate - 1 - 196).Item(j).Home
                                iWinnerSeed(1) = ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed
                            Else
                                iWinnerID(2) = ScheduleList(League.GameDate - 1 - 196).Item(j).Home
                                iWinnerSeed(2) = ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed
                            End If
                        Else
                            ' The visitor has won, but the half is still chosen from the home
                            ' seed, since the two teams share a half.
                            If ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 1 Or ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 8 Or _
                                        ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 4 Or ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 5 Then
                                iWinnerID(1) = ScheduleList(League.GameDate - 1 - 196).Item(j).Visitor
                                iWinnerSeed(1) = ScheduleList(League.GameDate - 1 - 196).Item(j).VisitorSeed
                            Else
                                iWinnerID(2) = ScheduleList(League.GameDate - 1 - 196).Item(j).Visitor
                                iWinnerSeed(2) = ScheduleList(League.GameDate - 1 - 196).Item(j).VisitorSeed
                            End If
                        End If
                    End If
                Next j
                'now move winners to the championship round (game 135)
                lastGame = ScheduleList(135).Count
                For j = 1 To lastGame
                    ' Both conferences write into the same list 135 under Region 5. Conference 1
                    ' runs first and takes the first open placeholder. Because it leaves a nonzero
                    ' HomeSeed there, conference 2 then takes the next open one.
                    If ScheduleList(135).Item(j).TournamentNumber = 92 And ScheduleList(135).Item(j).Region = 5 And ScheduleList(135).Item(j).HomeSeed = 0 Then            'the all-star game
                        ' The half-1 winner is always the home side and the half-2 winner the
                        ' visitor.
                        ScheduleList(135).Item(j).Home = iWinnerID(1)
                        ScheduleList(135).Item(j).HomeSeed = iWinnerSeed(1)
                        ScheduleList(135).Item(j).Visitor = iWinnerID(2)
                        ScheduleList(135).Item(j).VisitorSeed = iWinnerSeed(2)
                        ' Stops the search after the first open game, so each conference fills
                        ' exactly one placeholder.
                        j = ScheduleList(135).Count
                    End If
                Next j
            Next i
        ElseIf League.GameDate = 332 Then            'day of the all-star final game
            'now fill in all-star final game
            For i = 1 To 2
                ' Only two finalists are collected here, so only slots 1 and 2 are cleared.
                iWinnerID(i) = 0
                iWinnerSeed(i) = 0
            Next i
            ' winner counts matching games from 0, so the first tournament 92 game on list 135
            ' fills slot 1 and the second fills slot 2.
            winner = 0
            lastGame = ScheduleList(League.GameDate - 1 - 196).Count
            For j = 1 To lastGame
                ' No Region filter is applied: every tournament 92 game on list 135 counts, in
                ' list order. Only slots 1 and 2 are written out below, so the list is expected to
                ' hold exactly these two games.
                If ScheduleList(League.GameDate - 1 - 196).Item(j).TournamentNumber = 92 Then     'game
                    winner = winner + 1
                    If ScheduleList(League.GameDate - 1 - 196).Item(j).HomeScore > ScheduleList(League.GameDate - 1 - 196).Item(j).VisitorScore Then
                        iWinnerID(winner) = ScheduleList(League.GameDate - 1 - 196).Item(j).Home
                        iWinnerSeed(winner) = ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed
                    Else
                        iWinnerID(winner) = ScheduleList(League.GameDate - 1 - 196).Item(j).Visitor
                        iWinnerSeed(winner) = ScheduleList(League.GameDate - 1 - 196).Item(j).VisitorSeed
                    End If
                End If
            Next j
            'now move winners to the championship round (game 137)
            lastGame = ScheduleList(137).Count
            For j = 1 To lastGame
                ' A single open Region 5 game on list 137 receives both finalists, with the first
                ' game's winner at home.
                If ScheduleList(137).Item(j).TournamentNumber = 92 And ScheduleList(137).Item(j).Region = 5 And ScheduleList(137).Item(j).HomeSeed = 0 Then            'the all-star final game
                    ScheduleList(137).Item(j).Home = iWinnerID(1)
                    ScheduleList(137).Item(j).HomeSeed = iWinnerSeed(1)
                    ScheduleList(137).Item(j).Visitor = iWinnerID(2)
                    ScheduleList(137).Item(j).VisitorSeed = iWinnerSeed(2)
                    j = ScheduleList(137).Count
                End If
            Next j
        End If

        'handle the main playoff tournament now.
        If League.GameDate = 318 Or League.GameDate = 319 Then              'day of the playoff games
            'handle the first round of the playoff games
            For i = 1 To 4     'the series
                ' Slots 1 to 4 are cleared for each region, so winners from one region never carry
                ' into the next region's pairings.
                For j = 1 To 4
                    iWinnerID(j) = 0
                    iWinnerSeed(j) = 0
                Next j
                ' Dates 318 and 319 read lists 121 and 122 and write one list ahead, to lists 123
                ' and 124. Tournament 91 and tournament 93 pass through identical steps in two
                ' separate loops, each over regions 1 to 4.
                lastGame = ScheduleList(League.GameDate - 1 - 196).Count
                For j = 1 To lastGame
                    If ScheduleList(League.GameDate - 1 - 196).Item(j).TournamentNumber = 91 And ScheduleList(League.GameDate - 1 - 196).Item(j).Region = i Then     'get the winners
                        If ScheduleList(League.GameDate - 1 - 196).Item(j).HomeScore > ScheduleList(League.GameDate - 1 - 196).Item(j).VisitorScore Then
                            ' As in the conference branch, the slot is the home seed. A tie
                            ' advances the visitor, who is stored with its own seed.
                            iWinnerID(ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed) = ScheduleList(League.GameDate - 1 - 196).Item(j).Home
                            iWinnerSeed(ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed) = ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed
                        Else
                            iWinnerID(ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed) = ScheduleList(League.GameDate - 1 - 196).Item(j).Visitor
                            iWinnerSeed(ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed) = ScheduleList(League.GameDate - 1 - 196).Item(j).VisitorSeed
                        End If
                    End If
                Next j
                'put into 2nd round
                For j = 1 To 2
                    ' Pairs slot 1 with slot 4 and slot 2 with slot 3. Each pairing goes into the
                    ' first tournament 91 game of this region on the next list that still has
                    ' HomeSeed 0.
                    lastGame = ScheduleList(League.GameDate + 1 - 196).Count
                    For t = 1 To lastGame
                        If ScheduleList(League.GameDate + 1 - 196).Item(t).TournamentNumber = 91 And _
                                ScheduleList(League.GameDate + 1 - 196).Item(t).Region = i And _
                                ScheduleList(League.GameDate + 1 - 196).Item(t).HomeSeed = 0 Then
                            ScheduleList(League.GameDate + 1 - 196).Item(t).Home = iWinnerID(j)
                            ScheduleList(League.GameDate + 1 - 196).Item(t).HomeSeed = iWinnerSeed(j)
                            ScheduleList(League.GameDate + 1 - 196).Item(t).Visitor = iWinnerID(5 - j)
                            ScheduleList(League.GameDate + 1 - 196).Item(t).VisitorSeed = iWinnerSeed(5 - j)
                            ' Early exit after the first open placeholder, so the two pairings of
                            ' a region land in two different games.
                            t = ScheduleList(League.GameDate + 1 - 196).Count
                        End If
                    Next t
                Next j
            Next i
            ' The same procedure runs for tournament 93. The TournamentNumber test keeps its
            ' results and placeholders apart from tournament 91 even when they share lists and
            ' regions.
            For i = 1 To 4     'the series
                For j = 1 To 4
                    iWinnerID(j) = 0
                    iWinnerSeed(j) = 0
                Next j
                lastGame = ScheduleList(League.GameDate - 1 - 196).Count
                For j = 1 To lastGame
                    If ScheduleList(League.GameDate - 1 - 196).Item(j).TournamentNumber = 93 And ScheduleList(League.GameDate - 1 - 196).Item(j).Region = i Then     'get the winners
                        If ScheduleList(League.GameDate - 1 - 196).Item(j).HomeScore > ScheduleList(League.GameDate - 1 - 196).Item(j).VisitorScore Then
                            iWinnerID(ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed) = ScheduleList(League.GameDate - 1 - 196).Item(j).Home
                            iWinnerSeed(ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed) = ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed
                        Else
                            iWinnerID(ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed) = ScheduleList(League.GameDate - 1 - 196).Item(j).Visitor
                            iWinnerSeed(ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed) = ScheduleList(League.GameDate - 1 - 196).Item(j).VisitorSeed
                        End If
                    End If
                Next j
                'put into 3rd round
                For j = 1 To 2
                    lastGame = ScheduleList(League.GameDate + 1 - 196).Count
                    For t = 1 To lastGame
                        If ScheduleList(League.GameDate + 1 - 196).Item(t).TournamentNumber = 93 And _
                                ScheduleList(League.GameDate + 1 - 196).Item(t).Region = i And _
                                ScheduleList(League.GameDate + 1 - 196).Item(t).HomeSeed = 0 Then
                            ScheduleList(League.GameDate + 1 - 196).Item(t).Home = iWinnerID(j)
                            ScheduleList(League.GameDate + 1 - 196).Item(t).HomeSeed = iWinnerSeed(j)
                            ScheduleList(League.GameDate + 1 - 196).Item(t).Visitor = iWinnerID(5 - j)
                            ScheduleList(League.GameDate + 1 - 196).Item(t).VisitorSeed = iWinnerSeed(5 - j)
                            t = ScheduleList(League.GameDate + 1 - 196).Count
                        End If
                    Next t
                Next j
            Next i
        ElseIf League.GameDate = 320 Or League.GameDate = 321 Then            'day of the playoff semi-final games
            For i = 1 To 4
                For j = 1 To 2
                    iWinnerID(j) = 0
                    iWinnerSeed(j) = 0
                Next j
                lastGame = ScheduleList(League.GameDate - 1 - 196).Count
                For j = 1 To lastGame
                    If ScheduleList(League.GameDate - 1 - 196).Item(j).TournamentNumber = 91 And ScheduleList(League.GameDate - 1 - 196).Item(j).Region = i Then     'the game
                        If ScheduleList(League.GameDate - 1 - 196).Item(j).HomeScore > ScheduleList(League.GameDate - 1 - 196).Item(j).VisitorScore Then
                            ' The set {1, 8, 4, 5} marks the half of the region that came from the
                            ' 1-versus-4 pairing. Any other home seed counts as the half from the
                            ' 2-versus-3 pairing.
                            If ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 1 Or ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 8 Or _
                                        ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 4 Or ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 5 Then
                                iWinnerID(1) = ScheduleList(League.GameDate - 1 - 196).Item(j).Home
                                iWinnerSeed(1) = ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed
                            Else
                                iWinnerID(2) = ScheduleList(League.GameDate - 1 - 196).Item(j).Home
                                iWinnerSeed(2) = ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed
                            End If
                        Else
                            If ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 1 Or ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 8 Or _
                                        ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 4 Or ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 5 Then
                                iWinnerID(1) = ScheduleList(League.GameDate - 1 - 196).Item(j).Visitor
                                iWinnerSeed(1) = ScheduleList(League.GameDate - 1 - 196).Item(j).VisitorSeed
                            Else
                                iWinnerID(2) = ScheduleList(League.GameDate - 1 - 196).Item(j).Visitor
                                iWinnerSeed(2) = ScheduleList(League.GameDate - 1 - 196).Item(j).VisitorSeed
                            End If
                        End If
                    End If
                Next j
                'put into championship round
                lastGame = ScheduleList(League.GameDate + 4 - 196).Count
                ' One open tournament 91 game per region is filled, with the half-1 winner at
                ' home.
                For j = 1 To lastGame
                    If ScheduleList(League.GameDate + 4 - 196).Item(j).TournamentNumber = 91 And _
                            ScheduleList(League.GameDate + 4 - 196).Item(j).Region = i And _
                            ScheduleList(League.GameDate + 4 - 196).Item(j).HomeSeed = 0 Then
                        ScheduleList(League.GameDate + 4 - 196).Item(j).Home = iWinnerID(1)
                        ScheduleList(League.GameDate + 4 - 196).Item(j).HomeSeed = iWinnerSeed(1)
                        ScheduleList(League.GameDate + 4 - 196).Item(j).Visitor = iWinnerID(2)
                        ScheduleList(League.GameDate + 4 - 196).Item(j).VisitorSeed = iWinnerSeed(2)
                        ' Ends the search once the region's placeholder is filled.
                        j = ScheduleList(League.GameDate + 4 - 196).Count
                    End If
                Next j
            Next i
            ' Repeats the semifinal step for tournament 93, clearing its own two slots for each
            ' region.
            For i = 1 To 4
                For j = 1 To 2
                    iWinnerID(j) = 0
                    iWinnerSeed(j) = 0
                Next j
                lastGame = ScheduleList(League.GameDate - 1 - 196).Count
                For j = 1 To lastGame
                    If ScheduleList(League.GameDate - 1 - 196).Item(j).TournamentNumber = 93 And ScheduleList(League.GameDate - 1 - 196).Item(j).Region = i Then     'the game
                        If ScheduleList(League.GameDate - 1 - 196).Item(j).HomeScore > ScheduleList(League.GameDate - 1 - 196).Item(j).VisitorScore Then
                            If ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 1 Or ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 8 Or _
                                        ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 4 Or ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 5 Then
                                iWinnerID(1) = ScheduleList(League.GameDate - 1 - 196).Item(j).Home
                                iWinnerSeed(1) = ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed
                            Else
                                iWinnerID(2) = ScheduleList(League.GameDate - 1 - 196).Item(j).Home
                                iWinnerSeed(2) = ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed
                            End If
                        Else
                            If ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 1 Or ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 8 Or _
                                        ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 4 Or ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 5 Then
                                iWinnerID(1) = ScheduleList(League.GameDate - 1 - 196).Item(j).Visitor
                                iWinnerSeed(1) = ScheduleList(League.GameDate - 1 - 196).Item(j).VisitorSeed
                            Else
                                iWinnerID(2) = ScheduleList(League.GameDate - 1 - 196).Item(j).Visitor
                                iWinnerSeed(2) = ScheduleList(League.GameDate - 1 - 196).Item(j).VisitorSeed
                            End If
                        End If
                    End If
                Next j
                'put into championship round
                lastGame = ScheduleList(League.GameDate + 4 - 196).Count
                ' Fills the region's tournament 93 placeholder on the list four days ahead, in the
                ' same way as tournament 91 above.
                For j = 1 To lastGame
                    If ScheduleList(League.GameDate + 4 - 196).Item(j).TournamentNumber = 93 And _
                            ScheduleList(League.GameDate + 4 - 196).Item(j).Region = i And _
                            ScheduleList(League.GameDate + 4 - 196).Item(j).HomeSeed = 0 Then
                        ScheduleList(League.GameDate + 4 - 196).Item(j).Home = iWinnerID(1)
                        ScheduleList(League.GameDate + 4 - 196).Item(j).HomeSeed = iWinnerSeed(1)
                        ScheduleList(League.GameDate + 4 - 196).Item(j).Visitor = iWinnerID(2)
                        ScheduleList(League.GameDate + 4 - 196).Item(j).VisitorSeed = iWinnerSeed(2)
                        j = ScheduleList(League.GameDate + 4 - 196).Count
                    End If
                Next j
            Next i
        ElseIf League.GameDate = 325 Or League.GameDate = 326 Then            'day of the championship round
            ' Slots 1 to 4 are cleared once before all regions are read, because each region
            ' writes only to slot i.
            For i = 1 To 4
                iWinnerID(i) = 0
                iWinnerSeed(i) = 0
            Next i
            ' Slot i holds the winner of region i's game on the previous list. A region with no
            ' tournament 91 game on that list keeps slot i at 0.
            For i = 1 To 4                     'the series
                lastGame = ScheduleList(League.GameDate - 1 - 196).Count
                For j = 1 To lastGame
                    If ScheduleList(League.GameDate - 1 - 196).Item(j).TournamentNumber = 91 And ScheduleList(League.GameDate - 1 - 196).Item(j).Region = i Then     'the game
                        If ScheduleList(League.GameDate - 1 - 196).Item(j).HomeScore > ScheduleList(League.GameDate - 1 - 196).Item(j).VisitorScore Then
                            iWinnerID(i) = ScheduleList(League.GameDate - 1 - 196).Item(j).Home
                            iWinnerSeed(i) = ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed
                        Else
                            iWinnerID(i) = ScheduleList(League.GameDate - 1 - 196).Item(j).Visitor
                            iWinnerSeed(i) = ScheduleList(League.GameDate - 1 - 196).Item(j).VisitorSeed
                        End If
                    End If
                Next j
            Next i
            'now update the championship round.
            If League.GameDate = 325 Then             'for game 136
                lastGame = ScheduleList(136).Count
                For j = 1 To lastGame
                    ' Matches the first tournament 91 game on list 136 in Region 5 whose home seed
                    ' is still 0.
                    If ScheduleList(136).Item(j).TournamentNumber = 91 And ScheduleList(136).Item(j).Region = i And ScheduleList(136).Item(j).HomeSeed = 0 Then            'the game
                        ScheduleList(136).Item(j).Home = iWinnerID(1)
                        ScheduleList(136).Item(j).HomeSeed = iWinnerSeed(1)
                        ScheduleList(136).Item(j).Visitor = iWinnerID(2)
                        ScheduleList(136).Item(j).VisitorSeed = iWinnerSeed(2)
                        j = ScheduleList(136).Count
                    End If
                Next j
            ElseIf League.GameDate = 326 Then             'for game 136
                ' On date 326 the game filled on date 325 already has a nonzero HomeSeed, so this
                ' search reaches the second open game.
                lastGame = ScheduleList(136).Count
                For j = 1 To lastGame
                    If ScheduleList(136).Item(j).TournamentNumber = 91 And ScheduleList(136).Item(j).Region = i And ScheduleList(136).Item(j).HomeSeed = 0 Then            'the game
                        ScheduleList(136).Item(j).Home = iWinnerID(3)
                        ScheduleList(136).Item(j).HomeSeed = iWinnerSeed(3)
                        ScheduleList(136).Item(j).Visitor = iWinnerID(4)
                        ScheduleList(136).Item(j).VisitorSeed = iWinnerSeed(4)
                        j = ScheduleList(136).Count
                    End If
                Next j
            End If
            ' Cleared again so that tournament 91 winners do not leak into the tournament 93
            ' pairing.
            For i = 1 To 4
                iWinnerID(i) = 0
                iWinnerSeed(i) = 0
            Next i
            ' Same per-region collection as above, now for tournament 93 games.
            For i = 1 To 4                     'the series
                lastGame = ScheduleList(League.GameDate - 1 - 196).Count
                For j = 1 To lastGame
                    If ScheduleList(League.GameDate - 1 - 196).Item(j).TournamentNumber = 93 And ScheduleList(League.GameDate - 1 - 196).Item(j).Region = i Then     'the game
                        If ScheduleList(League.GameDate - 1 - 196).Item(j).HomeScore > ScheduleList(League.GameDate - 1 - 196).Item(j).VisitorScore Then
                            iWinnerID(i) = ScheduleList(League.GameDate - 1 - 196).Item(j).Home
                            iWinnerSeed(i) = ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed
                        Else
                            iWinnerID(i) = ScheduleList(League.GameDate - 1 - 196).Item(j).Visitor
                            iWinnerSeed(i) = ScheduleList(League.GameDate - 1 - 196).Item(j).VisitorSeed
                        End If
                    End If
                Next j
            Next i
            'now update the championship round.
            If League.GameDate = 325 Then             'for game 136
                ' i is again 5 after the loop, so only Region 5 tournament 93 placeholders on list
                ' 136 match.
                lastGame = ScheduleList(136).Count
                For j = 1 To lastGame
                    If ScheduleList(136).Item(j).TournamentNumber = 93 And ScheduleList(136).Item(j).Region = i And ScheduleList(136).Item(j).HomeSeed = 0 Then            'the game
                        ScheduleList(136).Item(j).Home = iWinnerID(1)
                        ScheduleList(136).Item(j).HomeSeed = iWinnerSeed(1)
                        ScheduleList(136).Item(j).Visitor = iWinnerID(2)
                        ScheduleList(136).Item(j).VisitorSeed = iWinnerSeed(2)
                        j = ScheduleList(136).Count
                    End If
                Next j
            ElseIf League.GameDate = 326 Then             'for game 136
                ' Date 326 fills the second tournament 93 placeholder with the winners of regions
                ' 3 and 4.
                lastGame = ScheduleList(136).Count
                For j = 1 To lastGame
                    If ScheduleList(136).Item(j).TournamentNumber = 93 And ScheduleList(136).Item(j).Region = i And ScheduleList(136).Item(j).HomeSeed = 0 Then            'the game
                        ScheduleList(136).Item(j).Home = iWinnerID(3)
                        ScheduleList(136).Item(j).HomeSeed = iWinnerSeed(3)
                        ScheduleList(136).Item(j).Visitor = iWinnerID(4)
                        ScheduleList(136).Item(j).VisitorSeed = iWinnerSeed(4)
                        j = ScheduleList(136).Count
                    End If
                Next j
            End If
        ElseIf League.GameDate = 333 Then            'day of the conference championship round
            'now fill in championship game with finalists
            For i = 1 To 2
                iWinnerID(i) = 0
                iWinnerSeed(i) = 0
            Next i
            ' Counts Region 5 tournament 91 games on list 136, so the two semifinal winners take
            ' slots 1 and 2 in list order.
            winner = 0
            lastGame = ScheduleList(League.GameDate - 1 - 196).Count
            For j = 1 To lastGame
                If ScheduleList(League.GameDate - 1 - 196).Item(j).TournamentNumber = 91 And ScheduleList(League.GameDate - 1 - 196).Item(j).Region = 5 Then     'game
                    winner = winner + 1
                    If ScheduleList(League.GameDate - 1 - 196).Item(j).HomeScore > ScheduleList(League.GameDate - 1 - 196).Item(j).VisitorScore Then
                        iWinnerID(winner) = ScheduleList(League.GameDate - 1 - 196).Item(j).Home
                        iWinnerSeed(winner) = ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed
                    Else
                        iWinnerID(winner) = ScheduleList(League.GameDate - 1 - 196).Item(j).Visitor
                        iWinnerSeed(winner) = ScheduleList(League.GameDate - 1 - 196).Item(j).VisitorSeed
                    End If
                End If
            Next j
            'now move winners to the championship round (game 138)
            lastGame = ScheduleList(138).Count
            For j = 1 To lastGame
                If ScheduleList(138).Item(j).TournamentNumber = 91 And ScheduleList(138).Item(j).Region = 5 And ScheduleList(138).Item(j).HomeSeed = 0 Then            'the final game
                    ScheduleList(138).Item(j).Home = iWinnerID(1)
                    ScheduleList(138).Item(j).HomeSeed = iWinnerSeed(1)
                    ScheduleList(138).Item(j).Visitor = iWinnerID(2)
                    ScheduleList(138).Item(j).VisitorSeed = iWinnerSeed(2)
                    j = ScheduleList(138).Count
                End If
            Next j
            'now fill in championship game with finalists
            For i = 1 To 2
                ' Cleared so the tournament 93 count restarts at slot 1.
                iWinnerID(i) = 0
                iWinnerSeed(i) = 0
            Next i
            ' The counter restarts at 0 for the tournament 93 games.
            winner = 0
            lastGame = ScheduleList(League.GameDate - 1 - 196).Count
            For j = 1 To lastGame
                If ScheduleList(League.GameDate - 1 - 196).Item(j).TournamentNumber = 93 And ScheduleList(League.GameDate - 1 - 196).Item(j).Region = 5 Then     'game
                    winner = winner + 1
                    If ScheduleList(League.GameDate - 1 - 196).Item(j).HomeScore > ScheduleList(League.GameDate - 1 - 196).Item(j).VisitorScore Then
                        iWinnerID(winner) = ScheduleList(League.GameDate - 1 - 196).Item(j).Home
                        iWinnerSeed(winner) = ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed
                    Else
                        iWinnerID(winner) = ScheduleList(League.GameDate - 1 - 196).Item(j).Visitor
                        iWinnerSeed(winner) = ScheduleList(League.GameDate - 1 - 196).Item(j).VisitorSeed
                    End If
                End If
            Next j
            'now move winners to the championship round (game 138)
            lastGame = ScheduleList(138).Count
            For j = 1 To lastGame
                If ScheduleList(138).Item(j).TournamentNumber = 93 And ScheduleList(138).Item(j).Region = 5 And ScheduleList(138).Item(j).HomeSeed = 0 Then            'the final game
                    ScheduleList(138).Item(j).Home = iWinnerID(1)
                    ScheduleList(138).Item(j).HomeSeed = iWinnerSeed(1)
                    ScheduleList(138).Item(j).Visitor = iWinnerID(2)
                    ScheduleList(138).Item(j).VisitorSeed = iWinnerSeed(2)
                    j = ScheduleList(138).Count
                End If
            Next j
        End If

        'Handle the main winter tournament now.
        If League.GameDate = 319 Then     'first start the tournament
            ' Four slots, one per region.
            For i = 1 To 4     'eight teams from the regular season
                iWinnerID(i) = 0
                iWinnerSeed(i) = 0
            Next i
            lastGame = ScheduleList(League.GameDate - 1 - 196).Count
            For j = 1 To lastGame
                If ScheduleList(League.GameDate - 1 - 196).Item(j).TournamentNumber = 90 Then     'the game
                    ' The game's Region picks the slot directly, so slot r always holds region r's
                    ' winner.
                    If ScheduleList(League.GameDate - 1 - 196).Item(j).Region = 1 Then
                        If ScheduleList(League.GameDate - 1 - 196).Item(j).HomeScore > ScheduleList(League.GameDate - 1 - 196).Item(j).VisitorScore Then
                            iWinnerID(1) = ScheduleList(League.GameDate - 1 - 196).Item(j).Home
                            iWinnerSeed(1) = ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed
                        Else
                            iWinnerID(1) = ScheduleList(League.GameDate - 1 - 196).Item(j).Visitor
                            iWinnerSeed(1) = ScheduleList(League.GameDate - 1 - 196).Item(j).VisitorSeed
                        End If
                    ElseIf ScheduleList(League.GameDate - 1 - 196).Item(j).Region = 2 Then
                        If ScheduleList(League.GameDate - 1 - 196).Item(j).HomeScore > ScheduleList(League.GameDate - 1 - 196).Item(j).VisitorScore Then
                            iWinnerID(2) = ScheduleList(League.GameDate - 1 - 196).Item(j).Home
                            iWinnerSeed(2) = ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed
                        Else
                            iWinnerID(2) = ScheduleList(League.GameDate - 1 - 196).Item(j).Visitor
                            iWinnerSeed(2) = ScheduleList(League.GameDate - 1 - 196).Item(j).VisitorSeed
                        End If
                    ElseIf ScheduleList(League.GameDate - 1 - 196).Item(j).Region = 3 Then
                        If ScheduleList(League.GameDate - 1 - 196).Item(j).HomeScore > ScheduleList(League.GameDate - 1 - 196).Item(j).VisitorScore Then
                            iWinnerID(3) = ScheduleList(League.GameDate - 1 - 196).Item(j).Home
                            iWinnerSeed(3) = ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed
                        Else
                            iWinnerID(3) = ScheduleList(League.GameDate - 1 - 196).Item(j).Visitor
                            iWinnerSeed(3) = ScheduleList(League.GameDate - 1 - 196).Item(j).VisitorSeed
                        End If
                    ElseIf ScheduleList(League.GameDate - 1 - 196).Item(j).Region = 4 Then
                        If ScheduleList(League.GameDate - 1 - 196).Item(j).HomeScore > ScheduleList(League.GameDate - 1 - 196).Item(j).VisitorScore Then
                            iWinnerID(4) = ScheduleList(League.GameDate - 1 - 196).Item(j).Home
                            iWinnerSeed(4) = ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed
                        Else
                            iWinnerID(4) = ScheduleList(League.GameDate - 1 - 196).Item(j).Visitor
                            iWinnerSeed(4) = ScheduleList(League.GameDate - 1 - 196).Item(j).VisitorSeed
                        End If
                    End If
                End If
            Next j
            'now fill in the championship round with the two conference winners
            lastGame = ScheduleList(124).Count
            ' Here an open game is marked by Visitor = 0 rather than HomeSeed = 0. Every such game
            ' on list 124 is filled, not just the first, and the home side is left unchanged.
            ' Example: a Region 3 game with Visitor 0 gets iWinnerID(3) and iWinnerSeed(3) as its
            ' visitor.
            For j = 1 To lastGame
                If ScheduleList(124).Item(j).TournamentNumber = 90 And ScheduleList(124).Item(j).Visitor = 0 Then     'first game
                    ScheduleList(124).Item(j).Visitor = iWinnerID(ScheduleList(124).Item(j).Region)
                    ScheduleList(124).Item(j).VisitorSeed = iWinnerSeed(ScheduleList(124).Item(j).Region)
                End If
            Next j
            ' List 125 is filled the same way. Both lists 124 and 125 receive winners from the
            ' same date's results.
            lastGame = ScheduleList(125).Count
            For j = 1 To lastGame
                If ScheduleList(125).Item(j).TournamentNumber = 90 And ScheduleList(125).Item(j).Visitor = 0 Then     'first game
                    ScheduleList(125).Item(j).Visitor = iWinnerID(ScheduleList(125).Item(j).Region)
                    ScheduleList(125).Item(j).VisitorSeed = iWinnerSeed(ScheduleList(125).Item(j).Region)
                End If
            Next j
        ElseIf League.GameDate = 321 Or League.GameDate = 322 Then            'day of the winter auto-eliminators (1st round)
            For i = 1 To 4                     '4 conferences
                ' All eight slots are cleared, because home seeds 1 to 8 are used as slot numbers.
                For j = 1 To 8
                    iWinnerID(j) = 0
                    iWinnerSeed(j) = 0
                Next j
                lastGame = ScheduleList(League.GameDate - 1 - 196).Count
                For j = 1 To lastGame
                    If ScheduleList(League.GameDate - 1 - 196).Item(j).TournamentNumber = 90 And ScheduleList(League.GameDate - 1 - 196).Item(j).Region = i Then     'get the winners
                        If ScheduleList(League.GameDate - 1 - 196).Item(j).HomeScore > ScheduleList(League.GameDate - 1 - 196).Item(j).VisitorScore Then
                            ' Home seeds must be 1 to 8 here, matching the eight slots. The
                            ' winner, whether home or visitor, is filed under the home seed.
                            iWinnerID(ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed) = ScheduleList(League.GameDate - 1 - 196).Item(j).Home
                            iWinnerSeed(ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed) = ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed
                        Else
                            iWinnerID(ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed) = ScheduleList(League.GameDate - 1 - 196).Item(j).Visitor
                            iWinnerSeed(ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed) = ScheduleList(League.GameDate - 1 - 196).Item(j).VisitorSeed
                        End If
                    End If
                Next j
                'put into championship round
                For j = 1 To 4
                    lastGame = ScheduleList(League.GameDate + 1 - 196).Count
                    For t = 1 To lastGame
                        If ScheduleList(League.GameDate + 1 - 196).Item(t).TournamentNumber = 90 And _
                                ScheduleList(League.GameDate + 1 - 196).Item(t).Region = i And _
                                ScheduleList(League.GameDate + 1 - 196).Item(t).HomeSeed = 0 Then
                            ScheduleList(League.GameDate + 1 - 196).Item(t).Home = iWinnerID(j)
                            ScheduleList(League.GameDate + 1 - 196).Item(t).HomeSeed = iWinnerSeed(j)
                            ScheduleList(League.GameDate + 1 - 196).Item(t).Visitor = iWinnerID(9 - j)
                            ScheduleList(League.GameDate + 1 - 196).Item(t).VisitorSeed = iWinnerSeed(9 - j)
                            ' Stops after the first open placeholder, so the four pairings fill
                            ' four different games in list order.
                            t = ScheduleList(League.GameDate + 1 - 196).Count
                        End If
                    Next t
                Next j
            Next i
        ElseIf League.GameDate = 323 Or League.GameDate = 324 Then      'playoff round 2
            For i = 1 To 4                     '4 conferences
                For j = 1 To 4
                    iWinnerID(j) = 0
                    iWinnerSeed(j) = 0
                Next j
                lastGame = ScheduleList(League.GameDate - 1 - 196).Count
                For j = 1 To lastGame
                    If ScheduleList(League.GameDate - 1 - 196).Item(j).TournamentNumber = 90 And ScheduleList(League.GameDate - 1 - 196).Item(j).Region = i Then     'get the winners
                        If ScheduleList(League.GameDate - 1 - 196).Item(j).HomeScore > ScheduleList(League.GameDate - 1 - 196).Item(j).VisitorScore Then
                            ' Slot 1 takes seeds 1, 16, 8 and 9; slot 2 takes 2, 15, 7 and 10;
                            ' slot 3 takes 3, 14, 6 and 11. Any other home seed goes to slot 4.
                            ' Example: home seed 15 beating visitor seed 2 lands in slot 2 with
                            ' seed 15.
                            If ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 1 Or ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 16 Or ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 8 Or ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 9 Then
                                iWinnerID(1) = ScheduleList(League.GameDate - 1 - 196).Item(j).Home
                                iWinnerSeed(1) = ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed
                            ElseIf ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 2 Or ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 15 Or ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 7 Or ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 10 Then
                                iWinnerID(2) = ScheduleList(League.GameDate - 1 - 196).Item(j).Home
                                iWinnerSeed(2) = ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed
                            ElseIf ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 3 Or ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 14 Or ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 6 Or ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 11 Then
                                iWinnerID(3) = ScheduleList(League.GameDate - 1 - 196).Item(j).Home
                                iWinnerSeed(3) = ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed
                            Else
                                iWinnerID(4) = ScheduleList(League.GameDate - 1 - 196).Item(j).Home
                                iWinnerSeed(4) = ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed
                            End If
                        Else
                            ' Same quarter test on the home seed, now storing the visitor. This
                            ' relies on both teams of a game lying in the same quarter.
                            If ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 1 Or ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 16 Or ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 8 Or ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 9 Then
                                iWinnerID(1) = ScheduleList(League.GameDate - 1 - 196).Item(j).Visitor
                                iWinnerSeed(1) = ScheduleList(League.GameDate - 1 - 196).Item(j).VisitorSeed
                            ElseIf ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 2 Or ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 15 Or ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 7 Or ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 10 Then
                                iWinnerID(2) = ScheduleList(League.GameDate - 1 - 196).Item(j).Visitor
                                iWinnerSeed(2) = ScheduleList(League.GameDate - 1 - 196).Item(j).VisitorSeed
                            ElseIf ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 3 Or ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 14 Or ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 6 Or ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 11 Then
                                iWinnerID(3) = ScheduleList(League.GameDate - 1 - 196).Item(j).Visitor
                                iWinnerSeed(3) = ScheduleList(League.GameDate - 1 - 196).Item(j).VisitorSeed
                            Else
                                iWinnerID(4) = ScheduleList(League.GameDate - 1 - 196).Item(j).Visitor
                                iWinnerSeed(4) = ScheduleList(League.GameDate - 1 - 196).Item(j).VisitorSeed
                            End If
                        End If
                    End If
                Next j
                'put into championship round
                For j = 1 To 2
                    lastGame = ScheduleList(League.GameDate + 4 - 196).Count
                    For t = 1 To lastGame
                        If ScheduleList(League.GameDate + 4 - 196).Item(t).TournamentNumber = 90 And _
                                ScheduleList(League.GameDate + 4 - 196).Item(t).Region = i And _
                                ScheduleList(League.GameDate + 4 - 196).Item(t).HomeSeed = 0 Then
                            ScheduleList(League.GameDate + 4 - 196).Item(t).Home = iWinnerID(j)
                            ScheduleList(League.GameDate + 4 - 196).Item(t).HomeSeed = iWinnerSeed(j)
                            ScheduleList(League.GameDate + 4 - 196).Item(t).Visitor = iWinnerID(5 - j)
                            ScheduleList(League.GameDate + 4 - 196).Item(t).VisitorSeed = iWinnerSeed(5 - j)
                            t = ScheduleList(League.GameDate + 4 - 196).Count
                        End If
                    Next t
                Next j
            Next i
        ElseIf League.GameDate = 328 Or League.GameDate = 329 Then            'day of the conference semi-finals
            For i = 1 To 4                     '4 conferences
                For j = 1 To 2
                    iWinnerID(j) = 0
                    iWinnerSeed(j) = 0
                Next j
                lastGame = ScheduleList(League.GameDate - 1 - 196).Count
                For j = 1 To lastGame
                    If ScheduleList(League.GameDate - 1 - 196).Item(j).TournamentNumber = 90 And ScheduleList(League.GameDate - 1 - 196).Item(j).Region = i Then     'the game
                        If ScheduleList(League.GameDate - 1 - 196).Item(j).HomeScore > ScheduleList(League.GameDate - 1 - 196).Item(j).VisitorScore Then
                            ' The eight seeds form quarters 1 and 4 together, matching the
                            ' 1-versus-4 pairing made above, so this is bracket half 1. Example:
                            ' home seed 13 loses to visitor seed 9, so slot 1 gets the visitor
                            ' with seed 9.
                            If ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 1 Or ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 16 Or ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 8 Or ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 9 Or _
                                     ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 4 Or ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 13 Or ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 5 Or ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 12 Then
                                iWinnerID(1) = ScheduleList(League.GameDate - 1 - 196).Item(j).Home
                                iWinnerSeed(1) = ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed
                            Else
                                iWinnerID(2) = ScheduleList(League.GameDate - 1 - 196).Item(j).Home
                                iWinnerSeed(2) = ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed
                            End If
                        Else
                            ' The visitor has won, and the same half test on the home seed files
                            ' it.
                            If ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 1 Or ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 16 Or ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 8 Or ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 9 Or _
                                     ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 4 Or ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 13 Or ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 5 Or ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed = 12 Then
                                iWinnerID(1) = ScheduleList(League.GameDate - 1 - 196).Item(j).Visitor
                                iWinnerSeed(1) = ScheduleList(League.GameDate - 1 - 196).Item(j).VisitorSeed
                            Else
                                iWinnerID(2) = ScheduleList(League.GameDate - 1 - 196).Item(j).Visitor
                                iWinnerSeed(2) = ScheduleList(League.GameDate - 1 - 196).Item(j).VisitorSeed
                            End If
                        End If
                    End If
                Next j
                'put into championship round
                lastGame = ScheduleList(League.GameDate + 1 - 196).Count
                ' Fills the region's single open tournament 90 game on the next list, with the
                ' half-1 winner at home.
                For j = 1 To lastGame
                    If ScheduleList(League.GameDate + 1 - 196).Item(j).TournamentNumber = 90 And _
                            ScheduleList(League.GameDate + 1 - 196).Item(j).Region = i And _
                            ScheduleList(League.GameDate + 1 - 196).Item(j).HomeSeed = 0 Then
                        ScheduleList(League.GameDate + 1 - 196).Item(j).Home = iWinnerID(1)
                        ScheduleList(League.GameDate + 1 - 196).Item(j).HomeSeed = iWinnerSeed(1)
                        ScheduleList(League.GameDate + 1 - 196).Item(j).Visitor = iWinnerID(2)
                        ScheduleList(League.GameDate + 1 - 196).Item(j).VisitorSeed = iWinnerSeed(2)
                        j = ScheduleList(League.GameDate + 1 - 196).Count
                    End If
                Next j
            Next i
        ElseIf League.GameDate = 330 Or League.GameDate = 331 Then            'day of the conference championship rounds
            'now fill in the winners of the conferences
            For i = 1 To 4
                iWinnerID(i) = 0
                iWinnerSeed(i) = 0
            Next i
            ' Slot i holds region i's winner. A region with no game on the read list keeps slot i
            ' at 0.
            For i = 1 To 4                     '4 conferences
                lastGame = ScheduleList(League.GameDate - 1 - 196).Count
                For j = 1 To lastGame
                    If ScheduleList(League.GameDate - 1 - 196).Item(j).TournamentNumber = 90 And ScheduleList(League.GameDate - 1 - 196).Item(j).Region = i Then     'the game
                        If ScheduleList(League.GameDate - 1 - 196).Item(j).HomeScore > ScheduleList(League.GameDate - 1 - 196).Item(j).VisitorScore Then
                            iWinnerID(i) = ScheduleList(League.GameDate - 1 - 196).Item(j).Home
                            iWinnerSeed(i) = ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed
                        Else
                            iWinnerID(i) = ScheduleList(League.GameDate - 1 - 196).Item(j).Visitor
                            iWinnerSeed(i) = ScheduleList(League.GameDate - 1 - 196).Item(j).VisitorSeed
                        End If
                    End If
                Next j
            Next i
            'Now fill in the championship rounds.
            If League.GameDate = 330 Then         'for Game 140
                lastGame = ScheduleList(140).Count
                For j = 1 To lastGame
                    If ScheduleList(140).Item(j).TournamentNumber = 90 And ScheduleList(140).Item(j).Region = i And ScheduleList(140).Item(j).HomeSeed = 0 Then            'the game
                        ScheduleList(140).Item(j).Home = iWinnerID(1)
                        ScheduleList(140).Item(j).HomeSeed = iWinnerSeed(1)
                        ScheduleList(140).Item(j).Visitor = iWinnerID(2)
                        ScheduleList(140).Item(j).VisitorSeed = iWinnerSeed(2)
                        j = ScheduleList(140).Count
                    End If
                Next j
            ElseIf League.GameDate = 331 Then         'for Game 140
                ' The game filled on date 330 now has a nonzero HomeSeed, so this search reaches
                ' the second placeholder.
                lastGame = ScheduleList(140).Count
                For j = 1 To lastGame
                    If ScheduleList(140).Item(j).TournamentNumber = 90 And ScheduleList(140).Item(j).Region = i And ScheduleList(140).Item(j).HomeSeed = 0 Then            'the game
                        ScheduleList(140).Item(j).Home = iWinnerID(3)
                        ScheduleList(140).Item(j).HomeSeed = iWinnerSeed(3)
                        ScheduleList(140).Item(j).Visitor = iWinnerID(4)
                        ScheduleList(140).Item(j).VisitorSeed = iWinnerSeed(4)
                        j = ScheduleList(140).Count
                    End If
                Next j
            End If
        ElseIf League.GameDate = 337 Then            'day of the conference finals
            'now fill in the winners of the conferences
            For i = 1 To 2
                iWinnerID(i) = 0
                iWinnerSeed(i) = 0
            Next i
            ' Counts Region 5 tournament 90 games in list order to fill slots 1 and 2.
            winner = 0
            lastGame = ScheduleList(League.GameDate - 1 - 196).Count
            For j = 1 To lastGame
                If ScheduleList(League.GameDate - 1 - 196).Item(j).TournamentNumber = 90 And ScheduleList(League.GameDate - 1 - 196).Item(j).Region = 5 Then     'game
                    winner = winner + 1
                    If ScheduleList(League.GameDate - 1 - 196).Item(j).HomeScore > ScheduleList(League.GameDate - 1 - 196).Item(j).VisitorScore Then
                        iWinnerID(winner) = ScheduleList(League.GameDate - 1 - 196).Item(j).Home
                        iWinnerSeed(winner) = ScheduleList(League.GameDate - 1 - 196).Item(j).HomeSeed
                    Else
                        iWinnerID(winner) = ScheduleList(League.GameDate - 1 - 196).Item(j).Visitor
                        iWinnerSeed(winner) = ScheduleList(League.GameDate - 1 - 196).Item(j).VisitorSeed
                    End If
                End If
            Next j
            'now move winners to the championship round (game 142)
            lastGame = ScheduleList(142).Count
            For j = 1 To lastGame
                ' Only the first open Region 5 tournament 90 game on list 142 is filled.
                If ScheduleList(142).Item(j).TournamentNumber = 90 And ScheduleList(142).Item(j).Region = 5 And ScheduleList(142).Item(j).HomeSeed = 0 Then 'the final game
                    ScheduleList(142).Item(j).Home = iWinnerID(1)
                    ScheduleList(142).Item(j).HomeSeed = iWinnerSeed(1)
                    ScheduleList(142).Item(j).Visitor = iWinnerID(2)
                    ScheduleList(142).Item(j).VisitorSeed = iWinnerSeed(2)
                    j = ScheduleList(142).Count
                End If
            Next j
        End If

		' Runs on every date, independent of the bracket branches. A team qualifies if coach 1 is
		' human, or if the coach returned by GetCoachID for GetAssignedCoach(2) is human.
		For i = 1 To TeamList.Count
			If CoachList.Item(TeamList.Item(i).GetCoachID(1)).IsHuman = True Or CoachList.Item(TeamList.Item(i).GetCoachID(TeamList.Item(i).GetAssignedCoach(2))).IsHuman Then
				' Unlike the bracket code, this reads today's list, not the previous day's.
				t = League.GameDate - 196
				For j = 1 To ScheduleList(t).Count
					' Each tournament game on today's list is checked. Non-tournament games never
					' lead to rating.
					If ScheduleList(t).Item(j).Tournament Then
						proceed = True
						'check to see if the training/player maintenance is done for this tournament
						If (ScheduleList(t).Item(j).TournamentNumber = 91 Or ScheduleList(t).Item(j).TournamentNumber = 93) And ScheduleList(t).Item(j).Region <= 2 Then    'winter playoffs
							L = 121
						ElseIf ScheduleList(t).Item(j).TournamentNumber = 91 Or ScheduleList(t).Item(j).TournamentNumber = 93 Then       'winter playoffs
							L = 122
						ElseIf ScheduleList(t).Item(j).TournamentNumber = 92 And ScheduleList(t).Item(j).Region <= 2 Then      'conference tournaments
							L = 122
						ElseIf ScheduleList(t).Item(j).TournamentNumber = 92 Then               'winter all-star game
							L = 123
						ElseIf ScheduleList(t).Item(j).TournamentNumber = 90 And ScheduleList(t).Item(j).Region <= 2 Then         'winter regular season
                            ' A tournament 90 game with home seed 16 in regions 1 or 2 gets the
                            ' earlier threshold.
                            If ScheduleList(t).Item(j).HomeSeed = 16 Then       'winter futures game
                                L = 122
                            Else
                                L = 124
                            End If
                        ElseIf ScheduleList(t).Item(j).TournamentNumber = 90 Then               'winter all-star game
                            L = 125
                        End If
						' L is not reset between games. If no branch above matched, the test uses
						' whatever value L last held.
						If League.GameDate <= L + 196 Then proceed = False
					Else
						proceed = False
					End If
					If proceed Then        'rate maintenance
						' winner is reused for the opponent's id. A team that plays in neither
						' position gets 0 and is skipped, so a qualifying team is rated once for
						' each eligible tournament game it plays today.
						If ScheduleList(t).Item(j).Home = TeamList.Item(i).TeamID Then
							winner = ScheduleList(t).Item(j).Visitor
						ElseIf ScheduleList(t).Item(j).Visitor = TeamList.Item(i).TeamID Then
							winner = ScheduleList(t).Item(j).Home
						Else
							winner = 0
						End If
						If winner > 0 Then
							' RatePlayers receives this team's id first and then its opponent's
							' id.
							RatePlayers(TeamList.Item(i).TeamID, winner)
						End If
					End If
				Next j
			End If
		Next i

        ' Set after every bracket update and the rating pass, whichever branches ran.
        g_iProgress = 1

    End Sub

End Module
