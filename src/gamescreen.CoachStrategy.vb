' Sets the computer coach's decisions during a simulated college basketball game and resets game
' state at each half or overtime break. CoachStrategy reads the shared score, clock and possession
' in mWorking and writes flags into mTeam and mInGame. Those flags are timeout requests,
' intentional fouling, three-point urgency, two-for-one, holding for the last shot, double teams
' and defensive matchup swaps. Each decision is made only for a side whose HomeControl or
' VisitorControl is 0. NewHalf records period scores, resets the clock, timeouts and possession,
' and clears the same flags before the next period begins.
Imports ElectricUI

Partial Public Class gamescreen
    Inherits BasePageHandler
    Implements ICustomPageBackground

#Region "Variables"

#End Region

#Region "AI Processing"
    Private Sub CoachStrategy()

        Dim aCoach As Integer
        Dim lPlayer As Integer
        Dim cTemp As Integer

        ' A single draw chooses the rare coach outbursts. A draw of 1 tests YellRef, a draw of 2
        ' or 3 tests WorkRef, and any other draw skips both.
        Dim X As Integer = RandomRange(1, 500)

        If X = 1 Then
            aCoach = 0
            Do
                cTemp = RandomRange(1, 50)

                ' Only coaches with Temper 9 or 10 can yell. Temper 10 passes on cTemp 1 or 2,
                ' Temper 9 only on cTemp 1, and mWorking.HomeTech or VisitorTech must still be
                ' below 2.
                If (mCoach(aCoach).Temper = 9 And cTemp = 1) Or (mCoach(aCoach).Temper = 10 And cTemp <= 2) Then
                    If aCoach = 0 And mWorking.HomeTech < 2 And HomeControl = 0 Then
                        YellRef(0)
                    ElseIf aCoach = 1 And mWorking.VisitorTech < 2 And VisitorControl = 0 Then
                        YellRef(1)
                    End If
                End If
                aCoach += 1
            Loop Until aCoach > 1
        ElseIf X <= 3 Then
            aCoach = 0
            Do
                cTemp = RandomRange(1, 15)

                ' Any temper can work the referee here, with a chance that grows with Temper: a
                ' coach with Temper 6 passes when cTemp is 1 to 6 out of 15.
                If cTemp <= mCoach(aCoach).Temper Then
                    If aCoach = 0 And mWorking.HomeTech < 2 And HomeControl = 0 Then
                        WorkRef(0)
                    ElseIf aCoach = 1 And mWorking.VisitorTech < 2 And VisitorControl = 0 Then
                        WorkRef(1)
                    End If
                End If
                aCoach += 1
            Loop Until aCoach > 1
        End If

        ' Late-game timeout in the second half or overtime, in the final minute. The trailing side
        ' must have the ball, be down by 1 to 9 points, and have BallPosition 0 with no play
        ' called and OffenseSet at most 10. A full 60-second timeout is used when any remain;
        ' otherwise a 30-second one is used.
        If mWorking.Half >= 2 Then
            If mWorking.Minutes = 0 Then
                If HomeControl = 0 And mWorking.Possession = 0 And mWorking.FoulOnPlay = False Then
                    ' Example: home 70, away 75 gives a difference of 5, which falls within 1 to
                    ' 9, so the home side may call the timeout if it has one left.
                    If mWorking.ScoreAway - mWorking.ScoreHome > 0 And mWorking.ScoreAway - mWorking.ScoreHome <= 9 And (mWorking.Home30sTimeOuts > 0 Or mWorking.HomeFullTimeOuts > 0) And mWorking.BallPosition = 0 And mTeam(mWorking.Possession).PlayCalled = 0 Then
                        If mPossession.OffenseSet <= 10 Then
                            TimeOutFlag = True
                            TimeOutTeam = 0
                            If mWorking.HomeFullTimeOuts > 0 Then
                                TimeOutLength = 60
                            Else
                                TimeOutLength = 30
                            End If
                        End If
                    End If
                End If
                If VisitorControl = 0 And mWorking.Possession = 1 And mWorking.FoulOnPlay = False Then
                    If mWorking.ScoreHome - mWorking.ScoreAway > 0 And mWorking.ScoreHome - mWorking.ScoreAway <= 9 And (mWorking.Away30sTimeOuts > 0 Or mWorking.AwayFullTimeOuts > 0) And mWorking.BallPosition = 0 And mTeam(mWorking.Possession).PlayCalled = 0 Then
                        If mPossession.OffenseSet <= 10 Then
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
            End If
        End If

        ' Momentum timeouts, only if no late-game timeout was requested above. Negative Momentum
        ' triggers the home side and positive Momentum triggers the visitor. The side's
        ' since-timeout counter must be at least 240, and a media timeout must not be pending.
        If TimeOutFlag = False Then
            If HomeControl = 0 And mWorking.Possession = 0 And mWorking.FoulOnPlay = False Then
                If intHTimeSinceTO >= 240 And mWorking.MediaTimeOut = False Then
                    If mWorking.Momentum <= -6 Then
                        ' A 30-second timeout is used first once Momentum reaches -6. A full
                        ' timeout is used only at -8 or lower and only while more than one full
                        ' timeout remains, so the last full timeout is never spent here.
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
                End If
            End If
            If VisitorControl = 0 And mWorking.Possession = 1 And mWorking.FoulOnPlay = False Then
                If intVTimeSinceTO >= 240 And mWorking.MediaTimeOut = False Then
                    If mWorking.Momentum >= 6 Then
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

        If HomeControl = 0 Then mTeam(0).IntFoul = 0
        If VisitorControl = 0 Then mTeam(1).IntFoul = 0

        ' Intentional fouling applies when trailing, with a margin that depends on the clock. With
        ' 0:30 or less, the side fouls when down 1 to 6. From 0:31 to 0:59, it fouls when down 4
        ' to 9. From 1:00 to 1:30, it fouls when down 7 to 12. From 1:31 to 1:59 nothing is set,
        ' so the flag stays at the 0 from the reset.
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
                        ' Example: with 0:45 left and the home side down 75 to 70, the difference
                        ' is 5, which is above 3 and below 10, so home IntFoul becomes 1.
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

        ' ShootThrees is set to -1 for a side trailing by enough for the time left. Under 0:50
        ' that means 3 or more points, and at 1:00 to 1:35 it means 8 or more. The third branch
        ' applies only in the second half with 3 minutes or less. It also catches 0:51 to 0:59 and
        ' the rest of minute 1, where the side must trail by 15 or more. In overtime the third
        ' branch never applies.
        If mWorking.Half >= 2 Then
            If mWorking.Minutes = 0 And mWorking.Seconds <= 50 Then
                ' ScoreAway - ScoreHome <= -3 means the visitor trails by at least 3. For example,
                ' home 80 and away 77 gives -3, so the visitor gets ShootThrees -1.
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

        ' Not limited by half, so this also runs late in the first half. With 0:41 to 0:59 on the
        ' clock, a side trailing by 4 or more gets TwoForOne -1. A deficit of exactly 3 gives -3,
        ' which fails the strict < -3 test.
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

        ' With 0:36 or less in any half, any lead sets LastShot -1. Otherwise, from the second
        ' half on with 1:59 or less, a lead of 10 or more is needed. That case covers the minute-0
        ' times above 0:36 because the first branch did not match.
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

        If HomeControl = 0 Then
            For lPlayer = 1 To 5
                ' Double teams are only considered against opposing players with Rating_Scoring 50
                ' or more. The foul count checked belongs to the defending side's player in the
                ' same slot number lPlayer. Below 4 fouls a draw of 1 to 20 doubles; at exactly 4
                ' a draw of 1 to 10 doubles. With more than 4 fouls, or any other draw, Doubled is
                ' reset to 0.
                If mInGame(1, lPlayer).Rating_Scoring >= 50 Then
                    Dim R As Integer = RandomRange(1, 100)

                    If R <= 20 And mInGameStats(0, lPlayer).Fouls < 4 Then       'Home Defenders
                        mInGame(1, lPlayer).Doubled = 1
                    ElseIf R <= 10 And mInGameStats(0, lPlayer).Fouls = 4 Then
                        mInGame(1, lPlayer).Doubled = 1 'Home Defenders
                    Else
                        mInGame(1, lPlayer).Doubled = 0
                    End If
                Else
                    mInGame(1, lPlayer).Doubled = 0
                End If
            Next
        End If

        If VisitorControl = 0 Then
            For lPlayer = 1 To 5
                If mInGame(0, lPlayer).Rating_Scoring >= 50 Then
                    Dim R As Integer = RandomRange(1, 100)

                    If R <= 20 And mInGameStats(1, lPlayer).Fouls < 4 Then       'Visitor Defenders
                        mInGame(0, lPlayer).Doubled = 1
                    ElseIf R <= 10 And mInGameStats(1, lPlayer).Fouls = 4 Then
                        mInGame(0, lPlayer).Doubled = 1 'Visitor Defenders
                    Else
                        mInGame(0, lPlayer).Doubled = 0
                    End If
                Else
                    mInGame(0, lPlayer).Doubled = 0
                End If
            Next
        End If

        ' isSwitch, sPlayer and tPlayer are shared by the four matchup passes below. isSwitch is
        ' reset only when a scorer qualifies, just before its search.
        Dim isSwitch As Boolean
        Dim sPlayer As Integer
        Dim tPlayer As Integer

        ' Stopper switch. A scorer (50+) guarded by a defender rated under 85 gets a teammate with
        ' Rating_Defender 85+ and Rating_Scoring under 70. The swap happens only if that stopper
        ' currently guards a player scoring under 70. The two defenders then trade DefendedBy
        ' values, so each opponent is still guarded by exactly one player. DefendedBy must hold a
        ' slot from 1 to 5, because it indexes mInGame directly.
        If HomeControl = 0 Then                                                                     'Home Defense
            For lPlayer = 1 To 5
                If mInGame(1, lPlayer).Rating_Scoring >= 50 Then
                    If mInGame(0, mInGame(1, lPlayer).DefendedBy).Rating_Defender < 85 Then
                        isSwitch = False
                        For sPlayer = 1 To 5
                            If mInGame(0, sPlayer).Rating_Defender >= 85 And mInGame(0, sPlayer).Rating_Scoring < 70 Then
                                For tPlayer = 1 To 5
                                    If mInGame(1, tPlayer).DefendedBy = sPlayer Then
                                        ' Size limits for the swap: the scorer's current defender
                                        ' may be at most 2 shorter and at most 20 heavier than the
                                        ' stopper. Example: heights 78 and 80 give -2, which
                                        ' passes; 79 and 82 give -3, which fails.
                                        If mInGame(1, tPlayer).Rating_Scoring < 70 And mInGame(0, mInGame(1, lPlayer).DefendedBy).Height - mInGame(0, mInGame(1, tPlayer).DefendedBy).Height >= -2 And mInGame(0, mInGame(1, lPlayer).DefendedBy).Weight - mInGame(0, mInGame(1, tPlayer).DefendedBy).Weight <= 20 Then
                                            Dim tmp As Integer

                                            tmp = mInGame(1, lPlayer).DefendedBy
                                            mInGame(1, lPlayer).DefendedBy = mInGame(1, tPlayer).DefendedBy
                                            mInGame(1, tPlayer).DefendedBy = tmp
                                            ' Setting the loop variable to 5 makes Next step it to
                                            ' 6 and end that For loop after one swap. The same is
                                            ' done to sPlayer through isSwitch, so each scorer
                                            ' triggers at most one swap.
                                            tPlayer = 5
                                            isSwitch = True
                                        End If
                                    End If
                                Next
                            End If
                            If isSwitch = True Then
                                sPlayer = 5
                            End If
                        Next
                    End If
                End If
            Next
        End If

        If VisitorControl = 0 Then                                                              'Visitor Defense
            For lPlayer = 1 To 5
                If mInGame(0, lPlayer).Rating_Scoring >= 50 Then
                    If mInGame(1, mInGame(0, lPlayer).DefendedBy).Rating_Defender < 85 Then
                        isSwitch = False
                        For sPlayer = 1 To 5
                            If mInGame(1, sPlayer).Rating_Defender >= 85 And mInGame(1, sPlayer).Rating_Scoring < 70 Then
                                For tPlayer = 1 To 5
                                    If mInGame(0, tPlayer).DefendedBy = sPlayer Then
                                        If mInGame(0, tPlayer).Rating_Scoring < 70 And mInGame(1, mInGame(0, lPlayer).DefendedBy).Height - mInGame(1, mInGame(0, tPlayer).DefendedBy).Height >= -2 And mInGame(1, mInGame(0, lPlayer).DefendedBy).Weight - mInGame(1, mInGame(0, tPlayer).DefendedBy).Weight <= 20 Then
                                            Dim tmp As Integer

                                            tmp = mInGame(0, lPlayer).DefendedBy
                                            mInGame(0, lPlayer).DefendedBy = mInGame(0, tPlayer).DefendedBy
                                            mInGame(0, tPlayer).DefendedBy = tmp
                                            tPlayer = 5
                                            isSwitch = True
                                        End If
                                    End If
                                Next
                            End If
                            If isSwitch = True Then
                                sPlayer = 5
                            End If
                        Next
                    End If
                End If
            Next
        End If

        ' Foul-trouble switch. A scorer's defender qualifies when that player's PlayerList Credits
        ' are at least 1600. They must also have 2 or more fouls in the first half, or exactly 4
        ' fouls in the second half with 5 or more minutes left. They then trade assignments with a
        ' teammate rated 65+ on defense who guards a weaker scorer. The same height and weight
        ' limits apply as in the stopper switch.
        If HomeControl = 0 Then
            For lPlayer = 1 To 5
                If mInGame(1, lPlayer).Rating_Scoring >= 50 Then
                    If PlayerList(mInGame(0, mInGame(1, lPlayer).DefendedBy).PlayerID).Credits >= 1600 Then
                        If (mInGameStats(0, mInGame(1, lPlayer).DefendedBy).Fouls >= 2 And mWorking.Half = 1) Or (mInGameStats(0, mInGame(1, lPlayer).DefendedBy).Fouls = 4 And mWorking.Half = 2 And mWorking.Minutes >= 5) Then
                            isSwitch = False
                            For sPlayer = 1 To 5
                                If mInGame(0, sPlayer).Rating_Defender >= 65 Then
                                    For tPlayer = 1 To 5
                                        If mInGame(1, tPlayer).DefendedBy = sPlayer Then
                                            ' The weaker-scorer test is relative here: the
                                            ' swapped-in target must have a lower Rating_Scoring
                                            ' than the scorer being protected against, instead of
                                            ' the fixed 70 used above.
                                            If mInGame(1, tPlayer).Rating_Scoring < mInGame(1, lPlayer).Rating_Scoring And mInGame(0, mInGame(1, lPlayer).DefendedBy).Height - mInGame(0, mInGame(1, tPlayer).DefendedBy).Height >= -2 And mInGame(0, mInGame(1, lPlayer).DefendedBy).Weight - mInGame(0, mInGame(1, tPlayer).DefendedBy).Weight <= 20 Then
                                                Dim tmp As Integer

                                                tmp = mInGame(1, lPlayer).DefendedBy
                                                mInGame(1, lPlayer).DefendedBy = mInGame(1, tPlayer).DefendedBy
                                                mInGame(1, tPlayer).DefendedBy = tmp
                                                tPlayer = 5
                                                isSwitch = True
                                            End If
                                        End If
                                    Next
                                End If
                                If isSwitch = True Then
                                    sPlayer = 5
                                End If
                            Next
                        End If
                    End If

                End If
            Next
        End If

        If VisitorControl = 0 Then
            For lPlayer = 1 To 5
                If mInGame(0, lPlayer).Rating_Scoring >= 50 Then
                    If PlayerList(mInGame(1, mInGame(0, lPlayer).DefendedBy).PlayerID).Credits >= 1600 Then
                        If (mInGameStats(1, mInGame(0, lPlayer).DefendedBy).Fouls >= 2 And mWorking.Half = 1) Or (mInGameStats(1, mInGame(0, lPlayer).DefendedBy).Fouls = 4 And mWorking.Half = 2 And mWorking.Minutes >= 5) Then
                            isSwitch = False
                            For sPlayer = 1 To 5
                                If mInGame(1, sPlayer).Rating_Defender >= 65 Then
                                    For tPlayer = 1 To 5
                                        If mInGame(0, tPlayer).DefendedBy = sPlayer Then
                                            If mInGame(0, tPlayer).Rating_Scoring < mInGame(0, lPlayer).Rating_Scoring And mInGame(1, mInGame(0, lPlayer).DefendedBy).Height - mInGame(1, mInGame(0, tPlayer).DefendedBy).Height >= -2 And mInGame(1, mInGame(0, lPlayer).DefendedBy).Weight - mInGame(1, mInGame(0, tPlayer).DefendedBy).Weight <= 20 Then
                                                Dim tmp As Integer

                                                tmp = mInGame(0, lPlayer).DefendedBy
                                                mInGame(0, lPlayer).DefendedBy = mInGame(0, tPlayer).DefendedBy
                                                mInGame(0, tPlayer).DefendedBy = tmp
                                                tPlayer = 5
                                                isSwitch = True
                                            End If
                                        End If
                                    Next
                                End If
                                If isSwitch = True Then
                                    sPlayer = 5
                                End If
                            Next
                        End If
                    End If

                End If
            Next
        End If

        ' When either side has a control value of 1, the page's offense and defense panels are
        ' refreshed through two script calls on g_webUI.
        If HomeControl = 1 Or VisitorControl = 1 Then
            g_webUI.executeJavaScript("vbUpdateFromOff()")
            g_webUI.executeJavaScript("vbUpdateFromDef()")
        End If

    End Sub

#End Region

#Region "Move to New Half"
    ''' <summary>
    ''' Ends the current period and sets up the next one. It records scores, clears ball and bonus
    ''' state, advances Half, sets the clock and timeouts, and hands possession to the arrow holder.
    ''' It also applies fatigue, calls TimeOut and CheckForSubs, and on entering the second half
    ''' restores energy.
    ''' </summary>
    Private Sub NewHalf()

        ' UpdateLineupStats runs before Half changes, so lineup totals are credited to the period
        ' that is ending.
        UpdateLineupStats()

        ' Period scores are stored by slot. Ending half 1 uses slot 5 and ending half 2 uses slot
        ' 10. Ending overtime period Half uses slot Half + 8, so Half 3 goes to 11 and Half 7 to
        ' 15. Any later period also writes slot 15 and overwrites it.
        If mWorking.Half <= 2 Then
            mWorking.HomeScore(mWorking.Half * 5) = mWorking.ScoreHome
            mWorking.VisitorScore(mWorking.Half * 5) = mWorking.ScoreAway

            ' At the end of each regulation half, Momentum is clamped to the range -2 to 2. For
            ' example, 7 becomes 2. Overtime breaks keep Momentum unchanged.
            If mWorking.Momentum > 2 Then
                mWorking.Momentum = 2
            ElseIf mWorking.Momentum < -2 Then
                mWorking.Momentum = -2
            End If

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

        ' Half is advanced here. Team fouls are reset only when the new value is at most 2, so
        ' fouls carry from the second half into every overtime.
        mWorking.Half = mWorking.Half + 1
        If mWorking.Half <= 2 Then
            mWorking.TeamFoulsHome = 0
            mWorking.TeamFoulsAway = 0
        End If

        mWorking.ShotClock = 30

        ' Regulation periods run 20 minutes, which is 1200 HSeconds (20 × 60), and overtime runs 5
        ' minutes, which is 300 HSeconds. Entering the second half caps each side's 30-second
        ' timeouts at 2. Each overtime adds one more to each side's count.
        If mWorking.Half <= 2 Then
            mWorking.Minutes = 20
            mWorking.Seconds = 0
            mWorking.HSeconds = 1200
            If mWorking.Half = 2 Then
                If mWorking.Home30sTimeOuts > 2 Then mWorking.Home30sTimeOuts = 2
                If mWorking.Away30sTimeOuts > 2 Then mWorking.Away30sTimeOuts = 2
            End If
        Else
            mWorking.Minutes = 5
            mWorking.Seconds = 0
            mWorking.HSeconds = 300
            mWorking.Home30sTimeOuts = mWorking.Home30sTimeOuts + 1
            mWorking.Away30sTimeOuts = mWorking.Away30sTimeOuts + 1
        End If

        ' The team named by the possession arrow gets the ball. The arrow then flips, and
        ' Defenders takes the flipped value, which is the team without the ball. Example: arrow 0
        ' gives Possession 0, arrow 1 and Defenders 1.
        mWorking.Possession = mWorking.PossessionArrow
        If mWorking.PossessionArrow = 0 Then
            mWorking.PossessionArrow = 1
            mWorking.Defenders = 1
        Else
            mWorking.PossessionArrow = 0
            mWorking.Defenders = 0
        End If

        Dim lTeam As Integer

        ' All four coach flags are cleared for both teams, so no late-game setting carries into
        ' the new period. The page's control-clearing script runs once on each of the two passes.
        For lTeam = 0 To 1
            mTeam(lTeam).ShootThrees = 0
            mTeam(lTeam).TwoForOne = 0
            mTeam(lTeam).IntFoul = 0
            mTeam(lTeam).LastShot = 0

            g_webUI.executeJavaScript("vbClearControls()")
        Next

        For lTeam = 0 To 1
            Dim lPlayer As Integer
            For lPlayer = 1 To mTeam(lTeam).NumPlayers
                ' Players whose whole minutes played reach 15 × (Half - 1) lose one point of
                ' Rating_Endurance. The threshold uses the already advanced Half. Example:
                ' entering Half 2 it is 15 minutes, and entering Half 3 (first overtime) it is 30.
                If Int(mStats(lTeam, lPlayer).SecondsPlayed / 60) >= 15 * (mWorking.Half - 1) Then
                    mPlayers(lTeam, lPlayer).Rating_Endurance = mPlayers(lTeam, lPlayer).Rating_Endurance - 1
                End If
            Next
        Next

        ' TimeOut is called with TimeOutTeam -1. That value matches neither team index, 0 or 1,
        ' used elsewhere here.
        TimeOutTeam = -1
        Call TimeOut()

        ' Entering the second half restores energy in both the full roster table (slots 1 to
        ' NumPlayers) and the five on-court slots. Uninjured players return to 100, and players
        ' with a nonzero InjuryID return only to their Rating_MaxHealth.
        If mWorking.Half = 2 Then
            For lTeam = 0 To 1
                Dim lPlayer As Integer
                For lPlayer = 1 To mTeam(lTeam).NumPlayers
                    If mPlayers(lTeam, lPlayer).InjuryID = 0 Then
                        mPlayers(lTeam, lPlayer).Rating_CurrentEnergy = 100
                    Else
                        mPlayers(lTeam, lPlayer).Rating_CurrentEnergy = mPlayers(lTeam, lPlayer).Rating_MaxHealth
                    End If
                Next
            Next
            For lTeam = 0 To 1
                Dim lPlayer As Integer
                For lPlayer = 1 To 5
                    If mInGame(lTeam, lPlayer).InjuryID = 0 Then
                        mInGame(lTeam, lPlayer).Rating_CurrentEnergy = 100
                    Else
                        mInGame(lTeam, lPlayer).Rating_CurrentEnergy = mInGame(lTeam, lPlayer).Rating_MaxHealth
                    End If
                Next
            Next
        End If

        ' CheckForSubs runs after fatigue and the energy restore, so substitutions use the updated
        ' ratings.
        Call CheckForSubs()

        If FastForward = True Then
            MessagePumpSet(4000)
        End If

    End Sub
#End Region

End Class
