' Runs the computer side of in-game coaching and moves the game state from one period to the next.
' CoachStrategy reads the working state in mWorking and acts for each team whose control flag
' (HomeControl or VisitorControl) is 0. It may have the coach yell at or work the referee, and may
' request a 30- or 60-second timeout through TimeOutFlag, TimeOutTeam and TimeOutLength. It also
' sets the late-game flags IntFoul, ShootThrees, TwoForOne and LastShot, and can reassign
' defensive matchups by swapping DefendedBy slots. Team index 0 is home and 1 is visitor
' throughout, and a player's DefendedBy is a slot from 1 to 5 in the opposing team's mInGame row.
' NewHalf stores the period score, resets the clock, fouls, timeouts and possession, clears the
' late-game flags, adjusts endurance and energy, then calls TimeOut and CheckForSubs.
Partial Public Class CSimEngine
    Private Sub CoachStrategy()
        Dim intTemp As Integer
        Dim intCoach As Integer
        Dim intCount As Integer
        Dim intDef As Integer
        Dim intCount2 As Integer

        ' A single draw chooses at most one kind of referee action per call: a draw of 1 leads to
        ' the yelling check, 2 or 3 to the milder working check, and any other value skips both.
        intTemp = RandomRange(1, 500)
        If intTemp = 1 Then
            For intCoach = 0 To 1
                ' Each coach gets its own draw, and only Temper 9 (draw of 1) or Temper 10 (draw
                ' of 1 or 2) can yell, so any other Temper never reaches YellRef.
                intTemp = RandomRange(1, 50)

                If (mCoach(intCoach).Temper = 9 And intTemp = 1) Or (mCoach(intCoach).Temper = 10 And intTemp <= 2) Then
                    ' A coach acts only while the team has fewer than 2 technicals (HomeTech or
                    ' VisitorTech) and its control flag is 0.
                    If intCoach = 0 And CInt(mWorking.HomeTech) < 2 And HomeControl = 0 Then
                        YellRef(0)
                    ElseIf intCoach = 1 And CInt(mWorking.VisitorTech) < 2 And VisitorControl = 0 Then
                        YellRef(1)
                    End If
                End If
            Next intCoach
        ElseIf intTemp <= 3 Then
            For intCoach = 0 To 1
                ' Temper is compared directly with a 1 to 15 draw, so a coach with Temper 6 works
                ' the referee on draws 1 through 6.
                intTemp = RandomRange(1, 15)

                If intTemp <= mCoach(intCoach).Temper Then
                    If intCoach = 0 And CInt(mWorking.HomeTech) < 2 And HomeControl = 0 Then
                        WorkRef(0)
                    ElseIf intCoach = 1 And CInt(mWorking.VisitorTech) < 2 And VisitorControl = 0 Then
                        WorkRef(1)
                    End If
                End If
            Next intCoach
        End If

        ' End-of-game timeout: it applies in the second half or any later period with Minutes at
        ' 0. The team must have the ball, trail by 1 to 9, have no foul on the play, hold a
        ' timeout of either length, have BallPosition 0, have no play called, and have OffenseSet
        ' of 10 or less.
        If mWorking.Half >= 2 Then
            If mWorking.Minutes = 0 Then
                If HomeControl = 0 And mWorking.Possession = 0 _
                And Not mWorking.FoulOnPlay _
                And (mWorking.ScoreAway - mWorking.ScoreHome > 0 And mWorking.ScoreAway - mWorking.ScoreHome <= 9) _
                And (mWorking.Home30sTimeOuts > 0 Or mWorking.HomeFullTimeOuts > 0) _
                And mWorking.BallPosition = 0 _
                And mTeam(mWorking.Possession).PlayCalled = 0 _
                And mPossession.OffenseSet <= 10 Then

                    TimeOutFlag = True
                    TimeOutTeam = 0
                    ' A 60-second timeout is used whenever one remains, and the 30-second one is
                    ' the fallback.
                    If mWorking.HomeFullTimeOuts > 0 Then
                        TimeOutLength = 60
                    Else
                        TimeOutLength = 30
                    End If
                End If

                If VisitorControl = 0 And mWorking.Possession = 1 _
                And Not mWorking.FoulOnPlay _
                And (mWorking.ScoreHome - mWorking.ScoreAway > 0 And mWorking.ScoreHome - mWorking.ScoreAway <= 9) _
                And (mWorking.Away30sTimeOuts > 0 Or mWorking.AwayFullTimeOuts > 0) _
                And mWorking.BallPosition = 0 _
                And mTeam(mWorking.Possession).PlayCalled = 0 _
                And mPossession.OffenseSet <= 10 Then

                    TimeOutFlag = True
                    TimeOutTeam = 1
                    If mWorking.AwayFullTimeOuts > 0 Then
                        TimeOutLength = 60
                    Else
                        TimeOutLength = 30
                    End If
                End If
            End If
        End If

        ' Momentum timeouts are considered only if no timeout is flagged yet. This method never
        ' sets TimeOutFlag back to False, so a flag that was already raised before the call also
        ' blocks them.
        If TimeOutFlag = False Then
            ' Home needs the ball, no foul on the play, and intHTimeSinceTO of at least 240.
            ' Negative Momentum counts against home.
            If HomeControl = 0 And mWorking.Possession = 0 And Not mWorking.FoulOnPlay _
            And intHTimeSinceTO >= 240 Then

                ' Outside a media timeout, home answers Momentum of -6 with a 30-second timeout,
                ' or -8 with a 60-second one. A full timeout requires more than one left, so the
                ' last one is always kept. During a media timeout the thresholds become -8 and
                ' -10.
                If mWorking.MediaTimeOut = False Then
                    If mWorking.Momentum <= -6 Then
                        If mWorking.Home30sTimeOuts > 0 Then
                            TimeOutFlag = True
                            TimeOutTeam = 0
                            TimeOutLength = 30
                        ElseIf mWorking.HomeFullTimeOuts > 1 And mWorking.Momentum <= -8 Then
                            TimeOutFlag = True
                            TimeOutTeam = 0
                            TimeOutLength = 60
                        End If
                    End If
                Else
                    If mWorking.Momentum <= -8 Then
                        If mWorking.Home30sTimeOuts > 0 Then
                            TimeOutFlag = True
                            TimeOutTeam = 0
                            TimeOutLength = 30
                        ElseIf mWorking.HomeFullTimeOuts > 1 And mWorking.Momentum <= -10 Then
                            TimeOutFlag = True
                            TimeOutTeam = 0
                            TimeOutLength = 60
                        End If
                    End If
                End If
            End If
            ' Visitor mirror with positive Momentum: thresholds are 6 and 10 outside a media
            ' timeout and 8 for both lengths during one, again keeping at least one full timeout.
            If VisitorControl = 0 And mWorking.Possession = 1 And Not mWorking.FoulOnPlay _
            And intVTimeSinceTO >= 240 Then

                If mWorking.MediaTimeOut = False Then
                    If mWorking.Momentum >= 6 Then
                        If mWorking.Away30sTimeOuts > 0 Then
                            TimeOutFlag = True
                            TimeOutTeam = 1
                            TimeOutLength = 30
                        ElseIf mWorking.AwayFullTimeOuts > 1 And mWorking.Momentum >= 10 Then
                            TimeOutFlag = True
                            TimeOutTeam = 1
                            TimeOutLength = 60
                        End If
                    End If
                Else
                    If mWorking.Momentum >= 8 Then
                        If mWorking.Away30sTimeOuts > 0 Then
                            TimeOutFlag = True
                            TimeOutTeam = 1
                            TimeOutLength = 30
                        ElseIf mWorking.AwayFullTimeOuts > 1 And mWorking.Momentum >= 8 Then
                            TimeOutFlag = True
                            TimeOutTeam = 1
                            TimeOutLength = 60
                        End If
                    End If
                End If
            End If

        End If

        'Set Fouling To Get Players Out
        mTeam(0).IntFoul = 0
        mTeam(1).IntFoul = 0
        ' Both IntFoul flags were zeroed just above, so a team whose control flag is not 0 always
        ' ends with 0, and a flag from the previous call never lingers.
        If mWorking.Half >= 2 Then
            ' Trailing margins widen with time left. Under 0:31 a team fouls when down 1 to 6,
            ' from 0:31 to 0:59 when down 4 to 9, and from 1:00 to 1:30 when down 7 to 12;
            ' otherwise it does not foul. For example, down 8 at 0:45 gives 8 > 3 and 8 < 10, so
            ' IntFoul is 1.
            If mWorking.Minutes = 0 Then
                If mWorking.Seconds <= 30 Then
                    If HomeControl = 0 Then
                        If mWorking.ScoreAway - mWorking.ScoreHome > 0 And mWorking.ScoreAway - mWorking.ScoreHome <= 6 Then
                            mTeam(0).IntFoul = 1
                        Else
                            mTeam(0).IntFoul = 0
                        End If

                    End If

                    If VisitorControl = 0 Then
                        If mWorking.ScoreHome - mWorking.ScoreAway > 0 And mWorking.ScoreHome - mWorking.ScoreAway <= 6 Then
                            mTeam(1).IntFoul = 1
                        Else
                            mTeam(1).IntFoul = 0
                        End If

                    End If
                Else
                    If HomeControl = 0 Then

                        If mWorking.ScoreAway - mWorking.ScoreHome > 3 And mWorking.ScoreAway - mWorking.ScoreHome < 10 Then
                            mTeam(0).IntFoul = 1
                        Else
                            mTeam(0).IntFoul = 0
                        End If

                    End If

                    If VisitorControl = 0 Then
                        If mWorking.ScoreHome - mWorking.ScoreAway > 3 And mWorking.ScoreHome - mWorking.ScoreAway < 10 Then
                            mTeam(1).IntFoul = 1
                        Else
                            mTeam(1).IntFoul = 0
                        End If

                    End If

                End If
            ElseIf mWorking.Minutes = 1 Then
                If mWorking.Seconds <= 30 Then
                    If HomeControl = 0 Then
                        If mWorking.ScoreAway - mWorking.ScoreHome > 6 And mWorking.ScoreAway - mWorking.ScoreHome <= 12 Then
                            mTeam(0).IntFoul = 1
                        Else
                            mTeam(0).IntFoul = 0
                        End If

                    End If

                    If VisitorControl = 0 Then
                        If mWorking.ScoreHome - mWorking.ScoreAway > 6 And mWorking.ScoreHome - mWorking.ScoreAway <= 12 Then
                            mTeam(1).IntFoul = 1
                        Else
                            mTeam(1).IntFoul = 0
                        End If

                    End If
                End If
            End If
        End If

        'Set 3 Point Shot Rebound Priority
        mTeam(0).ShootThrees = 0
        mTeam(1).ShootThrees = 0

        ' Thresholds for ShootThrees: down 3 or more inside 0:50, down 8 or more from 1:00 to
        ' 1:35, and down 15 or more at any other time under 4:00 of the second half itself. For
        ' example, at 0:55 neither of the first two branches matches, so a team down 10 keeps 0.
        If mWorking.Half >= 2 Then
            If mWorking.Minutes = 0 And mWorking.Seconds <= 50 Then
                ' ScoreAway - ScoreHome <= -3 means the visitor trails by at least 3, and the home
                ' test below is its mirror.
                If mWorking.ScoreAway - mWorking.ScoreHome <= -3 And VisitorControl = 0 Then
                    mTeam(1).ShootThrees = 1
                ElseIf mWorking.ScoreAway - mWorking.ScoreHome > -3 And VisitorControl = 0 Then
                    mTeam(1).ShootThrees = 0
                End If

                If mWorking.ScoreHome - mWorking.ScoreAway <= -3 And HomeControl = 0 Then
                    mTeam(0).ShootThrees = 1
                ElseIf mWorking.ScoreHome - mWorking.ScoreAway > -3 And HomeControl = 0 Then
                    mTeam(0).ShootThrees = 0
                End If
            ElseIf mWorking.Minutes = 1 And mWorking.Seconds <= 35 Then
                If mWorking.ScoreAway - mWorking.ScoreHome <= -8 And VisitorControl = 0 Then
                    mTeam(1).ShootThrees = 1
                ElseIf mWorking.ScoreAway - mWorking.ScoreHome > -8 And VisitorControl = 0 Then
                    mTeam(1).ShootThrees = 0
                End If

                If mWorking.ScoreHome - mWorking.ScoreAway <= -8 And HomeControl = 0 Then
                    mTeam(0).ShootThrees = 1
                ElseIf mWorking.ScoreHome - mWorking.ScoreAway > -8 And HomeControl = 0 Then
                    mTeam(0).ShootThrees = 0
                End If
            ElseIf mWorking.Half = 2 And mWorking.Minutes <= 3 Then
                If mWorking.ScoreAway - mWorking.ScoreHome <= -15 And VisitorControl = 0 Then
                    mTeam(1).ShootThrees = 1
                ElseIf mWorking.ScoreAway - mWorking.ScoreHome > -15 And VisitorControl = 0 Then
                    mTeam(1).ShootThrees = 0
                End If

                If mWorking.ScoreHome - mWorking.ScoreAway <= -15 And HomeControl = 0 Then
                    mTeam(0).ShootThrees = 1
                ElseIf mWorking.ScoreHome - mWorking.ScoreAway > -15 And HomeControl = 0 Then
                    mTeam(0).ShootThrees = 0
                End If
            End If
        End If

        ' TwoForOne has no half check, so it also applies in the last 41 to 59 seconds of the
        ' first half, for a team trailing by 4 or more.
        mTeam(0).TwoForOne = 0
        mTeam(1).TwoForOne = 0

        If mWorking.Minutes = 0 And mWorking.Seconds > 40 Then
            If mWorking.ScoreAway - mWorking.ScoreHome < -3 And VisitorControl = 0 Then
                mTeam(1).TwoForOne = 1
            ElseIf VisitorControl = 0 Then
                mTeam(1).TwoForOne = 0
            End If

            If mWorking.ScoreHome - mWorking.ScoreAway < -3 And HomeControl = 0 Then
                mTeam(0).TwoForOne = 1
            ElseIf HomeControl = 0 Then
                mTeam(0).TwoForOne = 0
            End If
        End If

        'set last shot
        mTeam(0).LastShot = 0
        mTeam(1).LastShot = 0

        ' LastShot marks a leading team. It applies to any lead inside 0:37 of any period, and to
        ' a lead of 10 or more from 0:37 to 1:59 of the second half or later.
        If mWorking.Minutes = 0 And mWorking.Seconds <= 36 Then
            If mWorking.ScoreAway - mWorking.ScoreHome > 0 And VisitorControl = 0 Then
                mTeam(1).LastShot = 1
            ElseIf VisitorControl = 0 Then
                mTeam(1).LastShot = 0
            End If

            If mWorking.ScoreHome - mWorking.ScoreAway > 0 And HomeControl = 0 Then
                mTeam(0).LastShot = 1
            ElseIf HomeControl = 0 Then
                mTeam(0).LastShot = 0
            End If
        ElseIf mWorking.Minutes <= 1 And mWorking.Half >= 2 Then
            If mWorking.ScoreAway - mWorking.ScoreHome > 9 And VisitorControl = 0 Then
                mTeam(1).LastShot = 1
            ElseIf VisitorControl = 0 Then
                mTeam(1).LastShot = 0
            End If

            If mWorking.ScoreHome - mWorking.ScoreAway > 9 And HomeControl = 0 Then
                mTeam(0).LastShot = 1
            ElseIf HomeControl = 0 Then
                mTeam(0).LastShot = 0
            End If

        End If

        Dim chk As Integer

        ' For each visitor slot, a scorer rated 50 or more is doubled when chk is 20 or less,
        ' tightening to 10 or less once mInGameStats(0, intCount).Fouls is exactly 4. With more
        ' than 4 fouls, or a lower rating, Doubled becomes 0.
        If HomeControl = 0 Then
            For intCount = 1 To 5
                If mInGame(1, intCount).Rating_Scoring >= 50 Then

                    chk = RandomRange(1, 100)

                    If chk <= 20 And mInGameStats(0, intCount).Fouls < 4 Then
                        mInGame(1, intCount).Doubled = 1
                    ElseIf chk <= 10 And mInGameStats(0, intCount).Fouls = 4 Then
                        mInGame(1, intCount).Doubled = 1
                    Else
                        mInGame(1, intCount).Doubled = 0
                    End If
                Else
                    mInGame(1, intCount).Doubled = 0
                End If
            Next
        End If

        ' Visitor mirror: home scorers are doubled using the foul counts in mInGameStats(1,
        ' intCount).
        If VisitorControl = 0 Then
            For intCount = 1 To 5
                If mInGame(0, intCount).Rating_Scoring >= 50 Then

                    chk = RandomRange(1, 100)

                    If chk <= 20 And mInGameStats(1, intCount).Fouls < 4 Then
                        mInGame(0, intCount).Doubled = 1
                    ElseIf chk <= 10 And mInGameStats(1, intCount).Fouls = 4 Then
                        mInGame(0, intCount).Doubled = 1
                    Else
                        mInGame(0, intCount).Doubled = 0
                    End If
                Else
                    mInGame(0, intCount).Doubled = 0
                End If
            Next
        End If

        ' Matchup swap for a visitor scorer rated 50 or more whose home defender is below 85
        ' defence. A home stopper (Rating_Defender 85 or more, Rating_Scoring under 70) takes over
        ' if the visitor it currently guards scores under 70. The two DefendedBy values are
        ' exchanged, so the set of assigned defenders is unchanged.
        If HomeControl = 0 Then

            For intCount = 1 To 5
                If mInGame(1, intCount).Rating_Scoring >= 50 And mInGame(0, mInGame(1, intCount).DefendedBy).Rating_Defender < 85 Then

                    Dim boolSwitch As Boolean
                    boolSwitch = False

                    For intCount2 = 1 To 5

                        If mInGame(0, intCount2).Rating_Defender >= 85 And mInGame(0, intCount2).Rating_Scoring < 70 Then
                            For intDef = 1 To 5
                                ' Size check: the current defender's height minus the stopper's
                                ' must be at least -2, and the weight difference at most 20. A 78
                                ' against 80 pair passes (-2), but 78 against 81 fails (-3). A
                                ' heavier stopper always passes the weight test, and a lighter one
                                ' passes if it is no more than 20 lighter.
                                If mInGame(1, intDef).DefendedBy = intCount2 _
                                And mInGame(1, intDef).Rating_Scoring < 70 And mInGame(0, mInGame(1, intCount).DefendedBy).Height - mInGame(0, mInGame(1, intDef).DefendedBy).Height >= -2 And mInGame(0, mInGame(1, intCount).DefendedBy).Weight - mInGame(0, mInGame(1, intDef).DefendedBy).Weight <= 20 Then
                                    intTemp = mInGame(1, intCount).DefendedBy
                                    mInGame(1, intCount).DefendedBy = mInGame(1, intDef).DefendedBy
                                    mInGame(1, intDef).DefendedBy = intTemp
                                    ' Setting the counters to 5 ends both For loops after this
                                    ' pass, so each scorer gets at most one swap per call.
                                    ' boolSwitch is reset for each scorer because a Dim inside a
                                    ' loop keeps its value between iterations.
                                    intDef = 5
                                    boolSwitch = True
                                End If
                            Next
                        End If

                        If boolSwitch Then
                            intCount2 = 5
                        End If

                    Next

                End If
            Next

        End If

        If VisitorControl = 0 Then

            For intCount = 1 To 5
                ' Visitor mirror of the stopper swap, exchanging DefendedBy values in row 0 with
                ' the same thresholds.
                If mInGame(0, intCount).Rating_Scoring >= 50 And mInGame(1, mInGame(0, intCount).DefendedBy).Rating_Defender < 85 Then

                    Dim boolSwitch As Boolean
                    boolSwitch = False

                    For intCount2 = 1 To 5

                        If mInGame(1, intCount2).Rating_Defender >= 85 And mInGame(1, intCount2).Rating_Scoring < 70 Then
                            For intDef = 1 To 5
                                If mInGame(0, intDef).DefendedBy = intCount2 _
                                And mInGame(0, intDef).Rating_Scoring < 70 And mInGame(1, mInGame(0, intCount).DefendedBy).Height - mInGame(1, mInGame(0, intDef).DefendedBy).Height >= -2 And mInGame(1, mInGame(0, intCount).DefendedBy).Weight - mInGame(1, mInGame(0, intDef).DefendedBy).Weight <= 20 Then
                                    intTemp = mInGame(0, intCount).DefendedBy
                                    mInGame(0, intCount).DefendedBy = mInGame(0, intDef).DefendedBy
                                    mInGame(0, intDef).DefendedBy = intTemp
                                    intDef = 5
                                    boolSwitch = True
                                End If
                            Next

                        End If

                        If boolSwitch Then
                            intCount2 = 5
                        End If

                    Next

                End If
            Next
        End If


        ' Foul-trouble swap: it applies when a visitor scorer (50 or more) is guarded by a home
        ' player with PlayerList Credits of at least 1600. That defender must also have 2 or more
        ' fouls in the first half, or exactly 4 fouls in the second half with 5 or more minutes
        ' left. And binds tighter than Or, so each half test pairs with its own foul count.
        If HomeControl = 0 Then

            For intCount = 1 To 5
                If mInGame(1, intCount).Rating_Scoring >= 50 And _
                    PlayerList.Item(mInGame(0, mInGame(1, intCount).DefendedBy).PlayerID).Credits >= 1600 And _
                    (mInGameStats(0, mInGame(1, intCount).DefendedBy).Fouls >= 2 And mWorking.Half = 1 Or mInGameStats(0, mInGame(1, intCount).DefendedBy).Fouls = 4 And mWorking.Half = 2 And mWorking.Minutes >= 5) Then

                    Dim boolSwitch As Boolean
                    boolSwitch = False

                    For intCount2 = 1 To 5

                        If mInGame(0, intCount2).Rating_Defender >= 65 Then
                            For intDef = 1 To 5
                                ' The replacement needs only Rating_Defender 65 or more, and must
                                ' currently guard a visitor who scores less than the one being
                                ' protected, under the same size limits as the stopper swap.
                                If mInGame(1, intDef).DefendedBy = intCount2 _
                                And mInGame(1, intDef).Rating_Scoring < mInGame(1, intCount).Rating_Scoring And mInGame(0, mInGame(1, intCount).DefendedBy).Height - mInGame(0, mInGame(1, intDef).DefendedBy).Height >= -2 And mInGame(0, mInGame(1, intCount).DefendedBy).Weight - mInGame(0, mInGame(1, intDef).DefendedBy).Weight <= 20 Then
                                    intTemp = mInGame(1, intCount).DefendedBy
                                    mInGame(1, intCount).DefendedBy = mInGame(1, intDef).DefendedBy
                                    mInGame(1, intDef).DefendedBy = intTemp
                                    intDef = 5
                                    boolSwitch = True
                                End If
                            Next
                        End If

                        If boolSwitch Then
                            intCount2 = 5
                        End If

                    Next

                End If
            Next

        End If

        ' Visitor mirror of the foul-trouble swap, reading mInGameStats(1, ...) for the defender's
        ' fouls.
        If VisitorControl = 0 Then

            For intCount = 1 To 5
                If mInGame(0, intCount).Rating_Scoring >= 50 And _
                    PlayerList.Item(mInGame(1, mInGame(0, intCount).DefendedBy).PlayerID).Credits >= 1600 And _
                    (mInGameStats(1, mInGame(0, intCount).DefendedBy).Fouls >= 2 And mWorking.Half = 1 Or mInGameStats(1, mInGame(0, intCount).DefendedBy).Fouls = 4 And mWorking.Half = 2 And mWorking.Minutes >= 5) Then

                    Dim boolSwitch As Boolean
                    boolSwitch = False

                    For intCount2 = 1 To 5

                        If mInGame(1, intCount2).Rating_Defender >= 65 Then
                            For intDef = 1 To 5
                                If mInGame(0, intDef).DefendedBy = intCount2 _
                                And mInGame(0, intDef).Rating_Scoring < mInGame(0, intCount).Rating_Scoring And mInGame(1, mInGame(0, intCount).DefendedBy).Height - mInGame(1, mInGame(0, intDef).DefendedBy).Height >= -2 And mInGame(1, mInGame(0, intCount).DefendedBy).Weight - mInGame(1, mInGame(0, intDef).DefendedBy).Weight <= 20 Then
                                    intTemp = mInGame(0, intCount).DefendedBy
                                    mInGame(0, intCount).DefendedBy = mInGame(0, intDef).DefendedBy
                                    mInGame(0, intDef).DefendedBy = intTemp
                                    intDef = 5
                                    boolSwitch = True
                                End If
                            Next
                        End If

                        If boolSwitch Then
                            intCount2 = 5
                        End If

                    Next

                End If
            Next
        End If


    End Sub
    ''' <summary>
    ''' On entry mWorking.Half still names the period just finished, so the score and momentum steps
    ''' use the old value. Half is incremented partway through.
    ''' </summary>
    Private Sub NewHalf()
        Dim intCount As Integer

        'Store Final Score For Each Half
        UpdateLineupStats()
        ' Scores are stored by period end. Halves 1 and 2 go to indexes 5 and 10, and overtime
        ' periods 3 to 7 go to Half + 8 (11 to 15). Any later period also writes index 15,
        ' overwriting it.
        Select Case mWorking.Half
            Case Is <= 2
                mWorking.HomeScore(mWorking.Half * 5) = mWorking.ScoreHome
                mWorking.VisitorScore(mWorking.Half * 5) = mWorking.ScoreAway

                'check momentum
                If mWorking.Momentum > 2 Then
                    ' Momentum is clamped to -2..2 only after a regulation half, so a run carries
                    ' at most that much into the next period. Overtime periods keep the value they
                    ' have.
                    mWorking.Momentum = 2
                ElseIf mWorking.Momentum < -2 Then
                    mWorking.Momentum = -2
                End If

            Case Is <= 7
                mWorking.HomeScore(mWorking.Half - 2 + 10) = mWorking.ScoreHome
                mWorking.VisitorScore(mWorking.Half - 2 + 10) = mWorking.ScoreAway

            Case Else
                mWorking.HomeScore(15) = mWorking.ScoreHome
                mWorking.VisitorScore(15) = mWorking.ScoreAway

        End Select

        ' The next period starts from a dead ball, with no inbound, no timeout in progress and
        ' neither team in the bonus.
        mWorking.IsDeadball = True
        mWorking.IsInbounds = False
        mWorking.IsTimeout = False
        mWorking.BallPosition = 1
        mWorking.BonusHome = False
        mWorking.BonusAway = False

        ' Team fouls reset only when entering the first or second half, so second-half fouls carry
        ' into overtime.
        mWorking.Half = mWorking.Half + 1
        If mWorking.Half <= 2 Then
            mWorking.TeamFoulsHome = 0
            mWorking.TeamFoulsAway = 0
        End If
        mWorking.ShotClock = 30

        If mWorking.Half <= 2 Then
            mWorking.Minutes = 20
            mWorking.Seconds = 00
            mWorking.HSeconds = 1200

            ' Entering the second half, each team keeps at most two 30-second timeouts, and each
            ' overtime period adds one to whatever remains.
            If mWorking.Half = 2 Then
                If mWorking.Home30sTimeOuts > 2 Then
                    mWorking.Home30sTimeOuts = 2
                End If

                If mWorking.Away30sTimeOuts > 2 Then
                    mWorking.Away30sTimeOuts = 2
                End If
            End If
        Else
            mWorking.Minutes = 5
            mWorking.Seconds = 00
            mWorking.HSeconds = 5 * 60
            mWorking.Home30sTimeOuts = mWorking.Home30sTimeOuts + 1
            mWorking.Away30sTimeOuts = mWorking.Away30sTimeOuts + 1
        End If

        ' The team on PossessionArrow gets the ball, then the arrow flips, and Defenders takes the
        ' new arrow value, which is the team without the ball. For example, arrow 0 gives
        ' Possession 0, arrow 1 and Defenders 1.
        mWorking.Possession = mWorking.PossessionArrow
        If mWorking.PossessionArrow = 0 Then
            mWorking.PossessionArrow = 1
            mWorking.Defenders = 1
        Else
            mWorking.PossessionArrow = 0
            mWorking.Defenders = 0
        End If

        'Clear Those Variables
        For intCount = 0 To 1
            ' The late-game flags are cleared for both teams regardless of control, so nothing
            ' from the previous period's final seconds carries over.
            mTeam(intCount).TwoForOne = 0
            mTeam(intCount).ShootThrees = 0
            mTeam(intCount).LastShot = 0
            mTeam(intCount).TwoForOne = 0
        Next intCount

        'reset endurance
        For intCount = 0 To 1
            For TeamNum = 1 To mTeam(intCount).NumPlayers
                ' The threshold is 15 minutes times the number of completed periods before the new
                ' one: 15 entering the second half and 30 entering the first overtime. Int
                ' truncates, so 899 seconds counts as 14 minutes. Only the mPlayers copy of
                ' Rating_Endurance is lowered.
                If Int(mStats(intCount, TeamNum).SecondsPlayed / 60) >= 15 * (mWorking.Half - 1) Then
                    mPlayers(intCount, TeamNum).Rating_Endurance -= 1
                End If
            Next TeamNum
        Next intCount
        'full time out
        TimeOutTeam = -1
        TimeOut()

        'restore health from injuries
        If mWorking.Half = 2 Then
            ' Only at halftime, uninjured players return to 100 energy and injured ones to their
            ' Rating_MaxHealth. Both the roster array mPlayers and the five on-court slots in
            ' mInGame are updated, since each holds its own Rating_CurrentEnergy.
            For RosterNum = 0 To 1
                For TeamNum = 1 To mTeam(RosterNum).NumPlayers
                    If mPlayers(RosterNum, TeamNum).InjuryID = 0 Then
                        mPlayers(RosterNum, TeamNum).Rating_CurrentEnergy = 100
                    Else
                        mPlayers(RosterNum, TeamNum).Rating_CurrentEnergy = mPlayers(RosterNum, TeamNum).Rating_MaxHealth
                    End If

                Next TeamNum
            Next RosterNum


            For RosterNum = 0 To 1
                For TeamNum = 1 To 5
                    If mInGame(RosterNum, TeamNum).InjuryID = 0 Then
                        mInGame(RosterNum, TeamNum).Rating_CurrentEnergy = 100
                    Else
                        mInGame(RosterNum, TeamNum).Rating_CurrentEnergy = mInGame(RosterNum, TeamNum).Rating_MaxHealth
                    End If

                Next TeamNum
            Next RosterNum
        End If

        ' Substitutions are checked last, after the energy and endurance changes above.
        CheckForSubs()
    End Sub
End Class
