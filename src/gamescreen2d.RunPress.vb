Imports ElectricUI
Imports ElectricUI.EUI
Imports QlmLicenseLib
Imports System.Security
Imports System.Windows.Forms

Partial Public Class gamescreen2d
    Inherits BasePageHandler
    Implements ICustomPageBackground


    ''' <summary>
    ''' Plays one step of a press or trap per call, chosen by mPossession.DefenseSet. Set 6 resolves
    ''' the press on the ball handler in one step after the inbound. Sets 7, 8 and 9 are the
    ''' 1-2-1-1, 1-2-2 and 2-2-1 full-court presses, and set 10 is the half-court trap. PressStage
    ''' carries progress between calls: 1 is the inbound, 2 and 4 are the ball down in the back
    ''' court, 3 is the ball reversed to player 3, 7 is the re-entry after that reversal, and 5 is
    ''' the ball over half court. Every path either leaves PlayFlag on "RunPress" with a new stage
    ''' or sets another flag.
    ''' </summary>
    Private Sub RunPress()

        Dim sr As Integer
        Dim i As Integer
        Dim sTotalRating As Integer
        Dim bStolenBall As Boolean
        Dim bTurnover As Boolean
        Dim bTenSeconds As Boolean
        Dim tpos_l As Integer
        Dim tpos_t As Integer
        Dim bChangePoss = False

        ' Only a defending team with IntFoul at 1 rolls for a foul here. Otherwise FoulOnPlay is
        ' cleared, so a value left from an earlier play cannot send this call into the foul branch
        ' at the end.
        If mTeam(mWorking.Defenders).IntFoul = 1 Then
            mWorking.FoulOnPlay = CheckForFoul(True)
        Else
            mWorking.FoulOnPlay = False
        End If

        If mWorking.FoulOnPlay = False Then
            ' Set 6 has only the inbound step. Any other stage resolves the whole press in one
            ' call, against the single defender guarding the ball handler.
            If mPossession.DefenseSet = 6 Then
                If mPossession.PressStage = 1 Then 'ball is inbounds
                    ' there is no action in this stage
                    ' repeat stage 1 and move the ball down to 1 or 2

                    mWorking.FoulOnPlay = False
                    bStolenBall = False
                    bTurnover = False
                    mPossession.PlayFlag = "RunPress"
                    ' This step only sets the stage and returns; no clock comes off on the
                    ' inbound.
                    mPossession.PressStage = 2


                    ' Under FastForward only the animation is skipped. sMoveType is set only when
                    ' the animation runs, so otherwise it keeps its last value.
                    If FastForward = False Then
                        sMoveType = "BallUp"
                        AnimateMovement()
                    End If

                    Exit Sub
                Else
                    ' rate the defender guarding the ball handler
                    sTotalRating = mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Rating_DefenseAware(mPossession.DefenseSet) + 10

                    i = RandomRange(1, 100)
                    ' Unlike the team presses there is no cap here. A defender rated 55 picks up
                    ' on rolls of 1 to 65, and a rating of 90 or more always picks up.
                    If i <= sTotalRating Then
                        ' the defender picks up the ball handler
                        TakeTimeOff(GetTimeOffClock(5, 7))
                        ' Only the "Offense" result beats the press; any other return goes to the
                        ' steal and turnover checks.
                        If CheckOneonOne() = "Offense" Then
                            ' the ball handler beats the defender
                            mWorking.BallPosition = 1
                            mPossession.PlayFlag = "DetermineAction"
                            DisplayPBP("BallUp")
                            bChangePoss = True
                            ' bDefReady is cleared together with bChangePoss on every path where
                            ' the ball gets up the floor.
                            bDefReady = False
                            If FastForward = False Then
                                sMoveType = "BallUp"
                                AnimateMovement()
                            End If
                        Else
                            ' The checks run in a fixed order and stop at the first hit: steal,
                            ' then offensive mistake, then ten seconds. Flags that were never
                            ' rolled keep the VB default of False, so the tests below read them as
                            ' not happening.
                            bStolenBall = CheckForStolenDribble()
                            mPossession.PlayerDecision = "Drive"
                            ' FoulOnPlay was False on entry to this branch. The foul arm at the
                            ' end of this chain is reached only if one of the calls made since
                            ' then sets it.
                            If bStolenBall = False And mWorking.FoulOnPlay = False Then
                                bTurnover = CheckForOffenseMistake()
                                If bTurnover = False Then
                                    bTenSeconds = CheckForTenSeconds()
                                End If
                            End If

                            If bStolenBall = True And mWorking.FoulOnPlay = False Then
                                TurnoverBall()
                                ' the team that stole the ball could be breaking out
                                i = RandomRange(1, 100)
                                ' Rolls of 11 to 100, about 90 in 100, send a stolen dribble into
                                ' a fast break.
                                If i > 10 Then
                                    mPossession.PlayFlag = "FastBreak"
                                Else
                                    ' half court run
                                    mWorking.BallPosition = 1
                                    mPossession.PlayFlag = "ContinuePossession"
                                End If
                                ' place the ball with the player who has it
                                If mWorking.Half = 1 Then
                                    ' This runs after TurnoverBall, so it reads
                                    ' mWorking.Possession and PlayerWithBall as that call leaves
                                    ' them. The ball sits 2 units in on one side and 30 on the
                                    ' other, always 8 down. The sides flip at half time: in half 1
                                    ' team 0 uses the home spots with +2, and in half 2 team 1
                                    ' uses the away spots with +2.
                                    If mWorking.Possession = 0 Then
                                        tpos_l = LocationHome_L(mWorking.PlayerWithBall) + 2
                                        tpos_t = LocationHome_T(mWorking.PlayerWithBall) + 8
                                    Else
                                        tpos_l = LocationAway_L(mWorking.PlayerWithBall) + 30
                                        tpos_t = LocationAway_T(mWorking.PlayerWithBall) + 8
                                    End If
                                Else
                                    If mWorking.Possession = 1 Then
                                        tpos_l = LocationAway_L(mWorking.PlayerWithBall) + 2
                                        tpos_t = LocationAway_T(mWorking.PlayerWithBall) + 8
                                    Else
                                        tpos_l = LocationHome_L(mWorking.PlayerWithBall) + 30
                                        tpos_t = LocationHome_T(mWorking.PlayerWithBall) + 8
                                    End If
                                End If
                                LocationBall_L = tpos_l
                                LocationBall_T = tpos_t
                                NewPossession()
                            ElseIf bStolenBall = False And bTurnover = True And mWorking.FoulOnPlay = False Then
                                ' bHeldBall is read as earlier calls left it; this routine never
                                ' sets it.
                                If bHeldBall = True Then
                                    ' held ball goes by the arrow
                                    If mWorking.Possession = mWorking.PossessionArrow Then
                                        ' When the arrow points at the offense it keeps the ball,
                                        ' dead out of bounds at position 0, after a substitution
                                        ' check, instead of turning it over.
                                        mWorking.IsInbounds = False
                                        mWorking.BallPosition = 0
                                        CheckForSubs()
                                        mPossession.PlayFlag = "ContinuePossession"
                                    Else
                                        TurnoverBall()
                                        NewPossession()
                                        mWorking.BallPosition = 1
                                        mPossession.PlayFlag = "ContinuePossession"
                                    End If
                                    ' The arrow flips after it has been read, whichever side gets
                                    ' the held ball.
                                    ChangeArrow()
                                Else
                                    TurnoverBall()
                                    NewPossession()
                                    mWorking.BallPosition = 1
                                    mPossession.PlayFlag = "ContinuePossession"
                                End If
                            ElseIf bStolenBall = False And bTenSeconds = True And mWorking.FoulOnPlay = False Then
                                ' ten second violation
                                TurnoverBall()
                                NewPossession()
                                mWorking.BallPosition = 1
                                mPossession.PlayFlag = "ContinuePossession"
                            ElseIf bStolenBall = False And bTurnover = False And bTenSeconds = False And mWorking.FoulOnPlay = False Then
                                ' the ball gets up the floor
                                mWorking.BallPosition = 1
                                mPossession.PlayFlag = "DetermineAction"
                                DisplayPBP("BallUp")
                                bChangePoss = True
                                bDefReady = False
                                If FastForward = False Then
                                    sMoveType = "BallUp"
                                    AnimateMovement()
                                End If
                            ElseIf mWorking.FoulOnPlay = True Then
                                ' The defending side's team fouls decide the award. 7 to 9 set
                                ' FoulShotsLeft to 11, 10 or more set it to 2, and under 7 the
                                ' offense keeps the ball. Defenders 0 reads the home count and 1
                                ' the away count, so only one of the two blocks can match.
                                If mWorking.Defenders = 0 And mWorking.TeamFoulsHome >= 7 Then
                                    mPossession.IsShootingFoul = True

                                    If mWorking.TeamFoulsHome < 10 Then
                                        mPossession.FoulShotsLeft = 11
                                    Else
                                        mPossession.FoulShotsLeft = 2
                                    End If
                                    mPossession.PlayFlag = "ShootFreeThrow"
                                ElseIf mWorking.Defenders = 0 And mWorking.TeamFoulsHome < 7 Then
                                    mPossession.PlayFlag = "ContinuePossession"
                                End If

                                If mWorking.Defenders = 1 And mWorking.TeamFoulsAway >= 7 Then
                                    mPossession.IsShootingFoul = True

                                    If mWorking.TeamFoulsAway < 10 Then
                                        mPossession.FoulShotsLeft = 11
                                    Else
                                        mPossession.FoulShotsLeft = 2
                                    End If
                                    mPossession.PlayFlag = "ShootFreeThrow"
                                ElseIf mWorking.Defenders = 1 And mWorking.TeamFoulsAway < 7 Then
                                    mPossession.PlayFlag = "ContinuePossession"
                                End If
                            End If
                        End If
                    Else
                        ' the ball gets up the floor
                        TakeTimeOff(GetTimeOffClock(3, 5))
                        ' The ball handler was not picked up, so only 3 to 5 seconds come off,
                        ' against 5 to 7 when he is picked up.
                        mWorking.BallPosition = 1
                        mPossession.PlayFlag = "DetermineAction"
                        DisplayPBP("BallUp")
                        bChangePoss = True
                        bDefReady = False
                        If FastForward = False Then
                            sMoveType = "BallUp"
                            AnimateMovement()
                        End If
                    End If
                End If
            ElseIf mPossession.DefenseSet = 7 Then ' "Run Press 1-2-1-1"
                If mPossession.PressStage = 1 Or mPossession.PressStage = 7 Then 'ball is inbounds
                    ' there is no action in this stage
                    ' repeat stage 1 and move the ball down to 1 or 2

                    mWorking.FoulOnPlay = False
                    bStolenBall = False
                    bTurnover = False
                    mPossession.PlayFlag = "RunPress"
                    ' Stage 1 moves to 2 and the post-reversal stage 7 moves to 4. Stage 4 is
                    ' played like stage 2 except that it cannot reverse the ball again. No clock
                    ' comes off on this step.
                    If mPossession.PressStage = 1 Then
                        mPossession.PressStage = 2
                    Else
                        mPossession.PressStage = 4
                    End If

                    If FastForward = False Then
                        sMoveType = "Start1211"
                        AnimateMovement()
                    End If

                    Exit Sub
                ElseIf mPossession.PressStage = 2 Or mPossession.PressStage = 4 Then 'ball is down
                    ' the ball is ball side defense
                    ' the other defenders need to defend the deep pass
                    ' for both 1-2-1-1 and 1-2-2
                    ' Rank their defense
                    sTotalRating = 0
                    ' Averages Rating_DefenseAware for the current DefenseSet over defender slots
                    ' 1 to 5, so each press is rated on its own scale. The loop uses i as its
                    ' counter, and the roll below overwrites it.
                    For i = 1 To 5
                        sTotalRating = sTotalRating + mInGame(mWorking.Defenders, i).Rating_DefenseAware(mPossession.DefenseSet)

                    Next i

                    ' Create the sort of average of the defense
                    sTotalRating = Int(sTotalRating / 5) + 10 ' small bonus

                    ' interior could be weaker so give a little help
                    ' add bonus for stopping deep pass
                    If sTotalRating > 90 Then sTotalRating = 90

                    ' easier to stop the length of the floor passes
                    ' that uncontested layups
                    i = RandomRange(1, 100)
                    ' Example: ratings of 60, 70, 65, 55 and 83 sum to 333, Int(333 / 5) is 66,
                    ' and adding 10 gives 76, so the defense stops the deep pass on rolls of 1 to
                    ' 76. An average of 80 or more hits the cap of 90, which always leaves the
                    ' offense rolls 91 to 100.
                    If i <= sTotalRating Then
                        ' defense has stopped the deep pass
                        ' either steal it or turn it around


                        sr = Int(sTotalRating / 2)
                        ' This second roll is against half the capped rating. With a rating of 76,
                        ' sr is 38, so the outlet pass is tried on about 38 of 100 rolls. Combined
                        ' with the first roll, that is roughly 29 in 100 stage 2 or 4 calls. The
                        ' other stopped-pass rolls go to the pass back or the move-over below.
                        i = RandomRange(1, 100)
                        ' the player with the ball finds a small opening
                        ' and hits a pass out
                        If i <= sr Then

                            i = RandomRange(1, 100)

                            ' the defending team has been sucked deep
                            ' and there is an outlet available in the half court
                            TakeTimeOff(GetTimeOffClock(1, 2))
                            ' roll for steal of the pass
                            If mWorking.PlayerWithBall = 1 Then
                                ' good shooter/passer
                                ' there is a chance to throw it ahead
                                If i <= 20 Then

                                    ' there is a chance for an uncontested quick shot
                                    ' the guard has driven past the defense
                                    ' there is potential here
                                    mWorking.PotentialAssistBy = 1
                                    mWorking.PlayerWithBall = 4
                                    ' look for stolen pass
                                    ' system will adjust for rating
                                    bStolenBall = CheckForStolenPressPass(1, 1)

                                    ' PlayResult and PlayFlag are set after TurnoverBall and
                                    ' NewPossession, so those two calls cannot overwrite them.
                                    If bStolenBall = True Then
                                        TurnoverBall()
                                        NewPossession()
                                        mPossession.PlayResult = "PassStolen"
                                        ' the team that stole the pass could be breaking out
                                        i = RandomRange(1, 100)
                                        ' small chance for fast break
                                        If i >= 30 Then
                                            ' Rolls of 30 to 100, about 71 in 100, break. A stolen
                                            ' 1-2-1-1 pass breaks less often than a stolen dribble
                                            ' against set 6, which breaks about 90 in 100.
                                            mPossession.PlayFlag = "FastBreak"
                                        Else
                                            ' half court run
                                            mWorking.BallPosition = 1
                                            mPossession.PlayFlag = "ContinuePossession"
                                        End If
                                        If FastForward = False Then
                                            ' this stuff needs to happen for fast break
                                            sMoveType = "Pass"
                                            AnimateMovement()
                                        End If
                                    Else
                                        ' the pass is completed
                                        DisplayPBP("PressPass")
                                        ' A completed pass leaves PlayFlag on RunPress at stage 5.
                                        ' Stage 5 then takes its own 2 to 4 seconds and finishes
                                        ' the ball up.
                                        mPossession.PlayFlag = "RunPress"
                                        ' the pass crosses the front line
                                        mPossession.PressStage = 5
                                        If FastForward = False Then
                                            sMoveType = "Pass"
                                            AnimateMovement()
                                        End If
                                    End If
                                Else
                                    ' a pass to the big guy is not as chancy
                                    mWorking.PotentialAssistBy = 1
                                    mWorking.PlayerWithBall = 2
                                    ' the post stays back during a deep pass
                                    ' anticipate passing lane steal
                                    bStolenBall = CheckForStolenPressPass(1, 2)

                                    If bStolenBall = True Then
                                        TurnoverBall()
                                        NewPossession()
                                        mPossession.PlayResult = "PassStolen"
                                        ' the team that stole the pass could be breaking out
                                        i = RandomRange(1, 100)
                                        ' small chance for fast break
                                        If i >= 30 Then
                                            mPossession.PlayFlag = "FastBreak"
                                        Else
                                            ' half court run
                                            mWorking.BallPosition = 1
                                            mPossession.PlayFlag = "ContinuePossession"
                                        End If
                                        If FastForward = False Then
                                            ' this stuff needs to happen for fast break
                                            sMoveType = "Pass"
                                            AnimateMovement()
                                        End If
                                    Else
                                        ' the pass is completed
                                        DisplayPBP("PressPass")
                                        mPossession.PlayFlag = "RunPress"
                                        ' the pass crosses the front line
                                        mPossession.PressStage = 5
                                        If FastForward = False Then
                                            sMoveType = "Pass"
                                            AnimateMovement()
                                        End If
                                    End If
                                End If
                            Else
                                ' pass from the wing
                                If i <= 20 Then
                                    ' a pass to the other wing
                                    mWorking.PotentialAssistBy = 2
                                    mWorking.PlayerWithBall = 5
                                    ' look for stolen pass
                                    bStolenBall = CheckForStolenPressPass(2, 1)

                                    If bStolenBall = True Then
                                        TurnoverBall()
                                        NewPossession()
                                        mPossession.PlayResult = "PassStolen"
                                        ' the team that stole the pass could be breaking out
                                        i = RandomRange(1, 100)
                                        ' small chance for fast break
                                        If i >= 30 Then
                                            mPossession.PlayFlag = "FastBreak"
                                        Else
                                            ' half court run
                                            mWorking.BallPosition = 1
                                            mPossession.PlayFlag = "ContinuePossession"
                                        End If
                                        If FastForward = False Then
                                            ' this stuff needs to happen for fast break
                                            sMoveType = "Pass"
                                            AnimateMovement()
                                        End If
                                    Else
                                        ' the pass is completed
                                        DisplayPBP("PressPass")
                                        mPossession.PlayFlag = "RunPress"
                                        ' the pass crosses the front line
                                        mPossession.PressStage = 5
                                        If FastForward = False Then
                                            sMoveType = "Pass"
                                            AnimateMovement()
                                        End If
                                    End If
                                Else
                                    mWorking.PotentialAssistBy = 2
                                    mWorking.PlayerWithBall = 1
                                    ' this is like passing to the head of the 1-2-2
                                    bStolenBall = CheckForStolenPressPass(2, 3)

                                    If bStolenBall = True Then
                                        TurnoverBall()
                                        NewPossession()
                                        mPossession.PlayResult = "PassStolen"
                                        ' the team that stole the pass could be breaking out
                                        i = RandomRange(1, 100)
                                        ' small chance for fast break
                                        If i >= 30 Then
                                            mPossession.PlayFlag = "FastBreak"
                                        Else
                                            ' half court run
                                            mWorking.BallPosition = 1
                                            mPossession.PlayFlag = "ContinuePossession"
                                        End If
                                        If FastForward = False Then
                                            ' this stuff needs to happen for fast break
                                            sMoveType = "Pass"
                                            AnimateMovement()
                                        End If
                                    Else
                                        ' the pass is completed
                                        DisplayPBP("PressPass")
                                        mPossession.PlayFlag = "RunPress"
                                        ' the pass crosses the front line
                                        mPossession.PressStage = 5
                                        If FastForward = False Then
                                            sMoveType = "Pass"
                                            AnimateMovement()
                                        End If
                                    End If
                                End If
                            End If
                        Else
                            ' look for more passing opportunities
                            i = RandomRange(1, 100)
                            ' if there is outside help look for pass back outside
                            If i <= 40 And mPossession.PressStage = 2 Then
                                ' pass the ball back outside
                                ' roll for steal of the pass - pretty low chance
                                TakeTimeOff(GetTimeOffClock(1, 2))
                                ' PotentialAssistBy takes the passer before PlayerWithBall is
                                ' overwritten. Stage 3 reads it to pick who receives the return
                                ' pass, so these two lines must stay in this order.
                                mWorking.PotentialAssistBy = mWorking.PlayerWithBall
                                mWorking.PlayerWithBall = 3
                                DisplayPBP("PressPass")
                                mPossession.PlayFlag = "RunPress"
                                ' Stage 3 is reached only from stage 2, and stage 3 always moves
                                ' to 7 and then to 4. The pass back outside also needs stage 2, so
                                ' the ball is reversed at most once per press, and every pass
                                ' after that heads for stage 5.
                                mPossession.PressStage = 3
                                If FastForward = False Then
                                    sMoveType = "Reverse1211"
                                    AnimateMovement()
                                End If
                            Else
                                ' the ball stays down and move over a player
                                TakeTimeOff(GetTimeOffClock(1, 2))
                                If mWorking.PlayerWithBall = 1 Then
                                    ' go to the other guard
                                    mWorking.PotentialAssistBy = 1
                                    mWorking.PlayerWithBall = 2
                                Else
                                    ' wing to wing
                                    mWorking.PotentialAssistBy = 2
                                    mWorking.PlayerWithBall = 1
                                End If
                                DisplayPBP("PressPass")
                                mPossession.PlayFlag = "RunPress"
                                mPossession.PressStage = 5
                                If FastForward = False Then
                                    sMoveType = "Pass"
                                    AnimateMovement()
                                End If
                            End If
                        End If
                    Else
                        ' Once the defense is beaten, the chance of a risky outlet falls as the
                        ' rating rises. At 76, Int(24 / 2) gives 12; at the cap of 90 it gives 5.
                        ' The 1-2-2 takes 0.3 of the same gap and the 2-2-1 and trap take 0.1, so
                        ' the same 76 gives 7 and 2.
                        sr = Int((100 - sTotalRating) / 2)
                        ' defense has been beaten by the pass
                        ' either steal it or go down there
                        i = RandomRange(1, 100)
                        ' the defending team has been sucked deep
                        ' and there is an outlet available in the half court
                        If i <= sr Then
                            ' the player with the ball finds a small opening
                            ' and hits a pass out
                            TakeTimeOff(GetTimeOffClock(1, 2))
                            If mWorking.PlayerWithBall = 1 Then
                                mWorking.PotentialAssistBy = 1
                                mWorking.PlayerWithBall = 2
                            Else
                                mWorking.PotentialAssistBy = 2
                                mWorking.PlayerWithBall = 1
                            End If
                            ' there is a solid chance of breaking away
                            ' may need to revisit this chance
                            DisplayPBP("PressPass")
                            ' This path keeps the current PressStage and hands off with
                            ' PassStealFastBreak instead of RunPress. It never reaches stage 5 or
                            ' sets bChangePoss, so the sets are not re-chosen on this call.
                            mPossession.PlayFlag = "PassStealFastBreak"
                            If FastForward = False Then
                                sMoveType = "Pass"
                                AnimateMovement()
                            End If
                        Else
                            ' find a player to pass the ball to
                            TakeTimeOff(GetTimeOffClock(1, 2))
                            If mWorking.PlayerWithBall = 1 Then
                                mWorking.PotentialAssistBy = 1
                                mWorking.PlayerWithBall = 2
                            Else
                                mWorking.PotentialAssistBy = 2
                                mWorking.PlayerWithBall = 1
                            End If
                            DisplayPBP("PressPass")
                            mPossession.PlayFlag = "RunPress"
                            ' the ball crosses the front line
                            mPossession.PressStage = 5
                            If FastForward = False Then
                                sMoveType = "Pass"
                                AnimateMovement()
                            End If
                        End If
                    End If
                ElseIf mPossession.PressStage = 3 Then
                    ' move across the formation and look for steals
                    ' defenders caught out of positions during the reverse

                    ' move back to the ball
                    TakeTimeOff(GetTimeOffClock(1, 2))
                    ' pass back to the ball
                    ' this is a pretty high percharge for a turnover
                    ' could use adjustment
                    If mWorking.PotentialAssistBy = 1 Then
                        ' The return pass goes back to the side it came from, using the
                        ' PotentialAssistBy left by the pass back. If player 1 reversed it, player
                        ' 2 gets it; otherwise player 1 does. PotentialAssistBy is overwritten
                        ' with 3 only after it has been read.
                        mWorking.PlayerWithBall = 2
                    Else
                        mWorking.PlayerWithBall = 1
                    End If
                    mWorking.PotentialAssistBy = 3
                    DisplayPBP("PressPass")
                    mPossession.PlayFlag = "RunPress"
                    ' Stage 7 goes back through the inbound step, which moves it to stage 4 rather
                    ' than 2, so the reversal cannot repeat.
                    mPossession.PressStage = 7
                    If FastForward = False Then
                        sMoveType = "Pass"
                        AnimateMovement()
                    End If
                ElseIf mPossession.PressStage = 5 Then
                    ' the ball has crossed midcourt
                    ' end of possession
                    TakeTimeOff(GetTimeOffClock(2, 4))
                    ' Stage 5 is where the full-court presses finish. It takes 2 to 4 seconds,
                    ' shows BallUp and sets bChangePoss, so the sets are re-chosen below.
                    mWorking.BallPosition = 1
                    mPossession.PlayFlag = "DetermineAction"
                    DisplayPBP("BallUp")
                    bChangePoss = True
                    bDefReady = False
                    If FastForward = False Then
                        sMoveType = "BallUp"
                        AnimateMovement()
                    End If
                End If
            ElseIf mPossession.DefenseSet = 8 Then ' "Run Press 1-2-2"
                If mPossession.PressStage = 1 Or mPossession.PressStage = 7 Then 'ball is inbounds
                    ' there is no action in this stage
                    ' repeat stage 1 and move the ball down to 1 or 2

                    mWorking.FoulOnPlay = False
                    bStolenBall = False
                    bTurnover = False
                    mPossession.PlayFlag = "RunPress"
                    If mPossession.PressStage = 1 Then
                        mPossession.PressStage = 2
                    Else
                        mPossession.PressStage = 4
                    End If

                    If FastForward = False Then
                        sMoveType = "Start122"
                        AnimateMovement()
                    End If

                    Exit Sub
                ElseIf mPossession.PressStage = 2 Or mPossession.PressStage = 4 Then 'ball is down
                    ' the ball is ball side defense
                    ' the other defenders need to defend the deep pass
                    ' for both 1-2-1-1 and 1-2-2
                    ' Rank their defense
                    sTotalRating = 0
                    ' This is the same average as the 1-2-1-1, but Rating_DefenseAware is indexed
                    ' by set 8, so the same players can rate differently against this press.
                    For i = 1 To 5
                        sTotalRating = sTotalRating + mInGame(mWorking.Defenders, i).Rating_DefenseAware(mPossession.DefenseSet)

                    Next i

                    ' Create the sort of average of the defense
                    sTotalRating = Int(sTotalRating / 5) + 10 ' small bonus

                    ' interior could be weaker so give a little help
                    ' add bonus for stopping deep pass
                    If sTotalRating > 90 Then sTotalRating = 90

                    ' easier to stop the length of the floor passes
                    ' that uncontested layups
                    i = RandomRange(1, 100)
                    ' The cap of 90 and the 10-point bonus match the 1-2-1-1. Only the sizes of
                    ' the later rolls differ.
                    If i <= sTotalRating Then
                        ' defense has stopped the deep pass
                        ' either steal it or turn it around


                        sr = Int(sTotalRating / 2)
                        i = RandomRange(1, 100)
                        ' the player with the ball finds a small opening
                        ' and hits a pass out
                        If i <= sr Then

                            i = RandomRange(1, 100)

                            ' the defending team has been sucked deep
                            ' and there is an outlet available in the half court
                            TakeTimeOff(GetTimeOffClock(1, 2))
                            ' roll for steal of the pass
                            If mWorking.PlayerWithBall = 1 Then
                                ' good shooter/passer
                                ' there is a chance to throw it ahead
                                If i <= 30 Then

                                    ' there is a chance for an uncontested quick shot
                                    ' the guard has driven past the defense
                                    ' there is potential here
                                    mWorking.PotentialAssistBy = 1
                                    ' The throw-ahead roll here is 30 rather than the 20 used in
                                    ' the 1-2-1-1, so player 1 goes long to player 4 about 30 in
                                    ' 100 times.
                                    mWorking.PlayerWithBall = 4
                                    ' look for stolen pass
                                    ' system will adjust for rating
                                    bStolenBall = CheckForStolenPressPass(1, 4)

                                    If bStolenBall = True Then
                                        TurnoverBall()
                                        NewPossession()
                                        mPossession.PlayResult = "PassStolen"
                                        ' the team that stole the pass could be breaking out
                                        i = RandomRange(1, 100)
                                        ' the big guy has to be a certain style to get out
                                        ' also a solid layup after
                                        If i >= 60 And mInGame(mWorking.Possession, 4).Rating_Athletic >= 60 Then
                                            ' Both parts must hold: a roll of 60 or more, about 41
                                            ' in 100, and a Rating_Athletic of at least 60 for
                                            ' slot 4. That slot belongs to the team named by
                                            ' mWorking.Possession after TurnoverBall and
                                            ' NewPossession have run. VB And evaluates both sides.
                                            mPossession.PlayFlag = "FastBreak"
                                        Else
                                            ' half court run
                                            mWorking.BallPosition = 1
                                            mPossession.PlayFlag = "ContinuePossession"
                                        End If
                                        If FastForward = False Then
                                            ' this stuff needs to happen for fast break
                                            sMoveType = "Pass"
                                            AnimateMovement()
                                        End If
                                    Else
                                        ' the pass is completed
                                        DisplayPBP("PressPass")
                                        mPossession.PlayFlag = "RunPress"
                                        ' the pass crosses the front line
                                        mPossession.PressStage = 5
                                        If FastForward = False Then
                                            sMoveType = "Pass"
                                            AnimateMovement()
                                        End If
                                    End If
                                Else
                                    ' a pass to the big guy is not as chancy
                                    mWorking.PotentialAssistBy = 1
                                    mWorking.PlayerWithBall = 2
                                    ' the post stays back during a deep pass
                                    ' anticipate passing lane steal
                                    bStolenBall = CheckForStolenPressPass(1, 3)

                                    If bStolenBall = True Then
                                        TurnoverBall()
                                        NewPossession()
                                        mPossession.PlayResult = "PassStolen"
                                        ' the team that stole the pass could be breaking out
                                        i = RandomRange(1, 100)
                                        ' weak side is harder to run on
                                        If i >= 60 Then
                                            ' There is no athletic test on this pass; rolls of 60
                                            ' or more, about 41 in 100, break.
                                            mPossession.PlayFlag = "FastBreak"
                                        Else
                                            ' half court run
                                            mWorking.BallPosition = 1
                                            mPossession.PlayFlag = "ContinuePossession"
                                        End If
                                        If FastForward = False Then
                                            ' this stuff needs to happen for fast break
                                            sMoveType = "Pass"
                                            AnimateMovement()
                                        End If
                                    Else
                                        ' the pass is completed
                                        DisplayPBP("PressPass")
                                        mPossession.PlayFlag = "RunPress"
                                        ' the pass crosses the front line
                                        mPossession.PressStage = 5
                                        If FastForward = False Then
                                            sMoveType = "Pass"
                                            AnimateMovement()
                                        End If
                                    End If
                                End If
                            Else
                                ' pass from the wing
                                If i <= 30 Then
                                    ' wide side pass to the tall forward
                                    mWorking.PotentialAssistBy = 2
                                    mWorking.PlayerWithBall = 5
                                    ' look for stolen pass
                                    bStolenBall = CheckForStolenPressPass(2, 5)

                                    If bStolenBall = True Then
                                        TurnoverBall()
                                        NewPossession()
                                        mPossession.PlayResult = "PassStolen"
                                        ' the team that stole the pass could be breaking out
                                        i = RandomRange(1, 100)
                                        ' the big guy has to be a certain style to get out
                                        ' also a solid layup after

                                        ' need a high athletic tall guy to get out once this happens
                                        If i >= 60 And mInGame(mWorking.Possession, 5).Rating_Athletic >= 60 Then
                                            ' The same two-part test as the 1-2-1-1 lob, here
                                            ' against slot 5 of the team in mWorking.Possession
                                            ' after the turnover calls.
                                            mPossession.PlayFlag = "FastBreak"
                                        Else
                                            ' half court run
                                            mWorking.BallPosition = 1
                                            mPossession.PlayFlag = "ContinuePossession"
                                        End If
                                        If FastForward = False Then
                                            ' this stuff needs to happen for fast break
                                            sMoveType = "Pass"
                                            AnimateMovement()
                                        End If
                                    Else
                                        ' the pass is completed
                                        DisplayPBP("PressPass")
                                        mPossession.PlayFlag = "RunPress"
                                        ' the pass crosses the front line
                                        mPossession.PressStage = 5
                                        If FastForward = False Then
                                            sMoveType = "Pass"
                                            AnimateMovement()
                                        End If
                                    End If
                                Else
                                    ' this is like passing to the head of the 1-2-2
                                    mWorking.PotentialAssistBy = 2
                                    mWorking.PlayerWithBall = 1
                                    ' this is like passing to the head of the 1-2-2
                                    bStolenBall = CheckForStolenPressPass(2, 2)

                                    If bStolenBall = True Then
                                        TurnoverBall()
                                        NewPossession()
                                        mPossession.PlayResult = "PassStolen"
                                        ' the team that stole the pass could be breaking out
                                        i = RandomRange(1, 100)
                                        ' harder to run from this side
                                        If i >= 60 Then
                                            ' Rolls of 60 or more, about 41 in 100, break, with no
                                            ' rating test.
                                            mPossession.PlayFlag = "FastBreak"
                                        Else
                                            ' half court run
                                            mWorking.BallPosition = 1
                                            mPossession.PlayFlag = "ContinuePossession"
                                        End If
                                        If FastForward = False Then
                                            ' this stuff needs to happen for fast break
                                            sMoveType = "Pass"
                                            AnimateMovement()
                                        End If
                                    Else
                                        ' the pass is completed
                                        DisplayPBP("PressPass")
                                        mPossession.PlayFlag = "RunPress"
                                        ' the pass crosses the front line
                                        mPossession.PressStage = 5
                                        If FastForward = False Then
                                            sMoveType = "Pass"
                                            AnimateMovement()
                                        End If
                                    End If
                                End If
                            End If
                        Else
                            ' look for more passing opportunities
                            i = RandomRange(1, 100)
                            ' if there is outside help look for pass back outside
                            If i <= 40 And mPossession.PressStage = 2 Then
                                ' pass the ball back outside
                                ' roll for steal of the pass - pretty low chance
                                TakeTimeOff(GetTimeOffClock(1, 2))
                                mWorking.PotentialAssistBy = mWorking.PlayerWithBall
                                mWorking.PlayerWithBall = 3
                                DisplayPBP("PressPass")
                                mPossession.PlayFlag = "RunPress"
                                ' A reversal here also needs stage 2, so a 1-2-2 is reversed at
                                ' most once per press.
                                mPossession.PressStage = 3
                                If FastForward = False Then
                                    sMoveType = "Reverse122"
                                    AnimateMovement()
                                End If
                            Else
                                ' the ball stays down and move over a player
                                TakeTimeOff(GetTimeOffClock(1, 2))
                                If mWorking.PlayerWithBall = 1 Then
                                    ' go to the other guard
                                    mWorking.PotentialAssistBy = 1
                                    mWorking.PlayerWithBall = 2
                                Else
                                    ' wing to wing
                                    mWorking.PotentialAssistBy = 2
                                    mWorking.PlayerWithBall = 1
                                End If
                                DisplayPBP("PressPass")
                                mPossession.PlayFlag = "RunPress"
                                mPossession.PressStage = 5
                                If FastForward = False Then
                                    sMoveType = "Pass"
                                    AnimateMovement()
                                End If
                            End If
                        End If
                    Else
                        ' At a rating of 76 this is Int(24 * 0.3), which is Int(7.2) or 7. At the
                        ' cap of 90 the gap of 10 gives 3.
                        sr = Int((100 - sTotalRating) * 0.3)
                        ' defense has been beaten by the pass
                        ' either steal it or go down there
                        i = RandomRange(1, 100)
                        ' the defending team has been sucked deep
                        ' and there is an outlet available in the half court
                        If i <= sr Then
                            ' the player with the ball finds a small opening
                            ' and hits a pass out
                            TakeTimeOff(GetTimeOffClock(1, 2))
                            If mWorking.PlayerWithBall = 1 Then
                                mWorking.PotentialAssistBy = 1
                                mWorking.PlayerWithBall = 2
                            Else
                                mWorking.PotentialAssistBy = 2
                                mWorking.PlayerWithBall = 1
                            End If
                            ' there is a solid chance of breaking away
                            ' may need to revisit this chance
                            DisplayPBP("PressPass")
                            mPossession.PlayFlag = "PassStealFastBreak"
                            If FastForward = False Then
                                sMoveType = "Pass"
                                AnimateMovement()
                            End If
                        Else
                            ' find a player to pass the ball to
                            TakeTimeOff(GetTimeOffClock(1, 2))
                            If mWorking.PlayerWithBall = 1 Then
                                mWorking.PotentialAssistBy = 1
                                mWorking.PlayerWithBall = 2
                            Else
                                mWorking.PotentialAssistBy = 2
                                mWorking.PlayerWithBall = 1
                            End If
                            DisplayPBP("PressPass")
                            mPossession.PlayFlag = "RunPress"
                            ' the ball crosses the front line
                            mPossession.PressStage = 5
                            If FastForward = False Then
                                sMoveType = "Pass"
                                AnimateMovement()
                            End If
                        End If
                    End If
                ElseIf mPossession.PressStage = 3 Then
                    ' move across the formation and look for steals
                    ' defenders caught out of positions during the reverse

                    ' move back to the ball
                    TakeTimeOff(GetTimeOffClock(1, 2))
                    ' pass back to the ball
                    ' this is a pretty high percharge for a turnover
                    ' could use adjustment
                    If mWorking.PotentialAssistBy = 1 Then
                        mWorking.PlayerWithBall = 2
                    Else
                        mWorking.PlayerWithBall = 1
                    End If
                    mWorking.PotentialAssistBy = 3
                    DisplayPBP("PressPass")
                    mPossession.PlayFlag = "RunPress"
                    ' Stage 7 is sent back through the inbound step and resumes at stage 4.
                    mPossession.PressStage = 7
                    If FastForward = False Then
                        sMoveType = "Pass"
                        AnimateMovement()
                    End If
                ElseIf mPossession.PressStage = 5 Then
                    ' the ball has crossed midcourt
                    ' end of possession
                    TakeTimeOff(GetTimeOffClock(2, 4))
                    mWorking.BallPosition = 1
                    mPossession.PlayFlag = "DetermineAction"
                    DisplayPBP("BallUp")
                    bChangePoss = True
                    bDefReady = False
                    If FastForward = False Then
                        sMoveType = "BallUp"
                        AnimateMovement()
                    End If
                End If
            ElseIf mPossession.DefenseSet = 9 Then ' "Run Press 2-2-1"
                If mPossession.PressStage = 1 Or mPossession.PressStage = 7 Then 'ball is inbounds
                    ' there is no action in this stage
                    ' repeat stage 1 and move the ball down to 1 or 2

                    mWorking.FoulOnPlay = False
                    bStolenBall = False
                    bTurnover = False
                    mPossession.PlayFlag = "RunPress"
                    If mPossession.PressStage = 1 Then
                        mPossession.PressStage = 2
                    Else
                        mPossession.PressStage = 4
                    End If

                    If FastForward = False Then
                        sMoveType = "Start221"
                        AnimateMovement()
                    End If

                    Exit Sub
                ElseIf mPossession.PressStage = 2 Or mPossession.PressStage = 4 Then 'ball is down
                    ' the ball is ball side defense
                    ' the other defenders need to defend the deep pass
                    ' for both 1-2-1-1 and 1-2-2
                    ' Rank their defense
                    sTotalRating = 0
                    ' Rated by Rating_DefenseAware for set 9 and capped at 90 like the other
                    ' presses.
                    For i = 1 To 5
                        sTotalRating = sTotalRating + mInGame(mWorking.Defenders, i).Rating_DefenseAware(mPossession.DefenseSet)

                    Next i

                    ' Create the sort of average of the defense
                    sTotalRating = Int(sTotalRating / 5) + 10 ' small bonus

                    ' interior could be weaker so give a little help
                    ' add bonus for stopping deep pass
                    If sTotalRating > 90 Then sTotalRating = 90

                    ' easier to stop the length of the floor passes
                    ' that uncontested layups
                    i = RandomRange(1, 100)
                    If i <= sTotalRating Then
                        ' defense has stopped the deep pass
                        ' either steal it or turn it around


                        sr = Int(sTotalRating / 2)
                        i = RandomRange(1, 100)
                        ' the player with the ball finds a small opening
                        ' and hits a pass out
                        If i <= sr Then

                            i = RandomRange(1, 100)

                            ' the defending team has been sucked deep
                            ' and there is an outlet available in the half court
                            TakeTimeOff(GetTimeOffClock(1, 2))
                            ' roll for steal of the pass
                            If mWorking.PlayerWithBall = 1 Then
                                ' good shooter/passer
                                ' there is a chance to throw it ahead
                                If i <= 30 Then

                                    ' there is a chance for an uncontested quick shot
                                    ' the guard has driven past the defense
                                    ' there is potential here
                                    mWorking.PotentialAssistBy = 1
                                    ' In the 2-2-1 the pass ahead to player 4 has no steal check
                                    ' and always moves to stage 5.
                                    mWorking.PlayerWithBall = 4
                                    DisplayPBP("PressPass")
                                    mPossession.PlayFlag = "RunPress"
                                    ' the pass crosses the front line
                                    mPossession.PressStage = 5
                                    If FastForward = False Then
                                        sMoveType = "Pass"
                                        AnimateMovement()
                                    End If

                                Else
                                    ' a pass to the big guy is not as chancy
                                    mWorking.PotentialAssistBy = 1
                                    mWorking.PlayerWithBall = 2
                                    ' the post stays back during a deep pass
                                    ' anticipate passing lane steal
                                    bStolenBall = CheckForStolenPressPass(1, 2)

                                    If bStolenBall = True Then
                                        TurnoverBall()
                                        NewPossession()
                                        mPossession.PlayResult = "PassStolen"
                                        ' the team that stole the pass could be breaking out
                                        i = RandomRange(1, 100)
                                        ' the head of the defense 2-2-1
                                        ' can get to recover and will be asked not to gamble
                                        ' too high of chance for this to happen
                                        If i >= 90 Then
                                            ' Only rolls of 90 or more, about 11 in 100, break.
                                            mPossession.PlayFlag = "FastBreak"
                                        Else
                                            ' half court run
                                            mWorking.BallPosition = 1
                                            mPossession.PlayFlag = "ContinuePossession"
                                        End If
                                        If FastForward = False Then
                                            ' this stuff needs to happen for fast break
                                            sMoveType = "Pass"
                                            AnimateMovement()
                                        End If
                                    Else
                                        ' the pass is completed
                                        DisplayPBP("PressPass")
                                        mPossession.PlayFlag = "RunPress"
                                        ' the pass crosses the front line
                                        mPossession.PressStage = 5
                                        If FastForward = False Then
                                            sMoveType = "Pass"
                                            AnimateMovement()
                                        End If
                                    End If
                                End If
                            Else
                                ' pass from the wing
                                If i <= 30 Then
                                    ' a pass to the other wing
                                    mWorking.PotentialAssistBy = 2
                                    ' The wing pass to player 5 in the 2-2-1 has no steal check
                                    ' either; only the passes to players 2 and 1 can be stolen.
                                    mWorking.PlayerWithBall = 5
                                    DisplayPBP("PressPass")
                                    mPossession.PlayFlag = "RunPress"
                                    ' the pass crosses the front line
                                    mPossession.PressStage = 5
                                    If FastForward = False Then
                                        sMoveType = "Pass"
                                        AnimateMovement()
                                    End If
                                Else
                                    mWorking.PotentialAssistBy = 2
                                    mWorking.PlayerWithBall = 1

                                    bStolenBall = CheckForStolenPressPass(2, 1)

                                    If bStolenBall = True Then
                                        TurnoverBall()
                                        NewPossession()
                                        mPossession.PlayResult = "PassStolen"
                                        ' the team that stole the pass could be breaking out
                                        i = RandomRange(1, 100)
                                        ' the head of the defense 2-2-1
                                        ' can get to recover and will be asked not to gamble
                                        ' too high of chance for this to happen
                                        If i >= 90 Then
                                            ' Rolls of 90 or more, about 11 in 100, break; the
                                            ' rest restart in the half court.
                                            mPossession.PlayFlag = "FastBreak"
                                        Else
                                            ' half court run
                                            mWorking.BallPosition = 1
                                            mPossession.PlayFlag = "ContinuePossession"
                                        End If
                                        If FastForward = False Then
                                            ' this stuff needs to happen for fast break
                                            sMoveType = "Pass"
                                            AnimateMovement()
                                        End If
                                    Else
                                        ' the pass is completed
                                        DisplayPBP("PressPass")
                                        mPossession.PlayFlag = "RunPress"
                                        ' the pass crosses the front line
                                        mPossession.PressStage = 5
                                        If FastForward = False Then
                                            sMoveType = "Pass"
                                            AnimateMovement()
                                        End If
                                    End If
                                End If
                            End If
                        Else
                            ' look for more passing opportunities
                            i = RandomRange(1, 100)
                            ' if there is outside help look for pass back outside
                            If i <= 40 And mPossession.PressStage = 2 Then
                                ' pass the ball back outside
                                ' roll for steal of the pass - pretty low chance
                                TakeTimeOff(GetTimeOffClock(1, 2))
                                mWorking.PotentialAssistBy = mWorking.PlayerWithBall
                                mWorking.PlayerWithBall = 3
                                DisplayPBP("PressPass")
                                mPossession.PlayFlag = "RunPress"
                                ' The 2-2-1 follows the same rule: a reversal needs stage 2 and
                                ' can happen at most once.
                                mPossession.PressStage = 3
                                If FastForward = False Then
                                    sMoveType = "Reverse221"
                                    AnimateMovement()
                                End If
                            Else
                                ' the ball stays down and move over a player
                                TakeTimeOff(GetTimeOffClock(1, 2))
                                If mWorking.PlayerWithBall = 1 Then
                                    ' go to the other guard
                                    mWorking.PotentialAssistBy = 1
                                    mWorking.PlayerWithBall = 2
                                Else
                                    ' wing to wing
                                    mWorking.PotentialAssistBy = 2
                                    mWorking.PlayerWithBall = 1
                                End If
                                DisplayPBP("PressPass")
                                mPossession.PlayFlag = "RunPress"
                                mPossession.PressStage = 5
                                If FastForward = False Then
                                    sMoveType = "Pass"
                                    AnimateMovement()
                                End If
                            End If
                        End If
                    Else
                        ' At 76, Int(2.4) gives 2. At the cap of 90 the gap of 10 gives 1, so this
                        ' outlet stays possible on a single roll.
                        sr = Int((100 - sTotalRating) * 0.1)
                        ' defense has been beaten by the pass
                        ' either steal it or go down there
                        i = RandomRange(1, 100)
                        ' the defending team has been sucked deep
                        ' and there is an outlet available in the half court
                        If i <= sr Then
                            ' the player with the ball finds a small opening
                            ' and hits a pass out
                            TakeTimeOff(GetTimeOffClock(1, 2))
                            If mWorking.PlayerWithBall = 1 Then
                                mWorking.PotentialAssistBy = 1
                                mWorking.PlayerWithBall = 2
                            Else
                                mWorking.PotentialAssistBy = 2
                                mWorking.PlayerWithBall = 1
                            End If
                            ' there is a solid chance of breaking away
                            ' may need to revisit this chance
                            DisplayPBP("PressPass")
                            mPossession.PlayFlag = "PassStealFastBreak"
                            If FastForward = False Then
                                sMoveType = "Pass"
                                AnimateMovement()
                            End If
                        Else
                            ' find a player to pass the ball to
                            TakeTimeOff(GetTimeOffClock(1, 2))
                            If mWorking.PlayerWithBall = 1 Then
                                mWorking.PotentialAssistBy = 1
                                mWorking.PlayerWithBall = 2
                            Else
                                mWorking.PotentialAssistBy = 2
                                mWorking.PlayerWithBall = 1
                            End If
                            DisplayPBP("PressPass")
                            mPossession.PlayFlag = "RunPress"
                            ' the ball crosses the front line
                            mPossession.PressStage = 5
                            If FastForward = False Then
                                sMoveType = "Pass"
                                AnimateMovement()
                            End If
                        End If
                    End If
                ElseIf mPossession.PressStage = 3 Then
                    ' move across the formation and look for steals
                    ' defenders caught out of positions during the reverse

                    ' move back to the ball
                    TakeTimeOff(GetTimeOffClock(1, 2))
                    ' pass back to the ball
                    ' this is a pretty high percharge for a turnover
                    ' could use adjustment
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
                        AnimateMovement()
                    End If
                ElseIf mPossession.PressStage = 5 Then
                    ' the ball has crossed midcourt
                    ' end of possession
                    TakeTimeOff(GetTimeOffClock(2, 4))
                    mWorking.BallPosition = 1
                    mPossession.PlayFlag = "DetermineAction"
                    DisplayPBP("BallUp")
                    bChangePoss = True
                    bDefReady = False
                    If FastForward = False Then
                        sMoveType = "BallUp"
                        AnimateMovement()
                    End If
                End If
            ElseIf mPossession.DefenseSet = 10 Then ' "Run Half Court Trap"
                ' The trap uses only stages 1, 2 and 5. No branch sets 3, 4 or 7 for set 10, and
                ' the trap has no pass back outside.
                If mPossession.PressStage = 1 Then 'ball is inbounds
                    ' there is no action in this stage
                    ' repeat stage 1 and move the ball down to 1 or 2

                    mWorking.FoulOnPlay = False
                    bStolenBall = False
                    bTurnover = False
                    mPossession.PlayFlag = "RunPress"
                    If mPossession.PressStage = 1 Then
                        mPossession.PressStage = 2
                    End If

                    ' Unlike the full-court presses, the trap takes 4 to 6 seconds and shows
                    ' BallUp on its inbound step.
                    TakeTimeOff(GetTimeOffClock(4, 6))
                    DisplayPBP("BallUp")
                    If FastForward = False Then
                        sMoveType = "StartHCTrap"
                        AnimateMovement()
                    End If

                    Exit Sub
                ElseIf mPossession.PressStage = 2 Then 'ball is down

                    ' the ball is ball side defense
                    ' the other defenders need to defend the deep pass
                    ' for both 1-2-1-1 and 1-2-2
                    ' Rank their defense
                    sTotalRating = 0
                    For i = 1 To 5
                        sTotalRating = sTotalRating + mInGame(mWorking.Defenders, i).Rating_DefenseAware(mPossession.DefenseSet)

                    Next i

                    ' Create the sort of average of the defense
                    sTotalRating = Int(sTotalRating / 5) + 10 ' small bonus

                    ' interior could be weaker so give a little help
                    ' add bonus for stopping deep pass
                    If sTotalRating > 90 Then sTotalRating = 90

                    ' easier to stop the length of the floor passes
                    ' that uncontested layups
                    i = RandomRange(1, 100)
                    If i <= sTotalRating Then
                        ' defense has stopped the deep pass
                        ' either steal it or turn it around


                        sr = Int(sTotalRating / 2)
                        i = RandomRange(1, 100)
                        ' the player with the ball finds a small opening
                        ' and hits a pass out
                        If i <= sr Then

                            i = RandomRange(1, 100)

                            ' the defending team has been sucked deep
                            ' and there is an outlet available in the half court
                            TakeTimeOff(GetTimeOffClock(1, 2))
                            ' roll for steal of the pass
                            If mWorking.PlayerWithBall = 1 Then
                                ' good shooter/passer
                                ' there is a chance to throw it ahead
                                If i <= 30 Then

                                    ' there is a chance for an uncontested quick shot
                                    ' the guard has driven past the defense
                                    ' there is potential here
                                    mWorking.PotentialAssistBy = 1
                                    ' The trap's outlet from player 1 to player 2 has no steal
                                    ' check, and neither does the wing's pass to player 1 below.
                                    ' Only passes to player 4 are checked.
                                    mWorking.PlayerWithBall = 2

                                    DisplayPBP("PressPass")
                                    mPossession.PlayFlag = "RunPress"
                                    ' the pass crosses the front line
                                    mPossession.PressStage = 5
                                    If FastForward = False Then
                                        sMoveType = "Pass"
                                        AnimateMovement()
                                    End If

                                Else
                                    ' a pass to the big guy is not as chancy
                                    mWorking.PotentialAssistBy = 1
                                    mWorking.PlayerWithBall = 4
                                    ' the post stays back during a deep pass
                                    ' anticipate passing lane steal
                                    bStolenBall = CheckForStolenPressPass(1, 2)

                                    If bStolenBall = True Then
                                        TurnoverBall()
                                        NewPossession()
                                        mPossession.PlayResult = "PassStolen"
                                        ' the team that stole the pass could be breaking out
                                        i = RandomRange(1, 100)
                                        ' the head of the defense 2-2-1
                                        ' can get to recover and will be asked not to gamble
                                        ' too high of chance for this to happen
                                        If i >= 90 Then
                                            ' Rolls of 90 or more, about 11 in 100, break.
                                            mPossession.PlayFlag = "FastBreak"
                                        Else
                                            ' half court run
                                            mWorking.BallPosition = 0
                                            mPossession.PlayFlag = "ContinuePossession"
                                        End If
                                        If FastForward = False Then
                                            ' this stuff needs to happen for fast break
                                            sMoveType = "Pass"
                                            AnimateMovement()
                                        End If
                                    Else
                                        ' the pass is completed
                                        DisplayPBP("PressPass")
                                        mPossession.PlayFlag = "RunPress"
                                        ' the pass crosses the front line
                                        mPossession.PressStage = 5
                                        If FastForward = False Then
                                            sMoveType = "Pass"
                                            AnimateMovement()
                                        End If
                                    End If
                                End If
                            Else
                                ' pass from the wing
                                If i <= 30 Then
                                    ' wide side pass to the tall forward
                                    mWorking.PotentialAssistBy = 2
                                    mWorking.PlayerWithBall = 1

                                    DisplayPBP("PressPass")
                                    mPossession.PlayFlag = "RunPress"
                                    ' the pass crosses the front line
                                    mPossession.PressStage = 5
                                    If FastForward = False Then
                                        sMoveType = "Pass"
                                        AnimateMovement()
                                    End If
                                Else
                                    ' this is like passing to the head of the 1-2-2
                                    mWorking.PotentialAssistBy = 2
                                    mWorking.PlayerWithBall = 4
                                    ' this is like passing to the head of the 1-2-2
                                    bStolenBall = CheckForStolenPressPass(2, 1)

                                    If bStolenBall = True Then
                                        TurnoverBall()
                                        NewPossession()
                                        mPossession.PlayResult = "PassStolen"
                                        ' the team that stole the pass could be breaking out
                                        i = RandomRange(1, 100)
                                        ' harder to run from this side
                                        If i >= 90 Then
                                            mPossession.PlayFlag = "FastBreak"
                                        Else
                                            ' half court run
                                            mWorking.BallPosition = 0
                                            mPossession.PlayFlag = "ContinuePossession"
                                        End If
                                        If FastForward = False Then
                                            ' this stuff needs to happen for fast break
                                            sMoveType = "Pass"
                                            AnimateMovement()
                                        End If
                                    Else
                                        ' the pass is completed
                                        DisplayPBP("PressPass")
                                        mPossession.PlayFlag = "RunPress"
                                        ' the pass crosses the front line
                                        mPossession.PressStage = 5
                                        If FastForward = False Then
                                            sMoveType = "Pass"
                                            AnimateMovement()
                                        End If
                                    End If

                                End If
                            End If
                        Else
                            ' find a player to pass the ball to
                            TakeTimeOff(GetTimeOffClock(1, 2))
                            If mWorking.PlayerWithBall = 1 Then
                                mWorking.PotentialAssistBy = 1
                                mWorking.PlayerWithBall = 2
                            Else
                                mWorking.PotentialAssistBy = 2
                                mWorking.PlayerWithBall = 1
                            End If
                            DisplayPBP("PressPass")
                            mPossession.PlayFlag = "RunPress"
                            ' the ball crosses the front line
                            mPossession.PressStage = 5
                            If FastForward = False Then
                                sMoveType = "Pass"
                                AnimateMovement()
                            End If
                        End If
                    Else
                        ' This uses the same 0.1 share as the 2-2-1: 2 at a rating of 76 and 1 at
                        ' the cap of 90.
                        sr = Int((100 - sTotalRating) * 0.1)
                        ' defense has been beaten by the pass
                        ' either steal it or go down there
                        i = RandomRange(1, 100)
                        ' the defending team has been sucked deep
                        ' and there is an outlet available in the half court
                        If i <= sr Then
                            ' the player with the ball finds a small opening
                            ' and hits a pass out
                            TakeTimeOff(GetTimeOffClock(1, 2))
                            If mWorking.PlayerWithBall = 1 Then
                                mWorking.PotentialAssistBy = 1
                                ' Either passer hits player 4 in the trap, so the two arms differ
                                ' only in PotentialAssistBy.
                                mWorking.PlayerWithBall = 4
                            Else
                                mWorking.PotentialAssistBy = 2
                                mWorking.PlayerWithBall = 4
                            End If
                            ' there is a solid chance of breaking away
                            ' may need to revisit this chance
                            DisplayPBP("PressPass")
                            mPossession.PlayFlag = "PassStealFastBreak"
                            If FastForward = False Then
                                sMoveType = "Pass"
                                AnimateMovement()
                            End If
                        Else
                            ' find a player to pass the ball to
                            TakeTimeOff(GetTimeOffClock(1, 2))
                            If mWorking.PlayerWithBall = 1 Then
                                mWorking.PotentialAssistBy = 1
                                mWorking.PlayerWithBall = 2
                            Else
                                mWorking.PotentialAssistBy = 2
                                mWorking.PlayerWithBall = 1
                            End If
                            DisplayPBP("PressPass")
                            mPossession.PlayFlag = "RunPress"
                            ' the ball crosses the front line
                            mPossession.PressStage = 5
                            If FastForward = False Then
                                sMoveType = "Pass"
                                AnimateMovement()
                            End If
                        End If
                    End If
                ElseIf mPossession.PressStage = 5 Then
                    ' the ball has crossed midcourt
                    ' end of possession
                    mWorking.BallPosition = 1
                    ' Trap stage 5 takes no clock, shows nothing and runs no animation; the trap's
                    ' ball-up clock and play-by-play came at stage 1.
                    mPossession.PlayFlag = "DetermineAction"
                    bChangePoss = True
                    bDefReady = False
                End If
            End If

            ' Only ball-up paths set bChangePoss. Steals, turnovers, fouls and stages still in
            ' progress keep the current sets.
            If bChangePoss = True Then
                ' DefenseSet is picked first because the offense choice below reads the new value.
                mPossession.DefenseSet = GetDefenseSet()
                ' With the ball off player 1 and an offense set of 7 or less, the set resets to 0
                ' at play stage 1. Otherwise a new offense set is drawn when the new defense set
                ' is above 1, or when it is 1 and the old offense set is above 7. In any other
                ' case the offense set stays.
                If mWorking.PlayerWithBall > 1 And mPossession.OffenseSet <= 7 Then
                    mPossession.OffenseSet = 0
                    mPossession.PlayStage = 1
                Else
                    If mPossession.DefenseSet > 1 Then
                        mPossession.OffenseSet = GetOffenseSet()
                    Else
                        If mPossession.OffenseSet > 7 And mPossession.DefenseSet = 1 Then mPossession.OffenseSet = GetOffenseSet()
                    End If
                End If
            End If
        Else

            ' A foul caught at the top of the call ends this step. It takes 1 to 2 seconds and
            ' makes the ball dead before any award.
            TakeTimeOff(GetTimeOffClock(1, 2))
            mWorking.IsDeadball = True


            ' Substitutions are checked while the ball is dead and before the free-throw award is
            ' set.
            CheckForSubs()


            ' The bonus counts match the in-play foul above: 7 to 9 team fouls set FoulShotsLeft
            ' to 11, and 10 or more set 2.
            If mWorking.Defenders = 0 And mWorking.TeamFoulsHome >= 7 Then
                mPossession.IsShootingFoul = True

                If mWorking.TeamFoulsHome < 10 Then
                    mPossession.FoulShotsLeft = 11
                Else
                    mPossession.FoulShotsLeft = 2
                End If
                mPossession.PlayFlag = "ShootFreeThrow"
            Else
                If mWorking.Defenders = 0 And mWorking.TeamFoulsHome < 7 Then
                    mPossession.PlayFlag = "ContinuePossession"
                End If
            End If

            ' Defenders 1 reads the away team's fouls with the same 7 and 10 thresholds, and
            ' leaves the routine as soon as free throws are set.
            If mWorking.Defenders = 1 And mWorking.TeamFoulsAway >= 7 Then
                mPossession.IsShootingFoul = True

                If mWorking.TeamFoulsAway < 10 Then
                    mPossession.FoulShotsLeft = 11
                Else
                    mPossession.FoulShotsLeft = 2
                End If
                mPossession.PlayFlag = "ShootFreeThrow"
                Exit Sub
            End If
            If mWorking.Defenders = 1 And mWorking.TeamFoulsAway < 7 Then
                mPossession.PlayFlag = "ContinuePossession"
            End If

        End If


    End Sub



End Class
