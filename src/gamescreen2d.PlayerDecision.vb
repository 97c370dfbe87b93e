' Chooses the ball handler's next action in a basketball possession simulation, and picks who
' receives a breakaway pass. GetPlayerDecision either follows a called play or, in free offense,
' compares one percentile roll against a threshold built from focus, pace, scoring ratings,
' defense and score. When that roll picks a shot, GetShotDesire refines it and writes a shot or
' pass variant into mPossession.PlayerDecision, which GetPlayerDecision reads back. Pass variants
' then get a target from GetPassOption, and each variant shows its play-by-play text before being
' collapsed to a base action. All state is shared through mPossession, mWorking, mInGame and
' mTeam, and several one-shot flags there are cleared as they are consumed.
Partial Public Class gamescreen2d
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

#Region "Variabler"

#End Region


#Region "Decisions"


    ''' <summary>
    ''' Returns "Pass", "Shot", "Drive", "Dribble" or "Dribble/Shot" after collapsing the variants.
    ''' Along the way it may set PassTarget, show play-by-play text and clear NewPlayStarted,
    ''' PassedOffDrive, PassedOffDouble and MadeRightPass.
    ''' </summary>
    Public Function GetPlayerDecision() As String
        'Called at the very beginning of each sequence to decide what the player will do
        'Either shoot, pass, drive, dribble/shot (no open, just at end of perim drive), or Double (if Double in progress)
        Dim strGameAction As String = "" 'Default, doing nothing
        ' Captured before the free-offense branch clears MadeRightPass, so the assist check
        ' further down still sees the value this call started with.
        Dim blnRightPass As Boolean = mPossession.MadeRightPass
        Dim i, j, p, y As Integer

        ' Indexes 1 to 5 are the five players on the floor, and index 0 goes unused.
        Dim intTTL(5), intChance(5) As Integer

        Dim blnConflict As Boolean

        j = 0
        ' This single roll is reused three ways: to drop a called play, to split Drive/Shot/Pass
        ' under set 12, and as the shoot-or-pass test against the threshold y.
        j = RandomRange(1, 100)
        'Ensure that Double flags aren't inadvertently left - message being doubled doesn't pass within a second or two, move on
        If mPossession.SpecificPlay = True And mPossession.PlayStage > 1 Then
            If mPossession.MatchedPlay = True Then
                If j > mCoach(mWorking.Possession).OffSkill - 5 Then
                    mPossession.SpecificPlay = False
                    mPossession.OffenseSet = 0
                End If
            Else
                If j > mCoach(mWorking.Possession).OffSkill Then
                    mPossession.SpecificPlay = False
                    mPossession.OffenseSet = 0
                End If
            End If
        End If

        ' Shots chosen here skip GetShotDesire and show as "ShotNormal". Under a specific play, an
        ' OffenseSet other than 11-13 leaves the action empty unless a late-clock rule below sets
        ' it.
        If mPossession.SpecificPlay = True Then
            If mPossession.OffenseSet = 11 Then
                If mPossession.PlayStage = 1 Then
                    strGameAction = "Pass"
                Else
                    strGameAction = "Shot"
                End If
            ElseIf mPossession.OffenseSet = 12 Then
                'Added check so guards don't drive the ball a ton to start
                If mPossession.PlayStage = 1 Then
                    ' Reuses the same roll, so stage 1 of set 12 splits 1-35 Drive, 36-50 Shot and
                    ' 51-100 Pass.
                    If j <= 35 Then
                        strGameAction = "Drive"
                    ElseIf j <= 50 Then
                        strGameAction = "Shot"
                    Else
                        strGameAction = "Pass"
                    End If
                Else
                    strGameAction = "Shot"
                End If
            ElseIf mPossession.OffenseSet = 13 Then
                If mPossession.PlayStage = 1 Then
                    strGameAction = "Pass"
                Else
                    strGameAction = "Shot"
                End If
            End If

        Else 'SpecificPlay = False
            blnConflict = False
            p = 0
            ' p first holds the team's total scoring rating. Each player's share is truncated to
            ' whole percent: ratings 60,40,50,30,20 sum to 200, so the 60-rated player gets 30.
            For i = 1 To 5
                intTTL(i) = mInGame(mWorking.Possession, i).Rating_Scoring
                p = p + intTTL(i)
            Next i

            For i = 1 To 5
                intChance(i) = Int(intTTL(i) / p * 100)
            Next i

            ' blnConflict means the player ignores the opening pass of a new play. In free offense
            ' the test uses 40% of the handler's share, so a share of 30 succeeds on a roll of 12
            ' or less. Inside a set it uses 20% of slot 1's share.
            If mPossession.OffenseSet = 0 Then
                If RandomRange(1, 100) <= intChance(mWorking.PlayerWithBall) * 0.4 Then
                    blnConflict = True
                End If
            Else
                If RandomRange(1, 100) <= intChance(1) * 0.2 Then
                    blnConflict = True
                End If
            End If

            ' And binds tighter than Or here, so this reads Minutes > 0 Or (Minutes = 0 And
            ' Seconds > 5). A freshly started play therefore forces a pass unless there is a
            ' conflict or 5 seconds or fewer remain.
            If mPossession.NewPlayStarted = True And blnConflict = False And (mWorking.Minutes > 0 Or mWorking.Minutes = 0 And mWorking.Seconds > 5) Then
                strGameAction = "Pass"
            Else

                'Added this to customize usage more:  Team will have two components - time on clock and area of the court. 
                'Low number of seconds on clock and earlier in court, pace up, else pace down
                If mTeam(mWorking.Possession).OffFocus = 1 Then
                    ' y is the shooting threshold: a roll of j <= y means the handler looks to
                    ' score, and any value of 100 or more always passes that test. Focus sets the
                    ' base by zone (positions up to 5, 6 to 11, and 12 up); focus 1 rises from 60
                    ' to 115 deeper in, while focus 5 falls from 110 to 90. A focus outside 1-5
                    ' leaves y at 0, so the handler passes unless the final-minute rule resets y.
                    If mWorking.BallPosition <= 5 Then
                        y = 60
                    ElseIf mWorking.BallPosition <= 11 Then
                        y = 95
                    Else
                        y = 115
                    End If
                ElseIf mTeam(mWorking.Possession).OffFocus = 2 Then
                    If mWorking.BallPosition <= 5 Then
                        y = 75
                    ElseIf mWorking.BallPosition <= 11 Then
                        y = 100
                    Else
                        y = 105
                    End If
                ElseIf mTeam(mWorking.Possession).OffFocus = 3 Then
                    'Balanced
                    If mWorking.BallPosition <= 5 Then
                        y = 90
                    Else
                        y = 100
                    End If
                ElseIf mTeam(mWorking.Possession).OffFocus = 4 Then
                    If mWorking.BallPosition <= 5 Then
                        y = 105
                    ElseIf mWorking.BallPosition <= 11 Then
                        y = 100
                    Else
                        y = 97
                    End If
                ElseIf mTeam(mWorking.Possession).OffFocus = 5 Then
                    'Setup
                    If mWorking.BallPosition <= 5 Then
                        y = 110
                    ElseIf mWorking.BallPosition <= 11 Then
                        y = 100
                    Else
                        y = 90
                    End If
                End If
                ' Every scaling step truncates with Int, so order matters slightly: y 95 at pace 2
                ' becomes Int(76.0) = 76. A pace outside 1-6 leaves y unchanged.
                If mPossession.OffensePace = 1 Then
                    y = Int(y * 0.45)
                ElseIf mPossession.OffensePace = 2 Then
                    y = Int(y * 0.8)
                ElseIf mPossession.OffensePace = 3 Then
                    y = Int(y * 1)
                ElseIf mPossession.OffensePace = 4 Then
                    y = Int(y * 1.15)
                ElseIf mPossession.OffensePace = 5 Then
                    y = Int(y * 1.2)
                ElseIf mPossession.OffensePace = 6 Then
                    y = Int(y * 1.5)
                End If

                ' Stage 2 of a numbered set (1-10) cuts the threshold by 20%, leaving more passing
                ' in the play's later stage.
                If mPossession.OffenseSet > 0 And mPossession.OffenseSet < 11 And mPossession.PlayStage = 2 Then
                    y = Int(y * 0.8)
                End If

                ' p is reused here as the highest scoring rating among the five on the floor.
                p = 0
                For i = 1 To 5
                    If mInGame(mWorking.Possession, i).Rating_Scoring > p Then
                        p = mInGame(mWorking.Possession, i).Rating_Scoring
                    End If
                Next i

                ' With a weak top scorer (25 or less), the handler is judged against that top
                ' rating instead of on an absolute scale. For example, with p = 20 the 0.85 band
                ' needs Int(17) = 17, so a handler at 18 gets ×1.15 and a handler equal to the top
                ' scorer doubles y.
                If p <= 25 Then
                    If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring = p Then
                        y = Int(y * 2)
                    ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring >= Int(p * 0.85) Then
                        y = Int(y * 1.15)
                    ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring >= Int(p * 0.7) Then
                        y = Int(y * 1.1)
                    ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring >= Int(p * 0.6) Then
                        y = Int(y * 1.05)
                    ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring >= Int(p * 0.45) Then
                        y = Int(y * 1)
                    ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring >= Int(p * 0.33) Then
                        y = Int(y * 0.95)
                    ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring >= Int(p * 0.25) Then
                        y = Int(y * 0.9)
                    Else
                        y = Int(y * 0.85)
                    End If

                Else 'only apply absolute ratings picks if top guy is better than 25
                    ' Absolute bands run from ×1.25 at 75+ down to ×0.8 below 15; for example, a
                    ' handler at 68 turns y 100 into 115.
                    If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring >= 75 Then
                        y = Int(y * 1.25)
                    ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring >= 65 Then
                        y = Int(y * 1.15)
                    ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring >= 55 Then
                        y = Int(y * 1.1)
                    ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring >= 45 Then
                        y = Int(y * 1.05)
                    ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring >= 35 Then
                        y = Int(y * 1)
                    ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring >= 25 Then
                        y = Int(y * 0.95)
                    ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring >= 20 Then
                        y = Int(y * 0.9)
                    ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring >= 15 Then
                        y = Int(y * 0.85)
                    Else
                        y = Int(y * 0.8)
                    End If
                End If

                ' Only a defensive rating that beats offense by 15 or more cuts the threshold, and
                ' the cut deepens with both the gap and the defense's own rating. Defense 55
                ' against offense 30 is a gap of 25, giving ×0.82. Defenses below 30 never cut.
                If mTeam(mWorking.Defenders).TeamDefense - mTeam(mWorking.Possession).TeamOffense >= 20 Then
                    If mTeam(mWorking.Defenders).TeamDefense >= 50 Then
                        y = Int(y * 0.82)
                    ElseIf mTeam(mWorking.Defenders).TeamDefense >= 40 Then
                        y = Int(y * 0.87)
                    ElseIf mTeam(mWorking.Defenders).TeamDefense >= 30 Then
                        y = Int(y * 0.92)
                    End If
                ElseIf mTeam(mWorking.Defenders).TeamDefense - mTeam(mWorking.Possession).TeamOffense >= 15 Then
                    If mTeam(mWorking.Defenders).TeamDefense >= 50 Then
                        y = Int(y * 0.87)
                    ElseIf mTeam(mWorking.Defenders).TeamDefense >= 40 Then
                        y = Int(y * 0.92)
                    ElseIf mTeam(mWorking.Defenders).TeamDefense >= 30 Then
                        y = Int(y * 0.97)
                    End If
                End If

                ' In the last minute of any period, a team trailing by more than 3 has y replaced
                ' by 100 (a guaranteed scoring look), which discards all the scaling above. A team
                ' leading by more than 3 halves y, and a margin of 3 or less leaves it alone.
                If mWorking.Minutes = 0 Then
                    If mWorking.Possession = 0 Then
                        If mWorking.ScoreHome - mWorking.ScoreAway < -3 Then
                            y = 100
                        ElseIf mWorking.ScoreHome - mWorking.ScoreAway > 3 Then
                            y = Int(y * 0.5)
                        End If
                    Else
                        If mWorking.ScoreAway - mWorking.ScoreHome < -3 Then
                            y = 100
                        ElseIf mWorking.ScoreAway - mWorking.ScoreHome > 3 Then
                            y = Int(y * 0.5)
                        End If
                    End If

                End If

                ' Three rolls pick the action: j against y (score or pass), then against
                ' PrefDrive, then against PrefPerim on the perimeter (position 5 or less) or
                ' PrefPost inside. With PrefDrive 40 and PrefPerim 70 at position 3, a scoring
                ' look becomes a drive 28% of the time.
                If j <= y Then
                    j = RandomRange(1, 100)
                    If j <= mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDrive Then
                        j = RandomRange(1, 100)
                        If mWorking.BallPosition <= 5 Then
                            If j <= mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefPerim Then
                                strGameAction = "Drive"
                            Else
                                strGameAction = "Shot"
                            End If
                        Else
                            If j <= mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefPost Then
                                strGameAction = "Drive"
                            Else
                                strGameAction = "Shot"
                            End If
                        End If
                    Else
                        strGameAction = "Shot"
                    End If
                Else
                    strGameAction = "Pass"
                End If

                ' A pending PassedOffDrive forces a shot on this sequence and is consumed.
                ' PassedOffDouble is only consumed and does not change the action.
                If mPossession.PassedOffDrive = True Then
                    strGameAction = "Shot"
                    mPossession.PassedOffDrive = False ' Only first time, must pass
                End If
                If mPossession.PassedOffDouble = True Then
                    mPossession.PassedOffDouble = False ' Only first time, must pass
                End If
                ' The return value is ignored; only PlayerDecision is used. It may be Shot, a shot
                ' or pass variant, Pass, or Dribble/Shot.
                If strGameAction = "Shot" Then
                    ' This can turn "Shot" into a pass variant ("PassDef", "PassHt", "PassWt",
                    ' "PassDoubled", "Pass"), a shot variant, or "Dribble/Shot". All of these are
                    ' resolved by the dispatch at the end of this method.
                    GetShotDesire()
                    strGameAction = mPossession.PlayerDecision
                End If

                If mPossession.MadeRightPass = True Then
                    'Processes right (good) call, guess can be a shot due to new shot selection by shooter
                    If strGameAction <> "Dribble/Shot" Then
                        ' This overrides whatever GetShotDesire chose, pass variants included,
                        ' except "Dribble/Shot". The flag is checked only on this free-offense
                        ' path, so it stays set when a new play forces the opening pass.
                        mPossession.PlayerDecision = "Shot"
                        strGameAction = mPossession.PlayerDecision
                    End If
                    mPossession.MadeRightPass = False
                End If

            End If
        End If

        ' The last 3 seconds of any period force a shot, overriding both called plays and
        ' free-offense choices.
        If mWorking.Minutes = 0 And mWorking.Seconds <= 3 Then
            strGameAction = "Shot"
        End If

        ' From the second half on, in the last 10 seconds, a team trailing by 3 or more shoots if
        ' it has the ball on the perimeter (position 5 or less).
        If mWorking.Half >= 2 And mWorking.Minutes = 0 And mWorking.Seconds <= 10 Then
            'Shoot it in the last second if losing, doesn't make much sense to get in predicaments with pass
            If mWorking.Possession = 0 Then
                If mWorking.ScoreAway - mWorking.ScoreHome >= 3 Then
                    If mWorking.BallPosition <= 5 Then
                        strGameAction = "Shot"
                    End If
                End If
            Else
                If mWorking.ScoreHome - mWorking.ScoreAway >= 3 Then
                    If mWorking.BallPosition <= 5 Then
                        strGameAction = "Shot"
                    End If
                End If
            End If
        End If

        ' Cleared so the forced opening pass of a play happens at most once.
        mPossession.NewPlayStarted = False

        If mWorking.PotentialAssistBy > 0 And blnRightPass = False Then
            ' p is reused only to carry the value 2 into CheckAssistTakeaway. The blnRightPass
            ' captured at entry gates this call, since MadeRightPass may already be cleared above.
            p = 2
            CheckAssistTakeaway(p)
        End If

        'Check if the current action is a specific call that's not the shot and if the defense "wants" to dig in, then force the default action
        If mPossession.OffenseSet > 13 And (strGameAction = "Pass" Or strGameAction = "PassDef" Or strGameAction = "PassHt" Or strGameAction = "PassWt" Or strGameAction = "PassDoubled") Then
            ' For OffenseSet above 13, PlayIDs is indexed by OffenseSet - 13, so set 14 uses the
            ' first entry. A stage action of 0 flattens any pass variant to plain "Pass", 1 turns
            ' it into "Dribble", and other values keep the variant. Shots and drives are not
            ' affected.
            If PlayList(mTeam(mWorking.Possession).PlayIDs(mPossession.OffenseSet - 13)).GetAction(mPossession.PlayStage) = 0 Then
                strGameAction = "Pass"
            ElseIf PlayList(mTeam(mWorking.Possession).PlayIDs(mPossession.OffenseSet - 13)).GetAction(mPossession.PlayStage) = 1 Then
                strGameAction = "Dribble"
            End If
        End If

        ' If action is a pass, decide where that pass is going
        If strGameAction = "Pass" Then
            ' Each pass variant below follows the same steps: pick the target, store it in
            ' PassTarget, show its own play-by-play text, then collapse to "Pass" so callers only
            ' handle base actions.
            y = GetPassOption()
            mPossession.PassTarget = y
            DisplayPBP("PassNormal")
        ElseIf strGameAction = "PassDef" Then
            y = GetPassOption()
            mPossession.PassTarget = y
            DisplayPBP("PassDef")
            strGameAction = "Pass"
        ElseIf strGameAction = "PassHt" Then
            y = GetPassOption()
            mPossession.PassTarget = y
            DisplayPBP("PassHt")
            strGameAction = "Pass"
        ElseIf strGameAction = "PassWt" Then
            y = GetPassOption()
            mPossession.PassTarget = y
            DisplayPBP("PassWt")
            strGameAction = "Pass"
        ElseIf strGameAction = "PassDoubled" Then
            y = GetPassOption()
            mPossession.PassTarget = y
            DisplayPBP("PassDoubled")
            strGameAction = "Pass"
        ElseIf strGameAction = "Shot" Then
            ' Shot variants show their own text and collapse to "Shot" in the same way; "Drive",
            ' "Dribble" and "Dribble/Shot" are returned as they are.
            DisplayPBP("ShotNormal")
        ElseIf strGameAction = "ShotDef" Then
            DisplayPBP("ShotDef")
            strGameAction = "Shot"
        ElseIf strGameAction = "ShotHt" Then
            DisplayPBP("ShotHt")
            strGameAction = "Shot"
        ElseIf strGameAction = "ShotWt" Then
            DisplayPBP("ShotWt")
            strGameAction = "Shot"
        ElseIf strGameAction = "ShotOpen" Then
            DisplayPBP("ShotOpen")
            strGameAction = "Shot"
        ElseIf strGameAction = "Drive" Then
            DisplayPBP("DriveNormal")
        ElseIf strGameAction = "Dribble" Then
            DisplayPBP("Dribble")
        ElseIf strGameAction = "Dribble/Shot" Then
            DisplayPBP("Dribble/Shot")
        End If

        ' Can be an empty string when a called play with an OffenseSet other than 11-13 reaches
        ' here outside the late-clock overrides.
        Return strGameAction

    End Function

    ''' <summary>
    ''' Sets mPossession.PlayerDecision as a side effect; the Boolean result is True for a shot. One
    ''' roll is compared against a chance built from scoring rating, defense set, court location,
    ''' team strategy and clock. Four modifiers (defender, height, weight, open) are then applied
    ''' cumulatively, and the first one that flips the outcome names the resulting variant.
    ''' </summary>
    Public Function GetShotDesire() As Boolean
        'Returns a True or False, regular call is True, a False means a pass or drive
        'Checks for rating with variance, defense team will have significant edge (Ratings + variance - opponent's defense rating)

        Dim intShotChance As Integer
        Dim intChance As Integer
        Dim blnShoot As Boolean
        Dim intHtBonus, intWtBonus, intOpen, intDefModifier As Integer
        Dim blnTwoForOne As Boolean = False
        intHtBonus = 0 'Bonus from taking into account height differential
        intWtBonus = 0 'Bonus from taking into account weight differential
        intDefModifier = 0 'Modifier from the defender's rating
        intChance = 0

        ' A single roll from 1 to 100 serves every comparison; roll <= chance means shoot. The
        ' base chance is Int(Scoring × 0.7 + 15), so scoring 60 gives 57.
        intChance = RandomRange(1, 100)
        blnShoot = True

        '15 point base rating
        intShotChance = Int(mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring * 0.7 + 15)
        ' intOpen stays 0 unless set 1 sets it. An undefended ball spot adds the full chance again
        ' at the open step, and a second defender subtracts about 30%. Int floors toward negative,
        ' so a chance of 57 gives Int(-17.1) = -18.
        If mPossession.DefenseSet = 1 Then
            If mWorking.DefenseLocation(mWorking.BallPosition) = 0 Then
                intOpen = intShotChance
            ElseIf mWorking.DefenseLocation2(mWorking.BallPosition) > 0 Then
                intOpen = Int(intShotChance * -0.3)
            End If
        ElseIf mPossession.DefenseSet = 2 Then
            ' Sets 2-5 only scale the chance by ball position, and positions not listed in a set
            ' are left unchanged; for example, positions 12 to 14 are unchanged under sets 4 and
            ' 5.
            If mWorking.BallPosition >= 12 Then
                intShotChance = Int(intShotChance * 0.8)
            Else
                intShotChance = Int(intShotChance * 1.35)
            End If
        ElseIf mPossession.DefenseSet = 3 Then
            If mWorking.BallPosition = 10 Or mWorking.BallPosition = 11 Or mWorking.BallPosition <= 3 Then
                intShotChance = Int(intShotChance * 0.8)
            ElseIf mWorking.BallPosition <= 7 Then
                intShotChance = Int(intShotChance * 0.9)
            ElseIf mWorking.BallPosition = 8 Or mWorking.BallPosition = 9 Or mWorking.BallPosition = 12 Or mWorking.BallPosition = 13 Then
                intShotChance = Int(intShotChance * 1.3)
            End If
        ElseIf mPossession.DefenseSet = 4 Then
            If mWorking.BallPosition >= 15 Then
                intShotChance = Int(intShotChance * 0.9)
            ElseIf mWorking.BallPosition <= 3 Or mWorking.BallPosition = 6 Or mWorking.BallPosition = 7 Then
                intShotChance = Int(intShotChance * 0.85)
            ElseIf mWorking.BallPosition = 4 Or mWorking.BallPosition = 5 Or mWorking.BallPosition = 8 Or mWorking.BallPosition = 9 Or mWorking.BallPosition = 10 Or mWorking.BallPosition = 11 Then
                intShotChance = Int(intShotChance * 1.3)
            End If
        ElseIf mPossession.DefenseSet = 5 Then
            If mWorking.BallPosition >= 15 Then
                intShotChance = Int(intShotChance * 0.9)
            ElseIf mWorking.BallPosition = 2 Or mWorking.BallPosition = 3 Or mWorking.BallPosition = 6 Or mWorking.BallPosition = 7 Or mWorking.BallPosition = 10 Or mWorking.BallPosition = 11 Then
                intShotChance = Int(intShotChance * 0.85)
            ElseIf mWorking.BallPosition = 1 Or mWorking.BallPosition = 4 Or mWorking.BallPosition = 5 Or mWorking.BallPosition = 8 Or mWorking.BallPosition = 9 Then
                intShotChance = Int(intShotChance * 1.3)
            End If
        End If

        ' On the perimeter (below 6), ShootThrees multiplies the chance without Int, so assigning
        ' back to the Integer rounds instead of truncating: 57 × 2.75 = 156.75 becomes 157. A
        ' PrefPerim below 5 then cuts the chance to 10%.
        If mWorking.BallPosition < 6 Then
            If mTeam(mWorking.Possession).ShootThrees = 1 Then
                If mWorking.Minutes <= 0 Then
                    intShotChance = intShotChance * 10
                ElseIf mWorking.Minutes <= 8 Then
                    intShotChance = intShotChance * 2.75
                Else
                    intShotChance = intShotChance * 1.15
                End If
            End If
            If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefPerim < 5 Then
                intShotChance = Int(intShotChance * 0.1)
            End If
        ElseIf mTeam(mWorking.Possession).ShootThrees = 1 Then
            ' Inside, ShootThrees suppresses shots instead: zero chance with 1 minute or less
            ' left, 10% up to 8 minutes, and half otherwise.
            If mWorking.Minutes <= 1 Then
                intShotChance = 0
            ElseIf mWorking.Minutes <= 8 Then
                intShotChance = Int(intShotChance * 0.1)
            Else
                intShotChance = Int(intShotChance * 0.5)
            End If
        End If

        ' With TwoForOne set and 40 or more seconds left in the last minute, the chance doubles to
        ' hurry a shot.
        If mWorking.Minutes = 0 And mWorking.Seconds >= 40 Then
            If mTeam(mWorking.Possession).TwoForOne = 1 Then
                intShotChance = intShotChance * 2
            End If
        End If

        ' With LastShot set, the team holds the ball in the final 30 seconds when the shot clock
        ' will not run out before the game clock. The chance drops to 0, and blnTwoForOne acts as the
        ' hold flag until 5 seconds remain. Outside that window, LastShot caps the chance at 5
        ' while the shot clock is above 5.
        If mWorking.Minutes = 0 And mWorking.Seconds <= 30 And mWorking.ShotClock >= mWorking.Seconds Then
            If mTeam(mWorking.Possession).LastShot = 1 Then
                If mWorking.Seconds > 5 Then
                    intShotChance = 0
                    blnTwoForOne = True
                End If
            End If
        Else
            If mTeam(mWorking.Possession).LastShot = 1 Then
                If mWorking.ShotClock > 5 Then
                    ' For example, a chance of 57 becomes Int(2.85) = 2, while a chance of 157
                    ' becomes 7 and is then capped to 5.
                    intShotChance = Int(intShotChance * 0.05)
                    If intShotChance > 5 Then
                        intShotChance = 5
                    End If
                End If
            End If
        End If

        ' A roll above the chance, or an active hold, starts the cascade on the not-shooting side.
        If intChance > intShotChance Or blnTwoForOne = True Then
            blnShoot = False
        End If

        If mWorking.Minutes = 0 And mWorking.Seconds <= 3 Or mWorking.ShotClock <= 2 Then
            ' The extra 100 carries into the cascade, so on the not-shooting side the first check
            ' normally already yields "ShotDef".
            intShotChance = intShotChance + 100
            GetShotDesire = True
        Else
            GetShotDesire = blnShoot
        End If

        ' The defender is found through the handler's DefendedBy slot. Ratings map to a percentage
        ' modifier from +10 (weak, 45 or less) to -10 (86-100). A rating above 100 leaves it at 0.
        Select Case mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Rating_Defender
            Case Is <= 45
                intDefModifier = 10
            Case Is <= 60
                intDefModifier = 5
            Case Is <= 70
                intDefModifier = 0
            Case Is <= 85
                intDefModifier = -5
            Case Is <= 100
                intDefModifier = -10
        End Select


        'Modify bonus if tall defender (variable added range)
        If mWorking.BallPosition >= 12 Then
            ' Size only counts at positions 12 and up: a height edge of 4 or more gives ±3%, and a
            ' weight edge of 30 or more gives ±3%.
            If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Height - mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Height >= 4 Then
                intHtBonus = 3
            ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Height - mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Height <= -4 Then
                intHtBonus = -3
            End If

            If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Weight - mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Weight >= 30 Then
                intWtBonus = 3
            ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Weight - mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Weight <= -30 Then
                intWtBonus = -3
            End If
        End If
        ' The modifiers compound in a fixed order, and the first one that pushes the chance below
        ' the roll converts the shot into the matching pass variant. For example, with chance 57
        ' and roll 55, a defender at 90 makes Int(57 × 0.9) = 51, and 55 > 51 gives "PassDef".
        If blnShoot = True Then
            mPossession.PlayerDecision = "Shot"
            intShotChance = Int(intShotChance * ((100 + intDefModifier) / 100))
            If intChance > intShotChance Then
                blnShoot = False
                mPossession.PlayerDecision = "PassDef"
            End If
            If blnShoot = True Then
                intShotChance = Int(intShotChance * ((100 + intHtBonus) / 100))
                If intChance > intShotChance Then
                    blnShoot = False
                    mPossession.PlayerDecision = "PassHt"
                End If
            End If
            If blnShoot = True Then
                intShotChance = Int(intShotChance * ((100 + intWtBonus) / 100))
                If intChance > intShotChance Then
                    blnShoot = False
                    mPossession.PlayerDecision = "PassWt"
                End If
            End If
            If blnShoot = True Then
                intShotChance = intShotChance + intOpen
                If intChance > intShotChance Then
                    blnShoot = False
                    mPossession.PlayerDecision = "PassDoubled"
                End If
            End If
            GetShotDesire = blnShoot
        ElseIf blnTwoForOne = False Then
            intShotChance = Int(intShotChance * ((100 + intDefModifier) / 100))
            If intChance <= intShotChance Then
                blnShoot = True
                mPossession.PlayerDecision = "ShotDef"
            End If

            If blnShoot = False Then
                intShotChance = Int(intShotChance * ((100 + intHtBonus) / 100))
                If intChance <= intShotChance Then
                    blnShoot = True
                    mPossession.PlayerDecision = "ShotHt"
                End If
            End If

            If blnShoot = False Then
                intShotChance = Int(intShotChance * ((100 + intWtBonus) / 100))
                If intChance <= intShotChance Then
                    blnShoot = True
                    mPossession.PlayerDecision = "ShotWt"
                End If
            End If

            If blnShoot = False Then
                intShotChance = intShotChance + intOpen
                If intChance <= intShotChance Then
                    blnShoot = True
                    mPossession.PlayerDecision = "ShotOpen"
                End If
            End If

            If blnShoot = True Then
                GetShotDesire = blnShoot
            Else
                GetShotDesire = blnShoot
                mPossession.PlayerDecision = "Pass"
            End If
        Else
            ' While holding for the last shot, the cascade is skipped and the handler always
            ' passes.
            GetShotDesire = False
            mPossession.PlayerDecision = "Pass"
        End If

        'Regardless of game's determination, if guard decides to do the right thing with the ball on the perimeter, let them
        If mWorking.BallPosition <= 5 And blnShoot = True Then
            If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Position <= 3 Then
                If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Position = 1 Then
                    intChance = RandomRange(1, 30)
                Else
                    intChance = RandomRange(1, 65)
                End If
                If intChance > mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefPerim Then
                    mPossession.PlayerDecision = "Dribble/Shot"
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns the slot from 1 to 5 that gets the breakaway pass. Eligible players have Passing of
    ''' 30 or more and Handling above 50, and they are weighted by Passing. With no one eligible,
    ''' slot 1 gets it. The roll runs over the sum of the truncated shares, so only eligible slots
    ''' can be picked.
    ''' </summary>
    Public Function GetOutlet() As Integer
        'Break down probabilites of passing among the 5 players and choose who gets breakaway pass
        Dim i, intOutlet, intPassChance(5), intTTL(5) As Integer
        Dim intRoll, intTTLAll As Integer
        Dim blnConflict As Boolean

        blnConflict = False
        intTTLAll = 0

        For i = 1 To 5
            intTTL(5) = 0
            intPassChance(5) = 0
        Next i

        For i = 1 To 5
            ' blnConflict here only records that at least one player is eligible.
            If mInGame(mWorking.Possession, i).Rating_Passing >= 30 And mInGame(mWorking.Possession, i).Rating_Handling > 50 Then
                blnConflict = True
                intTTL(i) = mInGame(mWorking.Possession, i).Rating_Passing
                intTTLAll = intTTLAll + intTTL(i)
            End If
        Next i

        If intTTLAll > 0 Then
            For i = 1 To 5
                ' Shares are truncated, so the roll range can fall short of 100: three eligible
                ' players at 50 Passing each get 33, and the roll then runs from 1 to 99.
                intPassChance(i) = Int(intTTL(i) / intTTLAll * 100)
            Next i
        End If

        If blnConflict = False Then
            intOutlet = 1
        Else

            ' The roll is matched against cumulative bands. With shares 0, 60, 0, 40, 0, rolls
            ' 1-60 pick slot 2 and rolls 61-100 pick slot 4.
            intRoll = RandomRange(1, intPassChance(1) + intPassChance(2) + intPassChance(3) + intPassChance(4) + intPassChance(5))
            If intRoll <= intPassChance(1) Then
                intOutlet = 1
            ElseIf intRoll > intPassChance(1) And intRoll <= intPassChance(1) + intPassChance(2) Then
                intOutlet = 2
            ElseIf intRoll > intPassChance(1) + intPassChance(2) And intRoll <= intPassChance(1) + intPassChance(2) + intPassChance(3) Then
                intOutlet = 3
            ElseIf intRoll > intPassChance(1) + intPassChance(2) + intPassChance(3) And intRoll <= intPassChance(1) + intPassChance(2) + intPassChance(3) + intPassChance(4) Then
                intOutlet = 4
            Else
                intOutlet = 5
            End If
        End If

        ' Always a slot from 1 to 5, and slot 1 when nobody is eligible.
        Return intOutlet

    End Function

#End Region

End Class
