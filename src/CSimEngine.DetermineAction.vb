' Runs each step of a possession as a small state machine keyed by mPossession.PlayFlag.
' DetermineAction refreshes hot/cold places and hands off to DetermineAction2, which gets the ball
' handler's decision, checks for a foul on passes or a shot-clock violation, and otherwise sets
' CarryOutAction. CarryOutAction dispatches on the decision string to the pass, drive, dribble,
' shot or pull-up routine. Each routine ends by writing the next PlayFlag instead of calling
' onward, so every exit path must leave a flag set. All routines share the mWorking court state
' (BallPosition, OffenseLocation, DefenseLocation, fouls, shot clock) and the mPossession play
' state.
Imports System.Math

Partial Public Class CSimEngine

#Region "Main Possession Routines"
    ''' <summary>
    ''' First stage of choosing an action: it only updates state and sets the flag, so the decision
    ''' itself is made on the next step by DetermineAction2.
    ''' </summary>
    Private Sub DetermineAction()
        ' Zero is also what the turnover and dead-ball paths below write into BallPosition, so
        ' after those the hot/cold refresh is skipped.
        If mWorking.BallPosition > 0 Then SetHCPlaces() ' if the ball isn't out-of-bounds then set the HC
        mPossession.PlayFlag = "DetermineAction2"

    End Sub

    ''' <summary>
    ''' Gets the decision and routes it: a foul on a pass stops play, an expired shot clock turns
    ''' the ball over, and otherwise the decision is acted on in the next step.
    ''' </summary>
    Private Sub DetermineAction2()
        mPossession.PlayerDecision = GetPlayerDecision()

        If mPossession.PlayerDecision = "Pass" Then
            ' Only pass decisions check for a foul here, and FoulOnPlay isn't cleared in this
            ' method, so for other decisions it keeps its earlier value; MakePass is where it is
            ' reset to False.
            mWorking.FoulOnPlay = CheckForFoul()
        End If

        If mWorking.FoulOnPlay = True Then
            mWorking.IsDeadball = True
            CheckForSubs()
            ' Defenders is the fouling side: 0 is read with BonusAway and TeamFoulsHome, 1 with
            ' BonusHome and TeamFoulsAway. Under 10 team fouls and at 10 or more give different
            ' FoulShotsLeft values, and without the bonus the foul is non-shooting.
            If mWorking.Defenders = 0 And mWorking.BonusAway = True Then
                mPossession.IsShootingFoul = True
                If mWorking.TeamFoulsHome < 10 Then
                    mPossession.FoulShotsLeft = 11
                Else
                    mPossession.FoulShotsLeft = 2
                End If
                mPossession.PlayFlag = "ShootFreeThrow"
            ElseIf mWorking.Defenders = 1 And mWorking.BonusHome = True Then
                mPossession.IsShootingFoul = True
                If mWorking.TeamFoulsAway < 10 Then
                    mPossession.FoulShotsLeft = 11
                Else
                    mPossession.FoulShotsLeft = 2
                End If
                mPossession.PlayFlag = "ShootFreeThrow"
            Else
                ' Non-shooting foul: no shots are owed, and the shot clock is reset through
                ' ResetShotClock(False) before play continues with the same offense.
                mPossession.IsShootingFoul = False
                mPossession.FoulShotsLeft = 0
                mPossession.PlayFlag = "ContinuePossession"
                ResetShotClock(False)
            End If
        Else
            ' A decision of Shot escapes the violation even at zero or below, so a shot already
            ' chosen as the clock runs out is still taken.
            If mWorking.ShotClock <= 0 And mPossession.PlayerDecision <> "Shot" Then
                sGamePBP &= "<br>" & "The ref blows the whistle...a shot-clock violation has been called!"
                ' intDefender is read while PlayerWithBall still names the offending handler,
                ' before TurnoverBall and NewPossession change the possession state.
                intDefender = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                ' TurnoverBall is entered with a Dribble decision rather than whatever decision
                ' was chosen.
                mPossession.PlayerDecision = "Dribble"
                TurnoverBall()
                NewPossession()
                mWorking.BasketScored = False
                mWorking.IsDeadball = True
                mWorking.IsInbounds = False
                mWorking.IsTimeout = False
                ' Position 0 makes the next DetermineAction skip SetHCPlaces, and with
                ' IsNewPossession and NewPlayStarted set, play restarts from a dead ball.
                mWorking.BallPosition = 0
                mPossession.PlayFlag = "ContinuePossession"
                mWorking.IsNewPossession = True
                mPossession.NewPlayStarted = True
                CheckForSubs()
            Else
                mPossession.PlayFlag = "CarryOutAction"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Dispatch on the exact decision strings. A decision matching none of the five leaves PlayFlag
    ''' at CarryOutAction, so the same dispatch is reached again.
    ''' </summary>
    Private Sub CarryOutAction()
        If mPossession.PlayerDecision = "Pass" Then
            MakePass()
        ElseIf mPossession.PlayerDecision = "Drive" Then
            Drive()
        ElseIf mPossession.PlayerDecision = "Dribble" Then
            Dribble()
        ElseIf mPossession.PlayerDecision = "Shot" Then
            TakeShot()
        ElseIf mPossession.PlayerDecision = "Dribble/Shot" Then
            GoToPullUp()
        End If
    End Sub
#End Region

#Region "Player Actions"
    ''' <summary>
    ''' Moves the ball to PassTarget and then resolves the pass in order: steal, offensive mistake,
    ''' defender foul, then completion or a stopped pass. Passes off a drive or a double team skip
    ''' both the steal check and the play-stage advance.
    ''' </summary>
    Private Sub MakePass()
        Dim intTimeOff As Integer
        Dim intStolen As Boolean
        Dim blnMistake As Boolean = False
        Dim x As Integer

        mWorking.FoulOnPlay = False
        intStolen = False

        ' Time comes off the clock before any outcome is known, so even a stolen or fouled pass
        ' uses clock.
        x = GetTimeOffClock(1, 3)
        TakeTimeOff(x)
        ' The passer is kept as the potential assister before PlayerWithBall switches to the
        ' receiver; from here on PlayerWithBall means the receiver.
        mWorking.PotentialAssistBy = mWorking.PlayerWithBall
        mWorking.PlayerWithBall = mPossession.PassTarget

        ' Finds the receiver's slot by scanning slots 1 to 16. If the receiver is in no slot,
        ' BallPosition keeps the passer's slot; if he is in two, the higher slot wins.
        For x = 1 To 16
            If mWorking.PlayerWithBall = mWorking.OffenseLocation(x) Then
                mWorking.BallPosition = x
            End If
        Next x
        If mPossession.PassedOffDrive = False And mPossession.PassedOffDouble = False Then
            intStolen = CheckForStolenPass()
        End If

        '   Pass is not being stolen...determine if the offense makes an error.
        If intStolen = False Then blnMistake = CheckForOffenseMistake()

        '   Pass is stolen...turn the ball over
        If intStolen = True Then
            ' Steal: the defense takes over, and a roll of at least 55 on 1 to 100 sets the
            ' fast-break flag; otherwise the ball is reset to position 0 and play continues.
            TurnoverBall()
            NewPossession()
            mPossession.PlayResult = "PassStolen"
            If RandomRange(1, 100) >= 55 Then
                mPossession.PlayFlag = "PassStealFastBreak"
            Else
                mWorking.BallPosition = 0
                mPossession.PlayFlag = "ContinuePossession"
            End If
            Exit Sub
        End If

        '       Pass isn't stolen but makes an error
        If intStolen = False And blnMistake = True Then
            ' An offensive error after an unstolen pass is a turnover with the ball out of bounds
            ' (IsInbounds False, position 0), followed by a substitution check.
            TurnoverBall()
            NewPossession()
            mWorking.IsInbounds = False
            mWorking.BallPosition = 0
            CheckForSubs()
            mPossession.PlayFlag = "ContinuePossession"
            Exit Sub
        End If

        '   Pass target is ready to receive the pass but the defender first checks for a foul
        If mTeam(mWorking.Defenders).IntFoul = 1 And intStolen = False Then
            ' The foul check runs only when the defending team's IntFoul is 1. Its bonus branches
            ' mirror DetermineAction2, except that the receiver is first credited a touch because
            ' the pass has already arrived.
            mWorking.FoulOnPlay = CheckForFoul()

            If mWorking.FoulOnPlay = True Then

                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches += 1
                mWorking.IsDeadball = True
                CheckForSubs()

                If mWorking.Defenders = 0 And mWorking.BonusAway = True Then
                    mPossession.IsShootingFoul = True
                    If mWorking.TeamFoulsHome < 10 Then
                        mPossession.FoulShotsLeft = 11
                    Else
                        mPossession.FoulShotsLeft = 2
                    End If
                    mPossession.PlayFlag = "ShootFreeThrow"
                ElseIf mWorking.Defenders = 1 And mWorking.BonusHome = True Then
                    mPossession.IsShootingFoul = True
                    If mWorking.TeamFoulsAway < 10 Then
                        mPossession.FoulShotsLeft = 11
                    Else
                        mPossession.FoulShotsLeft = 2
                    End If
                    mPossession.PlayFlag = "ShootFreeThrow"
                Else
                    mPossession.IsShootingFoul = False
                    mPossession.FoulShotsLeft = 0
                    mPossession.PlayFlag = "ContinuePossession"
                    ResetShotClock(False)
                End If
                ' Leaving here keeps the completion logic below from overwriting the PlayFlag
                ' chosen for the foul.
                Exit Sub
            End If
        End If

        If mPossession.PassedOffDrive = False And mPossession.PassedOffDouble = False Then
            ' A roll of 2 or less stops the pass and anything higher completes it, unless
            ' DefenseSet forces the roll to 100.
            intTimeOff = RandomRange(1, 100)

            '       Check to see if the play is about to reset.  If so, force the pass complete.
            '       Altered 2/7/2008:  Made it so the pass cannot be stopped if force complete is up.
            If mPossession.DefenseSet >= 2 Then intTimeOff = 100
            ' On completion PlayStage is advanced first and compared with a limit for each set, so
            ' RestartOffense runs before the PassOK text and flags are written.
            If intTimeOff > 2 Then
                '           Increment the play stage
                mPossession.PlayStage += 1

                '           Test to see if the play sequence needs to restart
                If mPossession.OffenseSet = 1 Then
                    If mPossession.PlayStage > 3 Then RestartOffense(1)

                ElseIf mPossession.OffenseSet = 2 Then
                    If mPossession.PlayStage > 5 Then RestartOffense(2)

                ElseIf mPossession.OffenseSet = 3 Then
                    ' Some limits depend on PlayVersion: in set 3, version 1 restarts once
                    ' PlayStage reaches 6 but version 3 once it reaches 5; in set 4, versions 1
                    ' and 3 restart above 5 and versions 2 and 4 above 6.
                    If mPossession.PlayStage > 5 And mPossession.PlayVersion <= 2 Then
                        RestartOffense(3)
                    ElseIf mPossession.PlayStage > 4 And mPossession.PlayVersion > 2 Then
                        RestartOffense(3)
                    End If

                ElseIf mPossession.OffenseSet = 4 Then
                    If mPossession.PlayStage > 5 And (mPossession.PlayVersion = 1 Or mPossession.PlayVersion = 3) Then
                        RestartOffense(4)
                    ElseIf mPossession.PlayStage > 6 And (mPossession.PlayVersion = 2 Or mPossession.PlayVersion = 4) Then
                        RestartOffense(4)
                    End If

                ElseIf mPossession.OffenseSet = 5 Then
                    ' In set 5, versions 1 and 2 restart when PlayStage passes 6, while versions 3
                    ' and up get one more stage and restart only past 7.
                    If mPossession.PlayStage > 6 And mPossession.PlayVersion <= 2 Then
                        RestartOffense(5)
                    ElseIf mPossession.PlayStage > 7 And mPossession.PlayVersion > 2 Then
                        RestartOffense(5)
                    End If

                ElseIf mPossession.OffenseSet = 6 Then
                    If mPossession.PlayStage > 6 Then RestartOffense(6)

                ElseIf mPossession.OffenseSet = 7 Then
                    If mPossession.PlayStage > 6 Then RestartOffense(7)

                End If

                '           Pass is complete
                DisplayPBP("PassOK")
                mPossession.PlayResult = "PassOK"
                ' DetermineAction is the next flag, so the receiver makes a fresh decision from
                ' the slot found by the scan above.
                mPossession.PlayFlag = "DetermineAction"
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches += 1

                '           Update the player's hot cold place
                SetHCPlaces()
            Else
                '           Pass has been stopped
                DisplayPBP("PassStop")
                ' Stopped pass: a dead ball that flags a new possession and new play but calls
                ' neither TurnoverBall nor NewPossession here, and BallPosition stays at the
                ' receiver's slot.
                mWorking.IsDeadball = True
                mWorking.IsInbounds = False
                mWorking.IsTimeout = False
                mWorking.IsNewPossession = True
                mPossession.NewPlayStarted = True
                CheckForSubs()
                mPossession.PlayFlag = "ContinuePossession"
            End If
        Else
            ' Drive and double-team passes always complete. The slot scan is repeated and the
            ' result and flag match a normal completion, but PlayStage isn't advanced and
            ' SetHCPlaces isn't called; only the drive pass uses the PassHelp text.
            If mPossession.PassedOffDrive = True Then
                For x = 1 To 16
                    If mWorking.PlayerWithBall = mWorking.OffenseLocation(x) Then
                        mWorking.BallPosition = x
                    End If
                Next x
                DisplayPBP("PassHelp")
                mPossession.PlayResult = "PassOK"
                mPossession.PlayFlag = "DetermineAction"
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches += 1
            ElseIf mPossession.PassedOffDouble = True Then
                For x = 1 To 16
                    If mWorking.PlayerWithBall = mWorking.OffenseLocation(x) Then
                        mWorking.BallPosition = x
                    End If
                Next x
                DisplayPBP("PassOK")
                mPossession.PlayResult = "PassOK"
                mPossession.PlayFlag = "DetermineAction"
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches += 1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Moves the handler to the slot the team's current play names for this PlayStage, carries his
    ''' defender along, then advances the stage.
    ''' </summary>
    Private Sub Dribble()
        Dim i As Integer

        '       Find out how much time the dribble takes from the shot clock.
        i = GetTimeOffClock(1, 2)
        ' Dribbling takes time off the clock whether or not the move reaches its target.
        TakeTimeOff(i)

        '       Check to see if the actual move (Up-Down-Up-Down) was a success.
        If PlayList.Item(mTeam(mWorking.Possession).PlayIDs(mPossession.OffenseSet - 13)).GetTarget(mPossession.PlayStage) <> mWorking.BallPosition Then
            '           The dribbler was successful in getting to the post up or wing...update the position boxes.
            mWorking.OffenseLocation(mWorking.BallPosition) = 0
            ' This runs only when the play's target differs from BallPosition: the old offensive
            ' slot has just been cleared and the handler is written into the target slot.
            mWorking.OffenseLocation(PlayList.Item(mTeam(mWorking.Possession).PlayIDs(mPossession.OffenseSet - 13)).GetTarget(mPossession.PlayStage)) = mWorking.PlayerWithBall
            ' The defender follows only if one occupies the old slot; if that defensive slot is
            ' empty, whatever is already in the target defensive slot stays.
            If mWorking.DefenseLocation(mWorking.BallPosition) > 0 Then
                mWorking.DefenseLocation(PlayList.Item(mTeam(mWorking.Possession).PlayIDs(mPossession.OffenseSet - 13)).GetTarget(mPossession.PlayStage)) = mWorking.DefenseLocation(mWorking.BallPosition)
                mWorking.DefenseLocation(mWorking.BallPosition) = 0
            End If
            ' BallPosition is updated last because the lines above still index the old slot
            ' through it.
            mWorking.BallPosition = PlayList.Item(mTeam(mWorking.Possession).PlayIDs(mPossession.OffenseSet - 13)).GetTarget(mPossession.PlayStage)
        End If

        ' The flag is ContinuePossession rather than DetermineAction, and PlayStage advances
        ' whether or not the handler moved.
        mPossession.PlayFlag = "ContinuePossession"
        mPossession.PlayStage += 1
    End Sub

    ''' <summary>
    ''' Relocates the ball handler for a pull-up. It picks a side, then loops on random spots on
    ''' that side until an empty one is filled or a fallback keeps him in place, and finally turns
    ''' the decision into Shot.
    ''' </summary>
    Private Sub GoToPullUp()
        Dim blnHasPosition As Boolean
        Dim intRand As Integer
        Dim strSide As String
        Dim intBase As Integer
        Dim blnSmallPerim As Boolean

        '   Set the post-up or wing player the ball is coming to
        If mWorking.BallPosition = 1 Then
            ' From slot 1 the side is random: a roll of 30 or less out of 100 goes left, anything
            ' else goes right.
            intBase = RandomRange(1, 100)
            If intBase <= 30 Then
                strSide = "L"
            Else
                strSide = "R"
            End If
        Else
            ' From any other slot the side follows parity: slot 7 goes left, slot 6 goes right.
            If mWorking.BallPosition Mod 2 = 1 Then
                strSide = "L"
            Else
                strSide = "R"
            End If
        End If

        '   Create the odds for where the pull-up player is placed.
        intBase = Int(mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefPerim / 10) + 5

        '   Check to see if the pull-up player is being moved to a small perimeter position.
        If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefPerim < 5 Then
            ' intBase, computed just above as Int(Rating_PrefPerim / 10) + 5, bounds the spot
            ' roll; a rating of 37 gives 3 + 5 = 8, so every roll from 5 up falls to the fifth
            ' choice. Ratings under 5, which set this flag, make the fifth choice try slot 15.
            blnSmallPerim = True
        Else
            blnSmallPerim = False
        End If

        '   Send the pull-up player to either the left or right side.
        If strSide = "L" Then
            ' The old slot is cleared before the loop, and the fallback branches write the player
            ' back into it.
            mWorking.OffenseLocation(mWorking.BallPosition) = 0

            '       Attempt to place the player at a free position on the left side
            Do Until blnHasPosition = True
                ' Rolls 1 to 4 map to wing 7, short corner 11, corner 14 and slot 9, and anything
                ' higher takes the fifth choice. An occupied pick leaves blnHasPosition False, so
                ' the loop simply rolls again.
                intRand = RandomRange(1, intBase)

                '           Try place 1
                If intRand = 1 Then
                    '               Try the left wing position
                    If mWorking.OffenseLocation(7) = 0 Then
                        mWorking.OffenseLocation(7) = mWorking.PlayerWithBall
                        ' A defender moves with him only in DefenseSet 1 and only into an empty
                        ' defensive slot; the handler's DefendedBy value goes there and the old
                        ' defensive slot is cleared.
                        If mWorking.DefenseLocation(7) = 0 And mPossession.DefenseSet = 1 Then
                            mWorking.DefenseLocation(7) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                            mWorking.DefenseLocation(mWorking.BallPosition) = 0
                        End If
                        mWorking.BallPosition = 7
                        blnHasPosition = True
                    End If

                    '           Try place 2
                ElseIf intRand = 2 Then
                    '               Try the left short corner
                    If mWorking.OffenseLocation(11) = 0 Then
                        mWorking.OffenseLocation(11) = mWorking.PlayerWithBall
                        If mWorking.DefenseLocation(11) = 0 And mPossession.DefenseSet = 1 Then
                            mWorking.DefenseLocation(11) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                            mWorking.DefenseLocation(mWorking.BallPosition) = 0
                        End If
                        mWorking.BallPosition = 11
                        blnHasPosition = True
                    End If

                    '           Try place 3
                ElseIf intRand = 3 Then
                    '               Try the left corner
                    If mWorking.OffenseLocation(14) = 0 Then
                        mWorking.OffenseLocation(14) = mWorking.PlayerWithBall
                        If mWorking.DefenseLocation(14) = 0 And mPossession.DefenseSet = 1 Then
                            mWorking.DefenseLocation(14) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                            mWorking.DefenseLocation(mWorking.BallPosition) = 0
                        End If
                        mWorking.BallPosition = 14
                        blnHasPosition = True
                    End If

                    '           Try place 4
                ElseIf intRand = 4 Then
                    '               Try the left slot
                    If mWorking.OffenseLocation(9) = 0 Then
                        mWorking.OffenseLocation(9) = mWorking.PlayerWithBall
                        If mWorking.DefenseLocation(9) = 0 And mPossession.DefenseSet = 1 Then
                            mWorking.DefenseLocation(9) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                            mWorking.DefenseLocation(mWorking.BallPosition) = 0
                        End If
                        mWorking.BallPosition = 9
                        blnHasPosition = True
                    End If

                    '           Try place 5
                Else
                    '               Try the slot underneath
                    If blnSmallPerim = True Then
                        ' Small-perimeter players only try slot 15 as the fifth choice; if it's
                        ' taken, the loop rolls again.
                        If mWorking.OffenseLocation(15) = 0 Then
                            mWorking.OffenseLocation(15) = mWorking.PlayerWithBall
                            If mWorking.DefenseLocation(15) = 0 And mPossession.DefenseSet = 1 Then
                                mWorking.DefenseLocation(15) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                                mWorking.DefenseLocation(mWorking.BallPosition) = 0
                            End If
                            mWorking.BallPosition = 15
                            blnHasPosition = True
                        End If
                        '               Else player is returned back to top
                    ElseIf mWorking.BallPosition = 1 Then
                        '                   Try the left corner
                        If mWorking.OffenseLocation(3) = 0 Then
                            ' From slot 1 without the small-perimeter flag, slot 3 is tried, and
                            ' if it is occupied the player stays at slot 1, which also ends the
                            ' loop.
                            mWorking.OffenseLocation(3) = mWorking.PlayerWithBall
                            If mWorking.DefenseLocation(3) = 0 And mPossession.DefenseSet = 1 Then
                                mWorking.DefenseLocation(3) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                                mWorking.DefenseLocation(mWorking.BallPosition) = 0
                            End If
                            mWorking.BallPosition = 3
                            blnHasPosition = True
                        Else
                            mWorking.OffenseLocation(mWorking.BallPosition) = mWorking.PlayerWithBall
                            If mWorking.DefenseLocation(mWorking.BallPosition) = 0 And mPossession.DefenseSet = 1 Then
                                mWorking.DefenseLocation(mWorking.BallPosition) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                            End If
                            blnHasPosition = True
                        End If
                    Else
                        '           We failed to find an empty place.  Let's have the player launch from where he is
                        mWorking.OffenseLocation(mWorking.BallPosition) = mWorking.PlayerWithBall
                        ' From any other slot, the fifth choice keeps him where he was: his
                        ' offensive slot is restored, and his defender is added only if that
                        ' defensive slot is empty in DefenseSet 1.
                        If mWorking.DefenseLocation(mWorking.BallPosition) = 0 And mPossession.DefenseSet = 1 Then
                            mWorking.DefenseLocation(mWorking.BallPosition) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                        End If
                        blnHasPosition = True
                    End If
                End If
            Loop
        Else
            ' The right side mirrors the left with slots 6, 10, 14 and 8, then slot 15 or slot 2
            ' from the top; slot 14 is a candidate on both sides.
            mWorking.OffenseLocation(mWorking.BallPosition) = 0
            Do Until blnHasPosition = True
                intRand = RandomRange(1, intBase)

                '       Try place 1
                If intRand = 1 Then
                    '           Try the right wing position
                    If mWorking.OffenseLocation(6) = 0 Then
                        mWorking.OffenseLocation(6) = mWorking.PlayerWithBall
                        If mWorking.DefenseLocation(6) = 0 And mPossession.DefenseSet = 1 Then
                            mWorking.DefenseLocation(6) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                            mWorking.DefenseLocation(mWorking.BallPosition) = 0
                        End If
                        mWorking.BallPosition = 6
                        blnHasPosition = True
                    End If

                    '       Try place 2
                ElseIf intRand = 2 Then
                    '           Try the right short corner
                    If mWorking.OffenseLocation(10) = 0 Then
                        mWorking.OffenseLocation(10) = mWorking.PlayerWithBall
                        If mWorking.DefenseLocation(10) = 0 And mPossession.DefenseSet = 1 Then
                            mWorking.DefenseLocation(10) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                            mWorking.DefenseLocation(mWorking.BallPosition) = 0
                        End If
                        mWorking.BallPosition = 10
                        blnHasPosition = True
                    End If

                    '       Try place 3
                ElseIf intRand = 3 Then
                    '           Try the corner
                    If mWorking.OffenseLocation(14) = 0 Then
                        mWorking.OffenseLocation(14) = mWorking.PlayerWithBall
                        If mWorking.DefenseLocation(14) = 0 And mPossession.DefenseSet = 1 Then
                            mWorking.DefenseLocation(14) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                            mWorking.DefenseLocation(mWorking.BallPosition) = 0
                        End If
                        mWorking.BallPosition = 14
                        blnHasPosition = True
                    End If

                    '       Try place 4
                ElseIf intRand = 4 Then
                    '           Try the right slot
                    If mWorking.OffenseLocation(8) = 0 Then
                        mWorking.OffenseLocation(8) = mWorking.PlayerWithBall
                        If mWorking.DefenseLocation(8) = 0 And mPossession.DefenseSet = 1 Then
                            mWorking.DefenseLocation(8) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                            mWorking.DefenseLocation(mWorking.BallPosition) = 0
                        End If
                        mWorking.BallPosition = 8
                        blnHasPosition = True
                    End If

                    '           Try place 5
                Else
                    '               Try the slot underneath
                    If blnSmallPerim = True Then
                        If mWorking.OffenseLocation(15) = 0 Then
                            mWorking.OffenseLocation(15) = mWorking.PlayerWithBall
                            If mWorking.DefenseLocation(15) = 0 And mPossession.DefenseSet = 1 Then
                                mWorking.DefenseLocation(15) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                                mWorking.DefenseLocation(mWorking.BallPosition) = 0
                            End If
                            mWorking.BallPosition = 15
                            blnHasPosition = True
                        End If
                        '               Else player is returned back to top
                    ElseIf mWorking.BallPosition = 1 Then
                        '                   Try the right corner
                        If mWorking.OffenseLocation(2) = 0 Then
                            mWorking.OffenseLocation(2) = mWorking.PlayerWithBall
                            If mWorking.DefenseLocation(2) = 0 And mPossession.DefenseSet = 1 Then
                                mWorking.DefenseLocation(2) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                                mWorking.DefenseLocation(mWorking.BallPosition) = 0
                            End If
                            mWorking.BallPosition = 2
                            blnHasPosition = True
                        Else
                            mWorking.OffenseLocation(mWorking.BallPosition) = mWorking.PlayerWithBall
                            If mWorking.DefenseLocation(mWorking.BallPosition) = 0 And mPossession.DefenseSet = 1 Then
                                mWorking.DefenseLocation(mWorking.BallPosition) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                            End If
                            blnHasPosition = True
                        End If
                    Else
                        '           We failed to find an empty place.  Let's have the player launch from where he is
                        mWorking.OffenseLocation(mWorking.BallPosition) = mWorking.PlayerWithBall
                        If mWorking.DefenseLocation(mWorking.BallPosition) = 0 And mPossession.DefenseSet = 1 Then
                            mWorking.DefenseLocation(mWorking.BallPosition) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                        End If
                        blnHasPosition = True
                    End If
                End If
            Loop
        End If
        ' Setting the decision to Shot with flag CarryOutAction makes the next dispatch call
        ' TakeShot from the new BallPosition, without another DetermineAction2 step and so without
        ' its foul or shot-clock checks.
        mPossession.PlayerDecision = "Shot"
        mPossession.PlayFlag = "CarryOutAction"
    End Sub
#End Region

End Class
