Imports System.Timers
Imports System.Media
Imports System.Threading
Imports System.Data.SQLite
Imports System.Security

Partial Public Class gamescreen
    Inherits ElectricUI.BasePageHandler

    ' General temp variables

    'Master variables used for works

    ' game work variables

    '*******************************************************************
    'CheckForSubs 
    '
    'This routine looks for any subsitutions either because of fatigue
    'or foul trouble and makes any lineup changes that are necessary
    '*******************************************************************

    Sub CheckForSubs()

        ' Row 0 is the home team and row 1 the visitor. Columns 1 to 5 hold the depth-chart
        ' starters at PG, SG, SF, PF and C, and columns 6 to 15 hold the bench. Column 0 is never
        ' used.
        Dim DepthChart(1, 15) As Integer
        Dim x As Integer
        Dim i As Integer
        Dim j As Integer
        Dim K As Integer
        Dim z As Integer
        Dim q As Integer
        Dim SubColumn As Integer
        Dim FoundPlayer As Boolean
        Dim bSubHeader As Boolean
        Dim PlayerFouls As Integer
        Dim TempID As Integer
        Dim bNeedSub As Boolean
        Dim BlowoutTeam As Integer
        Dim minDepth As Integer

        'start the function
        bNeedSub = False
        UpdateLineupStats()
        ' BlowoutTeam holds the team index (0 or 1) of the team leading a blowout. 100 matches
        ' neither team, so no team gets the blowout column unless a margin check below sets it.
        BlowoutTeam = 100
        For x = 0 To 1
            DepthChart(x, 1) = mTeam(x).Depth_PG1
            DepthChart(x, 2) = mTeam(x).Depth_SG1
            DepthChart(x, 3) = mTeam(x).Depth_SF1
            DepthChart(x, 4) = mTeam(x).Depth_PF1
            DepthChart(x, 5) = mTeam(x).Depth_C1
            For i = 1 To 10
                DepthChart(x, i + 5) = mTeam(x).Depth_Bench(i)
            Next i
        Next x

        'First we place all the 5's back into the matrix array
        'and build a blank array with what should be the 5's
        '-----------------------------------------------------
        For x = 0 To 1
            For i = 1 To 5
                intLineup(x, i) = 0
            Next i
        Next x
        ' Copy the current five back into the full roster first, so ratings and stats gained
        ' during play are kept before the lineup is rebuilt.
        For x = 0 To 1
            For i = 1 To 15
                For z = 1 To 5
                    If mPlayers(x, i).PlayerID = mInGame(x, z).PlayerID Then
                        mPlayers(x, i) = mInGame(x, z)
                        mStats(x, i) = mInGameStats(x, z)
                    End If
                Next z
            Next i
        Next x

        'first set the time
        '------------------
        If mWorking.Minutes >= 18 Then
            minDepth = 1
        ElseIf mWorking.Minutes >= 16 Then
            minDepth = 2
        ElseIf mWorking.Minutes >= 14 Then
            minDepth = 3
        ElseIf mWorking.Minutes >= 12 Then
            minDepth = 4
        ElseIf mWorking.Minutes >= 10 Then
            minDepth = 5
        ElseIf mWorking.Minutes >= 8 Then
            minDepth = 6
        ElseIf mWorking.Minutes >= 6 Then
            minDepth = 7
        ElseIf mWorking.Minutes >= 4 Then
            minDepth = 8
        ElseIf mWorking.Minutes >= 2 Then
            minDepth = 9
        Else
            minDepth = 10
        End If

        'default to the overall sub matrix
        '---------------------------------
        SubColumn = 0
        ' Regulation uses columns 1 to 20, ten per half. For example, second half with 7 minutes
        ' left gives (2 - 1) * 10 + 7 = 17.
        SubColumn = (((mWorking.Half - 1) * 10) + minDepth)

        'now make sure that if is in the final minutes of the second half
        'then the sub matrix is set to the last two minutes to make sure
        'one team does not run up score
        '----------------------------------------------------------------------
        If mWorking.Half > 2 Then
            ' Half above 2 is overtime, and every overtime uses column 21.
            SubColumn = 21
        ElseIf mWorking.Half = 2 And mWorking.Minutes <= 4 Then
            Dim BlowoutMargin As Integer
            ' The margin that counts as a blowout shrinks late: 30 points with 2 to 4 minutes
            ' left, 20 points in the last minute.
            If mWorking.Minutes <= 1 Then
                BlowoutMargin = 20
            Else
                BlowoutMargin = 30
            End If

            ' This method only ever sets bBlowoutOn, never clears it. Once it is set, column 22
            ' stays in use for both teams even if the margin narrows.
            If bBlowoutOn Then
                SubColumn = 22
                bNeedSub = False
            Else
                If (mWorking.ScoreHome - mWorking.ScoreAway >= BlowoutMargin) Or (mWorking.ScoreAway - mWorking.ScoreHome >= BlowoutMargin) Then
                    SubColumn = 22
                    bNeedSub = False
                    bBlowoutOn = True
                End If
            End If
        ElseIf mWorking.Half = 2 And mWorking.Minutes > 4 Then
            ' Before the last four minutes, a 40-point lead sends only the leading team to column
            ' 22. A lead of 40 rules out a tie, so BlowoutTeam is always 0 or 1 here.
            If ((mWorking.ScoreHome - mWorking.ScoreAway >= 40) Or (mWorking.ScoreAway - mWorking.ScoreHome >= 40)) Then
                bNeedSub = True
                If mWorking.ScoreHome > mWorking.ScoreAway Then
                    BlowoutTeam = 0
                Else
                    BlowoutTeam = 1
                End If
            End If
        ElseIf mWorking.Half = 1 Then
            ' In the first half the leading team needs a 55-point margin before it is switched to
            ' column 22.
            If ((mWorking.ScoreHome - mWorking.ScoreAway >= 55) Or (mWorking.ScoreAway - mWorking.ScoreHome >= 55)) Then
                bNeedSub = True
                If mWorking.ScoreHome > mWorking.ScoreAway Then
                    BlowoutTeam = 0
                Else
                    BlowoutTeam = 1
                End If
            End If
        End If


        'place substitutions for any user that is on auto sub
        'so that the only subs that occur are eject sub and
        'foul trouble substs
        '-----------------------------------------------------
        If (ShootingPlayer > 0) Then
            ' Subs are only made for a team whose control value is 0, or for both teams when
            ' AutoSub is on. The same test guards every pass below.
            If (ShootingTeam = 0 And HomeControl = 0) Or (ShootingTeam = 1 And VisitorControl = 0) Or ModGlobals.AutoSub Then
                Dim intNeededSub As Boolean
                intNeededSub = False
                ' Only the leading team uses column 22. The trailing team is put back on its
                ' time-based column. When bNeedSub is False, SubColumn keeps the value chosen
                ' above.
                If bNeedSub And BlowoutTeam = ShootingTeam Then
                    SubColumn = 22
                ElseIf bNeedSub And Not (BlowoutTeam = ShootingTeam) Then
                    SubColumn = ((mWorking.Half - 1) * 10) + minDepth
                End If
                For j = 1 To 5
                    ' If the shooter is listed in this column, keep him at that column's slot j.
                    ' ShootingPlayer and PlayerWithBall are repointed so the ball stays with the
                    ' same player after the reorder.
                    If mTeam(ShootingTeam).SubMatrix(j, SubColumn) = mInGame(ShootingTeam, ShootingPlayer).PlayerID Then
                        intNeededSub = True
                        intLineup(ShootingTeam, j) = mInGame(ShootingTeam, ShootingPlayer).PlayerID
                        ShootingPlayer = j
                        mWorking.PlayerWithBall = ShootingPlayer
                        Exit For
                    End If
                Next j
                ' Otherwise the shooter keeps his current slot. The shooter is never subbed out
                ' during this step.
                If Not intNeededSub Then
                    intLineup(ShootingTeam, ShootingPlayer) = mInGame(ShootingTeam, ShootingPlayer).PlayerID
                End If
            End If
        End If

        'if it makes it this far, then walk the matrix and make sure
        'that the right starters are in their lineup position
        '----------------------------------------------------------
        For x = 0 To 1
            If (x = 0 And HomeControl = 0) Or (x = 1 And VisitorControl = 0) Or ModGlobals.AutoSub Then
                If bNeedSub And BlowoutTeam = x Then
                    SubColumn = 22
                ElseIf bNeedSub And Not (BlowoutTeam = x) Then
                    SubColumn = ((mWorking.Half - 1) * 10) + minDepth
                End If
                For i = 1 To 5
                    ' A 0 in intLineup marks an empty slot. Slots already filled by the shooter
                    ' are skipped.
                    If intLineup(x, i) = 0 Then
                        'now make sure that the team is not resting
                        '------------------------------------------
                        If Not IsInFoulTrouble(x, mTeam(x).SubMatrix(i, SubColumn)) Then
                            If Not IsPlayerTired(x, mTeam(x).SubMatrix(i, SubColumn)) Then
                                intLineup(x, i) = mTeam(x).SubMatrix(i, SubColumn)
                            End If
                        End If
                    End If
                Next i
            End If
        Next x

        'if any slots are vacant, try to put a player in from their default position
        '---------------------------------------------------------------------------
        For x = 0 To 1
            If (x = 0 And HomeControl = 0) Or (x = 1 And VisitorControl = 0) Or ModGlobals.AutoSub Then
                If bNeedSub And BlowoutTeam = x Then
                    SubColumn = 22
                ElseIf bNeedSub And Not (BlowoutTeam = x) Then
                    SubColumn = ((mWorking.Half - 1) * 10) + minDepth
                End If
                For i = 1 To 5
                    If intLineup(x, i) = 0 Then
                        ' First fallback: bench players only, passing False to CanPlayPosition,
                        ' with fatigue still checked.
                        For j = 6 To mTeam(x).NumPlayers
                            If CanPlayPosition(x, DepthChart(x, j), i, False) Then
                                If Not IsInGameAlready(x, DepthChart(x, j)) Then
                                    If Not IsInFoulTrouble(x, DepthChart(x, j)) Then
                                        If Not IsPlayerTired(x, DepthChart(x, j)) Then
                                            intLineup(x, i) = DepthChart(x, j)
                                            ' Setting the loop variable to its end value stops the
                                            ' search at the first match. The later loops do the
                                            ' same.
                                            j = mTeam(x).NumPlayers
                                        End If
                                    End If
                                End If
                            End If
                        Next j
                    End If
                Next i
            End If
        Next x


        'if there are still vacant position, then fill them from any source 
        'and bypass the fatigue issue
        '--------------------------------------------------------------------
        For x = 0 To 1
            If (x = 0 And HomeControl = 0) Or (x = 1 And VisitorControl = 0) Or ModGlobals.AutoSub Then
                If bNeedSub And BlowoutTeam = x Then
                    SubColumn = 22
                ElseIf bNeedSub And Not (BlowoutTeam = x) Then
                    SubColumn = ((mWorking.Half - 1) * 10) + minDepth
                End If
                For i = 1 To 5
                    If intLineup(x, i) = 0 Then
                        'try the starters first
                        '--------------------------------------------
                        For j = 1 To 5
                            If CanPlayPosition(x, DepthChart(x, j), i, False) Then
                                If Not IsInGameAlready(x, DepthChart(x, j)) Then
                                    If Not IsInFoulTrouble(x, DepthChart(x, j)) Then
                                        intLineup(x, i) = DepthChart(x, j)
                                        j = 5
                                    End If
                                End If
                            End If
                        Next j
                    End If
                Next i
            End If
        Next x
        'if there are still unfilled vacancies, bypass things and just
        'use up all the available players who can play the position
        '-----------------------------------------------------------
        For x = 0 To 1
            If (x = 0 And HomeControl = 0) Or (x = 1 And VisitorControl = 0) Or ModGlobals.AutoSub Then
                If bNeedSub And BlowoutTeam = x Then
                    SubColumn = 22
                ElseIf bNeedSub And Not (BlowoutTeam = x) Then
                    SubColumn = ((mWorking.Half - 1) * 10) + minDepth
                End If
                For i = 1 To 5
                    If intLineup(x, i) = 0 Then
                        ' Third fallback: the bench again, this time passing True to
                        ' CanPlayPosition, and still without the fatigue check.
                        For j = 6 To mTeam(x).NumPlayers
                            If CanPlayPosition(x, DepthChart(x, j), i, True) Then
                                If Not IsInGameAlready(x, DepthChart(x, j)) Then
                                    If Not IsInFoulTrouble(x, DepthChart(x, j)) Then
                                        intLineup(x, i) = DepthChart(x, j)
                                        j = mTeam(x).NumPlayers
                                    End If
                                End If
                            End If
                        Next j
                    End If
                Next i
            End If
        Next x

        'as a last resort, use any available player who has not fouled out
        'or been ejected and then sort the lineup by position
        '-----------------------------------------------------------------
        For x = 0 To 1
            If (x = 0 And HomeControl = 0) Or (x = 1 And VisitorControl = 0) Or ModGlobals.AutoSub Then
                FoundPlayer = False
                For i = 1 To 5
                    If intLineup(x, i) = 0 Then
                        ' Last resort: any player not already in the game with fewer than 5 fouls.
                        ' A player flagged IsOutOfGame counts as having 5 fouls.
                        For j = 1 To mTeam(x).NumPlayers
                            If Not IsInGameAlready(x, DepthChart(x, j)) Then
                                For K = 1 To mTeam(x).NumPlayers
                                    If mPlayers(x, K).PlayerID = DepthChart(x, j) Then
                                        PlayerFouls = mStats(x, K).Fouls
                                        If mPlayers(x, K).IsOutOfGame Then
                                            PlayerFouls = 5
                                        End If
                                    End If
                                Next K
                                If PlayerFouls < 5 Then
                                    intLineup(x, i) = DepthChart(x, j)
                                    j = mTeam(x).NumPlayers
                                    FoundPlayer = True
                                End If
                            End If
                        Next j
                    End If
                Next i
                ' Only lineups changed by the last-resort pass are reordered. The sort is a bubble
                ' sort by Position over the four adjacent pairs, run five times.
                If FoundPlayer Then
                    TempID = 0
                    For i = 1 To 5
                        For j = 1 To 4
                            If ModGlobals.PlayerList.Item(CObj(intLineup(x, j))).Position > ModGlobals.PlayerList.Item(CObj(intLineup(x, j + 1))).Position Then
                                TempID = intLineup(x, j)
                                intLineup(x, j) = intLineup(x, j + 1)
                                intLineup(x, j + 1) = TempID
                            End If
                        Next j
                    Next i
                End If
            End If
        Next x

        'announce any new players in the play by play
        '--------------------------------------------
        For x = 0 To 1
            If (x = 0 And HomeControl = 0) Or (x = 1 And VisitorControl = 0) Or ModGlobals.AutoSub Then
                bSubHeader = False
                For i = 1 To 5
                    FoundPlayer = True
                    For j = 1 To 5
                        ' A slot counts as a new player only if its ID matches none of the current
                        ' five. Empty slots are never announced.
                        If intLineup(x, i) = mInGame(x, j).PlayerID Or intLineup(x, i) = 0 Then
                            FoundPlayer = False
                        End If
                    Next j
                    If FoundPlayer Then
                        PlayGameSound("buzzer")
                        ' The team header is written once per team per call, before that team's
                        ' first new player.
                        If Not bSubHeader Then
                            sGamePBP = sGamePBP & "<br><br>" & mTeam(x).SchoolName & " Substitutions"
                            bSubHeader = True
                        End If
                        sGamePBP = sGamePBP & "<br>#" & CStr(ModGlobals.PlayerList.Item(CObj(intLineup(x, i))).JerseyNum) & " " & ModGlobals.PlayerList.Item(CObj(intLineup(x, i))).GetFirstName() & " " & ModGlobals.PlayerList.Item(CObj(intLineup(x, i))).GetLastName()
                    End If
                Next i
            End If
        Next x
        g_webUI.html("#pbptxt", sGamePBP & "", False)

        'Now reset the players into working matrix from the lineup arrays. but first reset
        'they lineup arrays to total player data. Use the lineup arrays as a reference to
        'them pass back the actual values.
        'for the most part you should not see anything replaced, but there can be times
        'when huddle and manual re-ordering will move people out of position. You won't
        'see that change on the screen until the next possession.
        '----------------------------------------------------------------------------------
        For x = 0 To 1
            If (x = 0 And HomeControl = 0) Or (x = 1 And VisitorControl = 0) Or ModGlobals.AutoSub Then
                For i = 1 To 5
                    For j = 1 To mTeam(x).NumPlayers
                        If mPlayers(x, j).PlayerID = intLineup(x, i) Then
                            'remember defended by
                            q = mInGame(x, i).DefendedBy
                            mInGame(x, i) = mPlayers(x, j)
                            mInGameStats(x, i) = mStats(x, j)
                            'including the defended by
                            mInGame(x, i).DefendedBy = q
                            mInGame(x, i).DefendedByOrig = q
                            j = mTeam(x).NumPlayers
                        End If
                    Next j
                Next i
            End If
        Next x


        'now re-draw the box score section
        '---------------------------------
        g_webUI.executeJavaScript("vbActivateMotivation()")

        ' At the start of the game the scoreboard and matchup refresh are skipped.
        If Not mWorking.IsStartOfGame Then
            UpdateScoreboard()
            g_webUI.executeJavaScript("vbUpdateFromMatchups()")
            g_webUI.executeJavaScript("vbUpdateMatchups()")
        End If

        'now make sure that the timeouts are working correctly
        '-----------------------------------------------------
        CheckForTimeOut()
        g_webUI.executeJavaScript("vbFixText()")

    End Sub


    '*******************************************************************************
    'Run Possession
    '
    'This routine starts the execution of a possession. The first part looks at
    'any post possession clean up that may needs to take place. This could be
    'a half or game ending, or a change in team possession.
    '
    'Once we have determined it is legal to run a possession, the possession
    'itself is executed.
    '*******************************************************************************
    Sub RunPossession()

        Dim Period As Integer

        'first clear the replay link spot
        g_webUI.html("#imgref", "<image src=''>", False)
        UpdateScoreboard()

        'add the strategy in
        '-------------------
        CoachStrategy()

        'see if time has expired and we need to do a half time or end of the game call
        '-----------------------------------------------------------------------------
        With mWorking
            Select Case .Minutes
                ' This matches only exactly 20 minutes. Only the first half opens with a jump
                ' ball.
                Case 20                 'this is the start of the half
                    If .Half = 1 Then
                        mPossession.PlayFlag = "JumpBall"
                    End If
                Case 5                  'this is the start of an OT (5 minutes is the length of an OT!
                    ' An overtime period starts at 5:00, which is told apart from 5 minutes left
                    ' in regulation by Half above 2.
                    If .Seconds = 0 And .Half > 2 Then
                        mPossession.PlayFlag = "JumpBall"
                    End If
                Case Is < 1             'this is the end of the half
                    ' Negative clock values are clamped to zero before the end of the period is
                    ' handled.
                    If .Minutes <= 0 Then .Minutes = 0
                    If .Seconds <= 0 Then
                        .Seconds = 0
                        PlayGameSound("horn")
                        ' The game ends only from the second half on and only when not tied. A tie
                        ' sends play into another period.
                        If .Half >= 2 And Not (.ScoreAway = .ScoreHome) Then
                            .IsEndOfGame = True
                        End If
                        If Not .IsEndOfGame Then
                            If .Half = 1 Then
                                If ModGlobals.ShowHalf Then
                                    ' bAutoStop is True when this code turned PauseAtStops on, and
                                    ' False when PauseAtStops was already on.
                                    If ModGlobals.PauseAtStops Then
                                        bAutoStop = False
                                    Else
                                        bAutoStop = True
                                    End If
                                    ModGlobals.PauseAtStops = True
                                    sGamePBP = sGamePBP & "<br>That's the end of the half.<br><br><< The halftime report is coming up >>"
                                    g_webUI.html("#labpbp", "<div class='ui large black label'> Halftime Report Coming Up!</div>", False)
                                    'now start the timer for the halftime
                                    '------------------------------------
                                    HalftimeTimer.Enabled = True
                                Else
                                    sGamePBP = sGamePBP & "<br>That's the end of the half."
                                End If
                                g_webUI.html("#pbptxt", sGamePBP, False)
                            ElseIf .Half = 2 Then
                                sGamePBP = sGamePBP & "<br>That's the end of regulation."
                                g_webUI.html("#pbptxt", sGamePBP, False)
                            Else
                                sGamePBP = sGamePBP & "<br>That's the end of the overtime period."
                                g_webUI.html("#pbptxt", sGamePBP, False)
                            End If

                            ' NewH is handled after the period score is recorded, by calling
                            ' NewHalf.
                            mPossession.PlayFlag = "NewH"
                        Else
                            'end of the game
                            '---------------
                            sGamePBP = sGamePBP & "<br>That's the end of the game.<br>The final score is " & mTeam(0).SchoolName & " " & CStr(mWorking.ScoreHome) & " and " & mTeam(1).SchoolName & " " & CStr(mWorking.ScoreAway) & "<br><br>< Press the play button to continue to post-game wrap-up >"
                            g_webUI.html("#pbptxt", sGamePBP, False)
                            g_webUI.html("#labpbp", "<div class='ui large black label'> End Of Game - Press Play Button To Exit</div>", False)
                            g_webUI.executeJavaScript("vbUpdatePlay('Y')")
                            mPossession.PlayFlag = "EndGame"
                        End If
                        g_webUI.executeJavaScript("vbFixText()")
                    End If
            End Select

            'see what half it is so we can update the quarter score
            '------------------------------------------------------
            Period = 0
            If .Half = 1 Then
                If .Minutes >= 16 Then
                    Period = 1
                ElseIf .Minutes >= 12 Then
                    Period = 2
                ElseIf .Minutes >= 8 Then
                    Period = 3
                ElseIf .Minutes >= 4 Then
                    Period = 4
                Else
                    Period = 5
                End If
            ElseIf .Half = 2 Then
                If .Minutes >= 16 Then
                    Period = 6
                ElseIf .Minutes >= 12 Then
                    Period = 7
                ElseIf .Minutes >= 8 Then
                    Period = 8
                ElseIf .Minutes >= 4 Then
                    Period = 9
                Else
                    Period = 10
                End If
            End If

            If Period > 0 Then
                ' These are running totals, overwritten every possession, so each segment keeps
                ' the score from its last possession.
                .HomeScore(Period) = .ScoreHome
                .VisitorScore(Period) = .ScoreAway
            End If

            'check for the end of the half (or game)
            '---------------------------------------
            If mPossession.PlayFlag = "NewH" Then
                NewHalf()
                mPossession.PlayFlag = "ContinuePossession"
            Else
                If mPossession.PlayFlag = "EndGame" Then
                    EndGame()
                Else
                    'run the possession
                    ExecutePossession()
                End If
            End If
        End With
    End Sub


End Class
