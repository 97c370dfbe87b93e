Partial Public Class gamescreen
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    ''' <summary>
    ''' Advances one step of a press for the current possession. The branch is chosen from
    ''' mPossession.DefenseSet (6 to 10) and mPossession.PressStage, and the next step is left in
    ''' mPossession.PlayFlag. A PlayFlag of "RunPress" means the press continues; every other flag
    ''' set here ends it. A DefenseSet outside 6 to 10 reaches no branch and changes nothing unless
    ''' the foul check fires. FastForward only skips the MoveLoop and ball animations; the clock,
    ''' play-by-play and possession changes run the same either way.
    ''' </summary>
    Private Sub RunPress()
        ' TempChance, i and j are reused across branches. i holds each new roll, and in the stage
        ' loops it is also the counter. j holds the team press rating from those loops. TempChance
        ' holds the threshold for whichever roll comes next. None of the three keeps a value from
        ' one call to the next, because each is assigned again before it is read on every path.
        Dim TempChance As Integer, i As Integer, j As Integer
        ' WasStolen, IsTurnover and BreakAway are locals, so Visual Basic starts each of them at
        ' False on every call. The set 6 outcome chain relies on this. IsTurnover is assigned only
        ' when there was no steal or foul, and BreakAway only when there was also no mistake, yet
        ' the ElseIf tests below read all three.
        Dim WasStolen As Boolean
        Dim IsTurnover As Boolean
        Dim BreakAway As Boolean
        ' ExitNow is True only on paths that end the press with the ball brought up and PlayFlag
        ' "DetermineAction". Nothing in the stage logic reads it. Its only reader is the block
        ' after the DefenseSet chain, which draws new defense and offense sets.
        Dim ExitNow As Boolean

        ExitNow = False
        ' The foul check runs only when the defending team's IntFoul is 1, and it runs before any
        ' press stage. A foul found here skips all DefenseSet and stage logic and goes straight to
        ' the dead-ball branch at the bottom.
        If mTeam(mWorking.Defenders).IntFoul = 1 Then mWorking.FoulOnPlay = CheckForFoul(True) Else mWorking.FoulOnPlay = False
        ' CheckForFoul's result is kept in mWorking.FoulOnPlay rather than in a local. That is how
        ' the set 6 outcome chain further down can see a foul left by the steal check, and how the
        ' value stays available after this method returns.
        If mWorking.FoulOnPlay = False Then
            ' Set 6 takes two calls. Stage 1 only moves to stage 2 with the "HalfUp" animation.
            ' The next call settles the whole press in one pass, so set 6 never uses stages 3 to
            ' 7.
            If mPossession.DefenseSet = 6 Then
                If mPossession.PressStage = 1 Then
                    mWorking.FoulOnPlay = False
                    WasStolen = False
                    BreakAway = False
                    ' PlayFlag stays "RunPress" and PressStage becomes 2, so the next call goes to
                    ' the set 6 Else branch. The pause between the two calls is what lets the
                    ' "HalfUp" animation play before the press is resolved.
                    mPossession.PlayFlag = "RunPress"
                    mPossession.PressStage = 2
                    ' The stage change is made before the animation check, so fast-forwarding only
                    ' skips the drawing. The next call reaches stage 2 either way.
                    If FastForward = False Then
                        sMoveType = "HalfUp"
                        MoveLoop()
                    End If
                Else
                    ' Set 6 rates the press by one player only: the defender assigned to the ball
                    ' handler, using awareness for set 6 plus 10, with no cap. Example: awareness
                    ' 55 gives 65, so rolls 1 to 65 start the one-on-one and rolls 66 to 100 let
                    ' the ball come up unchallenged. A result of 100 or more makes the one-on-one
                    ' certain.
                    TempChance = mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Rating_DefenseAware(mPossession.DefenseSet) + 10
                    ' This single roll decides whether set 6 goes to the one-on-one or lets the
                    ' ball up. TempChance is not capped, so a defender awareness of 90 or more
                    ' gives 100 or more, and every roll up to 100 then starts the one-on-one.
                    i = RandomRange(1, 100)
                    If i <= TempChance Then
                        ' The clock comes off before CheckOneonOne runs. Every one-on-one outcome
                        ' therefore costs 5 to 7, whether it is a ball-up, a steal, a mistake, a
                        ' ten-second call or a foul. If GetTimeOffClock returns a fraction, CInt
                        ' rounds it to the nearest whole number, and halves go to the even number.
                        TakeTimeOff(CInt(GetTimeOffClock(5, 7)))
                        ' An "Offense" result ends the press with the ball brought up after 5 to 7
                        ' off the clock. Any other result goes through the steal, mistake and
                        ' ten-second checks below.
                        If CheckOneonOne() = "Offense" Then
                            ' BallPosition 1 with "DetermineAction" hands the possession to
                            ' half-court play. PlayerWithBall is not changed here, so the
                            ' offense-set rule at the end judges the handler who already had the
                            ' ball.
                            mWorking.BallPosition = 1
                            mPossession.PlayFlag = "DetermineAction"
                            ' The play-by-play text is written before the FastForward check. The
                            ' ball-up line therefore appears even when MoveLoop is skipped.
                            DisplayPBP("BallUp")
                            ExitNow = True
                            ' bDefReady is cleared on every ball-up exit in this method, always
                            ' together with ExitNow. The turnover and foul exits leave it
                            ' untouched.
                            bDefReady = False
                            If FastForward = False Then
                                sMoveType = "BallUp"
                                MoveLoop()
                            End If
                        Else
                            ' Order matters here. The stolen dribble is tested first. An offensive
                            ' mistake is tested only if there was no steal, and the ten-second
                            ' check only if there was no mistake, so at most one of WasStolen,
                            ' IsTurnover and BreakAway ends up True. Every outcome branch below
                            ' also requires FoulOnPlay to be False, so a foul left set by these
                            ' checks goes to the foul branch instead.
                            WasStolen = CheckForStolenDribble()
                            ' PlayerDecision is set after CheckForStolenDribble has run, so that
                            ' check sees the earlier value. The assignment is unconditional inside
                            ' this Else, so every non-"Offense" one-on-one leaves "Drive" in
                            ' PlayerDecision, including steals and fouls.
                            mPossession.PlayerDecision = "Drive"
                            ' Visual Basic's And evaluates both sides, which causes no harm here
                            ' because both sides are plain field and local reads. If the steal
                            ' check sets a foul, both later checks are skipped, so IsTurnover and
                            ' BreakAway stay False and the foul ElseIf below is the one that runs.
                            If WasStolen = False And mWorking.FoulOnPlay = False Then
                                IsTurnover = CheckForOffenseMistake()
                                If IsTurnover = False Then BreakAway = CheckForTenSeconds()
                            End If
                            ' After a stolen dribble, rolls of 11 to 100 (90%) start a fast break.
                            ' The rest restart at ball position 1 with the possession continuing.
                            If WasStolen = True And mWorking.FoulOnPlay = False Then
                                ' TurnoverBall runs before the fast-break roll and before the ball
                                ' is placed. The placement code reads the mWorking.Possession that
                                ' TurnoverBall leaves. NewPossession is called last, after the
                                ' sprite position is set.
                                TurnoverBall()
                                If RandomRange(1, 100) > 10 Then
                                    mPossession.PlayFlag = "FastBreak"
                                Else
                                    mWorking.BallPosition = 1
                                    mPossession.PlayFlag = "ContinuePossession"
                                End If
                                ' The ball sprite is placed next to the ball handler, using the
                                ' mWorking.Possession and PlayerWithBall left by TurnoverBall. The
                                ' +2 and +30 horizontal offsets swap between halves: in half 1,
                                ' possession 0 gets +2, and in half 2, possession 1 gets +2.
                                If mWorking.Half = 1 Then
                                    If mWorking.Possession = 0 Then
                                        LocationBall_L = LocationHome_L(mWorking.PlayerWithBall) + 2
                                        ' The vertical offset is +8 in all four cases. Only the
                                        ' location table (home or away) and the horizontal offset
                                        ' change. Example: in half 1 with possession 0 and
                                        ' LocationHome_L(3) = 200, the ball's left edge goes to
                                        ' 202. In half 2 with possession 0, the same player gives
                                        ' 230.
                                        LocationBall_T = LocationHome_T(mWorking.PlayerWithBall) + 8
                                    Else
                                        LocationBall_L = LocationAway_L(mWorking.PlayerWithBall) + 30
                                        LocationBall_T = LocationAway_T(mWorking.PlayerWithBall) + 8
                                    End If
                                Else
                                    If mWorking.Possession = 1 Then
                                        LocationBall_L = LocationAway_L(mWorking.PlayerWithBall) + 2
                                        LocationBall_T = LocationAway_T(mWorking.PlayerWithBall) + 8
                                    Else
                                        LocationBall_L = LocationHome_L(mWorking.PlayerWithBall) + 30
                                        LocationBall_T = LocationHome_T(mWorking.PlayerWithBall) + 8
                                    End If
                                End If
                                ' LocationBall_L and LocationBall_T are assigned whether or not
                                ' FastForward is set. Only the redraw is skipped, so the stored
                                ' ball position is current for any later draw.
                                If FastForward = False Then UpdateBallAnimation()
                                NewPossession()
                            ElseIf WasStolen = False And IsTurnover = True And mWorking.FoulOnPlay = False Then
                                ' With bHeldBall set, the possession arrow decides who gets the
                                ' ball. If the offense holds the arrow, it keeps the ball for an
                                ' inbound: IsInbounds is False, BallPosition is 0, and
                                ' substitutions are checked. Otherwise the ball changes hands like
                                ' any other turnover.
                                If bHeldBall = False Then
                                    ' This is a plain turnover: the ball changes hands and play
                                    ' goes on from ball position 1. BallPosition is assigned after
                                    ' NewPossession, so whatever NewPossession leaves in
                                    ' BallPosition is replaced with 1.
                                    TurnoverBall()
                                    NewPossession()
                                    mWorking.BallPosition = 1
                                    mPossession.PlayFlag = "ContinuePossession"
                                Else
                                    ' Example: with Possession 1 and PossessionArrow 1, the
                                    ' offense keeps the ball and inbounds from position 0. With
                                    ' Possession 1 and PossessionArrow 0, TurnoverBall and
                                    ' NewPossession run and play goes on from position 1.
                                    If mWorking.Possession = mWorking.PossessionArrow Then
                                        mWorking.IsInbounds = False
                                        mWorking.BallPosition = 0
                                        ' CheckForSubs runs only on the branch where the offense
                                        ' keeps the ball through the arrow. The other turnover
                                        ' branches here change possession without it.
                                        CheckForSubs()
                                        mPossession.PlayFlag = "ContinuePossession"
                                    Else
                                        TurnoverBall()
                                        NewPossession()
                                        mWorking.BallPosition = 1
                                        mPossession.PlayFlag = "ContinuePossession"
                                    End If
                                    ' The arrow is changed after every held ball, whichever team
                                    ' got the ball.
                                    ChangeArrow()
                                End If
                            ElseIf WasStolen = False And BreakAway = True And mWorking.FoulOnPlay = False Then
                                ' A ten-second result is handled exactly like a non-held-ball
                                ' mistake. The ball changes hands and play goes on from position
                                ' 1. Unlike the stolen dribble, there is no fast-break roll and
                                ' the ball sprite is not placed.
                                TurnoverBall()
                                NewPossession()
                                mWorking.BallPosition = 1
                                mPossession.PlayFlag = "ContinuePossession"
                            ElseIf WasStolen = False And IsTurnover = False And BreakAway = False And mWorking.FoulOnPlay = False Then
                                ' Reaching this branch means no steal, mistake, ten-second call or
                                ' foul. The ball comes up just as on the "Offense" result, and the
                                ' clock already came off, so this path also costs 5 to 7.
                                mWorking.BallPosition = 1
                                mPossession.PlayFlag = "DetermineAction"
                                DisplayPBP("BallUp")
                                ExitNow = True
                                bDefReady = False
                                If FastForward = False Then
                                    sMoveType = "BallUp"
                                    MoveLoop()
                                End If
                            ElseIf mWorking.FoulOnPlay = True Then
                                ' In this branch, Defenders 0 is compared against TeamFoulsHome
                                ' and Defenders 1 against TeamFoulsAway. The two blocks are
                                ' separate Ifs, so a Defenders value other than 0 or 1 leaves
                                ' PlayFlag as it was. Unlike the foul branch at the end, this one
                                ' sets neither IsDeadball nor substitutions, and it takes no extra
                                ' clock.
                                If mWorking.Defenders = 0 And mWorking.TeamFoulsHome >= 7 Then
                                    mPossession.IsShootingFoul = True
                                    ' Example: 7, 8 or 9 team fouls give FoulShotsLeft 11, and 10
                                    ' or more give 2. IsShootingFoul is set only when the line is
                                    ' reached. Below 7 it is not reset, so it keeps whatever value
                                    ' it held before.
                                    If mWorking.TeamFoulsHome < 10 Then mPossession.FoulShotsLeft = 11 Else mPossession.FoulShotsLeft = 2
                                    mPossession.PlayFlag = "ShootFreeThrow"
                                ElseIf mWorking.Defenders = 0 And mWorking.TeamFoulsHome < 7 Then
                                    mPossession.PlayFlag = "ContinuePossession"
                                End If
                                If mWorking.Defenders = 1 And mWorking.TeamFoulsAway >= 7 Then
                                    mPossession.IsShootingFoul = True
                                    ' This repeats the home rule for the away side. Example:
                                    ' TeamFoulsAway 9 gives 11, 12 gives 2, and 5 sends play on
                                    ' with "ContinuePossession".
                                    If mWorking.TeamFoulsAway < 10 Then mPossession.FoulShotsLeft = 11 Else mPossession.FoulShotsLeft = 2
                                    mPossession.PlayFlag = "ShootFreeThrow"
                                ElseIf mWorking.Defenders = 1 And mWorking.TeamFoulsAway < 7 Then
                                    mPossession.PlayFlag = "ContinuePossession"
                                End If
                            End If
                        End If
                    Else
                        ' On a roll above TempChance, the ball comes up uncontested with 3 to 5
                        ' off the clock, which is less than the one-on-one path takes.
                        TakeTimeOff(CInt(GetTimeOffClock(3, 5)))
                        ' PlayerWithBall is not changed on this path. The offense-set rule at the
                        ' end therefore sees the same handler that started the press.
                        mWorking.BallPosition = 1
                        mPossession.PlayFlag = "DetermineAction"
                        DisplayPBP("BallUp")
                        ExitNow = True
                        bDefReady = False
                        If FastForward = False Then
                            sMoveType = "BallUp"
                            MoveLoop()
                        End If
                    End If
                End If
            ElseIf mPossession.DefenseSet = 7 Then
                ' Sets 7, 8 and 9 share one stage cycle. Stage 1 goes to 2 and stage 7 goes to 4,
                ' each with the setup animation. Stages 2 and 4 then either pass the ball up
                ' (stage 5) or, from stage 2 only, reverse it to player 3 (stage 3). Stage 3
                ' swings the ball back and moves to stage 7. The reversal test requires stage 2,
                ' so a press reaches stage 3 at most once and cannot cycle through reversals
                ' indefinitely. Stage 5 ends the press with the ball up.
                If mPossession.PressStage = 1 Or mPossession.PressStage = 7 Then
                    mWorking.FoulOnPlay = False
                    WasStolen = False
                    BreakAway = False
                    mPossession.PlayFlag = "RunPress"
                    ' Entry from stage 7 only happens after a reversal through stage 3. Sending it
                    ' to stage 4 instead of 2 is what blocks a second reversal, because the
                    ' reversal test below requires stage 2.
                    If mPossession.PressStage = 1 Then mPossession.PressStage = 2 Else mPossession.PressStage = 4
                    If FastForward = False Then
                        ' All three of sets 7, 8 and 9 use one setup animation for both entry
                        ' stages. The set-specific animation names appear only here and in each
                        ' set's reversal branch.
                        sMoveType = "Start1211"
                        MoveLoop()
                    End If
                ElseIf mPossession.PressStage = 2 Or mPossession.PressStage = 4 Then
                    ' The loop reuses i as its counter; i is overwritten by the roll right after,
                    ' so nothing depends on its loop value.
                    j = 0
                    For i = 1 To 5
                        ' Only slots 1 to 5 of the defending side are read, and they are read at
                        ' the current DefenseSet. The rating therefore changes whenever a
                        ' substitution changes those slots, even in the middle of a press.
                        j += mInGame(mWorking.Defenders, i).Rating_DefenseAware(mPossession.DefenseSet)
                    Next
                    ' The team press rating is the floored average of the five defenders'
                    ' awareness for this DefenseSet, plus 10, capped at 90. Example: ratings
                    ' summing to 300 give 60 + 10 = 70. A sum of 420 gives 94, which is held to
                    ' 90.
                    j = Int(j / 5) + 10
                    If j > 90 Then j = 90
                    ' This first roll splits the press into the trap path, on a roll of j or less,
                    ' and the pass-or-steal path, on a higher roll. A higher team rating makes the
                    ' trap path more likely.
                    i = RandomRange(1, 100)
                    ' The roll against j splits the press into two paths. On a roll of j or less,
                    ' half of j is the chance of the trap pass below. On a roll above j,
                    ' TempChance comes from 100 - j instead. Example: with j = 70, TempChance here
                    ' is 35.
                    If i <= j Then
                        TempChance = Int(j / 2)
                        ' This second roll is independent of the first. If each roll is equally
                        ' likely over 1 to 100, then with j = 70 the trap pass is reached 70% ×
                        ' 35% = 24.5% of the time.
                        i = RandomRange(1, 100)
                        If i <= TempChance Then
                            ' A third roll is taken before the clock runs and before the handler
                            ' is tested. Only this value picks the receiver in both handler
                            ' branches below.
                            i = RandomRange(1, 100)
                            ' Every press pass in sets 7 to 10 takes 1 to 2 off the clock. The
                            ' longer runoffs belong only to the stage 5 ball-up and to set 10's
                            ' trap start.
                            TakeTimeOff(CInt(GetTimeOffClock(1, 2)))
                            ' The receiver depends on the ball handler. From player 1, a roll of
                            ' 20 or less throws to player 4, otherwise to player 2. From any other
                            ' handler, 20 or less throws to player 5, otherwise to player 1.
                            ' PlayerWithBall and PotentialAssistBy are set before the steal check,
                            ' so TurnoverBall runs with the intended receiver as PlayerWithBall.
                            If mWorking.PlayerWithBall = 1 Then
                                If i <= 20 Then
                                    mWorking.PotentialAssistBy = 1
                                    mWorking.PlayerWithBall = 4
                                    ' Each trap-pass branch passes its own fixed argument pair to
                                    ' CheckForStolenPressPass. Here it is (1,1), and the other set
                                    ' 7 branches use (1,2), (2,1) and (2,3). Receiver and
                                    ' PotentialAssistBy are already set when the check runs.
                                    WasStolen = CheckForStolenPressPass(1, 1)
                                    If WasStolen = True Then
                                        TurnoverBall()
                                        NewPossession()
                                        ' PlayResult is assigned after NewPossession, so it holds
                                        ' "PassStolen" no matter what NewPossession left there.
                                        ' The fast-break roll comes after both calls.
                                        mPossession.PlayResult = "PassStolen"
                                        ' After a stolen trap pass in set 7, rolls of 30 to 100
                                        ' (71%) start a fast break. The rest continue from ball
                                        ' position 1.
                                        If RandomRange(1, 100) >= 30 Then
                                            mPossession.PlayFlag = "FastBreak"
                                        Else
                                            mWorking.BallPosition = 1
                                            mPossession.PlayFlag = "ContinuePossession"
                                        End If
                                        ' The "Pass" animation plays after possession has already
                                        ' changed. The screen shows the pass being thrown while
                                        ' the data already reflects the steal.
                                        If FastForward = False Then
                                            sMoveType = "Pass"
                                            MoveLoop()
                                        End If
                                    Else
                                        ' A completed trap pass leaves PlayFlag at "RunPress" and
                                        ' moves to stage 5. The next call then runs the ball-up,
                                        ' with the receiver set here as handler and the passer as
                                        ' PotentialAssistBy.
                                        DisplayPBP("PressPass")
                                        mPossession.PlayFlag = "RunPress"
                                        mPossession.PressStage = 5
                                        If FastForward = False Then
                                            sMoveType = "Pass"
                                            MoveLoop()
                                        End If
                                    End If
                                Else
                                    ' This mirrors the branch above. Rolls above 20 go to player
                                    ' 2, and the steal check gets (1,2). The steal and completion
                                    ' handling are identical.
                                    mWorking.PotentialAssistBy = 1
                                    mWorking.PlayerWithBall = 2
                                    WasStolen = CheckForStolenPressPass(1, 2)
                                    If WasStolen = True Then
                                        TurnoverBall()
                                        NewPossession()
                                        mPossession.PlayResult = "PassStolen"
                                        If RandomRange(1, 100) >= 30 Then
                                            mPossession.PlayFlag = "FastBreak"
                                        Else
                                            mWorking.BallPosition = 1
                                            mPossession.PlayFlag = "ContinuePossession"
                                        End If
                                        If FastForward = False Then
                                            sMoveType = "Pass"
                                            MoveLoop()
                                        End If
                                    Else
                                        DisplayPBP("PressPass")
                                        mPossession.PlayFlag = "RunPress"
                                        mPossession.PressStage = 5
                                        If FastForward = False Then
                                            sMoveType = "Pass"
                                            MoveLoop()
                                        End If
                                    End If
                                End If
                            Else
                                ' This branch covers every handler other than 1, not just player
                                ' 2. PotentialAssistBy is set to the literal 2 rather than copied
                                ' from PlayerWithBall, so it reads 2 even if another slot held the
                                ' ball.
                                If i <= 20 Then
                                    mWorking.PotentialAssistBy = 2
                                    mWorking.PlayerWithBall = 5
                                    WasStolen = CheckForStolenPressPass(2, 1)
                                    If WasStolen = True Then
                                        TurnoverBall()
                                        NewPossession()
                                        mPossession.PlayResult = "PassStolen"
                                        If RandomRange(1, 100) >= 30 Then
                                            mPossession.PlayFlag = "FastBreak"
                                        Else
                                            mWorking.BallPosition = 1
                                            mPossession.PlayFlag = "ContinuePossession"
                                        End If
                                        If FastForward = False Then
                                            sMoveType = "Pass"
                                            MoveLoop()
                                        End If
                                    Else
                                        DisplayPBP("PressPass")
                                        mPossession.PlayFlag = "RunPress"
                                        mPossession.PressStage = 5
                                        If FastForward = False Then
                                            sMoveType = "Pass"
                                            MoveLoop()
                                        End If
                                    End If
                                Else
                                    mWorking.PotentialAssistBy = 2
                                    ' From a handler other than 1, rolls above 20 send the ball to
                                    ' player 1 with check arguments (2,3). The remaining handling
                                    ' matches the other trap-pass branches.
                                    mWorking.PlayerWithBall = 1
                                    WasStolen = CheckForStolenPressPass(2, 3)
                                    If WasStolen = True Then
                                        TurnoverBall()
                                        NewPossession()
                                        mPossession.PlayResult = "PassStolen"
                                        If RandomRange(1, 100) >= 30 Then
                                            mPossession.PlayFlag = "FastBreak"
                                        Else
                                            mWorking.BallPosition = 1
                                            mPossession.PlayFlag = "ContinuePossession"
                                        End If
                                        If FastForward = False Then
                                            sMoveType = "Pass"
                                            MoveLoop()
                                        End If
                                    Else
                                        DisplayPBP("PressPass")
                                        mPossession.PlayFlag = "RunPress"
                                        mPossession.PressStage = 5
                                        If FastForward = False Then
                                            sMoveType = "Pass"
                                            MoveLoop()
                                        End If
                                    End If
                                End If
                            End If
                        Else
                            ' This roll is taken afresh and is separate from the first two.
                            ' Example: at stage 2 with j = 70, this point is reached 70% × 65% =
                            ' 45.5% of the time, and about 40% of that, roughly 18.2% overall,
                            ' reverses to player 3.
                            i = RandomRange(1, 100)
                            ' From stage 2 only, a roll of 40 or less reverses the ball to player
                            ' 3 (stage 3), with the previous handler saved in PotentialAssistBy.
                            ' From stage 4, or on a higher roll, the ball passes between players 1
                            ' and 2 and the press moves to stage 5.
                            If i <= 40 And mPossession.PressStage = 2 Then
                                TakeTimeOff(CInt(GetTimeOffClock(1, 2)))
                                ' PotentialAssistBy keeps the passer to player 3. Stage 3 reads it
                                ' on the next call to decide which of players 1 and 2 gets the
                                ' ball back.
                                mWorking.PotentialAssistBy = mWorking.PlayerWithBall
                                mWorking.PlayerWithBall = 3
                                DisplayPBP("PressPass")
                                mPossession.PlayFlag = "RunPress"
                                mPossession.PressStage = 3
                                If FastForward = False Then
                                    sMoveType = "Reverse1211"
                                    MoveLoop()
                                End If
                            Else
                                TakeTimeOff(CInt(GetTimeOffClock(1, 2)))
                                ' Any handler other than 1 passes to player 1 here. At stage 4 the
                                ' handler is always 1 or 2, because stage 3 sets one of those two.
                                If mWorking.PlayerWithBall = 1 Then
                                    mWorking.PotentialAssistBy = 1
                                    mWorking.PlayerWithBall = 2
                                Else
                                    mWorking.PotentialAssistBy = 2
                                    mWorking.PlayerWithBall = 1
                                End If
                                DisplayPBP("PressPass")
                                mPossession.PlayFlag = "RunPress"
                                mPossession.PressStage = 5
                                If FastForward = False Then
                                    sMoveType = "Pass"
                                    MoveLoop()
                                End If
                            End If
                        End If
                    Else
                        ' Example: j = 70 gives Int(30 / 2) = 15, so a roll of 15 or less sets
                        ' "PassStealFastBreak". The same j gives Int(30 * 0.3) = 9 in set 8 and 3
                        ' in sets 9 and 10. At the cap of 90, the values are 5, 3 and 1.
                        TempChance = Int((100 - j) / 2)
                        ' With j = 70 and TempChance 15, this branch is reached 30% of the time
                        ' and 15% of that sets "PassStealFastBreak", giving 4.5% overall. At the
                        ' cap of 90 it becomes 10% × 5% = 0.5%.
                        i = RandomRange(1, 100)
                        If i <= TempChance Then
                            TakeTimeOff(CInt(GetTimeOffClock(1, 2)))
                            If mWorking.PlayerWithBall = 1 Then
                                mWorking.PotentialAssistBy = 1
                                mWorking.PlayerWithBall = 2
                            Else
                                mWorking.PotentialAssistBy = 2
                                mWorking.PlayerWithBall = 1
                            End If
                            DisplayPBP("PressPass")
                            ' "PassStealFastBreak" does not call TurnoverBall or NewPossession and
                            ' leaves PressStage unchanged. The handler and assister are left as
                            ' set for the pass, and the flag passes the outcome to whatever code
                            ' handles that flag next.
                            mPossession.PlayFlag = "PassStealFastBreak"
                            If FastForward = False Then
                                sMoveType = "Pass"
                                MoveLoop()
                            End If
                        Else
                            ' A roll above TempChance completes the pass between players 1 and 2
                            ' and moves to stage 5. This is the same result as a non-reversal roll
                            ' on the trap path.
                            TakeTimeOff(CInt(GetTimeOffClock(1, 2)))
                            If mWorking.PlayerWithBall = 1 Then
                                mWorking.PotentialAssistBy = 1
                                mWorking.PlayerWithBall = 2
                            Else
                                mWorking.PotentialAssistBy = 2
                                mWorking.PlayerWithBall = 1
                            End If
                            DisplayPBP("PressPass")
                            mPossession.PlayFlag = "RunPress"
                            mPossession.PressStage = 5
                            If FastForward = False Then
                                sMoveType = "Pass"
                                MoveLoop()
                            End If
                        End If
                    End If
                ElseIf mPossession.PressStage = 3 Then
                    ' PotentialAssistBy still holds the handler who passed to player 3, so the
                    ' ball goes back to the other of players 1 and 2. Player 3 then becomes the
                    ' potential assister, and stage 7 restarts the setup as stage 4.
                    TakeTimeOff(CInt(GetTimeOffClock(1, 2)))
                    If mWorking.PotentialAssistBy = 1 Then
                        mWorking.PlayerWithBall = 2
                    Else
                        mWorking.PlayerWithBall = 1
                    End If
                    mWorking.PotentialAssistBy = 3
                    DisplayPBP("PressPass")
                    mPossession.PlayFlag = "RunPress"
                    mPossession.PressStage = 7
                    If FastForward = False Then
                        sMoveType = "Pass"
                        MoveLoop()
                    End If
                ElseIf mPossession.PressStage = 5 Then
                    ' Stage 5 ends the press, running 2 to 4 off the clock before the offense sets
                    ' up.
                    TakeTimeOff(CInt(GetTimeOffClock(2, 4)))
                    mWorking.BallPosition = 1
                    mPossession.PlayFlag = "DetermineAction"
                    DisplayPBP("BallUp")
                    ' Setting ExitNow here is what makes the block after the DefenseSet chain draw
                    ' a new defense set and possibly a new offense set.
                    ExitNow = True
                    bDefReady = False
                    If FastForward = False Then
                        sMoveType = "BallUp"
                        MoveLoop()
                    End If
                End If
            ElseIf mPossession.DefenseSet = 8 Then
                ' Set 8 runs the same stage cycle as set 7, with "Start122" and "Reverse122" in
                ' place of the set 7 animations. The differences are in the trap-pass receivers,
                ' the steal-check arguments and the fast-break rule.
                If mPossession.PressStage = 1 Or mPossession.PressStage = 7 Then
                    mWorking.FoulOnPlay = False
                    WasStolen = False
                    BreakAway = False
                    mPossession.PlayFlag = "RunPress"
                    If mPossession.PressStage = 1 Then mPossession.PressStage = 2 Else mPossession.PressStage = 4
                    If FastForward = False Then
                        sMoveType = "Start122"
                        MoveLoop()
                    End If
                ElseIf mPossession.PressStage = 2 Or mPossession.PressStage = 4 Then
                    j = 0
                    For i = 1 To 5
                        j += mInGame(mWorking.Defenders, i).Rating_DefenseAware(mPossession.DefenseSet)
                    Next
                    ' Example: ratings summing to 299 give 299 / 5 = 59.8, which floors to 59 and
                    ' becomes 69. That is one point below what a sum of 300 gives.
                    j = Int(j / 5) + 10
                    If j > 90 Then j = 90
                    i = RandomRange(1, 100)
                    If i <= j Then
                        TempChance = Int(j / 2)
                        i = RandomRange(1, 100)
                        If i <= TempChance Then
                            i = RandomRange(1, 100)
                            TakeTimeOff(CInt(GetTimeOffClock(1, 2)))
                            If mWorking.PlayerWithBall = 1 Then
                                ' Set 8 moves the long-pass cut to 30, so rolls 1 to 30 go to
                                ' player 4 or 5 and rolls 31 to 100 go to player 2 or 1. The steal
                                ' checks get (1,4), (1,3), (2,5) and (2,2).
                                If i <= 30 Then
                                    mWorking.PotentialAssistBy = 1
                                    mWorking.PlayerWithBall = 4
                                    WasStolen = CheckForStolenPressPass(1, 4)
                                    If WasStolen = True Then
                                        TurnoverBall()
                                        NewPossession()
                                        mPossession.PlayResult = "PassStolen"
                                        ' A fast break in set 8 needs both a roll of 60 or more
                                        ' (41%) and an Athletic rating of 60 or more in slot 4.
                                        ' The rating is read after NewPossession, from whichever
                                        ' side mWorking.Possession names at that point. Passes to
                                        ' player 2 use the roll alone.
                                        If RandomRange(1, 100) >= 60 And mInGame(mWorking.Possession, 4).Rating_Athletic >= 60 Then
                                            mPossession.PlayFlag = "FastBreak"
                                        Else
                                            mWorking.BallPosition = 1
                                            mPossession.PlayFlag = "ContinuePossession"
                                        End If
                                        If FastForward = False Then
                                            sMoveType = "Pass"
                                            MoveLoop()
                                        End If
                                    Else
                                        DisplayPBP("PressPass")
                                        mPossession.PlayFlag = "RunPress"
                                        mPossession.PressStage = 5
                                        If FastForward = False Then
                                            sMoveType = "Pass"
                                            MoveLoop()
                                        End If
                                    End If
                                Else
                                    mWorking.PotentialAssistBy = 1
                                    mWorking.PlayerWithBall = 2
                                    WasStolen = CheckForStolenPressPass(1, 3)
                                    If WasStolen = True Then
                                        TurnoverBall()
                                        NewPossession()
                                        mPossession.PlayResult = "PassStolen"
                                        ' The pass to player 2 needs only a roll of 60 or more for
                                        ' a fast break, which is 41% if rolls are uniform. The
                                        ' long-pass branches add the Athletic test.
                                        If RandomRange(1, 100) >= 60 Then
                                            mPossession.PlayFlag = "FastBreak"
                                        Else
                                            mWorking.BallPosition = 1
                                            mPossession.PlayFlag = "ContinuePossession"
                                        End If
                                        If FastForward = False Then
                                            sMoveType = "Pass"
                                            MoveLoop()
                                        End If
                                    Else
                                        DisplayPBP("PressPass")
                                        mPossession.PlayFlag = "RunPress"
                                        mPossession.PressStage = 5
                                        If FastForward = False Then
                                            sMoveType = "Pass"
                                            MoveLoop()
                                        End If
                                    End If
                                End If
                            Else
                                If i <= 30 Then
                                    mWorking.PotentialAssistBy = 2
                                    mWorking.PlayerWithBall = 5
                                    WasStolen = CheckForStolenPressPass(2, 5)
                                    If WasStolen = True Then
                                        TurnoverBall()
                                        NewPossession()
                                        mPossession.PlayResult = "PassStolen"
                                        ' This is the same two-part test as the pass to player 4,
                                        ' but it reads the Athletic rating in slot 5. It is read
                                        ' after NewPossession, from the side mWorking.Possession
                                        ' then names.
                                        If RandomRange(1, 100) >= 60 And mInGame(mWorking.Possession, 5).Rating_Athletic >= 60 Then
                                            mPossession.PlayFlag = "FastBreak"
                                        Else
                                            mWorking.BallPosition = 1
                                            mPossession.PlayFlag = "ContinuePossession"
                                        End If
                                        If FastForward = False Then
                                            sMoveType = "Pass"
                                            MoveLoop()
                                        End If
                                    Else
                                        DisplayPBP("PressPass")
                                        mPossession.PlayFlag = "RunPress"
                                        mPossession.PressStage = 5
                                        If FastForward = False Then
                                            sMoveType = "Pass"
                                            MoveLoop()
                                        End If
                                    End If
                                Else
                                    mWorking.PotentialAssistBy = 2
                                    mWorking.PlayerWithBall = 1
                                    WasStolen = CheckForStolenPressPass(2, 2)
                                    If WasStolen = True Then
                                        TurnoverBall()
                                        NewPossession()
                                        mPossession.PlayResult = "PassStolen"
                                        If RandomRange(1, 100) >= 60 Then
                                            mPossession.PlayFlag = "FastBreak"
                                        Else
                                            mWorking.BallPosition = 1
                                            mPossession.PlayFlag = "ContinuePossession"
                                        End If
                                        If FastForward = False Then
                                            sMoveType = "Pass"
                                            MoveLoop()
                                        End If
                                    Else
                                        DisplayPBP("PressPass")
                                        mPossession.PlayFlag = "RunPress"
                                        mPossession.PressStage = 5
                                        If FastForward = False Then
                                            sMoveType = "Pass"
                                            MoveLoop()
                                        End If
                                    End If
                                End If
                            End If
                        Else
                            i = RandomRange(1, 100)
                            ' This uses the set 7 reversal rule unchanged: a 40% chance, and only
                            ' from stage 2. Stage 3 then returns the ball and moves to stage 7,
                            ' which re-enters at stage 4.
                            If i <= 40 And mPossession.PressStage = 2 Then
                                TakeTimeOff(CInt(GetTimeOffClock(1, 2)))
                                mWorking.PotentialAssistBy = mWorking.PlayerWithBall
                                mWorking.PlayerWithBall = 3
                                DisplayPBP("PressPass")
                                mPossession.PlayFlag = "RunPress"
                                mPossession.PressStage = 3
                                If FastForward = False Then
                                    sMoveType = "Reverse122"
                                    MoveLoop()
                                End If
                            Else
                                TakeTimeOff(CInt(GetTimeOffClock(1, 2)))
                                If mWorking.PlayerWithBall = 1 Then
                                    mWorking.PotentialAssistBy = 1
                                    mWorking.PlayerWithBall = 2
                                Else
                                    mWorking.PotentialAssistBy = 2
                                    mWorking.PlayerWithBall = 1
                                End If
                                DisplayPBP("PressPass")
                                mPossession.PlayFlag = "RunPress"
                                mPossession.PressStage = 5
                                If FastForward = False Then
                                    sMoveType = "Pass"
                                    MoveLoop()
                                End If
                            End If
                        End If
                    Else
                        ' Set 8 uses 30% of the gap below 100 instead of half of it, so a steal
                        ' fast break is less likely than in set 7 for the same j. Int floors the
                        ' product.
                        TempChance = Int((100 - j) * 0.3)
                        i = RandomRange(1, 100)
                        If i <= TempChance Then
                            TakeTimeOff(CInt(GetTimeOffClock(1, 2)))
                            If mWorking.PlayerWithBall = 1 Then
                                mWorking.PotentialAssistBy = 1
                                mWorking.PlayerWithBall = 2
                            Else
                                mWorking.PotentialAssistBy = 2
                                mWorking.PlayerWithBall = 1
                            End If
                            DisplayPBP("PressPass")
                            mPossession.PlayFlag = "PassStealFastBreak"
                            If FastForward = False Then
                                sMoveType = "Pass"
                                MoveLoop()
                            End If
                        Else
                            TakeTimeOff(CInt(GetTimeOffClock(1, 2)))
                            If mWorking.PlayerWithBall = 1 Then
                                mWorking.PotentialAssistBy = 1
                                mWorking.PlayerWithBall = 2
                            Else
                                mWorking.PotentialAssistBy = 2
                                mWorking.PlayerWithBall = 1
                            End If
                            DisplayPBP("PressPass")
                            mPossession.PlayFlag = "RunPress"
                            mPossession.PressStage = 5
                            If FastForward = False Then
                                sMoveType = "Pass"
                                MoveLoop()
                            End If
                        End If
                    End If
                ElseIf mPossession.PressStage = 3 Then
                    TakeTimeOff(CInt(GetTimeOffClock(1, 2)))
                    If mWorking.PotentialAssistBy = 1 Then
                        mWorking.PlayerWithBall = 2
                    Else
                        mWorking.PlayerWithBall = 1
                    End If
                    mWorking.PotentialAssistBy = 3
                    DisplayPBP("PressPass")
                    mPossession.PlayFlag = "RunPress"
                    mPossession.PressStage = 7
                    If FastForward = False Then
                        sMoveType = "Pass"
                        MoveLoop()
                    End If
                ElseIf mPossession.PressStage = 5 Then
                    ' This is the same ball-up as set 7's stage 5. It takes 2 to 4 off the clock,
                    ' shows "BallUp", and sets ExitNow so the sets are redrawn.
                    TakeTimeOff(CInt(GetTimeOffClock(2, 4)))
                    mWorking.BallPosition = 1
                    mPossession.PlayFlag = "DetermineAction"
                    DisplayPBP("BallUp")
                    ExitNow = True
                    bDefReady = False
                    If FastForward = False Then
                        sMoveType = "BallUp"
                        MoveLoop()
                    End If
                End If
            ElseIf mPossession.DefenseSet = 9 Then
                ' Set 9 runs the same stage cycle again, with "Start221" and "Reverse221". Its
                ' trap path differs because the long pass is never checked for a steal.
                If mPossession.PressStage = 1 Or mPossession.PressStage = 7 Then
                    mWorking.FoulOnPlay = False
                    WasStolen = False
                    BreakAway = False
                    mPossession.PlayFlag = "RunPress"
                    If mPossession.PressStage = 1 Then mPossession.PressStage = 2 Else mPossession.PressStage = 4
                    If FastForward = False Then
                        sMoveType = "Start221"
                        MoveLoop()
                    End If
                ElseIf mPossession.PressStage = 2 Or mPossession.PressStage = 4 Then
                    j = 0
                    For i = 1 To 5
                        j += mInGame(mWorking.Defenders, i).Rating_DefenseAware(mPossession.DefenseSet)
                    Next
                    j = Int(j / 5) + 10
                    If j > 90 Then j = 90
                    i = RandomRange(1, 100)
                    If i <= j Then
                        TempChance = Int(j / 2)
                        i = RandomRange(1, 100)
                        If i <= TempChance Then
                            i = RandomRange(1, 100)
                            TakeTimeOff(CInt(GetTimeOffClock(1, 2)))
                            If mWorking.PlayerWithBall = 1 Then
                                ' Rolls 1 to 30 throw long with no steal check and go straight to
                                ' stage 5. Rolls 31 to 100 throw to the other guard and are
                                ' checked with (1,2) here or (2,1) below.
                                If i <= 30 Then
                                    mWorking.PotentialAssistBy = 1
                                    mWorking.PlayerWithBall = 4
                                    DisplayPBP("PressPass")
                                    mPossession.PlayFlag = "RunPress"
                                    mPossession.PressStage = 5
                                    If FastForward = False Then
                                        sMoveType = "Pass"
                                        MoveLoop()
                                    End If
                                Else
                                    mWorking.PotentialAssistBy = 1
                                    mWorking.PlayerWithBall = 2
                                    WasStolen = CheckForStolenPressPass(1, 2)
                                    If WasStolen = True Then
                                        TurnoverBall()
                                        NewPossession()
                                        mPossession.PlayResult = "PassStolen"
                                        ' In set 9, only rolls of 90 to 100 (11%) turn a stolen
                                        ' pass into a fast break. Passes to players 4 or 5 in this
                                        ' set are never checked for a steal.
                                        If RandomRange(1, 100) >= 90 Then
                                            mPossession.PlayFlag = "FastBreak"
                                        Else
                                            mWorking.BallPosition = 1
                                            mPossession.PlayFlag = "ContinuePossession"
                                        End If
                                        If FastForward = False Then
                                            sMoveType = "Pass"
                                            MoveLoop()
                                        End If
                                    Else
                                        DisplayPBP("PressPass")
                                        mPossession.PlayFlag = "RunPress"
                                        mPossession.PressStage = 5
                                        If FastForward = False Then
                                            sMoveType = "Pass"
                                            MoveLoop()
                                        End If
                                    End If
                                End If
                            Else
                                If i <= 30 Then
                                    mWorking.PotentialAssistBy = 2
                                    mWorking.PlayerWithBall = 5
                                    DisplayPBP("PressPass")
                                    mPossession.PlayFlag = "RunPress"
                                    mPossession.PressStage = 5
                                    If FastForward = False Then
                                        sMoveType = "Pass"
                                        MoveLoop()
                                    End If
                                Else
                                    mWorking.PotentialAssistBy = 2
                                    mWorking.PlayerWithBall = 1
                                    WasStolen = CheckForStolenPressPass(2, 1)
                                    If WasStolen = True Then
                                        TurnoverBall()
                                        NewPossession()
                                        mPossession.PlayResult = "PassStolen"
                                        If RandomRange(1, 100) >= 90 Then
                                            mPossession.PlayFlag = "FastBreak"
                                        Else
                                            mWorking.BallPosition = 1
                                            mPossession.PlayFlag = "ContinuePossession"
                                        End If
                                        If FastForward = False Then
                                            sMoveType = "Pass"
                                            MoveLoop()
                                        End If
                                    Else
                                        DisplayPBP("PressPass")
                                        mPossession.PlayFlag = "RunPress"
                                        mPossession.PressStage = 5
                                        If FastForward = False Then
                                            sMoveType = "Pass"
                                            MoveLoop()
                                        End If
                                    End If
                                End If
                            End If
                        Else
                            i = RandomRange(1, 100)
                            ' This is the same reversal rule as sets 7 and 8. It is limited to
                            ' stage 2, so a set 9 press can reverse at most once before stage 5.
                            If i <= 40 And mPossession.PressStage = 2 Then
                                TakeTimeOff(CInt(GetTimeOffClock(1, 2)))
                                mWorking.PotentialAssistBy = mWorking.PlayerWithBall
                                mWorking.PlayerWithBall = 3
                                DisplayPBP("PressPass")
                                mPossession.PlayFlag = "RunPress"
                                mPossession.PressStage = 3
                                If FastForward = False Then
                                    sMoveType = "Reverse221"
                                    MoveLoop()
                                End If
                            Else
                                TakeTimeOff(CInt(GetTimeOffClock(1, 2)))
                                If mWorking.PlayerWithBall = 1 Then
                                    mWorking.PotentialAssistBy = 1
                                    mWorking.PlayerWithBall = 2
                                Else
                                    mWorking.PotentialAssistBy = 2
                                    mWorking.PlayerWithBall = 1
                                End If
                                DisplayPBP("PressPass")
                                mPossession.PlayFlag = "RunPress"
                                mPossession.PressStage = 5
                                If FastForward = False Then
                                    sMoveType = "Pass"
                                    MoveLoop()
                                End If
                            End If
                        End If
                    Else
                        ' Set 9 uses 10% of the gap below 100. Example: j = 50 gives Int(50 × 0.1)
                        ' = 5, so only rolls of 1 to 5 on this path set "PassStealFastBreak".
                        TempChance = Int((100 - j) * 0.1)
                        i = RandomRange(1, 100)
                        If i <= TempChance Then
                            TakeTimeOff(CInt(GetTimeOffClock(1, 2)))
                            If mWorking.PlayerWithBall = 1 Then
                                mWorking.PotentialAssistBy = 1
                                mWorking.PlayerWithBall = 2
                            Else
                                mWorking.PotentialAssistBy = 2
                                mWorking.PlayerWithBall = 1
                            End If
                            DisplayPBP("PressPass")
                            mPossession.PlayFlag = "PassStealFastBreak"
                            If FastForward = False Then
                                sMoveType = "Pass"
                                MoveLoop()
                            End If
                        Else
                            TakeTimeOff(CInt(GetTimeOffClock(1, 2)))
                            If mWorking.PlayerWithBall = 1 Then
                                mWorking.PotentialAssistBy = 1
                                mWorking.PlayerWithBall = 2
                            Else
                                mWorking.PotentialAssistBy = 2
                                mWorking.PlayerWithBall = 1
                            End If
                            DisplayPBP("PressPass")
                            mPossession.PlayFlag = "RunPress"
                            mPossession.PressStage = 5
                            If FastForward = False Then
                                sMoveType = "Pass"
                                MoveLoop()
                            End If
                        End If
                    End If
                ElseIf mPossession.PressStage = 3 Then
                    ' This matches stage 3 in sets 7 and 8. The ball goes back to whichever of
                    ' players 1 and 2 did not pass to 3, and the press moves to stage 7.
                    TakeTimeOff(CInt(GetTimeOffClock(1, 2)))
                    If mWorking.PotentialAssistBy = 1 Then
                        mWorking.PlayerWithBall = 2
                    Else
                        mWorking.PlayerWithBall = 1
                    End If
                    mWorking.PotentialAssistBy = 3
                    DisplayPBP("PressPass")
                    mPossession.PlayFlag = "RunPress"
                    mPossession.PressStage = 7
                    If FastForward = False Then
                        sMoveType = "Pass"
                        MoveLoop()
                    End If
                ElseIf mPossession.PressStage = 5 Then
                    TakeTimeOff(CInt(GetTimeOffClock(2, 4)))
                    mWorking.BallPosition = 1
                    mPossession.PlayFlag = "DetermineAction"
                    DisplayPBP("BallUp")
                    ExitNow = True
                    bDefReady = False
                    If FastForward = False Then
                        sMoveType = "BallUp"
                        MoveLoop()
                    End If
                End If
            ElseIf mPossession.DefenseSet = 10 Then
                ' Set 10 runs clock 4 to 6 and shows "BallUp" when the trap starts. Its stage 5
                ' therefore only changes flags and runs no clock, text or animation. Set 10 has no
                ' reversal stage. On a roll above TempChance in the first path, the ball simply
                ' passes between players 1 and 2.
                If mPossession.PressStage = 1 Then
                    ' Set 10 accepts only stage 1 here. It never sets stage 3 or 7, so a stage 7
                    ' entry does not occur in this set.
                    mWorking.FoulOnPlay = False
                    WasStolen = False
                    BreakAway = False
                    mPossession.PlayFlag = "RunPress"
                    If mPossession.PressStage = 1 Then mPossession.PressStage = 2
                    ' The clock and "BallUp" text come at the trap start in set 10. After that,
                    ' each pass takes 1 to 2 off and stage 5 takes nothing, unlike the other sets.
                    TakeTimeOff(CInt(GetTimeOffClock(4, 6)))
                    DisplayPBP("BallUp")
                    If FastForward = False Then
                        sMoveType = "StartHCTrap"
                        MoveLoop()
                    End If
                ElseIf mPossession.PressStage = 2 Then
                    j = 0
                    For i = 1 To 5
                        j += mInGame(mWorking.Defenders, i).Rating_DefenseAware(mPossession.DefenseSet)
                    Next
                    ' This uses the same floored average, the same +10 and the same cap at 90 as
                    ' sets 7 to 9, read at DefenseSet 10.
                    j = Int(j / 5) + 10
                    If j > 90 Then j = 90
                    i = RandomRange(1, 100)
                    If i <= j Then
                        TempChance = Int(j / 2)
                        i = RandomRange(1, 100)
                        If i <= TempChance Then
                            i = RandomRange(1, 100)
                            TakeTimeOff(CInt(GetTimeOffClock(1, 2)))
                            ' In set 10 the handler test sends player 1's pass to 2 or 4, and any
                            ' other handler's pass to 1 or 4. Player 4 is the checked receiver in
                            ' both cases.
                            If mWorking.PlayerWithBall = 1 Then
                                ' In set 10, a roll of 30 or less passes to the other guard
                                ' without a steal check. Otherwise the pass goes to player 4 and
                                ' is checked. After a stolen pass, only rolls of 90 to 100 start a
                                ' fast break. Otherwise the new possession continues from
                                ' BallPosition 0.
                                If i <= 30 Then
                                    mWorking.PotentialAssistBy = 1
                                    mWorking.PlayerWithBall = 2
                                    DisplayPBP("PressPass")
                                    mPossession.PlayFlag = "RunPress"
                                    mPossession.PressStage = 5
                                    If FastForward = False Then
                                        sMoveType = "Pass"
                                        MoveLoop()
                                    End If
                                Else
                                    mWorking.PotentialAssistBy = 1
                                    mWorking.PlayerWithBall = 4
                                    ' The steal check gets (1,2) here and (2,1) in the other
                                    ' handler's branch, even though player 4 is the receiver in
                                    ' both.
                                    WasStolen = CheckForStolenPressPass(1, 2)
                                    If WasStolen = True Then
                                        TurnoverBall()
                                        NewPossession()
                                        mPossession.PlayResult = "PassStolen"
                                        If RandomRange(1, 100) >= 90 Then
                                            mPossession.PlayFlag = "FastBreak"
                                        Else
                                            ' After a stolen pass in set 10, the new possession
                                            ' goes on from BallPosition 0 rather than 1.
                                            mWorking.BallPosition = 0
                                            mPossession.PlayFlag = "ContinuePossession"
                                        End If
                                        If FastForward = False Then
                                            sMoveType = "Pass"
                                            MoveLoop()
                                        End If
                                    Else
                                        DisplayPBP("PressPass")
                                        mPossession.PlayFlag = "RunPress"
                                        mPossession.PressStage = 5
                                        If FastForward = False Then
                                            sMoveType = "Pass"
                                            MoveLoop()
                                        End If
                                    End If
                                End If
                            Else
                                If i <= 30 Then
                                    mWorking.PotentialAssistBy = 2
                                    mWorking.PlayerWithBall = 1
                                    DisplayPBP("PressPass")
                                    mPossession.PlayFlag = "RunPress"
                                    mPossession.PressStage = 5
                                    If FastForward = False Then
                                        sMoveType = "Pass"
                                        MoveLoop()
                                    End If
                                Else
                                    mWorking.PotentialAssistBy = 2
                                    mWorking.PlayerWithBall = 4
                                    WasStolen = CheckForStolenPressPass(2, 1)
                                    If WasStolen = True Then
                                        TurnoverBall()
                                        NewPossession()
                                        mPossession.PlayResult = "PassStolen"
                                        If RandomRange(1, 100) >= 90 Then
                                            mPossession.PlayFlag = "FastBreak"
                                        Else
                                            mWorking.BallPosition = 0
                                            mPossession.PlayFlag = "ContinuePossession"
                                        End If
                                        If FastForward = False Then
                                            sMoveType = "Pass"
                                            MoveLoop()
                                        End If
                                    Else
                                        DisplayPBP("PressPass")
                                        mPossession.PlayFlag = "RunPress"
                                        mPossession.PressStage = 5
                                        If FastForward = False Then
                                            sMoveType = "Pass"
                                            MoveLoop()
                                        End If
                                    End If
                                End If
                            End If
                        Else
                            ' A roll above TempChance on the trap path completes a pass between
                            ' players 1 and 2 and moves to stage 5. There is no reversal roll in
                            ' this set.
                            TakeTimeOff(CInt(GetTimeOffClock(1, 2)))
                            If mWorking.PlayerWithBall = 1 Then
                                mWorking.PotentialAssistBy = 1
                                mWorking.PlayerWithBall = 2
                            Else
                                mWorking.PotentialAssistBy = 2
                                mWorking.PlayerWithBall = 1
                            End If
                            DisplayPBP("PressPass")
                            mPossession.PlayFlag = "RunPress"
                            mPossession.PressStage = 5
                            If FastForward = False Then
                                sMoveType = "Pass"
                                MoveLoop()
                            End If
                        End If
                    Else
                        ' On the low roll, both handlers throw to player 4 in this set.
                        TempChance = Int((100 - j) * 0.1)
                        i = RandomRange(1, 100)
                        ' Example: with j = 70, TempChance is Int(30 × 0.1) = 3. This branch is
                        ' then reached 30% of the time, and 3% of that sets "PassStealFastBreak",
                        ' about 0.9% overall.
                        If i <= TempChance Then
                            TakeTimeOff(CInt(GetTimeOffClock(1, 2)))
                            If mWorking.PlayerWithBall = 1 Then
                                mWorking.PotentialAssistBy = 1
                                mWorking.PlayerWithBall = 4
                            Else
                                mWorking.PotentialAssistBy = 2
                                mWorking.PlayerWithBall = 4
                            End If
                            DisplayPBP("PressPass")
                            mPossession.PlayFlag = "PassStealFastBreak"
                            If FastForward = False Then
                                sMoveType = "Pass"
                                MoveLoop()
                            End If
                        Else
                            TakeTimeOff(CInt(GetTimeOffClock(1, 2)))
                            If mWorking.PlayerWithBall = 1 Then
                                mWorking.PotentialAssistBy = 1
                                mWorking.PlayerWithBall = 2
                            Else
                                mWorking.PotentialAssistBy = 2
                                mWorking.PlayerWithBall = 1
                            End If
                            DisplayPBP("PressPass")
                            mPossession.PlayFlag = "RunPress"
                            mPossession.PressStage = 5
                            If FastForward = False Then
                                sMoveType = "Pass"
                                MoveLoop()
                            End If
                        End If
                    End If
                ElseIf mPossession.PressStage = 5 Then
                    mWorking.BallPosition = 1
                    mPossession.PlayFlag = "DetermineAction"
                    ' Stage 5 of set 10 still sets ExitNow and clears bDefReady. The defense and
                    ' offense sets are therefore redrawn just as after the other sets' ball-up.
                    ExitNow = True
                    bDefReady = False
                End If
            End If
            ' Only the paths that end the press with the ball brought up set ExitNow. Turnovers
            ' and fouls leave DefenseSet and OffenseSet unchanged. Here a new defense set is drawn
            ' first, so the offense-set update below is judged against the new defense.
            If ExitNow = True Then
                ' GetDefenseSet replaces DefenseSet before the offense-set tests run. Every
                ' condition below that reads DefenseSet therefore sees the new value, not the
                ' press set that just ended.
                mPossession.DefenseSet = GetDefenseSet()
                ' If someone other than player 1 brought the ball up and the offense set is 7 or
                ' lower, the set is cleared to 0 and PlayStage restarts at 1. Otherwise a new
                ' offense set is drawn when the new defense set is above 1, or when an offense set
                ' above 7 meets defense set 1. In all other cases the offense set is left as it
                ' is.
                If mWorking.PlayerWithBall > 1 And mPossession.OffenseSet <= 7 Then
                    ' Example: after a press pass to player 2 with OffenseSet 5, OffenseSet
                    ' becomes 0 and PlayStage 1, and GetOffenseSet is not called. With player 1
                    ' handling and a new DefenseSet of 3, a new offense set is drawn instead. With
                    ' DefenseSet 1 and OffenseSet 4, nothing changes.
                    mPossession.OffenseSet = 0
                    mPossession.PlayStage = 1
                ElseIf mPossession.DefenseSet > 1 Then
                    mPossession.OffenseSet = GetOffenseSet()
                ElseIf mPossession.OffenseSet > 7 And mPossession.DefenseSet = 1 Then
                    mPossession.OffenseSet = GetOffenseSet()
                End If
            End If
        Else
            ' A foul found before the press step makes the ball dead, and substitutions are
            ' checked before the free-throw decision. Seven or more team fouls send the team to
            ' the line with the same 11 or 2 FoulShotsLeft as the dribble foul above.
            TakeTimeOff(CInt(GetTimeOffClock(1, 2)))
            ' IsDeadball is set only on this path. A foul found during the set 6 one-on-one leaves
            ' IsDeadball and substitutions untouched.
            mWorking.IsDeadball = True
            CheckForSubs()
            ' As in the set 6 foul branch, Defenders 0 is judged by TeamFoulsHome and Defenders 1
            ' by TeamFoulsAway. Any other Defenders value leaves PlayFlag unchanged.
            If mWorking.Defenders = 0 And mWorking.TeamFoulsHome >= 7 Then
                mPossession.IsShootingFoul = True
                If mWorking.TeamFoulsHome < 10 Then mPossession.FoulShotsLeft = 11 Else mPossession.FoulShotsLeft = 2
                mPossession.PlayFlag = "ShootFreeThrow"
            ElseIf mWorking.Defenders = 0 And mWorking.TeamFoulsHome < 7 Then
                mPossession.PlayFlag = "ContinuePossession"
            End If
            If mWorking.Defenders = 1 And mWorking.TeamFoulsAway >= 7 Then
                mPossession.IsShootingFoul = True
                ' Example: TeamFoulsAway 8 gives FoulShotsLeft 11, and 10 gives 2. Below 7, play
                ' goes on with "ContinuePossession" and IsShootingFoul is left as it was.
                If mWorking.TeamFoulsAway < 10 Then mPossession.FoulShotsLeft = 11 Else mPossession.FoulShotsLeft = 2
                mPossession.PlayFlag = "ShootFreeThrow"
            ElseIf mWorking.Defenders = 1 And mWorking.TeamFoulsAway < 7 Then
                mPossession.PlayFlag = "ContinuePossession"
            End If
        End If
    End Sub

End Class
