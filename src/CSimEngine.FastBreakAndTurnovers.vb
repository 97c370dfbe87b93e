' Resolves fast-break shots after a steal, end-of-clock heaves and turnovers, together with the
' possession and clock bookkeeping they share. PassStealFastBreak lays out the court: it picks a
' trailing defender into the class-level intBack, may pass the ball ahead, and sets PlayFlag to
' "FastBreakShot". FastBreakShot then resolves the shot against that same intBack. Each play
' reports its outcome only through mPossession.PlayFlag ("ReboundBall", "ShootFreeThrow" or
' "ContinuePossession"). TurnoverBall must run before NewPossession, because NewPossession swaps
' Possession and Defenders, and TakeTimeOff must run before anything that resets the shot clock
' from the game clock.
Imports EVVITO.ModGlobals

Partial Public Class CSimEngine

    ''' <summary>
    ''' Runs 4 to 7 seconds off, then takes one of three outcomes: an offensive foul that turns the
    ''' ball over, a defensive foul by intBack, or an unfouled shot that can be blocked. Every
    ''' outcome is charged to shot location 16, the spot PassStealFastBreak puts the ball in. It
    ''' relies on intBack, and on PotentialAssistBy, both already set by PassStealFastBreak.
    ''' </summary>
    Private Sub FastBreakShot()
        Dim intX As Integer
        Dim intStep As Integer
        Dim intFGChance As Integer
        Dim intOnFloor As Integer
        Dim intBlockChance As Integer
        Dim bFound As Boolean
        Dim pbpPlayType As String
        Dim intMinSecs As Integer = 4
        Dim intMaxSecs As Integer = 7
        ' The clock is run down before any outcome is decided, so free throws and the next
        ' possession see the reduced game clock.
        Dim intSecsOff As Integer = CInt(GetTimeOffClock(intMinSecs, intMaxSecs))
        TakeTimeOff(intSecsOff)
        ' VB's Or evaluates both sides, so RandomRange is drawn on every call. A lone defender
        ' (intBack of 1) gets the offensive-foul check only on a roll of 5 to 10, while any other
        ' intBack always gets it.
        If RandomRange(1, 10) >= 5 Or intBack > 1 Then
            mWorking.FoulOnPlay = CheckForOffFoul()
        Else
            mWorking.FoulOnPlay = False
        End If
        intOnFloor = 0
        ' TurnoverBall must come before NewPossession. It credits stats through Possession and
        ' Defenders, which NewPossession swaps. It also reads FoulOnPlay, which NewPossession
        ' clears.
        If mWorking.FoulOnPlay = True Then
            TurnoverBall()
            NewPossession()
            CheckForSubs()
            mPossession.PlayFlag = "ContinuePossession"
            Exit Sub
        End If
        intFGChance = RandomRange(1, 100)
        ' A defender with 5 fouls in mInGameStats is not whistled here, and the play goes on as an
        ' unfouled shot.
        If intFGChance <= mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_DrawFoul And mInGameStats(mWorking.Defenders, intBack).Fouls < 5 Then
            ' The draw-foul check compares a 1 to 100 roll with the handler's Rating_DrawFoul, so
            ' a rating of 12 gives a 12 percent chance.
            mWorking.FoulOnPlay = True
            ' The False argument keeps any shot clock of 20 or more. A lower one is raised to 20,
            ' or set to the remaining seconds late in the half.
            ResetShotClock(False)
            mWorking.IsDeadball = True
            mWorking.IsInbounds = False
            mWorking.IsTimeout = False
            mWorking.IsNewPossession = True
            mPossession.NewPlayStarted = True
            mInGameStats(mWorking.Defenders, intBack).Fouls = mInGameStats(mWorking.Defenders, intBack).Fouls + 1
            ' When Defenders is 0 the home team committed the foul, so home team fouls rise and
            ' the away side gets the bonus. The count is capped at 10, and the bonus starts at the
            ' seventh foul.
            If mWorking.Defenders = 0 Then
                mWorking.TeamFoulsHome = mWorking.TeamFoulsHome + 1
                If mWorking.TeamFoulsHome > 10 Then mWorking.TeamFoulsHome = 10
                If mWorking.TeamFoulsHome >= 7 Then
                    mWorking.BonusAway = True
                    ShootingPlayer = mWorking.PlayerWithBall
                    ShootingTeam = mWorking.Possession
                End If
            Else
                mWorking.TeamFoulsAway = mWorking.TeamFoulsAway + 1
                If mWorking.TeamFoulsAway > 10 Then mWorking.TeamFoulsAway = 10
                If mWorking.TeamFoulsAway >= 7 Then
                    mWorking.BonusHome = True
                    ShootingPlayer = mWorking.PlayerWithBall
                    ShootingTeam = mWorking.Possession
                End If
            End If
            ' After the foul, a second roll of 1 to 25 makes the shot (a 25 percent chance). The
            ' basket counts and a single free throw follows.
            intFGChance = RandomRange(1, 100)
            If intFGChance <= 25 Then
                mWorking.BasketScored = True
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA + 1
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGM = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGM + 1
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocA(16) = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocA(16) + 1
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocM(16) = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocM(16) + 1
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points + 2
                If mWorking.Possession = 0 Then
                    mWorking.ScoreHome = mWorking.ScoreHome + 2
                Else
                    mWorking.ScoreAway = mWorking.ScoreAway + 2
                End If
                mTeam(mWorking.Possession).FastBreakPoints = mTeam(mWorking.Possession).FastBreakPoints + 2
                UpdateExtraTeamStats(2)
                pbpPlayType = "FBMake"
                intOnFloor = 2
            Else
                ' A missed fouled shot adds nothing to FGA or FGLocA. It only leads to two free
                ' throws.
                mWorking.BasketScored = False
                mWorking.IsInbounds = False
                pbpPlayType = "FBMiss"
            End If
        Else
            mWorking.FoulOnPlay = False
            intFGChance = RandomRange(1, 100)
            ' Block chance is 30 percent of the rating above 30, truncated. A Rating_Block of 80
            ' gives Int(15) = 15 percent, and a rating of 30 gives 0.
            intBlockChance = Int((mInGame(mWorking.Defenders, intBack).Rating_Block - 30) * 0.3)
            If RandomRange(1, 100) <= intBlockChance Then
                ' Setting the roll to 500 skips both the make and the miss tests, so the blocked
                ' branch is taken.
                intFGChance = 500
            End If
            ' An unblocked shot scores on rolls 1 to 95 and misses on 96 to 100. A miss or a block
            ' leaves IsInbounds True and leads to a rebound.
            If intFGChance <= 95 Then
                mWorking.BasketScored = True
                mWorking.IsInbounds = False
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA + 1
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGM = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGM + 1
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocA(16) = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocA(16) + 1
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocM(16) = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocM(16) + 1
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points + 2
                If mWorking.Possession = 0 Then
                    mWorking.ScoreHome = mWorking.ScoreHome + 2
                Else
                    mWorking.ScoreAway = mWorking.ScoreAway + 2
                End If
                mTeam(mWorking.Possession).FastBreakPoints = mTeam(mWorking.Possession).FastBreakPoints + 2
                UpdateExtraTeamStats(2)
                pbpPlayType = "FBMake"
                intOnFloor = 2
            ElseIf intFGChance <= 100 Then
                'missed shot
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA + 1
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocA(16) = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocA(16) + 1
                mWorking.BasketScored = False
                mWorking.IsInbounds = True
                pbpPlayType = "FBMiss"
            Else
                'blocked shot
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA + 1
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocA(16) = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocA(16) + 1
                mInGameStats(mWorking.Defenders, intBack).Blocks = mInGameStats(mWorking.Defenders, intBack).Blocks + 1
                mWorking.BasketScored = False
                mWorking.IsInbounds = True
                ' The blocker becomes intDefender, the class-level defender field that
                ' TurnoverBall also charges.
                intDefender = intBack
                pbpPlayType = "Blocked"
            End If
        End If
        ' PotentialAssistBy is nonzero only when PassStealFastBreak passed the ball ahead. The
        ' passer gets an assist on any scored basket, including an and-one. A "Blocked" play type
        ' keeps its name.
        If mWorking.PotentialAssistBy > 0 Then
            If mWorking.BasketScored = True Then mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Assists = mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Assists + 1
            If pbpPlayType = "FBMiss" Then
                pbpPlayType = "FBMisswPass"
            ElseIf pbpPlayType = "FBMake" Then
                pbpPlayType = "FBMakewPass"
            End If
        End If
        DisplayPBP(pbpPlayType)
        ' intOnFloor is nonzero only on a basket. The points are added to the scoring team's five
        ' on-court slots and subtracted from the defending five, as a running plus-minus.
        If intOnFloor > 0 Then
            For intX = 1 To 5
                mInGameStats(mWorking.Possession, intX).OnFloor = mInGameStats(mWorking.Possession, intX).OnFloor + intOnFloor
                mInGameStats(mWorking.Defenders, intX).OnFloor = mInGameStats(mWorking.Defenders, intX).OnFloor - intOnFloor
            Next intX
            ' For both teams, each of the 12 roster players not matched by PlayerID to one of the
            ' five on-court players gets the same amount in OffFloor. Scorers add it and defenders
            ' subtract it.
            For intX = 1 To 12
                bFound = False
                For intStep = 1 To 5
                    If mPlayers(mWorking.Possession, intX).PlayerID = mInGame(mWorking.Possession, intStep).PlayerID Then
                        bFound = True
                    End If
                Next intStep
                If bFound = False Then mStats(mWorking.Possession, intX).OffFloor = mStats(mWorking.Possession, intX).OffFloor + intOnFloor
                bFound = False
                For intStep = 1 To 5
                    If mPlayers(mWorking.Defenders, intX).PlayerID = mInGame(mWorking.Defenders, intStep).PlayerID Then
                        bFound = True
                    End If
                Next intStep
                If bFound = False Then mStats(mWorking.Defenders, intX).OffFloor = mStats(mWorking.Defenders, intX).OffFloor - intOnFloor
            Next intX
        End If
        ' A miss or block with no foul goes to a rebound. Possession is not changed here, so the
        ' rebound logic decides who gets the ball.
        If mWorking.BasketScored = False And mWorking.FoulOnPlay = False Then
            mPossession.PlayFlag = "ReboundBall"
            Exit Sub
        End If
        If mWorking.FoulOnPlay = True Then
            ShootingPlayer = mWorking.PlayerWithBall
            ShootingTeam = mWorking.Possession
            CheckForSubs()
            ' The shooter and team are recorded before CheckForSubs, which can change the lineup.
            ' A made basket gives one free throw, and a miss gives two.
            If mWorking.BasketScored = True Then
                mPossession.IsShootingFoul = True
                mPossession.FoulShotsLeft = 1
                mPossession.PlayFlag = "ShootFreeThrow"
            Else
                mPossession.IsShootingFoul = True
                mPossession.FoulShotsLeft = 2
                mPossession.PlayFlag = "ShootFreeThrow"
            End If
            Exit Sub
        Else
            ' Only an unfouled make reaches here, so the ball changes hands at once.
            mPossession.PlayResult = "2 Points"
            NewPossession()
            mPossession.PlayFlag = "ContinuePossession"
        End If
    End Sub

    ''' <summary>
    ''' Sets up a fast break after a steal. Entries still in OffenseLocation are treated as the side
    ''' now defending: intBack is taken from them and ends up in DefenseLocation(16). Entries in
    ''' DefenseLocation are treated as the side now attacking. DefenseSet picks the method: for
    ''' values up to 6 it reads the current court arrays, and for 7 to 10 it uses fixed player
    ''' numbers.
    ''' </summary>
    Private Sub PassStealFastBreak()
        Dim intX As Integer
        Dim intY As Integer
        Dim intZ As Integer
        Dim intDefense(4) As Integer
        Dim intOffense(4) As Integer
        Dim bFound(5) As Boolean
        mWorking.PotentialAssistBy = 0
        intBack = 0
        ' For DefenseSet up to 6, the trailing defender is the first nonzero entry when
        ' OffenseLocation is scanned from slot 1 to 16. If every slot is empty it falls back to
        ' player 1.
        If mPossession.DefenseSet <= 6 Then
            For intX = 1 To 16
                If mWorking.OffenseLocation(intX) > 0 Then
                    If intBack = 0 Then
                        intBack = mWorking.OffenseLocation(intX)
                    End If
                End If
            Next intX
            If intBack = 0 Then
                intBack = 1
            End If
        ElseIf mPossession.DefenseSet = 7 Or mPossession.DefenseSet = 9 Or mPossession.DefenseSet = 10 Then
            intBack = 5
        ElseIf mPossession.DefenseSet = 8 Then
            If mWorking.PlayerWithBall = 1 Then
                intBack = 4
            Else
                intBack = 5
            End If
        End If
        mWorking.BallPosition = 16
        mPossession.PlayFlag = "FastBreakShot"
        ' A roll below 85 (84 of 100 values) passes ahead to a teammate before the shot.
        ' DefenseSet 10 forces a roll of 1, so it always passes.
        intX = RandomRange(1, 100)
        If mPossession.DefenseSet = 10 Then intX = 1
        If intX < 85 Then
            ' bFound(5) serves here only as a loop flag; the array is cleared again before its
            ' use below.
            bFound(5) = False
            ' The loop redraws until the target differs from the ball handler. Any value from 1 to
            ' 5 can come up, so it ends.
            If mPossession.DefenseSet <= 6 Then
                Do While bFound(5) = False
                    intZ = RandomRange(1, 5)
                    If intZ <> mWorking.PlayerWithBall Then
                        bFound(5) = True
                    End If
                Loop
            ElseIf mPossession.DefenseSet <= 9 Then
                intZ = RandomRange(4, 5)
                ' The target is 4 or 5, and 9 minus a clash gives the other one. If the handler is
                ' 4 and the draw is 4, the pass goes to 5.
                If intZ = mWorking.PlayerWithBall Then intZ = 9 - intZ
            ElseIf mPossession.DefenseSet = 10 Then
                intZ = RandomRange(1, 2)
                If intZ = 1 Then intZ = 3 Else intZ = 5
                ' The target is 3 or 5, and 8 minus a clash swaps them (3 becomes 5, 5 becomes 3).
                If intZ = mWorking.PlayerWithBall Then intZ = 8 - intZ
            End If
            ' The passer is kept as a possible assist. FastBreakShot credits it only on a basket,
            ' and TurnoverBall charges it when the decision is "Pass".
            mWorking.PotentialAssistBy = mWorking.PlayerWithBall
            mWorking.PlayerWithBall = intZ
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches + 1
        End If
        For intX = 1 To 4
            intDefense(intX) = 0
            intOffense(intX) = 0
        Next intX
        If mPossession.DefenseSet <= 6 Then
            ' Each of the two passes takes a different branch, because Defenders is 0 or 1.
            ' bFound is cleared per pass so a player listed in several slots is taken once.
            ' Excluding intBack or the ball handler leaves at most four players, and any unfilled
            ' entry stays 0. Slot 16 is not scanned.
            For intX = 0 To 1
                For intY = 1 To 5
                    bFound(intY) = False
                Next intY
                intZ = 0
                For intY = 1 To 15
                    If mWorking.Defenders = intX Then
                        If mWorking.OffenseLocation(intY) > 0 And mWorking.OffenseLocation(intY) <> intBack Then
                            If bFound(mWorking.OffenseLocation(intY)) = False Then
                                bFound(mWorking.OffenseLocation(intY)) = True
                                intZ = intZ + 1
                                intOffense(intZ) = mWorking.OffenseLocation(intY)
                            End If
                        End If
                    Else
                        If mWorking.DefenseLocation(intY) > 0 And mWorking.DefenseLocation(intY) <> mWorking.PlayerWithBall Then
                            If bFound(mWorking.DefenseLocation(intY)) = False Then
                                bFound(mWorking.DefenseLocation(intY)) = True
                                intZ = intZ + 1
                                intDefense(intZ) = mWorking.DefenseLocation(intY)
                            End If
                        End If
                    End If
                Next intY
            Next intX
        ElseIf mPossession.DefenseSet = 7 Then
            If mWorking.PlayerWithBall = 1 Then
                intDefense(1) = 5
                intDefense(2) = 4
                intDefense(3) = 2
                intDefense(4) = 3
            ElseIf mWorking.PlayerWithBall = 2 Then
                intDefense(1) = 5
                intDefense(2) = 4
                intDefense(3) = 1
                intDefense(4) = 3
            ElseIf mWorking.PlayerWithBall = 4 Then
                intDefense(1) = 5
                intDefense(2) = 1
                intDefense(3) = 2
                intDefense(4) = 3
            ElseIf mWorking.PlayerWithBall = 5 Then
                intDefense(1) = 4
                intDefense(2) = 1
                intDefense(3) = 2
                intDefense(4) = 3
            End If
            intOffense(1) = 1
            intOffense(2) = 3
            intOffense(3) = 2
            intOffense(4) = 4
        ElseIf mPossession.DefenseSet <= 9 Then
            If mWorking.PlayerWithBall = 1 Then
                intDefense(1) = 5
                intDefense(2) = 4
                intDefense(3) = 2
                intDefense(4) = 3
            ElseIf mWorking.PlayerWithBall = 2 Then
                intDefense(1) = 5
                intDefense(2) = 4
                intDefense(3) = 1
                intDefense(4) = 3
            ElseIf mWorking.PlayerWithBall = 4 Then
                intDefense(1) = 5
                intDefense(2) = 1
                intDefense(3) = 2
                intDefense(4) = 3
            ElseIf mWorking.PlayerWithBall = 5 Then
                intDefense(1) = 4
                intDefense(2) = 1
                intDefense(3) = 2
                intDefense(4) = 3
            End If
            ' intBack is 4 or 5 here, and the first trailing spot gets the other one. Players 2, 3
            ' and 1 follow.
            If intBack = 4 Then
                intOffense(1) = 5
            Else
                intOffense(1) = 4
            End If
            intOffense(2) = 2
            intOffense(3) = 3
            intOffense(4) = 1
        ElseIf mPossession.DefenseSet = 10 Then
            If mWorking.PlayerWithBall = 3 Then
                intDefense(1) = 5
                intDefense(2) = 4
                intDefense(3) = 2
                intDefense(4) = 1
            ElseIf mWorking.PlayerWithBall = 5 Then
                intDefense(1) = 3
                intDefense(2) = 4
                intDefense(3) = 2
                intDefense(4) = 1
            End If
            ' intBack is 5 here, and players 3 and 4 share the handler's side. The shooter's
            ' teammate among them is listed first.
            If mWorking.PlayerWithBall = 3 Then
                intOffense(1) = 3
                intOffense(2) = 4
            Else
                intOffense(1) = 4
                intOffense(2) = 3
            End If
            intOffense(3) = 2
            intOffense(4) = 1
        End If
        ' All three location arrays are cleared first, so no old position survives.
        ' DefenseLocation2 is left empty.
        For intX = 1 To 16
            mWorking.OffenseLocation(intX) = 0
            mWorking.DefenseLocation(intX) = 0
            mWorking.DefenseLocation2(intX) = 0
        Next intX
        ' Slot 16 holds the ball handler and intBack, matching BallPosition 16. The four teammates
        ' on each side go to slots 15, 6, 11 and 1, in list order.
        mWorking.OffenseLocation(16) = mWorking.PlayerWithBall
        mWorking.DefenseLocation(16) = intBack
        mWorking.OffenseLocation(15) = intDefense(1)
        mWorking.OffenseLocation(6) = intDefense(2)
        mWorking.OffenseLocation(11) = intDefense(3)
        mWorking.OffenseLocation(1) = intDefense(4)
        mWorking.DefenseLocation(15) = intOffense(1)
        mWorking.DefenseLocation(6) = intOffense(2)
        mWorking.DefenseLocation(11) = intOffense(3)
        mWorking.DefenseLocation(1) = intOffense(4)
    End Sub

    ''' <summary>
    ''' Resolves a last-second heave from shot location 1. It is a three-point attempt worth 3
    ''' points, and it runs off the value of mWorking.Seconds.
    ''' </summary>
    Private Sub Heave()
        Dim intX As Integer
        Dim intY As Integer
        Dim intFGChance As Integer
        Dim intOnFloor As Integer
        Dim pbpPlayType As String
        Dim intT As Integer = mWorking.Seconds

        TakeTimeOff(intT)
        RandomRange(1, 10)
        intOnFloor = 0
        mWorking.FoulOnPlay = False
        intFGChance = RandomRange(1, 100)
        ' The make chance is a tenth of Rating_3PT, truncated, plus 5. A rating of 72 gives 7 + 5
        ' = 12, so rolls 1 to 12 score. Even a rating of 0 leaves 5 percent.
        intT = Int(mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_3PT * 0.1) + 5
        If intFGChance <= intT Then
            'made shot
            mWorking.BasketScored = True
            mWorking.IsInbounds = False
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA3 = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA3 + 1
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGM3 = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGM3 + 1
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocA(1) = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocA(1) + 1
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocM(1) = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocM(1) + 1
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points + 3
            If mWorking.Possession = 0 Then
                mWorking.ScoreHome = mWorking.ScoreHome + 3
            Else
                mWorking.ScoreAway = mWorking.ScoreAway + 3
            End If
            UpdateExtraTeamStats(3)
            pbpPlayType = "HeaveMake"
            intOnFloor = 3
        Else
            'missed shot
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA3 = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA3 + 1
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocA(1) = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocA(1) + 1
            mWorking.BasketScored = False
            mWorking.IsInbounds = True
            pbpPlayType = "HeaveMiss"
        End If
        DisplayPBP(pbpPlayType)
        ' This is the same on-court plus-minus and off-floor update as in FastBreakShot, using 3
        ' points.
        If intOnFloor > 0 Then
            Dim bFound As Boolean
            For intX = 1 To 5
                mInGameStats(mWorking.Possession, intX).OnFloor = mInGameStats(mWorking.Possession, intX).OnFloor + intOnFloor
                mInGameStats(mWorking.Defenders, intX).OnFloor = mInGameStats(mWorking.Defenders, intX).OnFloor - intOnFloor
            Next intX
            For intX = 1 To 12
                bFound = False
                For intY = 1 To 5
                    If mPlayers(mWorking.Possession, intX).PlayerID = mInGame(mWorking.Possession, intY).PlayerID Then
                        bFound = True
                    End If
                Next intY
                If bFound = False Then mStats(mWorking.Possession, intX).OffFloor = mStats(mWorking.Possession, intX).OffFloor + intOnFloor
                bFound = False
                For intY = 1 To 5
                    If mPlayers(mWorking.Defenders, intX).PlayerID = mInGame(mWorking.Defenders, intY).PlayerID Then
                        bFound = True
                    End If
                Next intY
                If bFound = False Then mStats(mWorking.Defenders, intX).OffFloor = mStats(mWorking.Defenders, intX).OffFloor - intOnFloor
            Next intX
        End If
        ' A miss leaves possession unchanged for the rebound. A make hands the ball over through
        ' NewPossession.
        If mWorking.BasketScored = False Then
            mPossession.PlayFlag = "ReboundBall"
            Exit Sub
        Else
            mPossession.PlayResult = "3 Points"
            NewPossession()
            mPossession.PlayFlag = "ContinuePossession"
        End If
    End Sub

    ''' <summary>
    ''' Charges a turnover while Possession and Defenders still name the team that lost the ball, so
    ''' it must run before NewPossession. On a "Pass" decision the passer in PotentialAssistBy is
    ''' charged, and otherwise the ball handler. The defender in intDefender gets TOForced and a
    ''' touch.
    ''' </summary>
    Private Sub TurnoverBall()
        If mWorking.FoulOnPlay = False Then
            If mPossession.PlayerDecision = "Pass" Then
                mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Turnovers = mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Turnovers + 1
                mInGameStats(mWorking.Defenders, intDefender).TOForced = mInGameStats(mWorking.Defenders, intDefender).TOForced + 1
                mInGameStats(mWorking.Defenders, intDefender).Touches = mInGameStats(mWorking.Defenders, intDefender).Touches + 1
            Else
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Turnovers = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Turnovers + 1
                mInGameStats(mWorking.Defenders, intDefender).TOForced = mInGameStats(mWorking.Defenders, intDefender).TOForced + 1
                mInGameStats(mWorking.Defenders, intDefender).Touches = mInGameStats(mWorking.Defenders, intDefender).Touches + 1
            End If
            mWorking.IsNewPossession = True
        Else
            ' With FoulOnPlay set, the play is an offensive foul. The ball handler gets the
            ' turnover, and intDefender is credited with a charge instead of a touch. The ball
            ' does not change hands here; callers follow with NewPossession.
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Turnovers = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Turnovers + 1
            mInGameStats(mWorking.Defenders, intDefender).TOForced = mInGameStats(mWorking.Defenders, intDefender).TOForced + 1
            mInGameStats(mWorking.Defenders, intDefender).Charges = mInGameStats(mWorking.Defenders, intDefender).Charges + 1
            mWorking.IsNewPossession = True
        End If
    End Sub

    ''' <summary>
    ''' Gives the ball to the other team and clears all per-possession state. BasketScored is read
    ''' but left as is, so callers see the last result.
    ''' </summary>
    Private Sub NewPossession()
        FatiguePlayers()
        mWorking.BallPosition = 0
        mWorking.PotentialAssistBy = 0
        ' The full reset reads only the game clock, so its place before the team swap does not
        ' matter. It does need any time runoff to be done already.
        ResetShotClock(True)
        Dim intX As Integer = mWorking.Possession
        mWorking.Possession = mWorking.Defenders
        mWorking.Defenders = intX
        mWorking.IsNewPossession = True
        mWorking.TimeOffClock = 0
        ' After a made basket the inbound flag is cleared. Otherwise the value set by the last
        ' play is kept.
        If mWorking.BasketScored = True Then mWorking.IsInbounds = False
        With mPossession
            .PlayerDecision = ""
            .DesiredLocation = ""
            .PlayResult = ""
            .PassTarget = 0
            .IsShootingFoul = False
            .FoulShotsLeft = 0
            .PassesNeeded = 0
            .NewPlayStarted = True
            .PassedOffDrive = False
            .PassedOffDouble = False
            .SecondChance = False
            .MadeRightPass = False
        End With
        mWorking.FoulOnPlay = False
        ShootingTeam = 0
        ShootingPlayer = 0
        TimeOutFlag = False
        TimeOutTeam = -1
        ' The defensive matchups for all ten on-court slots go back to their DefendedByOrig
        ' values.
        For intX = 0 To 1
            For intY As Integer = 1 To 5
                mInGame(intX, intY).DefendedBy = mInGame(intX, intY).DefendedByOrig
            Next intY
        Next intX
    End Sub

    ''' <summary>
    ''' HSeconds is the whole time left in the half, and Minutes and Seconds are derived from it.
    ''' The shot clock is reduced by the full amount asked for and is not clamped.
    ''' </summary>
    Public Sub TakeTimeOff(intSecs As Integer)
        Dim intX As Integer
        Dim intY As Integer
        Dim intT As Integer
        With mWorking
            intT = .Minutes
            .HSeconds = .HSeconds - intSecs
            .ShotClock = .ShotClock - intSecs
            ' Seconds beyond the end of the half are not counted. With 3 left and 7 asked,
            ' HSeconds is -4, intSecs becomes 3 and HSeconds becomes 0. Only the clipped amount is
            ' added to playing time and time since timeout.
            If .HSeconds < 0 Then
                intSecs = intSecs + .HSeconds
                .HSeconds = 0
            End If
            ' Int floors the division, so an HSeconds of 125 gives 2 minutes and 5 seconds.
            .Seconds = .HSeconds Mod 60
            .Minutes = Int(.HSeconds / 60)
            If .Seconds <= 0 And .Minutes <= 0 Then
                .Seconds = 0
                .Minutes = 0
            End If
            .TimeOffClock = .TimeOffClock + intSecs
            For intX = 0 To 1
                For intY = 1 To 5
                    mInGameStats(intX, intY).SecondsPlayed = mInGameStats(intX, intY).SecondsPlayed + intSecs
                Next intY
            Next intX
            ' A media timeout is flagged when a call moves the minute count from exactly 16, 12, 8
            ' or 4 down to one less. A single call that drops from 16 to 14 does not flag one.
            If (intT = 16 And .Minutes = 15) Or (intT = 12 And .Minutes = 11) Or (intT = 8 And .Minutes = 7) Or (intT = 4 And .Minutes = 3) Then
                mWorking.MediaTimeOut = True
            End If
        End With
        ' Both teams' time since their last timeout grows by the clipped amount.
        intHTimeSinceTO = intHTimeSinceTO + intSecs
        intVTimeSinceTO = intVTimeSinceTO + intSecs
    End Sub

    ''' <summary>
    ''' Never sets the shot clock above the time left in the half. True resets to 30, and False only
    ''' raises it to a floor of 20.
    ''' </summary>
    Private Sub ResetShotClock(bFull As Boolean)
        If bFull Then
            ' With a minute or more left the full 30 always fits. Under a minute, 0:18 gives a
            ' shot clock of 18.
            If mWorking.Minutes > 0 Then
                mWorking.ShotClock = 30
            Else
                If mWorking.Seconds >= 30 Then
                    mWorking.ShotClock = 30
                Else
                    mWorking.ShotClock = mWorking.Seconds
                End If
            End If
        Else
            ' A shot clock at 20 or above is kept. With 0:12 left and a shot clock of 25, the shot
            ' clock becomes 12.
            If mWorking.Minutes > 0 Then
                If mWorking.ShotClock < 20 Then
                    mWorking.ShotClock = 20
                End If
            Else
                If mWorking.Seconds >= 20 Then
                    If mWorking.ShotClock < 20 Then
                        mWorking.ShotClock = 20
                    End If
                Else
                    mWorking.ShotClock = mWorking.Seconds
                End If
            End If
        End If
    End Sub
End Class
