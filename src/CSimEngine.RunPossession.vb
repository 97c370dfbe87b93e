' Drives a simulated basketball game one possession at a time and rebuilds each team's five-player
' lineup between possessions. RunPossession refreshes the scoreboard and coach strategy, handles
' period boundaries and records per-segment scores. It then hands off to NewHalf, EndGame or
' ExecutePossession and calls itself again until mWorking.IsEndOfGame is set. CheckForSubs uses
' the clock and score margin to pick a column of each team's SubMatrix. It fills lineup slots
' through a series of increasingly lenient fallback passes, then copies the chosen roster records
' into the on-court arrays mInGame and mInGameStats. Both methods share mWorking, mPossession and
' the play-by-play text sGamePBP.
Partial Public Class CSimEngine

    ' data to hold lineups on the court

    ' values for working

    Public Sub CheckForSubs()

        Dim i As Integer
        Dim t As Integer
        Dim j As Integer
        Dim DepthChartPosition As Integer
        Dim StatsPlugPosition As Integer
        Dim x As Integer
        Dim y As Integer
        Dim bHaveSub_Pos As Boolean
        Dim iOldDefender As Integer
        Dim intCurrent_Fouls As Integer
        Dim bInsertSubComment As Boolean
        Dim intMatrixColumn As Integer

        Dim iScoreAdv As Integer
        Dim ScoreDiffLine As Integer = 100
        Dim SubColumn As Integer

        ' True only in the 40- and 55-point cases below, where the leading team alone switches to
        ' column 22.
        Dim bBlowout As Boolean = False

        ' Depth chart per team: indexes 1-5 hold the first player listed at PG, SG, SF, PF and C,
        ' and 6-15 hold the ten bench entries; index 0 is unused.
        Dim intDepthChart(1, 15) As Integer
        Dim tmpNum As Integer

        UpdateLineupStats()

        For t = 0 To 1 ' place all bench players in chart for available subs
            intDepthChart(t, 1) = mTeam(t).Depth_PG1
            intDepthChart(t, 2) = mTeam(t).Depth_SG1
            intDepthChart(t, 3) = mTeam(t).Depth_SF1
            intDepthChart(t, 4) = mTeam(t).Depth_PF1
            intDepthChart(t, 5) = mTeam(t).Depth_C1

            For i = 1 To 10
                intDepthChart(t, i + 5) = mTeam(t).Depth_Bench(i)
            Next
        Next

        ' intLineup is rebuilt from scratch on every call; a zero marks a slot that still needs a
        ' player, and every later pass tests for it.
        For t = 0 To 1
            For i = 1 To 5
                intLineup(t, i) = 0
            Next
        Next

        ' Copies each on-court record and its stats back over the roster entry with the same
        ' PlayerID, so the roster arrays, which the later passes read fouls from, hold the current
        ' in-game values.
        For t = 0 To 1
            For i = 1 To 15
                For j = 1 To 5
                    If mPlayers(t, i).PlayerID = mInGame(t, j).PlayerID Then
                        mPlayers(t, i) = mInGame(t, j)
                        mStats(t, i) = mInGameStats(t, j)
                    End If
                Next
            Next
        Next

        ' Maps the minutes left in the half to a two-minute bucket from 1 to 10: 18 or more gives
        ' 1 and under 2 gives 10. For example, 7 minutes fails the >= 8 test and lands on the >= 6
        ' branch, giving 7.
        Dim PossessionsPerHalf As Integer
        If mWorking.Minutes >= 18 Then    ' 1 possessions available for subbing at 16 possessions per half
            PossessionsPerHalf = 1
        ElseIf mWorking.Minutes >= 16 Then
            PossessionsPerHalf = 2
        ElseIf mWorking.Minutes >= 14 Then
            PossessionsPerHalf = 3
        ElseIf mWorking.Minutes >= 12 Then
            PossessionsPerHalf = 4
        ElseIf mWorking.Minutes >= 10 Then
            PossessionsPerHalf = 5
        ElseIf mWorking.Minutes >= 8 Then
            PossessionsPerHalf = 6
        ElseIf mWorking.Minutes >= 6 Then
            PossessionsPerHalf = 7
        ElseIf mWorking.Minutes >= 4 Then
            PossessionsPerHalf = 8
        ElseIf mWorking.Minutes >= 2 Then
            PossessionsPerHalf = 9
        Else
            PossessionsPerHalf = 10
        End If

        SubColumn = 0

        ' Half 1 uses columns 1-10 and half 2 columns 11-20; half 2 with 7 minutes left gives
        ' (2-1)*10+7 = 17. Any period after the second uses column 21.
        SubColumn = (mWorking.Half - 1) * 10 + PossessionsPerHalf
        If mWorking.Half > 2 Then
            SubColumn = 21
        ElseIf mWorking.Half = 2 And mWorking.Minutes <= 4 Then
            ' In the last 4 minutes of half 2, a margin of 30, or of 20 with a minute or less
            ' left, switches both teams to column 22. bBlowoutOn keeps that column for later calls
            ' even if the margin shrinks. bBlowout stays False, so the per-team overrides below
            ' leave column 22 in place for both sides.
            Dim iBlowoutKeep As Integer
            If mWorking.Minutes <= 1 Then
                iBlowoutKeep = 20
            Else
                iBlowoutKeep = 30
            End If

            If bBlowoutOn Then
                SubColumn = 22
                bBlowout = False
            Else
                If mWorking.ScoreHome - mWorking.ScoreAway >= iBlowoutKeep Or mWorking.ScoreAway - mWorking.ScoreHome >= iBlowoutKeep Then
                    SubColumn = 22
                    bBlowout = False
                    bBlowoutOn = True
                End If
            End If
        ElseIf mWorking.Half = 2 And mWorking.Minutes > 4 Then
            ' Earlier in half 2 a 40-point margin, and in half 1 a 55-point margin, gives column
            ' 22 to the leading team only; ScoreDiffLine records it as 0 for home or 1 for away.
            ' Otherwise ScoreDiffLine keeps 100, which matches no team.
            If mWorking.ScoreHome - mWorking.ScoreAway >= 40 Or mWorking.ScoreAway - mWorking.ScoreHome >= 40 Then
                bBlowout = True
                If mWorking.ScoreHome > mWorking.ScoreAway Then
                    ScoreDiffLine = 0
                Else
                    ScoreDiffLine = 1
                End If
            End If
        ElseIf mWorking.Half = 1 Then
            If mWorking.ScoreHome - mWorking.ScoreAway >= 55 Or mWorking.ScoreAway - mWorking.ScoreHome >= 55 Then
                bBlowout = True
                If mWorking.ScoreHome > mWorking.ScoreAway Then
                    ScoreDiffLine = 0
                Else
                    ScoreDiffLine = 1
                End If
            End If
        End If

        ' need to check the player that has the ball
        If ShootingPlayer > 0 And ((ShootingTeam = 0 And HomeControl = 0) Or (ShootingTeam = 1 And VisitorControl = 0)) Then
            ' When the shooting team's control flag is 0, the ball handler stays on the floor. If
            ' the SubMatrix column lists him in some slot, he is placed there and ShootingPlayer
            ' and mWorking.PlayerWithBall are re-pointed to that slot index. Otherwise he keeps
            ' his current slot.
            bHaveSub_Pos = False
            ' SubColumn is recomputed per team, because in a blowout only the leading team
            ' uses column 22.
            If bBlowout And ScoreDiffLine = ShootingTeam Then
                SubColumn = 22
            ElseIf bBlowout And ScoreDiffLine <> ShootingTeam Then
                SubColumn = (mWorking.Half - 1) * 10 + PossessionsPerHalf
            End If

            For j = 1 To 5
                If mTeam(ShootingTeam).SubMatrix(j, SubColumn) = mInGame(ShootingTeam, ShootingPlayer).PlayerID Then
                    bHaveSub_Pos = True
                    intLineup(ShootingTeam, j) = mInGame(ShootingTeam, ShootingPlayer).PlayerID
                    ShootingPlayer = j
                    mWorking.PlayerWithBall = ShootingPlayer
                    Exit For
                End If
            Next
            If bHaveSub_Pos = False Then
                intLineup(ShootingTeam, ShootingPlayer) = mInGame(ShootingTeam, ShootingPlayer).PlayerID
            End If
        End If

        ' Pass 1 fills each open slot with the player the SubMatrix names for it, unless that
        ' player is in foul trouble or tired; a refused slot stays 0 for the fallback passes.
        For t = 0 To 1
            If (t = 0 And HomeControl = 0) Or (t = 1 And VisitorControl = 0) Then
                ' With bBlowout False both branches are skipped and SubColumn keeps the shared
                ' value computed above.
                If bBlowout And ScoreDiffLine = t Then
                    SubColumn = 22
                ElseIf bBlowout And ScoreDiffLine <> t Then
                    SubColumn = (mWorking.Half - 1) * 10 + PossessionsPerHalf
                End If

                For j = 1 To 5
                    If intLineup(t, j) = 0 Then

                        If Not IsInFoulTrouble(t, mTeam(t).SubMatrix(j, SubColumn)) Then
                            If Not IsPlayerTired(t, mTeam(t).SubMatrix(j, SubColumn)) Then
                                intLineup(t, j) = mTeam(t).SubMatrix(j, SubColumn)
                            End If
                        End If
                    End If
                Next
            End If
        Next

        ' get subs from the bench first
        For t = 0 To 1
            If (t = 0 And HomeControl = 0) Or (t = 1 And VisitorControl = 0) Then
                If bBlowout And ScoreDiffLine = t Then
                    SubColumn = 22
                ElseIf bBlowout And ScoreDiffLine <> t Then
                    SubColumn = (mWorking.Half - 1) * 10 + PossessionsPerHalf
                End If
                For j = 1 To 5
                    If intLineup(t, j) = 0 Then
                        ' Pass 2 takes the first bench player, in depth order, who fits the
                        ' position (last argument False), is not already in the lineup and is
                        ' neither in foul trouble nor tired. Setting i to NumPlayers ends the
                        ' loop, because Next then steps past the bound. The loop relies on
                        ' NumPlayers being at most 15, the depth chart's last index.
                        For i = 6 To mTeam(t).NumPlayers
                            If CanPlayPosition(t, intDepthChart(t, i), j, False) Then
                                If Not IsInGameAlready(t, intDepthChart(t, i)) Then
                                    If Not IsInFoulTrouble(t, intDepthChart(t, i)) Then
                                        If Not IsPlayerTired(t, intDepthChart(t, i)) Then
                                            intLineup(t, j) = intDepthChart(t, i)
                                            i = mTeam(t).NumPlayers
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    End If
                Next
            End If
        Next

        ' if not available then get a player from the court that is not in foul trouble
        For t = 0 To 1
            If (t = 0 And HomeControl = 0) Or (t = 1 And VisitorControl = 0) Then
                If bBlowout And ScoreDiffLine = t Then
                    SubColumn = 22
                ElseIf bBlowout And ScoreDiffLine <> t Then
                    SubColumn = (mWorking.Half - 1) * 10 + PossessionsPerHalf
                End If
                For j = 1 To 5
                    If intLineup(t, j) = 0 Then
                        ' Pass 3 falls back to the depth-chart starters at indexes 1-5; tiredness
                        ' is no longer checked, only position, duplication and foul trouble.
                        For i = 1 To 5
                            If CanPlayPosition(t, intDepthChart(t, i), j, False) Then
                                If Not IsInGameAlready(t, intDepthChart(t, i)) Then
                                    If Not IsInFoulTrouble(t, intDepthChart(t, i)) Then
                                        intLineup(t, j) = intDepthChart(t, i)
                                        i = 5
                                    End If
                                End If
                            End If

                        Next
                    End If
                Next
            End If
        Next

        ' if not available then get a player off the bench who is not out of the game with fouls
        For t = 0 To 1
            If (t = 0 And HomeControl = 0) Or (t = 1 And VisitorControl = 0) Then
                If bBlowout And ScoreDiffLine = t Then
                    SubColumn = 22
                ElseIf bBlowout And ScoreDiffLine <> t Then
                    SubColumn = (mWorking.Half - 1) * 10 + PossessionsPerHalf
                End If
                For j = 1 To 5
                    If intLineup(t, j) = 0 Then
                        ' Pass 4 searches the bench again, but calls CanPlayPosition with True and
                        ' ignores tiredness.
                        For i = 6 To mTeam(t).NumPlayers
                            If CanPlayPosition(t, intDepthChart(t, i), j, True) Then
                                If Not IsInGameAlready(t, intDepthChart(t, i)) Then
                                    If Not IsInFoulTrouble(t, intDepthChart(t, i)) Then
                                        intLineup(t, j) = intDepthChart(t, i)
                                        i = mTeam(t).NumPlayers
                                    End If
                                End If
                            End If
                        Next
                    End If
                Next
            End If
        Next

        ' if not available then get a player off bench - this should only occur if no one is not every available
        For t = 0 To 1
            If (t = 0 And HomeControl = 0) Or (t = 1 And VisitorControl = 0) Then
                bHaveSub_Pos = False
                For j = 1 To 5
                    If intLineup(t, j) = 0 Then
                        ' Pass 5 takes any depth-chart player not yet in the lineup whose foul
                        ' count in mStats is under 5, with no position check. A player flagged
                        ' IsOutOfGame is treated as having 5 fouls and is skipped.
                        For i = 1 To mTeam(t).NumPlayers
                            If Not IsInGameAlready(t, intDepthChart(t, i)) Then
                                For x = 1 To mTeam(t).NumPlayers
                                    If mPlayers(t, x).PlayerID = intDepthChart(t, i) Then
                                        intCurrent_Fouls = mStats(t, x).Fouls
                                        If mPlayers(t, x).IsOutOfGame Then
                                            intCurrent_Fouls = 5
                                        End If
                                    End If
                                Next
                                If intCurrent_Fouls < 5 Then
                                    intLineup(t, j) = intDepthChart(t, i)
                                    i = mTeam(t).NumPlayers
                                    bHaveSub_Pos = True
                                End If
                            End If
                        Next
                    End If
                Next
                ' When pass 5 placed someone, the slots may no longer follow position order. A
                ' bubble sort on PlayerList Position reorders them ascending; five passes of four
                ' neighbour swaps are enough for five entries.
                If bHaveSub_Pos Then
                    tmpNum = 0
                    For j = 1 To 5
                        For i = 1 To 4
                            If PlayerList.Item(intLineup(t, i)).Position > PlayerList.Item(intLineup(t, i + 1)).Position Then
                                tmpNum = intLineup(t, i)
                                intLineup(t, i) = intLineup(t, i + 1)
                                intLineup(t, i + 1) = tmpNum
                            End If
                        Next
                    Next
                End If
            End If
        Next

        For t = 0 To 1 ' comment if the player is subg in
            If (t = 0 And HomeControl = 0) Or (t = 1 And VisitorControl = 0) Then
                bInsertSubComment = False
                ' A slot counts as a substitution only if its ID is nonzero and matches none of
                ' the five current mInGame IDs; the team header is written once, before the first
                ' such name.
                For j = 1 To 5
                    bHaveSub_Pos = True
                    For i = 1 To 5
                        If intLineup(t, j) = mInGame(t, i).PlayerID Or intLineup(t, j) = 0 Then
                            bHaveSub_Pos = False
                        End If
                    Next
                    If bHaveSub_Pos = True Then
                        If Not bInsertSubComment Then
                            sGamePBP = sGamePBP & "<br><br>" & mTeam(t).SchoolName & " Substitutions"
                            bInsertSubComment = True
                        End If
                        sGamePBP = sGamePBP & "<br>#" & PlayerList.Item(intLineup(t, j)).JerseyNum & " " & PlayerList.Item(intLineup(t, j)).GetFirstName & " " & PlayerList.Item(intLineup(t, j)).GetLastName
                    End If
                Next
            End If
        Next

        ' we should now have a proper lineup in intLineup - so lets transfer all of the 
        For t = 0 To 1
            For j = 1 To 5
                iOldDefender = 0
                For i = 1 To mTeam(t).NumPlayers
                    If mPlayers(t, i).PlayerID = intLineup(t, j) Then
                        iOldDefender = mInGame(t, j).DefendedBy
                        mInGame(t, j) = mPlayers(t, i)
                        mInGameStats(t, j) = mStats(t, i)
                        mInGame(t, j).DefendedBy = iOldDefender
                        mInGame(t, j).DefendedByOrig = iOldDefender
                        i = mTeam(t).NumPlayers
                    End If
                Next
            Next
        Next

        ' At the start of the game the scoreboard is not refreshed here; CheckForTimeOut runs on
        ' every call.
        If Not mWorking.IsStartOfGame Then
            UpdateScoreboard()
        End If

        CheckForTimeOut()

    End Sub

    ''' <summary>
    ''' Runs one possession and then calls itself, so a single call plays the rest of the game with
    ''' one nested call per possession; it stops only once mWorking.IsEndOfGame is True.
    ''' </summary>
    Public Sub RunPossession()
        UpdateScoreboard()
        CoachStrategy()

        Dim iPeriodCount As Integer

        With mWorking
            ' Sets PlayFlag from the clock: a jump ball at 20 minutes of half 1, and at 5:00 with
            ' 0 seconds of any period after the second. When the clock has run out, the period
            ' ends.
            Select Case .Minutes
                Case Is = 20
                    If .Half = 1 Then
                        mPossession.PlayFlag = "JumpBall"
                    End If
                Case Is = 5
                    If .Seconds = 0 And .Half > 2 Then
                        mPossession.PlayFlag = "JumpBall"
                    End If
                Case Is < 1
                    ' Clamps a negative clock to 0:00 before the end-of-period checks.
                    If .Minutes <= 0 Then .Minutes = 0
                    If .Seconds <= 0 Then
                        .Seconds = 0
                        ' The game ends only after the second or a later period, and only on an
                        ' unequal score. A tie there falls through to the end-of-regulation or
                        ' overtime message and NewH, which starts another period.
                        If .Half >= 2 And Not .ScoreAway = .ScoreHome Then
                            .IsEndOfGame = True
                        End If
                        If .IsEndOfGame = False Then
                            If .Half = 1 Then
                                sGamePBP = sGamePBP & "<br>" & "That's the end of the half."
                            ElseIf .Half = 2 Then
                                sGamePBP = sGamePBP & "<br>" & "That's the end of regulation."
                            Else
                                sGamePBP = sGamePBP & "<br>" & "That's the end of the overtime period."
                            End If
                            mPossession.PlayFlag = "NewH"
                        Else
                            sGamePBP = sGamePBP & "<br>That's the end of the game.<br>The final score is " & mTeam(0).SchoolName & " " & .ScoreHome & " and " & mTeam(1).SchoolName & " " & .ScoreAway & "<br><br>"
                            mPossession.PlayFlag = "EndGame"
                        End If
                    End If
            End Select
        End With

        With mWorking
            ' Records cumulative scores into slots 1-10, one per 4-minute segment of the two
            ' halves; half 2 with 9 minutes left gives 8. Each possession overwrites the current
            ' slot, so it ends up holding the score at the segment's last possession. Periods
            ' after the second leave iPeriodCount at 0 and record nothing.
            iPeriodCount = 0
            If .Half = 1 Then
                If .Minutes >= 16 Then
                    iPeriodCount = 1
                ElseIf .Minutes >= 12 Then
                    iPeriodCount = 2
                ElseIf .Minutes >= 8 Then
                    iPeriodCount = 3
                ElseIf .Minutes >= 4 Then
                    iPeriodCount = 4
                Else
                    iPeriodCount = 5
                End If

            ElseIf .Half = 2 Then
                If .Minutes >= 16 Then
                    iPeriodCount = 6
                ElseIf .Minutes >= 12 Then
                    iPeriodCount = 7
                ElseIf .Minutes >= 8 Then
                    iPeriodCount = 8
                ElseIf .Minutes >= 4 Then
                    iPeriodCount = 9
                Else
                    iPeriodCount = 10
                End If
            End If

            If iPeriodCount > 0 Then
                .HomeScore(iPeriodCount) = .ScoreHome
                .VisitorScore(iPeriodCount) = .ScoreAway
            End If
        End With

        ' NewH runs NewHalf and resets the flag to ContinuePossession. EndGame runs only when
        ' IsEndOfGame was set above, so the recursion below stops. Every other flag, including
        ' JumpBall, goes to ExecutePossession.
        If mPossession.PlayFlag = "NewH" Then
            NewHalf()
            mPossession.PlayFlag = "ContinuePossession"
        ElseIf mPossession.PlayFlag = "EndGame" Then
            EndGame()
        Else
            ExecutePossession()
        End If

        If Not mWorking.IsEndOfGame Then RunPossession()

    End Sub

End Class
