' Runs the offensive step of a simulated basketball possession as a small state machine keyed on
' the string mPossession.PlayFlag. DetermineAction prepares the half-court, DetermineAction2 takes
' the ball handler's decision and settles fouls or shot-clock violations, and CarryOutAction sends
' that decision to MakePass, Drive, Dribble, TakeShot or GoToPullUp. Each step stores the name of
' the next step in PlayFlag instead of calling it, so the caller that reads the flag sets the
' order. Shared state lives in mWorking (ball position, the OffenseLocation and DefenseLocation
' spot tables, fouls, clock) and mPossession (decision, play set and stage). When FastForward is
' False, moves are animated through sMoveType and MoveLoop.
Imports ElectricUI

Partial Public Class gamescreen
    Inherits BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    ''' <summary>
    ''' First step of a decision cycle. It only tidies the display and points PlayFlag at
    ''' DetermineAction2, so the decision itself is made on the next dispatch, not in this call.
    ''' </summary>
    Private Sub DetermineAction()
        'give the current possession a move option

        If mWorking.BallPosition > 0 Then
            SetHCPlaces()
            ' Each popup flag is cleared together with its JavaScript hide call, so the page and
            ' the flag stay in agreement and a hidden popup is not hidden again.
            If ShowingHomePopup = True Then
                ShowingHomePopup = False
                g_webUI.executeJavaScript("vbHomePopupHide()")
            End If
            If ShowingAwayPopup = True Then
                ShowingAwayPopup = False
                g_webUI.executeJavaScript("vbVisitorPopupHide()")
            End If
        End If

        mPossession.PlayFlag = "DetermineAction2"
    End Sub

    ''' <summary>
    ''' Takes the ball handler's decision and chooses one of three outcomes: a foul stops play, an
    ''' expired shot clock turns the ball over, or PlayFlag moves on to CarryOutAction.
    ''' </summary>
    Private Sub DetermineAction2()
        mPossession.PlayerDecision = GetPlayerDecision()

        If mPossession.PlayerDecision = "Pass" Then 'if the decision is to pass...check for a foul automatically
            ' Only a pass decision rolls for a foul here. For other decisions FoulOnPlay keeps
            ' whatever value it already had, and MakePass clears it to False at its start.
            mWorking.FoulOnPlay = CheckForFoul(True)
        End If
        If mWorking.FoulOnPlay = True Then 'if foul
            mWorking.IsDeadBall = True

            ' Substitutions are checked as soon as the ball is dead, before the free-throw or
            ' inbound choice is made.
            CheckForSubs()

            ' With Defenders = 0 the away bonus decides free throws, and with Defenders = 1 the
            ' home bonus decides. The shot count then depends on the other side's team fouls,
            ' TeamFoulsHome or TeamFoulsAway, being under 10.
            If mWorking.Defenders = 0 And mWorking.BonusAway = True Then 'foul shots
                mPossession.IsShootingFoul = True
                ' Example: TeamFoulsHome = 7 gives FoulShotsLeft = 11, and TeamFoulsHome = 10
                ' gives 2. Either way the next step is ShootFreeThrow.
                If mWorking.TeamFoulsHome < 10 Then mPossession.FoulShotsLeft = 11 Else mPossession.FoulShotsLeft = 2
                mPossession.PlayFlag = "ShootFreeThrow"
            ElseIf mWorking.Defenders = 1 And mWorking.BonusHome = True Then 'foul shots
                mPossession.IsShootingFoul = True
                If mWorking.TeamFoulsAway < 10 Then mPossession.FoulShotsLeft = 11 Else mPossession.FoulShotsLeft = 2
                mPossession.PlayFlag = "ShootFreeThrow"
            Else
                ' Without the bonus the foul is non-shooting. The offense keeps the ball, the shot
                ' count is cleared, and ResetShotClock(True) starts a new clock for the continued
                ' possession.
                mPossession.IsShootingFoul = False
                mPossession.FoulShotsLeft = 0
                mPossession.PlayFlag = "ContinuePossession"
                Call ResetShotClock(True)
            End If
        ElseIf mWorking.ShotClock <= 0 And mPossession.PlayerDecision <> "Shot" Then 'shot clock violation calculations here
            ' The horn, the dead-ball image, the play-by-play text and the label are all updated
            ' before the possession changes hands.
            PlayGameSound("horn")
            g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/deadball.png'>")
            sGamePBP = sGamePBP & "<br>The ref blows the whistle...a shot-clock violation has been called!"
            g_webUI.html("#pbptxt", sGamePBP)
            g_webUI.html("#labpbp", "<div class='ui large black label'> Shot Clock Violation</div>")

            intDefender = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy 'the results sub needs this value
            mPossession.PlayerDecision = "Dribble" 'set action to dribble so results sub doesn't crash
            ' TurnoverBall runs before NewPossession, and both read intDefender and the forced
            ' Dribble decision set just above.
            TurnoverBall()
            NewPossession()

            mWorking.BasketScored = False
            mWorking.IsDeadBall = True
            mWorking.IsInbounds = False
            mWorking.IsTimeout = False
            ' BallPosition 0 makes the next DetermineAction skip the half-court placement, and the
            ' dead-ball and new-possession flags let ContinuePossession start the other team's
            ' trip with a substitution check.
            mWorking.BallPosition = 0
            mPossession.PlayFlag = "ContinuePossession"
            mWorking.IsNewPossession = True
            mPossession.NewPlayStarted = True
            CheckForSubs()
        Else
            ' Normal case: no foul and time on the clock, so the chosen action runs on the next
            ' dispatch.
            mPossession.PlayFlag = "CarryOutAction"
        End If
    End Sub

    ''' <summary>
    ''' Runs the method that matches the decision string. A string matching none of the five
    ''' branches does nothing, and PlayFlag is left as CarryOutAction.
    ''' </summary>
    Private Sub CarryOutAction()

        If mPossession.PlayerDecision = "Pass" Then 'pass logic
            MakePass()
        ElseIf mPossession.PlayerDecision = "Drive" Then 'drive logic
            Drive()
        ElseIf mPossession.PlayerDecision = "Dribble" Then
            Dribble()
        ElseIf mPossession.PlayerDecision = "Shot" Then 'shot logic
            TakeShot()
        ElseIf mPossession.PlayerDecision = "Dribble/Shot" Then
            ' Dribble/Shot first moves the shooter to a pull-up spot. GoToPullUp then changes the
            ' decision to Shot and sets PlayFlag back to CarryOutAction, so the following dispatch
            ' lands in TakeShot.
            GoToPullUp()
        End If
    End Sub

    ''' <summary>
    ''' Passes the ball to mPossession.PassTarget and then settles the result in this order: a
    ''' steal, an offensive mistake, an optional foul roll when the defense's IntFoul is 1, and
    ''' otherwise play-stage progress or a stoppage.
    ''' </summary>
    Private Sub MakePass()
        Dim bStolen As Boolean = False
        Dim bOBPass As Boolean = False
        Dim i As Integer
        Dim rStage As Integer
        Dim rTimeOff As Integer

        ' Cleared first so that a foul from an earlier step cannot carry into this pass's result.
        mWorking.FoulOnPlay = False

        ' Game time comes off the clock before any outcome is decided, so even a stolen pass uses
        ' up clock.
        rTimeOff = GetTimeOffClock(1, 3)
        TakeTimeOff(rTimeOff)

        ' The passer is saved as the possible assister before PlayerWithBall is replaced.
        ' Reversing these two lines would credit the receiver.
        mWorking.PotentialAssistBy = mWorking.PlayerWithBall
        mWorking.PlayerWithBall = mPossession.PassTarget

        ' Finds the receiver's spot by scanning spots 1 to 16. If several spots hold the receiver,
        ' the last one wins. If none does, BallPosition keeps its old value.
        For i = 1 To 16
            If mWorking.PlayerWithBall = mWorking.OffenseLocation(i) Then
                mWorking.BallPosition = i
            End If
        Next i

        ' Passes that come out of a drive or a double team are never checked for steals.
        If mPossession.PassedOffDrive = False And mPossession.PassedOffDouble = False Then bStolen = CheckForStolenPass()
        ' The mistake roll happens only when the pass was not stolen, so one pass can turn the
        ' ball over at most once.
        If bStolen = False Then bOBPass = CheckForOffenseMistake()

        If bStolen = True Then 'turnover...get the defender and give the ball
            TurnoverBall()
            NewPossession()
            mPossession.PlayResult = "PassStolen"

            ' A stolen pass becomes a fast break when the roll is 55 or more. Otherwise the ball
            ' is reset to position 0 and the new possession starts as a normal trip.
            If RandomRange(1, 100) >= 55 Then
                mPossession.PlayFlag = "PassStealFastBreak"
            Else
                mWorking.BallPosition = 0
                mPossession.PlayFlag = "ContinuePossession"
            End If
            ' The pass animation runs after the possession and flags have already switched, so
            ' MoveLoop sees the new state.
            If FastForward = False Then
                sMoveType = "Pass"
                MoveLoop()
            End If
        ElseIf bStolen = False And bOBPass = True Then
            ' An out-of-bounds pass also gives the ball away, but it forces an inbound restart
            ' (IsInbounds False, BallPosition 0) and a substitution check, and it is animated as
            ' PassOB.
            TurnoverBall()
            NewPossession()
            mWorking.IsInbounds = False
            mWorking.BallPosition = 0
            CheckForSubs()
            mPossession.PlayFlag = "ContinuePossession"
            If FastForward = False Then sMoveType = "PassOB" : MoveLoop()
        ElseIf mTeam(mWorking.Defenders).IntFoul = 1 And bStolen = False Then  'do ball-stealing foul calculation

            ' Reached only when the defending team's IntFoul is 1. The foul roll happens after the
            ' ball has already reached the receiver.
            mWorking.FoulOnPlay = CheckForFoul(True)
            If mWorking.FoulOnPlay = True Then
                ' The receiver is credited with a touch before the foul stops play.
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches += 1
                mWorking.IsDeadBall = True


                CheckForSubs()
                ' The free-throw and bonus handling matches the foul branch of DetermineAction2.
                If mWorking.Defenders = 0 And mWorking.BonusAway = True Then
                    mPossession.IsShootingFoul = True
                    If mWorking.TeamFoulsHome < 10 Then mPossession.FoulShotsLeft = 11 Else mPossession.FoulShotsLeft = 2
                    mPossession.PlayFlag = "ShootFreeThrow"
                ElseIf mWorking.Defenders = 1 And mWorking.BonusHome = True Then
                    mPossession.IsShootingFoul = True
                    If mWorking.TeamFoulsAway < 10 Then mPossession.FoulShotsLeft = 11 Else mPossession.FoulShotsLeft = 2
                    mPossession.PlayFlag = "ShootFreeThrow"
                Else
                    mPossession.IsShootingFoul = False
                    mPossession.FoulShotsLeft = 0
                    mPossession.PlayFlag = "ContinuePossession"
                    Call ResetShotClock(True)
                End If
            ElseIf mPossession.PassedOffDrive = False And mPossession.PassedOffDouble = False Then
                ' A roll of 2 or less stops the play as a dead ball. Any DefenseSet of 2 or more
                ' forces the roll to 100, so against those defenses a completed pass never stops
                ' play.
                rStage = RandomRange(1, 100)
                If mPossession.DefenseSet >= 2 Then rStage = 100
                If rStage > 2 Then
                    ' Each completed pass moves the set one stage forward. Once the stage goes
                    ' past that set's limit (the limit for sets 3, 4 and 5 depends on
                    ' PlayVersion), RestartOffense resets the set.
                    mPossession.PlayStage += 1
                    If mPossession.OffenseSet = 1 Then
                        If mPossession.PlayStage > 3 Then RestartOffense(1)
                    ElseIf mPossession.OffenseSet = 2 Then
                        If mPossession.PlayStage > 5 Then RestartOffense(2)
                    ElseIf mPossession.OffenseSet = 3 Then
                        ' Example: OffenseSet 3 with PlayVersion 3 and PlayStage 4 becomes stage
                        ' 5, which is greater than 4, so RestartOffense(3) runs. With PlayVersion
                        ' 1 the same stage 5 does not restart, because that version's limit is
                        ' stage greater than 5.
                        If mPossession.PlayStage > 5 And mPossession.PlayVersion <= 2 Then
                            RestartOffense(3)
                        ElseIf mPossession.PlayStage > 4 And mPossession.PlayVersion > 2 Then
                            RestartOffense(3)
                        End If
                    ElseIf mPossession.OffenseSet = 4 Then
                        ' In set 4, versions 1 and 3 restart after stage 5, while versions 2 and 4
                        ' restart after stage 6. Any other version never restarts here.
                        If mPossession.PlayStage > 5 And (mPossession.PlayVersion = 1 Or mPossession.PlayVersion = 3) Then
                            RestartOffense(4)
                        ElseIf mPossession.PlayStage > 6 And (mPossession.PlayVersion = 2 Or mPossession.PlayVersion = 4) Then
                            RestartOffense(4)
                        End If

                    ElseIf mPossession.OffenseSet = 5 Then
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

                    DisplayPBP("PassOK")
                    mPossession.PlayResult = "PassOK"
                    mPossession.PlayFlag = "DetermineAction"

                    ' The touch is counted for the new PlayerWithBall, the receiver, and
                    ' SetHCPlaces then repositions the half-court for the next decision.
                    mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches += 1
                    SetHCPlaces()
                Else
                    ' A stopped pass keeps the ball with the offense. No TurnoverBall is called,
                    ' but play is marked dead and the trip restarts through ContinuePossession
                    ' with a substitution check.
                    DisplayPBP("PassStop")
                    mWorking.IsDeadBall = True
                    mWorking.IsInbounds = False
                    mWorking.IsTimeout = False
                    mWorking.IsNewPossession = True
                    mPossession.NewPlayStarted = True
                    CheckForSubs()
                    mPossession.PlayFlag = "ContinuePossession"
                    If FastForward = False Then
                        sMoveType = "PassOB"
                        MoveLoop()
                    End If
                End If
            ElseIf mPossession.PassedOffDrive = True Then
                ' Repeats the receiver spot lookup from the start of the method before reporting a
                ' pass out of a drive.
                For i = 1 To 16
                    If mWorking.PlayerWithBall = mWorking.OffenseLocation(i) Then
                        mWorking.BallPosition = i
                    End If
                Next i
                ' This branch starts its own Pass animation, which is why the shared MoveLoop call
                ' below excludes PassedOffDrive.
                DisplayPBP("PassHelp")
                mPossession.PlayResult = "PassOK"
                mPossession.PlayFlag = "DetermineAction"

                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches += 1
                If FastForward = False Then
                    sMoveType = "Pass"
                    MoveLoop()
                End If
            ElseIf mPossession.PassedOffDouble = True Then
                For i = 1 To 16
                    If mWorking.PlayerWithBall = mWorking.OffenseLocation(i) Then
                        mWorking.BallPosition = i
                    End If
                Next i
                ' A pass out of a double team reports as a plain PassOK and relies on the shared
                ' MoveLoop call below for its animation.
                DisplayPBP("PassOK")
                mPossession.PlayResult = "PassOK"
                mPossession.PlayFlag = "DetermineAction"
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches += 1
            End If
            ' One shared animation covers a foul, a completed PassOK pass and a double-team pass.
            ' The stopped-pass and drive branches have already called MoveLoop, and the condition
            ' keeps them from animating twice.
            If FastForward = False AndAlso (mWorking.FoulOnPlay = True OrElse (mPossession.PlayFlag = "DetermineAction" AndAlso mPossession.PassedOffDrive = False)) Then
                sMoveType = "Pass"
                MoveLoop()
            End If

        ElseIf mPossession.PassedOffDrive = False And mPossession.PassedOffDouble = False Then
            ' The path for defenses whose IntFoul is not 1: the same stage and restart rules, with
            ' no foul roll on the pass.
            rStage = RandomRange(1, 100)
            If mPossession.DefenseSet >= 2 Then rStage = 100
            If rStage > 2 Then
                mPossession.PlayStage += 1
                If mPossession.OffenseSet = 1 Then
                    If mPossession.PlayStage > 3 Then RestartOffense(1)
                ElseIf mPossession.OffenseSet = 2 Then
                    If mPossession.PlayStage > 5 Then RestartOffense(2)
                ElseIf mPossession.OffenseSet = 3 Then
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

                ' This completed pass sets up the next DetermineAction and repositions the
                ' half-court. Unlike the foul-roll path above, it starts no MoveLoop.
                DisplayPBP("PassOK")
                mPossession.PlayResult = "PassOK"
                mPossession.PlayFlag = "DetermineAction"
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches += 1
                SetHCPlaces()
            Else
                ' Same stoppage as the foul-roll path: the offense keeps the ball and the trip
                ' restarts as a dead ball with an inbound.
                DisplayPBP("PassStop")
                mWorking.IsDeadBall = True
                mWorking.IsInbounds = False
                mWorking.IsTimeout = False
                mWorking.IsNewPossession = True
                mPossession.NewPlayStarted = True
                CheckForSubs()
                mPossession.PlayFlag = "ContinuePossession"
                If FastForward = False Then sMoveType = "PassOB" : MoveLoop()
            End If
        ElseIf mPossession.PassedOffDrive = True Then
            ' A pass out of a drive finds the receiver's spot again and, on this path, also
            ' advances PlayStage before reporting PassHelp.
            For i = 1 To 16
                If mWorking.PlayerWithBall = mWorking.OffenseLocation(i) Then
                    mWorking.BallPosition = i
                End If
            Next i
            mPossession.PlayStage += 1
            DisplayPBP("PassHelp")
            mPossession.PlayResult = "PassOK"
            mPossession.PlayFlag = "DetermineAction"
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches += 1
            If FastForward = False Then
                sMoveType = "Pass"
                MoveLoop()
            End If
        ElseIf mPossession.PassedOffDouble = True Then
            ' A pass out of a double team re-locates the receiver and animates directly, because
            ' this path has no shared MoveLoop call afterwards.
            For i = 1 To 16
                If mWorking.PlayerWithBall = mWorking.OffenseLocation(i) Then
                    mWorking.BallPosition = i
                End If
            Next i
            DisplayPBP("PassOK")
            mPossession.PlayResult = "PassOK"
            mPossession.PlayFlag = "DetermineAction"
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches += 1
            If FastForward = False Then sMoveType = "Pass" : MoveLoop()
        End If
    End Sub

    ''' <summary>
    ''' Moves the ball handler to the spot the current play's stage targets, carries his defender
    ''' along with him, then advances the stage.
    ''' </summary>
    Private Sub Dribble()
        Dim TimeOff As Integer
        ' Takes 1 to 2 units of game time before the move, matching the GetTimeOffClock(low, high)
        ' use in MakePass.
        TimeOff = GetTimeOffClock(1, 2)
        TakeTimeOff(TimeOff)
        ' The play is found through PlayIDs(OffenseSet - 13), so OffenseSet 14 reads PlayIDs(1).
        ' GetTarget(PlayStage) gives that stage's spot. If the handler is already standing there,
        ' nothing moves.
        If (PlayList(mTeam(mWorking.Possession).PlayIDs(mPossession.OffenseSet - 13))).GetTarget(mPossession.PlayStage) <> mWorking.BallPosition Then
            ' The old spot is cleared before the target is filled. This order keeps the table from
            ' showing the player on both spots.
            mWorking.OffenseLocation(mWorking.BallPosition) = 0
            mWorking.OffenseLocation((PlayList(mTeam(mWorking.Possession).PlayIDs(mPossession.OffenseSet - 13))).GetTarget(mPossession.PlayStage)) = mWorking.PlayerWithBall
            ' The defender follows the ball only when one stood on the old spot. That defender is
            ' copied to the target spot and the old defense spot is emptied.
            If mWorking.DefenseLocation(mWorking.BallPosition) > 0 Then
                mWorking.DefenseLocation((PlayList(mTeam(mWorking.Possession).PlayIDs(mPossession.OffenseSet - 13))).GetTarget(mPossession.PlayStage)) = mWorking.DefenseLocation(mWorking.BallPosition)
                mWorking.DefenseLocation(mWorking.BallPosition) = 0
            End If
            ' BallPosition is updated last, because the lines above still need the old spot as an
            ' index.
            mWorking.BallPosition = (PlayList(mTeam(mWorking.Possession).PlayIDs(mPossession.OffenseSet - 13))).GetTarget(mPossession.PlayStage)
        End If
        ' PlayStage is advanced even when no move was needed, so the next dribble reads the play's
        ' following target.
        mPossession.PlayFlag = "ContinuePossession"
        mPossession.PlayStage += 1
        If FastForward = False Then
            sMoveType = "HC"
            MoveLoop()
        End If
    End Sub

    ''' <summary>
    ''' Moves the ball handler to a pull-up jumper spot on his left or right side and turns the
    ''' decision into a shot.
    ''' </summary>
    Private Sub GoToPullUp()
        Dim PullUpDone As Boolean

        Dim rLoc As Integer
        Dim rBlock As Integer
        Dim rMove As String

        ' From spot 1 the side is random: a roll of 30 or less goes left, otherwise right. Odd
        ' spots always go left and even spots always go right.
        If mWorking.BallPosition = 1 Then
            rBlock = RandomRange(1, 100)
            If rBlock <= 30 Then
                rMove = "L"
            Else
                rMove = "R"
            End If
        ElseIf mWorking.BallPosition Mod 2 = 1 Then 'positions 3, 5, 7, 9, 11, 13, 15
            rMove = "L"
        Else 'positions 2, 4, 6, 8, 10, 12, 14
            rMove = "R"
        End If

        ' rBlock is the upper bound for the spot roll below. Example: Rating_PrefPerim 37 gives
        ' Int(3.7) + 5 = 8, so rolls above 4 fall through to the three-point or stay-put branches.
        rBlock = CInt(Int(mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefPerim / 10) + 5)
        Dim blnThreePoint As Boolean
        ' Only a Rating_PrefPerim under 5 allows the three-point spot. For such ratings rBlock
        ' works out to 5, so the only roll that reaches that branch is 5.
        If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefPerim < 5 Then
            blnThreePoint = True
        Else
            blnThreePoint = False
        End If


        If rMove = "L" Then
            ' The handler's current spot is emptied before the search. Each fallback branch puts
            ' him back on it, so he always ends on exactly one spot.
            mWorking.OffenseLocation(mWorking.BallPosition) = 0
            ' The loop repeats until a spot is taken. A roll of 1 to 4 whose spot is already
            ' occupied just rolls again.
            While PullUpDone = False
                ' On the left side, rolls 1 to 4 pick spots 7, 11, 14 and 9 in that order.
                rLoc = RandomRange(1, rBlock)
                If rLoc = 1 Then
                    If mWorking.OffenseLocation(7) = 0 Then
                        mWorking.OffenseLocation(7) = mWorking.PlayerWithBall
                        ' The defender follows only in DefenseSet 1 and only onto an empty defense
                        ' spot. His old spot is cleared while BallPosition still names it, which
                        ' is why BallPosition changes afterwards.
                        If mWorking.DefenseLocation(7) = 0 And mPossession.DefenseSet = 1 Then
                            mWorking.DefenseLocation(7) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                            mWorking.DefenseLocation(mWorking.BallPosition) = 0
                        End If
                        mWorking.BallPosition = 7
                        PullUpDone = True
                    End If
                ElseIf rLoc = 2 Then
                    If mWorking.OffenseLocation(11) = 0 Then
                        mWorking.OffenseLocation(11) = mWorking.PlayerWithBall
                        If mWorking.DefenseLocation(11) = 0 And mPossession.DefenseSet = 1 Then
                            mWorking.DefenseLocation(11) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                            mWorking.DefenseLocation(mWorking.BallPosition) = 0
                        End If
                        mWorking.BallPosition = 11
                        PullUpDone = True
                    End If
                ElseIf rLoc = 3 Then
                    If mWorking.OffenseLocation(14) = 0 Then
                        mWorking.OffenseLocation(14) = mWorking.PlayerWithBall
                        If mWorking.DefenseLocation(14) = 0 And mPossession.DefenseSet = 1 Then
                            mWorking.DefenseLocation(14) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                            mWorking.DefenseLocation(mWorking.BallPosition) = 0
                        End If
                        mWorking.BallPosition = 14
                        PullUpDone = True
                    End If
                ElseIf rLoc = 4 Then
                    If mWorking.OffenseLocation(9) = 0 Then
                        mWorking.OffenseLocation(9) = mWorking.PlayerWithBall
                        If mWorking.DefenseLocation(9) = 0 And mPossession.DefenseSet = 1 Then
                            mWorking.DefenseLocation(9) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                            mWorking.DefenseLocation(mWorking.BallPosition) = 0
                        End If
                        mWorking.BallPosition = 9
                        PullUpDone = True
                    End If
                ElseIf blnThreePoint Then
                    ' Spot 15 is tried only for low-perimeter players. If spot 15 is occupied, the
                    ' loop rolls again.
                    If mWorking.OffenseLocation(15) = 0 Then
                        mWorking.OffenseLocation(15) = mWorking.PlayerWithBall
                        If mWorking.DefenseLocation(15) = 0 And mPossession.DefenseSet = 1 Then
                            mWorking.DefenseLocation(15) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                            mWorking.DefenseLocation(mWorking.BallPosition) = 0
                        End If
                        mWorking.BallPosition = 15
                        PullUpDone = True
                    End If
                ElseIf mWorking.BallPosition = 1 Then 'move to a different lane
                    ' From spot 1 a left pull-up shifts to spot 3 when it is free. Otherwise the
                    ' handler stays on spot 1.
                    If mWorking.OffenseLocation(3) = 0 Then 'move to a different lane
                        mWorking.OffenseLocation(3) = mWorking.PlayerWithBall
                        If mWorking.DefenseLocation(3) = 0 And mPossession.DefenseSet = 1 Then
                            mWorking.DefenseLocation(3) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                            mWorking.DefenseLocation(mWorking.BallPosition) = 0
                        End If
                        mWorking.BallPosition = 3
                        PullUpDone = True
                    Else
                        ' The player is put back on the spot cleared before the loop, and his
                        ' defender is restored there only in DefenseSet 1 when that defense spot
                        ' is empty.
                        mWorking.OffenseLocation(mWorking.BallPosition) = mWorking.PlayerWithBall
                        If mWorking.DefenseLocation(mWorking.BallPosition) = 0 And mPossession.DefenseSet = 1 Then
                            mWorking.DefenseLocation(mWorking.BallPosition) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                        End If
                        PullUpDone = True
                    End If
                Else 'move to a different lane
                    ' Any other high roll leaves the handler where he was and ends the search.
                    mWorking.OffenseLocation(mWorking.BallPosition) = mWorking.PlayerWithBall
                    If mWorking.DefenseLocation(mWorking.BallPosition) = 0 And mPossession.DefenseSet = 1 Then
                        mWorking.DefenseLocation(mWorking.BallPosition) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                    End If
                    PullUpDone = True
                End If
            End While
        Else
            ' The right side mirrors the left side with spots 6, 10, 14 and 8, plus spot 15 for
            ' three-point shooters and spot 2 as the shift away from spot 1.
            mWorking.OffenseLocation(mWorking.BallPosition) = 0
            While PullUpDone = False
                rLoc = RandomRange(1, rBlock)
                If rLoc = 1 Then
                    If mWorking.OffenseLocation(6) = 0 Then
                        mWorking.OffenseLocation(6) = mWorking.PlayerWithBall
                        If mWorking.DefenseLocation(6) = 0 And mPossession.DefenseSet = 1 Then
                            mWorking.DefenseLocation(6) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                            mWorking.DefenseLocation(mWorking.BallPosition) = 0
                        End If
                        mWorking.BallPosition = 6
                        PullUpDone = True
                    End If
                ElseIf rLoc = 2 Then
                    If mWorking.OffenseLocation(10) = 0 Then
                        mWorking.OffenseLocation(10) = mWorking.PlayerWithBall
                        If mWorking.DefenseLocation(10) = 0 And mPossession.DefenseSet = 1 Then
                            mWorking.DefenseLocation(10) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                            mWorking.DefenseLocation(mWorking.BallPosition) = 0
                        End If
                        mWorking.BallPosition = 10
                        PullUpDone = True
                    End If
                ElseIf rLoc = 3 Then
                    If mWorking.OffenseLocation(14) = 0 Then
                        mWorking.OffenseLocation(14) = mWorking.PlayerWithBall
                        If mWorking.DefenseLocation(14) = 0 And mPossession.DefenseSet = 1 Then
                            mWorking.DefenseLocation(14) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                            mWorking.DefenseLocation(mWorking.BallPosition) = 0
                        End If
                        mWorking.BallPosition = 14
                        PullUpDone = True
                    End If
                ElseIf rLoc = 4 Then
                    If mWorking.OffenseLocation(8) = 0 Then
                        mWorking.OffenseLocation(8) = mWorking.PlayerWithBall
                        If mWorking.DefenseLocation(8) = 0 And mPossession.DefenseSet = 1 Then
                            mWorking.DefenseLocation(8) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                            mWorking.DefenseLocation(mWorking.BallPosition) = 0
                        End If
                        mWorking.BallPosition = 8
                        PullUpDone = True
                    End If
                ElseIf blnThreePoint Then
                    ' The three-point spot and its occupancy retry work the same way as on the
                    ' left side.
                    If mWorking.OffenseLocation(15) = 0 Then
                        mWorking.OffenseLocation(15) = mWorking.PlayerWithBall
                        If mWorking.DefenseLocation(15) = 0 And mPossession.DefenseSet = 1 Then
                            mWorking.DefenseLocation(15) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                            mWorking.DefenseLocation(mWorking.BallPosition) = 0
                        End If
                        mWorking.BallPosition = 15
                        PullUpDone = True
                    End If
                ElseIf mWorking.BallPosition = 1 Then 'move to a different lane
                    ' The right-side shift from spot 1 goes to spot 2, falling back to spot 1 when
                    ' spot 2 is taken.
                    If mWorking.OffenseLocation(2) = 0 Then
                        mWorking.OffenseLocation(2) = mWorking.PlayerWithBall
                        If mWorking.DefenseLocation(2) = 0 And mPossession.DefenseSet = 1 Then
                            mWorking.DefenseLocation(2) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                            mWorking.DefenseLocation(mWorking.BallPosition) = 0
                        End If
                        mWorking.BallPosition = 2
                        PullUpDone = True
                    Else
                        mWorking.OffenseLocation(mWorking.BallPosition) = mWorking.PlayerWithBall
                        If mWorking.DefenseLocation(mWorking.BallPosition) = 0 And mPossession.DefenseSet = 1 Then
                            mWorking.DefenseLocation(mWorking.BallPosition) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                        End If
                        PullUpDone = True
                    End If
                Else 'move to a different lane
                    mWorking.OffenseLocation(mWorking.BallPosition) = mWorking.PlayerWithBall
                    If mWorking.DefenseLocation(mWorking.BallPosition) = 0 And mPossession.DefenseSet = 1 Then
                        mWorking.DefenseLocation(mWorking.BallPosition) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                    End If
                    PullUpDone = True
                End If
            End While
        End If

        ' Setting the decision to Shot and the flag to CarryOutAction makes the next dispatch call
        ' TakeShot from the new spot.
        mPossession.PlayerDecision = "Shot"
        mPossession.PlayFlag = "CarryOutAction"

        ' The half-court animation shows the move to the pull-up spot before the shot is played
        ' out.
        If FastForward = False Then
            sMoveType = "HC"
            MoveLoop()
        End If

    End Sub


End Class
