' Simulates the free-throw line and the fast break for one game: made and missed free throws, the
' rebound after a missed final free throw, free throws after technical fouls, and the floor layout
' for a fast break. All four routines work on shared class state: mWorking holds possession, the
' ball handler, the ball slot and the 16-slot OffenseLocation/DefenseLocation arrays, and
' mPossession holds PlayFlag, PlayResult and FoulShotsLeft. No routine calls the next step
' directly; each one writes a string into mPossession.PlayFlag that names it. ShootFreeThrow
' leaves PlayResult as "FT Miss" and PlayFlag as "ReboundBallFT" when the last shot misses.
' ReboundBallFT then reads that result, together with FoulOnPlay, to decide whether a rebound stat
' is credited.
Option Explicit On

Partial Public Class CSimEngine

#Region "CLASS VARIABLES"
    '*********************
    '*** Private
    '*********************

#End Region

#Region "BALL MOVEMENT"
    ''' <summary>
    ''' Settles the rebound in two weighted draws: first which team gets it, then which of that
    ''' team's five slots. Index 0 is the home side and 1 the away side; iOHome always holds the
    ''' home weights and iDAway the away weights, whichever team shot, so later steps key off
    ''' sRebounder alone.
    ''' </summary>
    Private Sub ReboundBallFT()
        'Computes placement of rebounding players if it is a free throw rebound
        Dim i, j, k, iOHomeTotal, iDAwayTotal As Integer
        Dim iOHome(5), iDAway(5) As Integer
        Dim sRebounder, sRebType As String
        Dim iRebSum, iRebCheck, iRand As Integer

        sRebounder = "" : sRebType = ""
        iOHomeTotal = 0 : iDAwayTotal = 0

        'Set stats to 0
        For i = 1 To 5
            iOHome(i) = 0
            iDAway(i) = 0
        Next i

        iRebSum = 0
        iRebCheck = 0

        mWorking.BasketScored = False

        'Determine how rebounding is allocated (depends on who missed)
        'Home team miss
        If mWorking.Possession = 0 Then
            ' If PlayerWithBall is outside 1 to 5, no branch runs and the shooting side keeps the
            ' zeros from the reset loop.
            If mWorking.PlayerWithBall <= 3 Then
                iOHome(1) = 0
                iOHome(2) = 0
                iOHome(3) = 0
                iOHome(4) = Int(mInGame(mWorking.Possession, 4).Rating_OReb / 2)
                iOHome(5) = Int(mInGame(mWorking.Possession, 5).Rating_OReb / 2)
            ElseIf mWorking.PlayerWithBall = 4 Then
                iOHome(1) = 0
                iOHome(2) = 0
                iOHome(3) = Int(mInGame(mWorking.Possession, 3).Rating_OReb / 2)
                iOHome(4) = 0
                iOHome(5) = Int(mInGame(mWorking.Possession, 5).Rating_OReb / 2)
            ElseIf mWorking.PlayerWithBall = 5 Then
                iOHome(1) = 0
                iOHome(2) = 0
                iOHome(3) = Int(mInGame(mWorking.Possession, 3).Rating_OReb / 2)
                iOHome(4) = Int(mInGame(mWorking.Possession, 4).Rating_OReb / 2)
                iOHome(5) = 0
            End If
            iDAway(1) = 0
            iDAway(2) = Int(mInGame(mWorking.Defenders, 2).Rating_DReb)
            iDAway(3) = Int(mInGame(mWorking.Defenders, 3).Rating_DReb)
            iDAway(4) = Int(mInGame(mWorking.Defenders, 4).Rating_DReb)
            iDAway(5) = Int(mInGame(mWorking.Defenders, 5).Rating_DReb)
            'Away team miss
        Else
            ' Away shot: the same rule mirrored, with the away shooters in iDAway and the home
            ' defenders in iOHome.
            If mWorking.PlayerWithBall <= 3 Then
                iDAway(1) = 0
                iDAway(2) = 0
                iDAway(3) = 0
                iDAway(4) = Int(mInGame(mWorking.Possession, 4).Rating_OReb / 2)
                iDAway(5) = Int(mInGame(mWorking.Possession, 5).Rating_OReb / 2)
            ElseIf mWorking.PlayerWithBall = 4 Then
                iDAway(1) = 0
                iDAway(2) = 0
                iDAway(3) = Int(mInGame(mWorking.Possession, 3).Rating_OReb / 2)
                iDAway(4) = 0
                iDAway(5) = Int(mInGame(mWorking.Possession, 5).Rating_OReb / 2)
            ElseIf mWorking.PlayerWithBall = 5 Then
                iDAway(1) = 0
                iDAway(2) = 0
                iDAway(3) = Int(mInGame(mWorking.Possession, 3).Rating_OReb / 2)
                iDAway(4) = Int(mInGame(mWorking.Possession, 4).Rating_OReb / 2)
                iDAway(5) = 0
            End If
            iOHome(1) = 0
            iOHome(2) = Int(mInGame(mWorking.Defenders, 2).Rating_DReb)
            iOHome(3) = Int(mInGame(mWorking.Defenders, 3).Rating_DReb)
            iOHome(4) = Int(mInGame(mWorking.Defenders, 4).Rating_DReb)
            iOHome(5) = Int(mInGame(mWorking.Defenders, 5).Rating_DReb)
        End If

        For i = 1 To 5
            iOHomeTotal = iOHomeTotal + iOHome(i) 'calculates total ratings at these spots
            iDAwayTotal = iDAwayTotal + iDAway(i) 'calculates total ratings at these spots
        Next i

        'Sum up the ratings to find who wins the rebound
        iRebSum = iOHomeTotal + iDAwayTotal
        ' Example: a home offensive total of 70 against away DReb of 50, 60, 70 and 80 (260) gives
        ' a sum of 330. A draw of 1 to 70 goes to home and 71 to 330 to away, so the shooting side
        ' wins it about 21% of the time.
        iRebCheck = RandomRange(1, iRebSum)

        'If iRebCheck is less than or equal to the Home team total then it is a rebound
        'for the Home team. If it is greater it means it is a rebound
        'for the Away team
        If iRebCheck <= iOHomeTotal Then
            ' The Possession test turns the side into a type: a home rebound is Offensive only
            ' when home (0) had the ball.
            sRebounder = "Home"
            If mWorking.Possession = 0 Then
                sRebType = "Offensive"
            Else
                sRebType = "Defensive"
            End If
        ElseIf iRebCheck > iOHomeTotal Then
            sRebounder = "Away"
            If mWorking.Possession = 1 Then
                sRebType = "Offensive"
            Else
                sRebType = "Defensive"
            End If
        End If
        ' The second draw walks cumulative thresholds. With weights 0, 0, 0, 30 and 40, a draw of
        ' 1 to 30 gives slot 4 and 31 to 70 gives slot 5. A zero-weight slot has an empty range
        ' and can never match.
        If sRebounder = "Home" Then
            'Determine who rebounds the ball
            iRebCheck = RandomRange(1, iOHomeTotal)
            If iRebCheck <= iOHome(1) Then
                mWorking.PlayerWithBall = 1
            ElseIf iRebCheck > iOHome(1) And iRebCheck <= (iOHome(1) + iOHome(2)) Then
                mWorking.PlayerWithBall = 2
            ElseIf iRebCheck > iOHome(1) + iOHome(2) And iRebCheck <= (iOHome(1) + iOHome(2) + iOHome(3)) Then
                mWorking.PlayerWithBall = 3
            ElseIf iRebCheck > iOHome(1) + iOHome(2) + iOHome(3) And iRebCheck <= (iOHome(1) + iOHome(2) + iOHome(3) + iOHome(4)) Then
                mWorking.PlayerWithBall = 4
            Else
                mWorking.PlayerWithBall = 5
            End If
        ElseIf sRebounder = "Away" Then
            'Determine who rebounds the ball
            iRebCheck = RandomRange(1, iDAwayTotal)
            If iRebCheck <= iDAway(1) Then
                mWorking.PlayerWithBall = 1
            ElseIf iRebCheck > iDAway(1) And iRebCheck <= (iDAway(1) + iDAway(2)) Then
                mWorking.PlayerWithBall = 2
            ElseIf iRebCheck > iDAway(1) + iDAway(2) And iRebCheck <= (iDAway(1) + iDAway(2) + iDAway(3)) Then
                mWorking.PlayerWithBall = 3
            ElseIf iRebCheck > iDAway(1) + iDAway(2) + iDAway(3) And iRebCheck <= (iDAway(1) + iDAway(2) + iDAway(3) + iDAway(4)) Then
                mWorking.PlayerWithBall = 4
            Else
                mWorking.PlayerWithBall = 5
            End If
        End If
        'Set location
        For i = 1 To 16
            If sRebType = "Offensive" Then
                If mWorking.OffenseLocation(i) = mWorking.PlayerWithBall Then
                    mWorking.BallPosition = i
                End If
            Else
                If mWorking.DefenseLocation(i) = mWorking.PlayerWithBall Or mWorking.DefenseLocation2(i) = mWorking.PlayerWithBall Then
                    mWorking.BallPosition = i
                End If
            End If
        Next i

        'Give players a rebound only if there was no block
        If mPossession.PlayResult <> "Block" And mPossession.PlayResult <> "Block2" And mWorking.FoulOnPlay = False Or
                mPossession.PlayResult = "FT Miss" And mWorking.FoulOnPlay = True Then
            ' And binds tighter than Or, so a stat is credited when there was no block of either
            ' kind and no foul, or when the play was an "FT Miss" with FoulOnPlay set.
            If sRebounder = "Home" And sRebType = "Defensive" Then
                'Home player got a rebound
                mInGameStats(0, mWorking.PlayerWithBall).DRebs = mInGameStats(0, mWorking.PlayerWithBall).DRebs + 1
            ElseIf sRebounder = "Home" And sRebType = "Offensive" Then
                'Offensive rebound for Home player
                mInGameStats(0, mWorking.PlayerWithBall).ORebs = mInGameStats(0, mWorking.PlayerWithBall).ORebs + 1
            ElseIf sRebounder = "Away" And sRebType = "Defensive" Then
                'Defensive rebound for Away team
                mInGameStats(1, mWorking.PlayerWithBall).DRebs = mInGameStats(1, mWorking.PlayerWithBall).DRebs + 1
            ElseIf sRebounder = "Away" And sRebType = "Offensive" Then
                'Offensive rebound for away team
                mInGameStats(1, mWorking.PlayerWithBall).ORebs = mInGameStats(1, mWorking.PlayerWithBall).ORebs + 1
            End If
        End If

        ' The clock time for the rebound comes from GetTimeOffClock(2, 3). The shot-clock reset
        ' flag is True for a defensive rebound and False for an offensive one.
        j = GetTimeOffClock(2, 3)
        Call TakeTimeOff(j)

        'Reset shot clock
        If sRebType = "Defensive" Then
            Call ResetShotClock(True)
        Else
            Call ResetShotClock(False)
        End If

        ' Cleared only after the stat condition above has read it.
        mWorking.FoulOnPlay = False

        'Change possession if it is a defensive rebound
        If sRebType = "Defensive" Then
            ' NewPossession runs before the touch and the "DefRebound" line, so both use whatever
            ' Possession that call leaves. Exit Sub skips SecondChance and the "OffRebound" line.
            Call NewPossession()
            mPossession.PlayFlag = "ContinuePossession"
            Call DisplayPBP("DefRebound")
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches + 1
            Exit Sub
        Else
            ' Offensive rebound: a ball slot below 10 marks the play as a new possession.
            If mWorking.BallPosition < 10 Then
                mWorking.IsNewPossession = True
            End If
            ' At slots 12, 13, 15 and 16, a draw of 1 to 9 out of 100 (9%) keeps the possession
            ' going, and the other 91% go straight to a shot through CarryOutAction. Every other
            ' slot, including 14, just continues.
            If mWorking.BallPosition = 12 Or mWorking.BallPosition = 13 Or mWorking.BallPosition >= 15 Then
                iRand = RandomRange(1, 100)
                If iRand < 10 Then
                    mPossession.PlayFlag = "ContinuePossession"
                Else
                    mPossession.PlayerDecision = "Shot"
                    mPossession.PlayFlag = "CarryOutAction"
                End If
            Else
                mPossession.PlayFlag = "ContinuePossession"
            End If
        End If

        ' Reached only on offensive rebounds, since the defensive path exits above.
        mPossession.SecondChance = True

        'Give credit for the touch
        mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches + 1

        Call DisplayPBP("OffRebound")
    End Sub
#End Region

#Region "SHOOT"
    ''' <summary>
    ''' Takes one free throw by PlayerWithBall for the team in Possession. It updates the shooter's
    ''' stats, the score and plus/minus, counts down FoulShotsLeft, and once the trip is over sets
    ''' the next PlayFlag.
    ''' </summary>
    Private Sub ShootFreeThrow()
        'Shooting Free throws
        Dim iAddModifier As Integer
        Dim iRand, iCheck, i, j As Integer
        Dim bMatched As Boolean
        Dim iFrequency As Integer
        Dim iSuccess As Integer
        iSuccess = 0

        mWorking.BallPosition = 14

        iFrequency = RandomRange(1, 93)

        'Make modifications for energy and free throws
        j = CInt(Int(100 - mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_CurrentEnergy))
        ' j / 10 is a Double that is rounded back to Integer half-to-even: at energy 75, 25
        ' becomes 2.5 and rounds to 2; at energy 65, 35 becomes 3.5 and rounds to 4.
        j = j / 10
        ' The shot is made when the roll plus the fatigue penalty is at most Rating_FT. Example:
        ' at energy 80 the penalty is 2, so a rating of 80 makes on rolls 1 to 78, about 84%. At
        ' full energy the roll tops out at 93, so a rating of 93 or more always makes.
        iCheck = iFrequency + j

        'Update FTAs
        mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FTA = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FTA + 1

        'Determine if the free throw is made
        If iCheck <= mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_FT Then
            ' The attempt was already counted above, so FTA rises on every shot and FTM only on
            ' makes.
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FTM = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FTM + 1
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points + 1
            If mWorking.Possession = 0 Then
                mWorking.ScoreHome = mWorking.ScoreHome + 1
            ElseIf mWorking.Possession = 1 Then
                mWorking.ScoreAway = mWorking.ScoreAway + 1
            End If
            Call UpdateExtraTeamStats(1)
            iSuccess = 1
            mWorking.BasketScored = True
            mPossession.PlayResult = "1 Point"
        Else
            'Missed
            mPossession.PlayResult = "FT Miss"
            mWorking.BasketScored = False
        End If

        'Set the Foul Shots to the next 2 (automatic foul shot; the 0 is only a temp value)
        If mPossession.FoulShotsLeft = 11 Then
            ' A FoulShotsLeft of 11 is a marker value: this shot sets it to 0 on a miss, ending
            ' the trip, or to 1 on a make, leaving one more shot. Any other count just steps down,
            ' for example 2 to 1 to 0.
            If mPossession.PlayResult = "FT Miss" Then
                mPossession.FoulShotsLeft = 0
            Else
                mPossession.FoulShotsLeft = 1
            End If
        Else
            mPossession.FoulShotsLeft = mPossession.FoulShotsLeft - 1
        End If

        'Determine the verb
        iRand = RandomRange(1, 3)
        ' The 1-to-3 draw picks one of three phrasings. Each is appended to sGamePBP after an HTML
        ' "<br>" break.
        If mPossession.PlayResult = "1 Point" Then
            If iRand = 1 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " hits the free throw"
            ElseIf iRand = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " drops one in from the line"
            Else
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " sinks one from the charity stripe"
            End If
        Else
            If iRand = 1 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses the free throw"
            ElseIf iRand = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " throws up a brick from the line"
            Else
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " bounces the free throw off the rim"
            End If
        End If

        'Update -/+ stats
        If iSuccess > 0 Then
            ' On a make, each of the scoring team's five on-court slots gains iSuccess in OnFloor
            ' and each defender slot loses it.
            For i = 1 To 5 'iterate through the 5 starters
                mInGameStats(mWorking.Possession, i).OnFloor = mInGameStats(mWorking.Possession, i).OnFloor + iSuccess
                mInGameStats(mWorking.Defenders, i).OnFloor = mInGameStats(mWorking.Defenders, i).OnFloor - iSuccess
            Next i

            ' Roster entries 1 to 15 whose PlayerID matches none of the five mInGame slots are off
            ' the floor. Their OffFloor in mStats moves the same way: up for the scoring team,
            ' down for the other.
            For i = 1 To 15 'iterate through the stats of all players
                bMatched = False
                For j = 1 To 5 'iterate through the 5 starters
                    If mPlayers(mWorking.Possession, i).PlayerID = mInGame(mWorking.Possession, j).PlayerID Then
                        bMatched = True
                    End If
                Next j
                If bMatched = False Then
                    mStats(mWorking.Possession, i).OffFloor = mStats(mWorking.Possession, i).OffFloor + iSuccess
                End If
                bMatched = False
                For j = 1 To 5 'iterate through the 5 starters
                    If mPlayers(mWorking.Defenders, i).PlayerID = mInGame(mWorking.Defenders, j).PlayerID Then
                        bMatched = True
                    End If
                Next j
                If bMatched = False Then
                    mStats(mWorking.Defenders, i).OffFloor = mStats(mWorking.Defenders, i).OffFloor - iSuccess
                End If
            Next i
        End If

        ' While shots remain, PlayFlag is left as it was. A missed last shot makes the ball live
        ' and hands off to ReboundBallFT, which reads PlayResult "FT Miss". A made last shot runs
        ' CheckForSubs before NewPossession and then continues.
        If mPossession.FoulShotsLeft = 0 Then
            ShootingPlayer = 0
            ShootingTeam = 0
            'Is the ball successfully in-bounded?
            If mWorking.BasketScored = False Then
                mWorking.IsInbounds = True
                mWorking.IsDeadball = False
                mPossession.PlayFlag = "ReboundBallFT"
            Else
                'Switch possession
                CheckForSubs()
                mWorking.IsInbounds = False
                NewPossession()
                mPossession.PlayFlag = "ContinuePossession"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Takes one technical free throw. The class counter iTechShots counts down once per call. When
    ''' it reaches zero, possession goes to intTechPossession and play resumes from slot 1 as a new
    ''' possession.
    ''' </summary>
    Private Sub ShootTech()
        'Shooting FTs after technical fouls
        Dim iCheck, i, iRand As Integer

        ' Both technical flags are cleared on every shot, not only the first.
        mWorking.HomeTech = False
        mWorking.VisitorTech = False

        'First, determine who is the best FT shooter (or should take the FT)
        Dim iShooter As Integer
        Dim iSkill As Integer = 0
        Dim j As Integer
        ' Picks the highest Rating_FT among the five slots; strict > keeps the lower slot on a
        ' tie. PlayerWithBall moves with iShooter, so the make test and the play-by-play name the
        ' same player.
        For j = 1 To 5
            If mInGame(mWorking.Possession, j).Rating_FT > iSkill Then
                iShooter = j
                mWorking.PlayerWithBall = iShooter
                iSkill = mInGame(mWorking.Possession, j).Rating_FT
            End If
        Next j

        mWorking.BallPosition = 14

        iRand = RandomRange(1, 100)

        'Make modifications for energy and free throws
        j = CInt(Int(100 - mInGame(mWorking.Possession, iShooter).Rating_CurrentEnergy) * 5)
        ' The penalty here is half the missing energy: at energy 80, 20 times 5 is 100, and /10
        ' gives 10. A rating of 85 then makes on rolls 1 to 75 out of 100. An odd half rounds to
        ' even: at energy 73, 135 gives 13.5, which rounds to 14.
        j = j / 10
        iCheck = iRand + j

        'Update FTAs
        mInGameStats(mWorking.Possession, iShooter).FTA = mInGameStats(mWorking.Possession, iShooter).FTA + 1

        'Determine if the free throw is made
        iRand = RandomRange(1, 3)
        ' iCheck was fixed before iRand was drawn again, so this 1-to-3 draw only picks the
        ' phrasing. Unlike ShootFreeThrow, this routine leaves plus/minus, BasketScored and
        ' PlayResult untouched.
        If iCheck <= mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_FT Then
            mInGameStats(mWorking.Possession, iShooter).FTM = mInGameStats(mWorking.Possession, iShooter).FTM + 1
            mInGameStats(mWorking.Possession, iShooter).Points = mInGameStats(mWorking.Possession, iShooter).Points + 1
            If mWorking.Possession = 0 Then
                mWorking.ScoreHome = mWorking.ScoreHome + 1
            ElseIf mWorking.Possession = 1 Then
                mWorking.ScoreAway = mWorking.ScoreAway + 1
            End If
            Call UpdateExtraTeamStats(1)

            If iRand = 1 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " hits the free throw"
            ElseIf iRand = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " drops one in from the line"
            Else
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " sinks one from the charity stripe"
            End If
        Else
            'Missed
            If iRand = 1 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses the free throw"
            ElseIf iRand = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " throws up a brick from the line"
            Else
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " bounces the free throw off the rim"
            End If
        End If

        'Now, check the status of possession (if this is the second of two FTs then the current team will
        'retain possession of the ball)
        iTechShots = iTechShots - 1
        ' On the last technical shot, Defenders becomes the opposite side of the restored
        ' Possession and intTechPossession returns to 0. CheckForSubs runs after both are set.
        ' While shots remain, nothing else changes, so PlayFlag stays as it was.
        If iTechShots = 0 Then
            'Retain possession of the ball
            mWorking.Possession = intTechPossession
            If mWorking.Possession = 0 Then
                mWorking.Defenders = 1
            Else
                mWorking.Defenders = 0
            End If
            intTechPossession = 0

            'Switch from the defense to the offense on substitutions
            CheckForSubs()

            'Ball in play after a regular FT
            mWorking.IsInbounds = False
            mWorking.BallPosition = 1

            mWorking.IsNewPossession = True
            mPossession.PlayFlag = "ContinuePossession"
        End If
    End Sub

    ''' <summary>
    ''' Lays out a fast break. It picks one defender, intBack, to stay back, and builds four-entry
    ''' offensive and defensive lists. It then wipes the floor and places everyone at slots 16, 15,
    ''' 6, 11 and 1, and hands off through "FastBreakShot".
    ''' </summary>
    Private Sub FastBreak()
        'Runs a fast break using the chosen offense/defense
        Dim i, j, k As Integer
        Dim iOffPos(5), iDefPos(5) As Integer
        Dim bUsed(5) As Boolean
        mWorking.PotentialAssistBy = 0

        ' For DefenseSet 5 or below, intBack is the value in the lowest-numbered occupied
        ' OffenseLocation slot. For 6, it is the last defender whose DefendedBy is the ball
        ' handler, and without a match it keeps its old value. For 7 to 9 it is slot 3, for 10 it
        ' is slot 1, and above 10 it keeps its old value.
        If mPossession.DefenseSet <= 5 Then
            intBack = 0
            For i = 1 To 16
                If mWorking.OffenseLocation(i) > 0 Then
                    If intBack = 0 Then
                        intBack = mWorking.OffenseLocation(i)
                    End If
                End If
            Next i
        ElseIf mPossession.DefenseSet = 6 Then
            For i = 1 To 5
                If mInGame(mWorking.Defenders, i).DefendedBy = mWorking.PlayerWithBall Then
                    intBack = i
                End If
            Next i
        ElseIf mPossession.DefenseSet <= 9 Then
            intBack = 3
        ElseIf mPossession.DefenseSet = 10 Then
            intBack = 1
        End If


        'This is a "catch all" statement to ensure that the intBack holds a value
        If intBack = 0 Then
            ' A leftover 0 becomes slot 1, so a defender is always placed beside the ball.
            intBack = 1
        End If

        'Clear the array
        For i = 1 To 4
            iOffPos(i) = 0
            iDefPos(i) = 0
        Next i
        For i = 1 To 5
            bUsed(i) = False
        Next i

        'By Position / Press
        If mPossession.DefenseSet <= 6 Then
            ' Two passes run, and the one where i equals Defenders fills iDefPos from
            ' OffenseLocation values, skipping intBack. The other fills iOffPos from
            ' DefenseLocation values, skipping the ball handler, with bUsed dropping repeats. k
            ' restarts each pass, so both lists start at 1 in slot order.
            For i = 0 To 1
                k = 0
                For j = 1 To 15
                    If mWorking.Defenders = i Then
                        'DEFENSE
                        If mWorking.OffenseLocation(j) > 0 And mWorking.OffenseLocation(j) <> intBack Then
                            k = k + 1
                            iDefPos(k) = mWorking.OffenseLocation(j)
                        End If
                    Else
                        'OFFENSE
                        If mWorking.DefenseLocation(j) > 0 And mWorking.DefenseLocation(j) <> mWorking.PlayerWithBall Then
                            If Not bUsed(mWorking.DefenseLocation(j)) Then
                                bUsed(mWorking.DefenseLocation(j)) = True
                                k = k + 1
                                iOffPos(k) = mWorking.DefenseLocation(j)
                            End If
                        End If
                    End If
                Next j
            Next i
        ElseIf mPossession.DefenseSet = 7 Then
            'Man-to-man
            If mWorking.PlayerWithBall = 1 Then
                iOffPos(1) = 4
                iOffPos(2) = 2
                iOffPos(3) = 3
                iOffPos(4) = 5
            ElseIf mWorking.PlayerWithBall = 2 Then
                iOffPos(1) = 4
                iOffPos(2) = 1
                iOffPos(3) = 3
                iOffPos(4) = 5
            ElseIf mWorking.PlayerWithBall = 3 Then
                iOffPos(1) = 4
                iOffPos(2) = 2
                iOffPos(3) = 1
                iOffPos(4) = 5
            End If
            iDefPos(1) = 2
            iDefPos(2) = 1
            iDefPos(3) = 4
            iDefPos(4) = 5
        ElseIf mPossession.DefenseSet <= 9 Then
            'Triangle-and-two
            If mWorking.PlayerWithBall = 2 Then
                iOffPos(1) = 1
                iOffPos(2) = 3
                iOffPos(3) = 4
                iOffPos(4) = 5
            ElseIf mWorking.PlayerWithBall = 3 Then
                iOffPos(1) = 1
                iOffPos(2) = 5
                iOffPos(3) = 2
                iOffPos(4) = 4
            ElseIf mWorking.PlayerWithBall = 4 Then
                iOffPos(1) = 1
                iOffPos(2) = 3
                iOffPos(3) = 2
                iOffPos(4) = 5
            ElseIf mWorking.PlayerWithBall = 5 Then
                iOffPos(1) = 1
                iOffPos(2) = 3
                iOffPos(3) = 2
                iOffPos(4) = 4
            End If
            iDefPos(1) = 2
            iDefPos(2) = 1
            iDefPos(3) = 4
            iDefPos(4) = 5
        ElseIf mPossession.DefenseSet = 10 Then
            'Defense - 2-2-1
            If mWorking.PlayerWithBall = 1 Then
                iOffPos(1) = 2
                iOffPos(2) = 3
                iOffPos(3) = 4
                iOffPos(4) = 5
            ElseIf mWorking.PlayerWithBall = 2 Then
                iOffPos(1) = 1
                iOffPos(2) = 4
                iOffPos(3) = 3
                iOffPos(4) = 5
            End If
            iDefPos(1) = 2
            iDefPos(2) = 4
            iDefPos(3) = 3
            iDefPos(4) = 5
        End If

        ' All three arrays are wiped, DefenseLocation2 included, so after the break no slot has a
        ' second defender.
        For i = 1 To 16
            mWorking.OffenseLocation(i) = 0
            mWorking.DefenseLocation(i) = 0
            mWorking.DefenseLocation2(i) = 0
        Next i

        ' The ball, the ball handler and intBack share slot 16. Entry 1 of both lists goes to slot
        ' 15, entry 2 to slot 6, entry 3 to slot 11 and entry 4 to slot 1.
        mWorking.BallPosition = 16
        mWorking.OffenseLocation(16) = mWorking.PlayerWithBall
        mWorking.DefenseLocation(16) = intBack

        mWorking.OffenseLocation(15) = iOffPos(1)
        mWorking.OffenseLocation(6) = iOffPos(2)
        mWorking.OffenseLocation(11) = iOffPos(3)
        mWorking.OffenseLocation(1) = iOffPos(4)
        mWorking.DefenseLocation(15) = iDefPos(1)
        mWorking.DefenseLocation(6) = iDefPos(2)
        mWorking.DefenseLocation(11) = iDefPos(3)
        mWorking.DefenseLocation(1) = iDefPos(4)

        ' The shot itself is left to whatever routine handles the "FastBreakShot" flag.
        mPossession.PlayFlag = "FastBreakShot"
    End Sub

#End Region

End Class
