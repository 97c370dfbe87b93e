' Runs the computer-side coaching logic for the 2D game screen and the changeover between halves
' and overtime periods. CoachStrategy is a single pass over the shared game state in mWorking,
' mTeam and mInGame. It may start a sideline protest or a timeout. It resets and then sets the
' late-game tactic flags and picks which players are double-teamed. It also reassigns defensive
' matchups, changing only teams whose HomeControl or VisitorControl value is 0. NewHalf records
' the period's score and resets the clock, possession and fouls. It then ages endurance, runs the
' break through TimeOut and CheckForSubs, and restores energy at the start of the second half.
Imports System.Math

Partial Public Class gamescreen2d
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    Private Sub CoachStrategy()
        Dim intChange As Integer
        Dim mRoll As Integer
        Dim intWork As Integer
        Dim mI As Integer
        Dim mJ As Integer
        Dim intWork2 As Integer

        ' Roll 1 to 500 to pick a protest: 1 gives a 1-in-500 chance of a yell and 2 or 3 gives a
        ' 2-in-500 chance of working the referee. Each team is then tested separately, and a team
        ' qualifies only while its Tech count is below 2 and its control value is 0.
        intChange = RandomRange(1, 500)

        If intChange = 1 Then
            For intWork2 = 0 To 1
                ' A yell needs a further roll of 1 in 50, and only for the hottest coaches: Temper
                ' 9 passes on roll 1 only, Temper 10 on rolls 1 and 2, and any lower Temper never
                ' yells.
                mRoll = RandomRange(1, 50)
                If (mCoach(intWork2).Temper = 9 And mRoll = 1) Or (mCoach(intWork2).Temper = 10 And mRoll <= 2) Then
                    If intWork2 = 0 And mWorking.HomeTech < 2 And HomeControl = 0 Then
                        YellRef(0)
                    ElseIf intWork2 = 1 And mWorking.VisitorTech < 2 And VisitorControl = 0 Then
                        YellRef(1)
                    End If
                End If
            Next
        ElseIf intChange <= 3 Then
            For intWork2 = 0 To 1
                ' Roll 1 to 15 against Temper, so a coach with Temper 6 works the referee on 6 of
                ' 15 rolls. A Temper of 15 or more always passes.
                mRoll = RandomRange(1, 15)
                If mRoll <= mCoach(intWork2).Temper Then
                    If intWork2 = 0 And mWorking.HomeTech < 2 And HomeControl = 0 Then
                        WorkRef(0)
                    ElseIf intWork2 = 1 And mWorking.VisitorTech < 2 And VisitorControl = 0 Then
                        WorkRef(1)
                    End If
                End If
            Next

        End If

        ' In the final minute of the second half or any overtime, a trailing computer team with
        ' the ball uses a timeout. It must trail by 1 to 9 points, with no foul pending,
        ' BallPosition 0, no play called and OffenseSet at most 10. A full timeout (60) is
        ' preferred over a 30-second one. Only the team named by Possession can qualify, so at
        ' most one of the two blocks fires.
        If mWorking.Half >= 2 Then
            If mWorking.Minutes = 0 Then
                If HomeControl = 0 And mWorking.Possession = 0 And mWorking.FoulOnPlay = False _
                  And (mWorking.ScoreAway - mWorking.ScoreHome > 0 And mWorking.ScoreAway - mWorking.ScoreHome <= 9) _
                  And (mWorking.Home30sTimeOuts > 0 Or mWorking.HomeFullTimeOuts > 0) And mWorking.BallPosition = 0 _
                  And mTeam(mWorking.Possession).PlayCalled = 0 And mPossession.OffenseSet <= 10 Then
                    TimeOutFlag = True
                    TimeOutTeam = 0
                    If mWorking.HomeFullTimeOuts > 0 Then
                        TimeOutLength = 60
                    Else
                        TimeOutLength = 30
                    End If
                End If
                If VisitorControl = 0 And mWorking.Possession = 1 And mWorking.FoulOnPlay = False _
                 And (mWorking.ScoreHome - mWorking.ScoreAway > 0 And mWorking.ScoreHome - mWorking.ScoreAway <= 9) _
                 And (mWorking.Away30sTimeOuts > 0 Or mWorking.AwayFullTimeOuts > 0) And mWorking.BallPosition = 0 _
                  And mTeam(mWorking.Possession).PlayCalled = 0 And mPossession.OffenseSet <= 10 Then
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

        ' Momentum timeouts are tried only if the late-game block above did not already set one.
        ' Negative Momentum triggers home timeouts and positive Momentum triggers visitor
        ' timeouts. The team must also have the ball and at least 240 in its
        ' time-since-last-timeout counter.
        If TimeOutFlag = False Then

            If HomeControl = 0 And mWorking.Possession = 0 And mWorking.FoulOnPlay = False And intHTimeSinceTO >= 240 Then
                ' Outside a media timeout the home trigger is Momentum -6 or lower. A 30-second
                ' timeout is used if one is left. Otherwise a full timeout is used only when more
                ' than one remains and Momentum has reached -8. During a media timeout the
                ' thresholds deepen to -8 and -10.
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

            If VisitorControl = 0 And mWorking.Possession = 1 And mWorking.FoulOnPlay = False And intVTimeSinceTO >= 240 Then
                ' Visitor thresholds outside a media timeout are +6 for a 30-second timeout and
                ' +10 for a full one. During a media timeout both thresholds are +8, so a full
                ' timeout follows as soon as no 30-second timeouts remain.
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

        ' Each tactic flag (IntFoul, ShootThrees, TwoForOne, LastShot) is cleared every pass for
        ' computer teams and then set again from the current score and clock. A flag therefore
        ' lasts only while its window applies, and human-controlled teams keep whatever they set.
        If HomeControl = 0 Then mTeam(0).IntFoul = 0
        If VisitorControl = 0 Then mTeam(1).IntFoul = 0

        ' Intentional-foul windows widen with time left. With 0:30 or less, trail by 1 to 6. From
        ' 0:31 to 0:59, trail by 4 to 9. From 1:00 to 1:30, trail by 7 to 12. For example, home
        ' trailing 70-76 at 0:25 gives a difference of 6, so mTeam(0).IntFoul becomes 1.
        If mWorking.Half >= 2 Then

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

        If HomeControl = 0 Then mTeam(0).ShootThrees = 0
        If VisitorControl = 0 Then mTeam(1).ShootThrees = 0

        ' ShootThrees is set to -1 for a team that is behind by a margin that shrinks as time runs
        ' out. Inside 0:50 the margin is 3 points, from 1:00 to 1:35 it is 8, and otherwise within
        ' the last 3:59 of the second half it is 15. The branch order matters: 0:51 to 0:59 and
        ' 1:36 to 1:59 of the second half fall through to the 15-point rule.
        If mWorking.Half >= 2 Then

            ' The difference is taken from the team's own side, so -3 means that team is down by 3
            ' or more. For example, Away 60 and Home 64 gives -4, and mTeam(1).ShootThrees becomes
            ' -1.
            If mWorking.Minutes = 0 And mWorking.Seconds <= 50 Then
                If mWorking.ScoreAway - mWorking.ScoreHome <= -3 And VisitorControl = 0 Then
                    mTeam(1).ShootThrees = -1
                ElseIf mWorking.ScoreAway - mWorking.ScoreHome > -3 And VisitorControl = 0 Then
                    mTeam(1).ShootThrees = 0
                End If
                If mWorking.ScoreHome - mWorking.ScoreAway <= -3 And HomeControl = 0 Then
                    mTeam(0).ShootThrees = -1
                ElseIf mWorking.ScoreHome - mWorking.ScoreAway > -3 And HomeControl = 0 Then
                    mTeam(0).ShootThrees = 0
                End If
            ElseIf mWorking.Minutes = 1 And mWorking.Seconds <= 35 Then
                If mWorking.ScoreAway - mWorking.ScoreHome <= -8 And VisitorControl = 0 Then
                    mTeam(1).ShootThrees = -1
                ElseIf mWorking.ScoreAway - mWorking.ScoreHome > -8 And VisitorControl = 0 Then
                    mTeam(1).ShootThrees = 0
                End If
                If mWorking.ScoreHome - mWorking.ScoreAway <= -8 And HomeControl = 0 Then
                    mTeam(0).ShootThrees = -1
                ElseIf mWorking.ScoreHome - mWorking.ScoreAway > -8 And HomeControl = 0 Then
                    mTeam(0).ShootThrees = 0
                End If
            ElseIf mWorking.Half = 2 And mWorking.Minutes <= 3 Then
                If mWorking.ScoreAway - mWorking.ScoreHome <= -15 And VisitorControl = 0 Then
                    mTeam(1).ShootThrees = -1
                ElseIf mWorking.ScoreAway - mWorking.ScoreHome > -15 And VisitorControl = 0 Then
                    mTeam(1).ShootThrees = 0
                End If
                If mWorking.ScoreHome - mWorking.ScoreAway <= -15 And HomeControl = 0 Then
                    mTeam(0).ShootThrees = -1
                ElseIf mWorking.ScoreHome - mWorking.ScoreAway > -15 And HomeControl = 0 Then
                    mTeam(0).ShootThrees = 0
                End If
            End If

        End If

        If HomeControl = 0 Then mTeam(0).TwoForOne = 0
        If VisitorControl = 0 Then mTeam(1).TwoForOne = 0
        ' TwoForOne is not limited by half, so it also applies at the end of the first half. It is
        ' -1 for a team behind by more than 3 with 41 to 59 seconds left.
        If mWorking.Minutes = 0 And mWorking.Seconds > 40 Then
            If mWorking.ScoreAway - mWorking.ScoreHome < -3 And VisitorControl = 0 Then
                mTeam(1).TwoForOne = -1
            ElseIf VisitorControl = 0 Then
                mTeam(1).TwoForOne = 0
            End If
            If mWorking.ScoreHome - mWorking.ScoreAway < -3 And HomeControl = 0 Then
                mTeam(0).TwoForOne = -1
            ElseIf HomeControl = 0 Then
                mTeam(0).TwoForOne = 0
            End If
        End If

        If HomeControl = 0 Then mTeam(0).LastShot = 0
        If VisitorControl = 0 Then mTeam(1).LastShot = 0
        ' LastShot is -1 for any team leading with 0:36 or less in any half. From 0:37 to 1:59 of
        ' the second half or overtime, the lead must be more than 9.
        If mWorking.Minutes = 0 And mWorking.Seconds <= 36 Then
            If mWorking.ScoreAway - mWorking.ScoreHome > 0 And VisitorControl = 0 Then
                mTeam(1).LastShot = -1
            ElseIf VisitorControl = 0 Then
                mTeam(1).LastShot = 0
            End If
            If mWorking.ScoreHome - mWorking.ScoreAway > 0 And HomeControl = 0 Then
                mTeam(0).LastShot = -1
            ElseIf HomeControl = 0 Then
                mTeam(0).LastShot = 0
            End If
        ElseIf mWorking.Minutes <= 1 And mWorking.Half >= 2 Then
            If mWorking.ScoreAway - mWorking.ScoreHome > 9 And VisitorControl = 0 Then
                mTeam(1).LastShot = -1
            ElseIf VisitorControl = 0 Then
                mTeam(1).LastShot = 0
            End If
            If mWorking.ScoreHome - mWorking.ScoreAway > 9 And HomeControl = 0 Then
                mTeam(0).LastShot = -1
            ElseIf HomeControl = 0 Then
                mTeam(0).LastShot = 0
            End If
        End If

        Dim mSwap As Integer
        Dim bChange As Boolean

        ' Double-teaming marks each opposing on-court player with Rating_Scoring of 50 or more.
        ' The mark is set 20% of the time while the own player in the same lineup slot mJ has
        ' under 4 fouls, and 10% of the time when that player has exactly 4. With 5 or more fouls
        ' the mark is never set, and lower scorers are always cleared to 0.
        If HomeControl = 0 Then
            For mJ = 1 To 5
                If mInGame(1, mJ).Rating_Scoring >= 50 Then
                    mSwap = RandomRange(1, 100)
                    If mSwap <= 20 And mInGameStats(0, mJ).Fouls < 4 Then
                        mInGame(1, mJ).Doubled = 1
                    ElseIf mSwap <= 10 And mInGameStats(0, mJ).Fouls = 4 Then
                        mInGame(1, mJ).Doubled = 1
                    Else
                        mInGame(1, mJ).Doubled = 0
                    End If
                Else
                    mInGame(1, mJ).Doubled = 0
                End If
            Next
        End If
        If VisitorControl = 0 Then
            For mJ = 1 To 5
                If mInGame(0, mJ).Rating_Scoring >= 50 Then
                    mSwap = RandomRange(1, 100)
                    If mSwap <= 20 And mInGameStats(1, mJ).Fouls < 4 Then
                        mInGame(0, mJ).Doubled = 1
                    ElseIf mSwap <= 10 And mInGameStats(1, mJ).Fouls = 4 Then
                        mInGame(0, mJ).Doubled = 1
                    Else
                        mInGame(0, mJ).Doubled = 0
                    End If
                Else
                    mInGame(0, mJ).Doubled = 0
                End If
            Next
        End If

        ' Stopper swap: an opposing scorer (Rating_Scoring 50 or more) guarded by a defender rated
        ' under 85 takes over the man guarded by a home stopper. A stopper has Rating_Defender 85
        ' or more and Rating_Scoring under 70. The stopper's current man must be a scorer under
        ' 70, and the two defenders must be close in size.
        If HomeControl = 0 Then
            For mJ = 1 To 5
                If mInGame(1, mJ).Rating_Scoring >= 50 Then
                    If mInGame(0, mInGame(1, mJ).DefendedBy).Rating_Defender < 85 Then
                        bChange = False
                        For mI = 1 To 5
                            If mInGame(0, mI).Rating_Defender >= 85 And mInGame(0, mI).Rating_Scoring < 70 Then
                                For mSwap = 1 To 5
                                    If mInGame(1, mSwap).DefendedBy = mI Then
                                        ' The size check keeps the stopper at most 2 taller than
                                        ' the current defender and the current defender at most 20
                                        ' heavier than the stopper. For example, heights 76 and 78
                                        ' give -2, which passes, while 76 and 79 give -3, which
                                        ' fails.
                                        If mInGame(1, mSwap).Rating_Scoring < 70 And _
                                          mInGame(0, mInGame(1, mJ).DefendedBy).Height - mInGame(0, mInGame(1, mSwap).DefendedBy).Height >= -2 And _
                                          mInGame(0, mInGame(1, mJ).DefendedBy).Weight - mInGame(0, mInGame(1, mSwap).DefendedBy).Weight <= 20 Then
                                            ' Exchanging the two DefendedBy values keeps each
                                            ' defender assigned to exactly one opponent. Setting
                                            ' mSwap to 5 and then mI to 5 makes each For loop end
                                            ' at its Next, so each scorer gets at most one swap.
                                            intWork = mInGame(1, mJ).DefendedBy
                                            mInGame(1, mJ).DefendedBy = mInGame(1, mSwap).DefendedBy
                                            mInGame(1, mSwap).DefendedBy = intWork
                                            mSwap = 5
                                            bChange = True
                                        End If
                                    End If


                                Next

                            End If
                            If bChange = True Then
                                mI = 5
                            End If
                        Next
                    End If
                End If
            Next
        End If
        ' Mirror of the home stopper swap, with the team indexes exchanged.
        If VisitorControl = 0 Then
            For mJ = 1 To 5
                If mInGame(0, mJ).Rating_Scoring >= 50 Then
                    If mInGame(1, mInGame(0, mJ).DefendedBy).Rating_Defender < 85 Then
                        bChange = False
                        For mI = 1 To 5
                            If mInGame(1, mI).Rating_Defender >= 85 And mInGame(1, mI).Rating_Scoring < 70 Then
                                For mSwap = 1 To 5
                                    If mInGame(0, mSwap).DefendedBy = mI Then
                                        If mInGame(0, mSwap).Rating_Scoring < 70 And _
                                          mInGame(1, mInGame(0, mJ).DefendedBy).Height - mInGame(1, mInGame(0, mSwap).DefendedBy).Height >= -2 And _
                                          mInGame(1, mInGame(0, mJ).DefendedBy).Weight - mInGame(1, mInGame(0, mSwap).DefendedBy).Weight <= 20 Then
                                            intWork = mInGame(0, mJ).DefendedBy
                                            mInGame(0, mJ).DefendedBy = mInGame(0, mSwap).DefendedBy
                                            mInGame(0, mSwap).DefendedBy = intWork
                                            mSwap = 5
                                            bChange = True
                                        End If
                                    End If
                                Next

                            End If
                            If bChange = True Then
                                mI = 5
                            End If
                        Next
                    End If
                End If
            Next
        End If


        ' Foul-trouble swap: a defender guarding a scorer is moved onto a weaker scorer. The
        ' defender must have Credits of 1600 or more in PlayerList. Foul trouble means 2 or more
        ' fouls in the first half, or exactly 4 in the second half with at least 5 minutes left.
        If HomeControl = 0 Then
            For mJ = 1 To 5
                If mInGame(1, mJ).Rating_Scoring >= 50 Then
                    If PlayerList.Item(mInGame(0, mInGame(1, mJ).DefendedBy).PlayerID).Credits >= 1600 Then
                        If (mInGameStats(0, mInGame(1, mJ).DefendedBy).Fouls >= 2 And mWorking.Half = 1) _
                         Or (mInGameStats(0, mInGame(1, mJ).DefendedBy).Fouls = 4 And mWorking.Half = 2 And mWorking.Minutes >= 5) Then

                            bChange = False
                            For mI = 1 To 5
                                ' The replacement needs only Rating_Defender 65 or more. The man
                                ' it gives up must score lower than the scorer being protected,
                                ' and the size limits are the same as in the stopper swap.
                                If mInGame(0, mI).Rating_Defender >= 65 Then
                                    For mSwap = 1 To 5
                                        If mInGame(1, mSwap).DefendedBy = mI Then
                                            If mInGame(1, mSwap).Rating_Scoring < mInGame(1, mJ).Rating_Scoring And _
                                              mInGame(0, mInGame(1, mJ).DefendedBy).Height - mInGame(0, mInGame(1, mSwap).DefendedBy).Height >= -2 And _
                                              mInGame(0, mInGame(1, mJ).DefendedBy).Weight - mInGame(0, mInGame(1, mSwap).DefendedBy).Weight <= 20 Then
                                                intWork = mInGame(1, mJ).DefendedBy
                                                mInGame(1, mJ).DefendedBy = mInGame(1, mSwap).DefendedBy
                                                mInGame(1, mSwap).DefendedBy = intWork
                                                mSwap = 5
                                                bChange = True
                                            End If
                                        End If


                                    Next
                                End If
                                If bChange = True Then
                                    mI = 5
                                End If
                            Next
                        End If
                    End If
                End If
            Next
        End If
        ' Mirror of the home foul-trouble swap, with the team indexes exchanged.
        If VisitorControl = 0 Then
            For mJ = 1 To 5
                If mInGame(0, mJ).Rating_Scoring >= 50 Then
                    If PlayerList.Item(mInGame(1, mInGame(0, mJ).DefendedBy).PlayerID).Credits >= 1600 Then
                        If (mInGameStats(1, mInGame(0, mJ).DefendedBy).Fouls >= 2 And mWorking.Half = 1) _
                           Or (mInGameStats(1, mInGame(0, mJ).DefendedBy).Fouls = 4 And mWorking.Half = 2 And mWorking.Minutes >= 5) Then

                            bChange = False
                            For mI = 1 To 5
                                If mInGame(1, mI).Rating_Defender >= 65 Then
                                    For mSwap = 1 To 5
                                        If mInGame(0, mSwap).DefendedBy = mI Then
                                            If mInGame(0, mSwap).Rating_Scoring < mInGame(0, mJ).Rating_Scoring And _
                                              mInGame(1, mInGame(0, mJ).DefendedBy).Height - mInGame(1, mInGame(0, mSwap).DefendedBy).Height >= -2 And _
                                              mInGame(1, mInGame(0, mJ).DefendedBy).Weight - mInGame(1, mInGame(0, mSwap).DefendedBy).Weight <= 20 Then
                                                intWork = mInGame(0, mJ).DefendedBy
                                                mInGame(0, mJ).DefendedBy = mInGame(0, mSwap).DefendedBy
                                                mInGame(0, mSwap).DefendedBy = intWork
                                                mSwap = 5
                                                bChange = True
                                            End If
                                        End If
                                    Next
                                End If
                                If bChange = True Then
                                    mI = 5
                                End If
                            Next
                        End If
                    End If
                End If
            Next
        End If


        ' When either side has control value 1, the page scripts vbUpdateFromOff and
        ' vbUpdateFromDef run after all computer changes. This keeps the page consistent with the
        ' tactic flags and matchups just rewritten.
        If HomeControl = 1 Or VisitorControl = 1 Then
            g_webUI.executeJavaScript("vbUpdateFromOff()")
            g_webUI.executeJavaScript("vbUpdateFromDef()")

        End If
    End Sub

    ''' <summary>
    ''' Closes the period that just ended and sets up the next one. Half is still the finished
    ''' period's number until it is incremented further down.
    ''' </summary>
    Private Sub NewHalf()
        Dim intLoop As Integer
        Dim intWork As Integer
        ' Lineup stats are updated before the score is stored and the period changes, so the
        ' finished period is credited to the current lineup.
        UpdateLineupStats()
        ' Score slots are 5 after the first half and 10 after the second. Overtimes 1 to 5 use
        ' Half + 8, so ending Half 3 writes slot 11 and Half 7 writes slot 15. Any later overtime
        ' overwrites slot 15. Momentum is pulled back into -2 to 2 only at the regulation breaks.
        If mWorking.Half <= 2 Then
            mWorking.HomeScore(mWorking.Half * 5) = mWorking.ScoreHome
            mWorking.VisitorScore(mWorking.Half * 5) = mWorking.ScoreAway
            If mWorking.Momentum > 2 Then mWorking.Momentum = 2
            If mWorking.Momentum < -2 Then mWorking.Momentum = -2
        ElseIf mWorking.Half <= 7 Then
            mWorking.HomeScore(mWorking.Half - 2 + 10) = mWorking.ScoreHome
            mWorking.VisitorScore(mWorking.Half - 2 + 10) = mWorking.ScoreAway
        Else
            mWorking.HomeScore(15) = mWorking.ScoreHome
            mWorking.VisitorScore(15) = mWorking.ScoreAway
        End If

        mWorking.IsDeadball = True
        mWorking.IsInbounds = False
        mWorking.IsTimeout = False
        mWorking.BallPosition = 1
        mWorking.BonusHome = False
        mWorking.BonusAway = False

        mWorking.Half += 1
        ' Team fouls reset only for the two regulation halves, so overtime carries the second-half
        ' team fouls forward.
        If mWorking.Half <= 2 Then
            mWorking.TeamFoulsHome = 0
            mWorking.TeamFoulsAway = 0
        End If
        mWorking.ShotClock = 30
        ' HSeconds holds the period length in seconds: 20 minutes is 1200 and 5 minutes is 300.
        If mWorking.Half <= 2 Then
            mWorking.Minutes = 20
            mWorking.Seconds = 0
            mWorking.HSeconds = 1200
            ' Entering the second half, each team keeps at most two 30-second timeouts. Each
            ' overtime instead adds one 30-second timeout to each team.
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
            mWorking.Seconds = 0
            mWorking.HSeconds = 300

            mWorking.Home30sTimeOuts += 1
            mWorking.Away30sTimeOuts += 1
        End If

        ' The alternating arrow gives the ball to the team it points at and then flips. Defenders
        ' is set to the flipped value, which is the other team. For example, an arrow of 0 gives
        ' home the ball and leaves arrow 1 and Defenders 1.
        mWorking.Possession = mWorking.PossessionArrow
        If mWorking.PossessionArrow = 0 Then
            mWorking.PossessionArrow = 1
            mWorking.Defenders = 1
        Else
            mWorking.PossessionArrow = 0
            mWorking.Defenders = 0
        End If

        ' The script vbClearControls sits inside the loop, so it runs once for each team.
        For intLoop = 0 To 1
            mTeam(intLoop).ShootThrees = 0
            mTeam(intLoop).TwoForOne = 0
            mTeam(intLoop).IntFoul = 0
            mTeam(intLoop).LastShot = 0
            g_webUI.executeJavaScript("vbClearControls()")
        Next

        ' Endurance wear is checked against the new Half. A player with at least 15 whole minutes
        ' played entering the second half loses 1 Rating_Endurance, and the threshold is 30
        ' minutes entering the first overtime. Int floors the minutes, so 899 seconds counts as
        ' 14.
        For intLoop = 0 To 1
            For intWork = 1 To mTeam(intLoop).NumPlayers
                If Int(mStats(intLoop, intWork).SecondsPlayed / 60) >= (15 * (mWorking.Half - 1)) Then
                    mPlayers(intLoop, intWork).Rating_Endurance -= 1
                End If
            Next
        Next

        ' TimeOutTeam is set to -1, which matches neither team index 0 nor 1, before TimeOut runs
        ' the break between periods.
        TimeOutTeam = -1
        TimeOut()

        ' At the second half every player's energy is refilled to 100. An injured player (InjuryID
        ' not 0) is refilled only to Rating_MaxHealth. Both the roster array mPlayers and the
        ' on-court array mInGame are set, so the two stay in step.
        If mWorking.Half = 2 Then
            For intLoop = 0 To 1
                For intWork = 1 To mTeam(intLoop).NumPlayers
                    If mPlayers(intLoop, intWork).InjuryID = 0 Then
                        mPlayers(intLoop, intWork).Rating_CurrentEnergy = 100
                    Else
                        mPlayers(intLoop, intWork).Rating_CurrentEnergy = mPlayers(intLoop, intWork).Rating_MaxHealth
                    End If
                Next
            Next
            For intLoop = 0 To 1
                For intWork = 1 To 5
                    If mInGame(intLoop, intWork).InjuryID = 0 Then
                        mInGame(intLoop, intWork).Rating_CurrentEnergy = 100
                    Else
                        mInGame(intLoop, intWork).Rating_CurrentEnergy = mInGame(intLoop, intWork).Rating_MaxHealth
                    End If
                Next
            Next
        End If

        ' Substitutions are checked after the energy reset, so they see the refreshed values.
        CheckForSubs()

        ' When FastForward is on, MessagePumpSet(2000) is called after the period changeover.
        If FastForward = True Then MessagePumpSet(2000)

    End Sub

End Class
