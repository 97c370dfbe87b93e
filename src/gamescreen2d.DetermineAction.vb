Imports ElectricUI

Partial Public Class gamescreen2d
    Inherits BasePageHandler

    Implements ElectricUI.ICustomPageBackground

#Region "Dim Lists/Players/Teams/Stats"

#End Region

#Region "Helper Procedures"

    Private Sub DetermineAction()

        ' BallPosition 0 means a dead ball. Placement and the popup check are skipped then, but
        ' the flow still moves on to DetermineAction2.
        If mWorking.BallPosition > 0 Then
            'ball is not dead

            'set horizontal coordinates of all players (ball is last set)
            SetHCPlaces()

            'check to see if stat popup is displayed...if so, get rid of it
            If ShowingStatPopup Then
                ' The flag is cleared before the hide call so the popup is hidden only once per
                ' display.
                ShowingStatPopup = False
                g_webUI.executeJavaScript("vbStatPopupHide()")
            End If

        End If

        ' This step only positions players. The decision and foul check follow in DetermineAction2
        ' on the next PlayFlag dispatch.
        mPossession.PlayFlag = "DetermineAction2"
    End Sub
    Private Sub DetermineAction2()

        'the defense has been set...now check for fouls
        mPossession.PlayerDecision = GetPlayerDecision()

        ' Only a pass runs the foul check here. Any other decision leaves FoulOnPlay as it already
        ' was.
        If mPossession.PlayerDecision = "Pass" Then mWorking.FoulOnPlay = CheckForFoul(True)

        If mWorking.FoulOnPlay Then
            'foul called...need to carry out sequence of events
            mWorking.IsDeadball = True

            'first, check for subs
            CheckForSubs()

            'need to check for.... a)free throws, and b) in and one
            'and this occurs whether shot is being attempted or not
            If mWorking.Defenders = 0 And mWorking.BonusAway Then
                'home team in bonus
                mPossession.IsShootingFoul = True
                ' Under 10 team fouls, FoulShotsLeft is set to 11. At 10 or more it is set to 2.
                If mWorking.TeamFoulsHome < 10 Then
                    mPossession.FoulShotsLeft = 11
                Else
                    mPossession.FoulShotsLeft = 2
                End If

                mPossession.PlayFlag = "ShootFreeThrow"
            ElseIf mWorking.Defenders = 1 And mWorking.BonusHome Then
                'away team in bonus
                mPossession.IsShootingFoul = True
                If mWorking.TeamFoulsAway < 10 Then
                    mPossession.FoulShotsLeft = 11
                Else
                    mPossession.FoulShotsLeft = 2
                End If

                mPossession.PlayFlag = "ShootFreeThrow"
            Else
                'no foul shots to take
                mPossession.IsShootingFoul = False
                mPossession.FoulShotsLeft = 0

                'just continue on defense as it's actually a disadvantage as you lose ball placement
                mPossession.PlayFlag = "ContinuePossession"

                ' The shot clock is reset only on a non-bonus foul. A bonus foul goes straight to
                ' free throws with the clock untouched.
                ResetShotClock(False)
            End If
        Else

            'no foul

            'now check for shot clock violation
            If mWorking.ShotClock <= 0 And mPossession.PlayerDecision <> "Shot" Then
                'shot clock violation by possessing team
                'team that committed violation must turn ball over
                'other team gets ball under defensive control (i.e., typically at top of key)
                'but always move ball to a guard to start new possession

                PlayGameSound("horn")

                g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/deadball.png'>")

                ' The play-by-play text grows even while fast-forwarding. Only the screen update
                ' is skipped.
                sGamePBP = sGamePBP & "<br>The ref blows the whistle...a shot-clock violation has been called!"
                If FastForward = False Then
                    g_webUI.html("#pbptxt", sGamePBP)
                    g_webUI.executeJavaScript("vbUpdateScroll()")
                End If
                g_webUI.html("#labpbp", "<div class='ui black label'><i class='microphone alternate icon' style='color:white'></i> Shot Clock Violation</div>")

                'identify defender before turnover
                intDefender = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy

                'flag player decision as dribble to speed subsequent steps
                mPossession.PlayerDecision = "Dribble"

                Call TurnoverBall()
                Call NewPossession()

                mWorking.BasketScored = False
                mWorking.IsDeadball = True
                mWorking.IsInbounds = False
                mWorking.IsTimeout = False

                ' BallPosition 0 marks a dead ball, so the next DetermineAction skips SetHCPlaces
                ' and the popup check.
                mWorking.BallPosition = 0

                mPossession.PlayFlag = "ContinuePossession"
                ' These flags make the next ContinuePossession step start a fresh possession for
                ' the team that just got the ball.
                mWorking.IsNewPossession = True
                mPossession.NewPlayStarted = True

                'get offense into proper setup position
                Call CheckForSubs()
            Else
                'ball is alive...carry out the appropriate action
                mPossession.PlayFlag = "CarryOutAction"
            End If

        End If
    End Sub

    ''' <summary>
    ''' The decision strings must match GetPlayerDecision exactly. An unmatched string does nothing
    ''' and leaves PlayFlag as it was.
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

    ''' <summary>
    ''' FoulOnPlay is cleared first so a foul from an earlier play cannot carry into this pass.
    ''' </summary>
    Private Sub MakePass()

        mWorking.FoulOnPlay = False
        Dim bStolen As Boolean = False
        Dim bPassMistake As Boolean = False
        Dim bPassAnimated As Boolean = False
        Dim J, intRNum1, intTimeOff As Integer

        'update timeoff and touches...for now, all passes come off quick decision
        intTimeOff = GetTimeOffClock(1, 3)
        ' Clock time is taken before any outcome is decided, so steals and bad passes also use up
        ' time.
        Call TakeTimeOff(intTimeOff)

        ' The passer is saved as the potential assister before PlayerWithBall is overwritten.
        ' Swapping these two lines would credit the receiver.
        mWorking.PotentialAssistBy = mWorking.PlayerWithBall
        mWorking.PlayerWithBall = mPossession.PassTarget

        'get new player's position on the floor
        For J = 1 To 16
            If mWorking.PlayerWithBall = mWorking.OffenseLocation(J) Then
                mWorking.BallPosition = J
            End If
        Next J

        'check for interception if it is a bad pass (passing up a better shot)
        If mPossession.PassedOffDrive = False And mPossession.PassedOffDouble = False Then
            bStolen = CheckForStolenPass()
        End If

        ' The bad-pass check runs only when there was no steal, so one pass produces at most one
        ' turnover.
        If bStolen = False Then
            'check for a bad pass
            bPassMistake = CheckForOffenseMistake()
        End If

        If bStolen Then
            'an interception!
            Call TurnoverBall()
            ' The steal is recorded after NewPossession, so PlayResult describes the pass that
            ' started the new possession.
            Call NewPossession()
            mPossession.PlayResult = "PassStolen"

            'have a 55% chance of player putting the ball up if in good position (i.e., only 45% of the time will they not put up a shot)
            intRNum1 = RandomRange(1, 100)
            ' Rolls of 55 or more start a fast break for the stealing team. Lower rolls set up a
            ' normal possession from a dead ball.
            If intRNum1 >= 55 Then
                mPossession.PlayFlag = "PassStealFastBreak"

            Else
                ' Clearing BallPosition here makes the next step treat the ball as dead, not as a
                ' live fast break.
                mWorking.BallPosition = 0
                mPossession.PlayFlag = "ContinuePossession"
            End If

            If FastForward = False Then
                sMoveType = "Pass"
                AnimateMovement()
            End If

        ElseIf bStolen = False And bPassMistake Then
            'the ball has been thrown away
            'no basket scored (opposing team has possession), so let's get into inbounds situation and toggle possession flag"
            Call TurnoverBall()
            Call NewPossession()

            ' After a bad pass the ball is dead and must be inbounded by the team that gained it.
            mWorking.IsInbounds = False
            mWorking.BallPosition = 0

            CheckForSubs()

            mPossession.PlayFlag = "ContinuePossession"

            If FastForward = False Then
                'display pbp
                'need to show pushed ball if on defense
                sMoveType = "PassOB"
                AnimateMovement()
            End If
        ElseIf mTeam(mWorking.Defenders).IntFoul = 1 And bStolen = False Then

            mWorking.FoulOnPlay = CheckForFoul(True)

            If mWorking.FoulOnPlay Then
                ' Only in this branch is the touch counted before the foul is handled. The later
                ' branches count it after a successful catch.
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches + 1

                'foul called...need to carry out sequence of events
                mWorking.IsDeadball = True

                'first, check for subs
                CheckForSubs()

                'need to check for.... a)free throws, and b) in and one
                'and this occurs whether shot is being attempted or not
                If mWorking.Defenders = 0 And mWorking.BonusAway Then
                    'home team in bonus
                    mPossession.IsShootingFoul = True
                    If mWorking.TeamFoulsHome < 10 Then
                        mPossession.FoulShotsLeft = 11
                    Else
                        mPossession.FoulShotsLeft = 2
                    End If

                    mPossession.PlayFlag = "ShootFreeThrow"
                ElseIf mWorking.Defenders = 1 And mWorking.BonusHome Then
                    'away team in bonus
                    mPossession.IsShootingFoul = True
                    If mWorking.TeamFoulsAway < 10 Then
                        mPossession.FoulShotsLeft = 11
                    Else
                        mPossession.FoulShotsLeft = 2
                    End If

                    mPossession.PlayFlag = "ShootFreeThrow"
                Else
                    'no foul shots to take
                    mPossession.IsShootingFoul = False
                    mPossession.FoulShotsLeft = 0

                    'just continue on defense as it's actually a disadvantage as you lose ball placement
                    mPossession.PlayFlag = "ContinuePossession"

                    ResetShotClock(False)
                End If

            ElseIf mPossession.PassedOffDrive = False And mPossession.PassedOffDouble = False Then
                'check off ball movement
                intRNum1 = RandomRange(1, 100)
                ' With DefenseSet 2 or higher the roll is forced to 100, so the cut always
                ' succeeds. Otherwise a roll of 1 or 2 stops the pass.
                If mPossession.DefenseSet >= 2 Then intRNum1 = 100

                If intRNum1 > 2 Then
                    'receiver successfully cut
                    mPossession.PlayStage = mPossession.PlayStage + 1

                    ' Each offensive set restarts once PlayStage passes that set's last stage. For
                    ' example, set 3 versions 1 and 2 restart after stage 5, while versions above
                    ' 2 restart after stage 4.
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

                    ' The play-by-play is written after any restart, so the text reflects the
                    ' updated play.
                    Call DisplayPBP("PassOK")

                    mPossession.PlayResult = "PassOK"
                    mPossession.PlayFlag = "DetermineAction"

                    mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches + 1

                    'set to allow physically passed player to react to ball
                    SetHCPlaces()

                Else
                    Call DisplayPBP("PassStop")
                    bPassAnimated = True

                    ' Possession is not switched here. The same team restarts from a dead ball
                    ' with a new play.
                    mWorking.IsDeadball = True
                    mWorking.IsInbounds = False
                    mWorking.IsTimeout = False
                    mWorking.IsNewPossession = True
                    mPossession.NewPlayStarted = True

                    CheckForSubs()

                    mPossession.PlayFlag = "ContinuePossession"

                    If FastForward = False Then
                        'display pbp
                        'need to show pushed ball if on defense
                        sMoveType = "PassOB"
                        AnimateMovement()
                    End If
                End If
            ElseIf mPossession.PassedOffDrive Then
                'off ball cutting assumed given passed off drive (more open defense)
                'note: the drive has already started...play will end with result of drive
                bPassAnimated = True
                For J = 1 To 16
                    If mWorking.PlayerWithBall = mWorking.OffenseLocation(J) Then
                        mWorking.BallPosition = J
                    End If
                Next J
                Call DisplayPBP("PassHelp")
                mPossession.PlayResult = "PassOK"
                mPossession.PlayFlag = "DetermineAction"

                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches + 1

                If FastForward = False Then sMoveType = "Pass" : AnimateMovement()

            ElseIf mPossession.PassedOffDouble Then
                'same circumstances as above
                For J = 1 To 16
                    If mWorking.PlayerWithBall = mWorking.OffenseLocation(J) Then
                        mWorking.BallPosition = J
                    End If
                Next J
                Call DisplayPBP("PassOK")
                mPossession.PlayResult = "PassOK"
                mPossession.PlayFlag = "DetermineAction"

                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches + 1
            End If

            ' This runs after the outcomes of the foul branch that have not already animated, such
            ' as a called foul, when not fast-forwarding.
            If FastForward = False And bPassAnimated = False Then sMoveType = "Pass" : AnimateMovement()
        Else
            If mPossession.PassedOffDrive = False And mPossession.PassedOffDouble = False Then
                'check off ball movement
                intRNum1 = RandomRange(1, 100)
                If mPossession.DefenseSet >= 2 Then intRNum1 = 100

                ' A roll of 1 or 2 ends the play as a dead ball while the same team keeps the
                ' ball. Any higher roll counts as a successful cut.
                If intRNum1 > 2 Then
                    'receiver successfully cut
                    mPossession.PlayStage = mPossession.PlayStage + 1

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

                    Call DisplayPBP("PassOK")

                    mPossession.PlayResult = "PassOK"
                    mPossession.PlayFlag = "DetermineAction"

                    mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches + 1

                    'set to allow physically passed player to react to ball
                    SetHCPlaces()

                Else
                    Call DisplayPBP("PassStop")

                    mWorking.IsDeadball = True
                    mWorking.IsInbounds = False
                    mWorking.IsTimeout = False
                    mWorking.IsNewPossession = True
                    mPossession.NewPlayStarted = True

                    CheckForSubs()

                    mPossession.PlayFlag = "ContinuePossession"

                    If FastForward = False Then
                        'display pbp
                        'need to show pushed ball if on defense
                        sMoveType = "PassOB"
                        AnimateMovement()
                    End If
                End If
            ElseIf mPossession.PassedOffDrive Then

                'off ball cutting assumed given passed off drive (more open defense)
                'note: this assumes all defensive players on the floor
                For J = 1 To 16
                    If mWorking.PlayerWithBall = mWorking.OffenseLocation(J) Then
                        mWorking.BallPosition = J
                    End If
                Next J

                ' This branch advances PlayStage. The matching PassedOffDrive branch under the
                ' foul check does not.
                mPossession.PlayStage = mPossession.PlayStage + 1

                Call DisplayPBP("PassHelp")
                mPossession.PlayResult = "PassOK"
                mPossession.PlayFlag = "DetermineAction"

                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches + 1

                If FastForward = False Then sMoveType = "Pass" : AnimateMovement()

            ElseIf mPossession.PassedOffDouble Then
                'same circumstances as above
                For J = 1 To 16
                    If mWorking.PlayerWithBall = mWorking.OffenseLocation(J) Then
                        mWorking.BallPosition = J
                    End If
                Next J
                Call DisplayPBP("PassOK")
                mPossession.PlayResult = "PassOK"
                mPossession.PlayFlag = "DetermineAction"

                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches + 1

                If FastForward = False Then sMoveType = "Pass" : AnimateMovement()
            End If
        End If
    End Sub
    Private Sub Dribble()

        'reset top coord
        iOrigTopCoord = LocationBall_T + 30

        'get timeoff
        Dim intTimeOff As Integer
        ' A dribble uses less clock time than a pass, which takes GetTimeOffClock(1, 3).
        intTimeOff = GetTimeOffClock(1, 2)
        Call TakeTimeOff(intTimeOff)

        'move player to designated dribble spot
        If PlayList(mTeam(mWorking.Possession).PlayIDs(mPossession.OffenseSet - 13)).GetTarget(mPossession.PlayStage) <> mWorking.BallPosition Then
            'set offense location to nothing
            mWorking.OffenseLocation(mWorking.BallPosition) = 0

            'set player in dribble spot
            mWorking.OffenseLocation(PlayList(mTeam(mWorking.Possession).PlayIDs(mPossession.OffenseSet - 13)).GetTarget(mPossession.PlayStage)) = mWorking.PlayerWithBall

            'if defense has not switched to man-to-man, set defenseloc to same as offenseloc
            If mWorking.DefenseLocation(mWorking.BallPosition) > 0 Then
                'set defense to dribble spot
                mWorking.DefenseLocation(PlayList(mTeam(mWorking.Possession).PlayIDs(mPossession.OffenseSet - 13)).GetTarget(mPossession.PlayStage)) = mWorking.DefenseLocation(mWorking.BallPosition)
                mWorking.DefenseLocation(mWorking.BallPosition) = 0
            End If

            'reassign target to ball position
            mWorking.BallPosition = PlayList(mTeam(mWorking.Possession).PlayIDs(mPossession.OffenseSet - 13)).GetTarget(mPossession.PlayStage)
        End If

        mPossession.PlayFlag = "ContinuePossession"
        ' PlayStage advances after GetTarget has been read, so the next dribble uses the following
        ' stage's target.
        mPossession.PlayStage = mPossession.PlayStage + 1

        ' The HC move type animates the handler to his new spot. Nothing is drawn while
        ' fast-forwarding.
        If FastForward = False Then sMoveType = "HC" : AnimateMovement()
    End Sub

    Private Sub GoToPullUp()

        'check to see if play is currently at a dribble-able position
        'if so, pull up to post-up position
        'if not, finish play

        Dim intRNum1, intRating As Integer
        Dim bReturn As Boolean
        Dim sLeftOrRight As String

        'reset top coord
        iOrigTopCoord = LocationBall_T + 30

        ' From spot 1 the side is random, with rolls of 30 or less going left. From any other
        ' spot, odd numbers go left and even numbers go right.
        If mWorking.BallPosition = 1 Then
            'determine if going to the post on left or right
            intRNum1 = RandomRange(1, 100)
            If intRNum1 <= 30 Then
                sLeftOrRight = "L"
            Else
                sLeftOrRight = "R"
            End If
        ElseIf mWorking.BallPosition Mod 2 = 1 Then
            sLeftOrRight = "L"
        Else
            sLeftOrRight = "R"
        End If

        ' The spot range grows with Rating_PrefPerim, so perimeter-minded players head inside less
        ' often. For example, Rating_PrefPerim 73 gives Int(7.3) + 5 = 12, so rolls 1 to 4 (4 in
        ' 12) try an inside spot and 5 to 12 fall through to the forced or stay-put branches. Any
        ' value under 10 gives 5.
        intRating = Int(mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefPerim / 10) + 5
        Dim bForcedMove As Boolean

        ' A player under 5 always gets intRating 5, so a roll of 5 sends him to spot 15 when it is
        ' free, not back to where he stood.
        If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefPerim < 5 Then
            bForcedMove = True
        Else
            bForcedMove = False
        End If

        If sLeftOrRight = "L" Then
            ' The handler's current spot is cleared before any target is tried. The stay-put
            ' branches write him back into it, so he is never listed in two spots.
            mWorking.OffenseLocation(mWorking.BallPosition) = 0

            ' The loop repeats only when a rolled spot is already taken. The stay-put branches
            ' always set bReturn, so a roll past 4 ends the loop unless bForcedMove sends it to
            ' spot 15 and that spot is occupied.
            Do Until bReturn = True
                intRNum1 = RandomRange(1, intRating)
                If intRNum1 = 1 Then
                    'free throw line
                    If mWorking.OffenseLocation(7) = 0 Then
                        mWorking.OffenseLocation(7) = mWorking.PlayerWithBall

                        'check to see if defense is man
                        If mWorking.DefenseLocation(7) = 0 And mPossession.DefenseSet = 1 Then
                            mWorking.DefenseLocation(7) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                            'defensive player is brought man-to-man..ball location is no longer defended
                            mWorking.DefenseLocation(mWorking.BallPosition) = 0
                        End If

                        mWorking.BallPosition = 7
                        bReturn = True
                    End If
                ElseIf intRNum1 = 2 Then
                    'elbow
                    If mWorking.OffenseLocation(11) = 0 Then
                        mWorking.OffenseLocation(11) = mWorking.PlayerWithBall

                        'check to see if defense is man
                        If mWorking.DefenseLocation(11) = 0 And mPossession.DefenseSet = 1 Then
                            mWorking.DefenseLocation(11) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                            'defensive player is brought man-to-man..ball location is no longer defended
                            mWorking.DefenseLocation(mWorking.BallPosition) = 0
                        End If

                        mWorking.BallPosition = 11
                        bReturn = True
                    End If
                ElseIf intRNum1 = 3 Then
                    'low post
                    If mWorking.OffenseLocation(14) = 0 Then
                        mWorking.OffenseLocation(14) = mWorking.PlayerWithBall

                        'check to see if defense is man
                        If mWorking.DefenseLocation(14) = 0 And mPossession.DefenseSet = 1 Then
                            mWorking.DefenseLocation(14) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                            'defensive player is brought man-to-man..ball location is no longer defended
                            mWorking.DefenseLocation(mWorking.BallPosition) = 0
                        End If

                        mWorking.BallPosition = 14
                        bReturn = True
                    End If
                ElseIf intRNum1 = 4 Then
                    'high post
                    If mWorking.OffenseLocation(9) = 0 Then
                        mWorking.OffenseLocation(9) = mWorking.PlayerWithBall

                        'check to see if defense is man
                        If mWorking.DefenseLocation(9) = 0 And mPossession.DefenseSet = 1 Then
                            mWorking.DefenseLocation(9) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                            'defensive player is brought man-to-man..ball location is no longer defended
                            mWorking.DefenseLocation(mWorking.BallPosition) = 0
                        End If

                        mWorking.BallPosition = 9
                        bReturn = True
                    End If
                ElseIf bForcedMove Then
                    'if there is a forced move because the player can't shoot from perimeter, force the player to move to 3pt or 5stv on his side
                    If mWorking.OffenseLocation(15) = 0 Then
                        mWorking.OffenseLocation(15) = mWorking.PlayerWithBall

                        'check to see if defense is man
                        If mWorking.DefenseLocation(15) = 0 And mPossession.DefenseSet = 1 Then
                            mWorking.DefenseLocation(15) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                            'defensive player is brought man-to-man..ball location is no longer defended
                            mWorking.DefenseLocation(mWorking.BallPosition) = 0
                        End If

                        mWorking.BallPosition = 15
                        bReturn = True
                    End If

                ElseIf mWorking.BallPosition = 1 Then
                    'user must be hc3 (elbow) to drive to 5stv
                    If mWorking.OffenseLocation(3) = 0 Then
                        mWorking.OffenseLocation(3) = mWorking.PlayerWithBall

                        'check to see if defense is man
                        If mWorking.DefenseLocation(3) = 0 And mPossession.DefenseSet = 1 Then
                            mWorking.DefenseLocation(3) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                            'defensive player is brought man-to-man..ball location is no longer defended
                            mWorking.DefenseLocation(mWorking.BallPosition) = 0
                        End If

                        mWorking.BallPosition = 3
                        bReturn = True
                    Else
                        'hot spot taken...put the ball up right where he is
                        mWorking.OffenseLocation(mWorking.BallPosition) = mWorking.PlayerWithBall

                        'check to see if defense is man
                        If mWorking.DefenseLocation(mWorking.BallPosition) = 0 And mPossession.DefenseSet = 1 Then
                            mWorking.DefenseLocation(mWorking.BallPosition) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                        End If
                        bReturn = True
                    End If
                Else
                    'hot spot taken...put the ball up right where he is
                    mWorking.OffenseLocation(mWorking.BallPosition) = mWorking.PlayerWithBall

                    'check to see if defense is man
                    If mWorking.DefenseLocation(mWorking.BallPosition) = 0 And mPossession.DefenseSet = 1 Then
                        mWorking.DefenseLocation(mWorking.BallPosition) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                    End If
                    bReturn = True
                End If
            Loop
        Else
            mWorking.OffenseLocation(mWorking.BallPosition) = 0

            Do Until bReturn = True
                intRNum1 = RandomRange(1, intRating)
                If intRNum1 = 1 Then
                    'left block
                    If mWorking.OffenseLocation(6) = 0 Then
                        mWorking.OffenseLocation(6) = mWorking.PlayerWithBall

                        'check to see if defense is man
                        If mWorking.DefenseLocation(6) = 0 And mPossession.DefenseSet = 1 Then
                            mWorking.DefenseLocation(6) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                            'defensive player is brought man-to-man..ball location is no longer defended
                            mWorking.DefenseLocation(mWorking.BallPosition) = 0
                        End If

                        mWorking.BallPosition = 6
                        bReturn = True
                    End If
                ElseIf intRNum1 = 2 Then
                    'left elbow
                    If mWorking.OffenseLocation(10) = 0 Then
                        mWorking.OffenseLocation(10) = mWorking.PlayerWithBall

                        'check to see if defense is man
                        If mWorking.DefenseLocation(10) = 0 And mPossession.DefenseSet = 1 Then
                            mWorking.DefenseLocation(10) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                            'defensive player is brought man-to-man..ball location is no longer defended
                            mWorking.DefenseLocation(mWorking.BallPosition) = 0
                        End If

                        mWorking.BallPosition = 10
                        bReturn = True
                    End If
                ElseIf intRNum1 = 3 Then
                    'low post
                    If mWorking.OffenseLocation(14) = 0 Then
                        mWorking.OffenseLocation(14) = mWorking.PlayerWithBall

                        'check to see if defense is man
                        If mWorking.DefenseLocation(14) = 0 And mPossession.DefenseSet = 1 Then
                            mWorking.DefenseLocation(14) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                            'defensive player is brought man-to-man..ball location is no longer defended
                            mWorking.DefenseLocation(mWorking.BallPosition) = 0
                        End If

                        mWorking.BallPosition = 14
                        bReturn = True
                    End If
                ElseIf intRNum1 = 4 Then
                    'high post
                    If mWorking.OffenseLocation(8) = 0 Then
                        mWorking.OffenseLocation(8) = mWorking.PlayerWithBall

                        'check to see if defense is man
                        If mWorking.DefenseLocation(8) = 0 And mPossession.DefenseSet = 1 Then
                            mWorking.DefenseLocation(8) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                            'defensive player is brought man-to-man..ball location is no longer defended
                            mWorking.DefenseLocation(mWorking.BallPosition) = 0
                        End If

                        mWorking.BallPosition = 8
                        bReturn = True
                    End If
                ElseIf bForcedMove Then
                    'if there is a forced move because the player can't shoot from perimeter, force the player to move to 3pt or 5stv on his side
                    If mWorking.OffenseLocation(15) = 0 Then
                        mWorking.OffenseLocation(15) = mWorking.PlayerWithBall

                        'check to see if defense is man
                        If mWorking.DefenseLocation(15) = 0 And mPossession.DefenseSet = 1 Then
                            mWorking.DefenseLocation(15) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                            'defensive player is brought man-to-man..ball location is no longer defended
                            mWorking.DefenseLocation(mWorking.BallPosition) = 0
                        End If

                        mWorking.BallPosition = 15
                        bReturn = True
                    End If

                ElseIf mWorking.BallPosition = 1 Then
                    'user must be hc3 (elbow) to drive
                    If mWorking.OffenseLocation(2) = 0 Then
                        mWorking.OffenseLocation(2) = mWorking.PlayerWithBall

                        'check to see if defense is man
                        If mWorking.DefenseLocation(2) = 0 And mPossession.DefenseSet = 1 Then
                            mWorking.DefenseLocation(2) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                            'defensive player is brought man-to-man..ball location is no longer defended
                            mWorking.DefenseLocation(mWorking.BallPosition) = 0
                        End If

                        mWorking.BallPosition = 2
                        bReturn = True
                    Else
                        'hot spot taken...put the ball up right where he is
                        mWorking.OffenseLocation(mWorking.BallPosition) = mWorking.PlayerWithBall

                        'check to see if defense is man
                        If mWorking.DefenseLocation(mWorking.BallPosition) = 0 And mPossession.DefenseSet = 1 Then
                            mWorking.DefenseLocation(mWorking.BallPosition) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                        End If
                        bReturn = True
                    End If
                Else
                    'hot spot taken...put the ball up right where he is
                    mWorking.OffenseLocation(mWorking.BallPosition) = mWorking.PlayerWithBall

                    'check to see if defense is man
                    If mWorking.DefenseLocation(mWorking.BallPosition) = 0 And mPossession.DefenseSet = 1 Then
                        mWorking.DefenseLocation(mWorking.BallPosition) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                    End If
                    bReturn = True
                End If
            Loop
        End If

        ' Every path out of the loop ends in a shot. The next CarryOutAction call will run
        ' TakeShot from the new BallPosition.
        mPossession.PlayerDecision = "Shot"
        mPossession.PlayFlag = "CarryOutAction"

        ' The handler's move is drawn before the shot is resolved. Nothing is drawn while
        ' fast-forwarding.
        If FastForward = False Then sMoveType = "HC" : AnimateMovement()
    End Sub

#End Region

End Class
