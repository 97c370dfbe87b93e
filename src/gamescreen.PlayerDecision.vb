' Chooses what the ball handler does on each step of a simulated possession and writes that choice
' into shared game state. GetPlayerDecision is the entry point: it either follows a scripted play
' or rolls once against a FocusBase threshold built from team focus, pace, scoring ratings,
' defensive gap and score. For shot intents it calls GetShotDesire, which leaves its verdict in
' mPossession.PlayerDecision for GetPlayerDecision to read back. Clock, score and play-action
' overrides then apply, and GetPassOption and DisplayPBP resolve the final string, which is
' reduced to a plain action. All three methods read mPossession, mWorking, mTeam and mInGame, and
' GetPlayerDecision also consumes flags such as NewPlayStarted, MadeRightPass and PassedOffDrive;
' GetOutlet is separate and picks a slot weighted by passing rating.
Partial Public Class gamescreen
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    'tactical variables

    '''Game Loop Code
    Function GetPlayerDecision() As String
        Dim ReturnString As String = ""
        ' MadeRightPass is cleared further down before the assist check runs, so its value at
        ' entry is kept here for that check.
        Dim blnRightPass As Boolean = mPossession.MadeRightPass

        Dim i, TempInt, TempChoice As Integer
        Dim ScoringTotal, TopScoring As Integer
        Dim PointsTotal(5) As Integer
        Dim PointsRatio(5) As Integer
        Dim FocusBase As Integer

        TempInt = 0
        ' This single roll is reused three ways: the coach check just below, the stage-1 split of
        ' set 12, and the later comparison with FocusBase. So a play kept at stage 2 or later also
        ' means this roll was at or below the coach's threshold.
        TempInt = ModGlobals.RandomRange(1, 100)

        ' Scripted plays past stage 1 can be dropped back to free play (OffenseSet 0). With
        ' OffSkill 70, a matched play is dropped on rolls 66–100 and an unmatched one on rolls
        ' 71–100.
        If mPossession.SpecificPlay = True And mPossession.PlayStage > 1 Then
            If mPossession.MatchedPlay = True Then
                If TempInt > mCoach(mWorking.Possession).OffSkill - 5 Then
                    mPossession.SpecificPlay = False
                    mPossession.OffenseSet = 0
                End If
            Else
                If TempInt > mCoach(mWorking.Possession).OffSkill Then
                    mPossession.SpecificPlay = False
                    mPossession.OffenseSet = 0
                End If
            End If
        End If

        ' Only sets 11, 12 and 13 are scripted here. With SpecificPlay set and any other
        ' OffenseSet, ReturnString stays empty unless a later clock or score rule fills it.
        If mPossession.SpecificPlay = True Then
            If mPossession.OffenseSet = 11 Then
                If mPossession.PlayStage = 1 Then
                    ReturnString = "Pass"
                Else
                    ReturnString = "Shot"
                End If
            ElseIf mPossession.OffenseSet = 12 Then
                If mPossession.PlayStage = 1 Then
                    ' The stage-1 roll is split 35/15/50 among Drive, Shot and Pass. Because it is
                    ' the same roll used for the coach check, the outcomes are not independent of
                    ' that check.
                    If TempInt <= 35 Then
                        ReturnString = "Drive"
                    ElseIf TempInt <= 50 Then
                        ReturnString = "Shot"
                    Else
                        ReturnString = "Pass"
                    End If

                Else
                    ReturnString = "Shot"
                End If
            ElseIf mPossession.OffenseSet = 13 Then
                If mPossession.PlayStage = 1 Then
                    ReturnString = "Pass"
                Else
                    ReturnString = "Shot"
                End If
            End If
        Else

            Dim DesiresShot As Boolean = False

            ScoringTotal = 0
            For i = 1 To 5
                PointsTotal(i) = mInGame(mWorking.Possession, i).Rating_Scoring
                ScoringTotal = ScoringTotal + PointsTotal(i)
            Next
            For i = 1 To 5
                ' Each share is truncated, so the five shares can total less than 100. Ratings 50,
                ' 40, 30, 20, 10 give a total of 150 and shares 33, 26, 20, 13, 6, which sum to
                ' 98.
                PointsRatio(i) = Int(PointsTotal(i) / ScoringTotal * 100)
            Next
            ' In free play the handler's own share is scaled by 0.4, so a share of 33 gives rolls
            ' 1–13. In any set, slot 1's share is scaled by 0.2 no matter who holds the ball.
            If mPossession.OffenseSet = 0 Then
                If ModGlobals.RandomRange(1, 100) <= PointsRatio(mWorking.PlayerWithBall) * 0.4 Then
                    DesiresShot = True
                End If
            Else
                If ModGlobals.RandomRange(1, 100) <= PointsRatio(1) * 0.2 Then
                    DesiresShot = True
                End If
            End If

            ' The first decision of a new play is a pass unless DesiresShot fired or no more than
            ' 5 seconds remain in the final minute. NewPlayStarted is cleared at the end of every
            ' call, so this applies only once per play.
            If mPossession.NewPlayStarted And DesiresShot = False And (mWorking.Minutes > 0 Or (mWorking.Minutes = 0 And mWorking.Seconds > 5)) Then
                ReturnString = "Pass"

            Else
                'standard logic

                'set base focus point for shot
                'set 1-5 base focus
                If mTeam(mWorking.Possession).OffFocus = 1 Then
                    ' FocusBase is the percent threshold the opening roll must not exceed for a
                    ' shot or drive intent. It is banded by ball position 1–5, 6–11 and 12 and up.
                    ' An OffFocus outside 1–5 leaves it at 0, so every roll passes unless the
                    ' late-score rule below sets it to 100.
                    If mWorking.BallPosition <= 5 Then
                        FocusBase = 60
                    ElseIf mWorking.BallPosition <= 11 Then
                        FocusBase = 95
                    Else
                        FocusBase = 115
                    End If
                ElseIf mTeam(mWorking.Possession).OffFocus = 2 Then
                    If mWorking.BallPosition <= 5 Then
                        FocusBase = 75
                    ElseIf mWorking.BallPosition <= 11 Then
                        FocusBase = 100
                    Else
                        FocusBase = 105
                    End If
                ElseIf mTeam(mWorking.Possession).OffFocus = 3 Then
                    If mWorking.BallPosition <= 5 Then
                        ' Focus 3 uses only two bands, so positions 6 and up share the value 100.
                        FocusBase = 90
                    Else
                        FocusBase = 100
                    End If
                ElseIf mTeam(mWorking.Possession).OffFocus = 4 Then
                    If mWorking.BallPosition <= 5 Then
                        FocusBase = 105
                    ElseIf mWorking.BallPosition <= 11 Then
                        FocusBase = 100
                    Else
                        FocusBase = 97
                    End If
                ElseIf mTeam(mWorking.Possession).OffFocus = 5 Then
                    If mWorking.BallPosition <= 5 Then
                        FocusBase = 110
                    ElseIf mWorking.BallPosition <= 11 Then
                        FocusBase = 100
                    Else
                        FocusBase = 90
                    End If
                End If

                ' Pace scales the threshold. FocusBase 95 becomes Int(42.75) = 42 at pace 1 and
                ' Int(142.5) = 142 at pace 6; anything above 100 makes every roll a shot intent. A
                ' pace outside 1–6 leaves it unchanged.
                If mPossession.OffensePace = 1 Then
                    FocusBase = Int(FocusBase * 0.45)
                ElseIf mPossession.OffensePace = 2 Then
                    FocusBase = Int(FocusBase * 0.8)
                ElseIf mPossession.OffensePace = 3 Then
                    FocusBase = Int(FocusBase * 1)
                ElseIf mPossession.OffensePace = 4 Then
                    FocusBase = Int(FocusBase * 1.15)
                ElseIf mPossession.OffensePace = 5 Then
                    FocusBase = Int(FocusBase * 1.2)
                ElseIf mPossession.OffensePace = 6 Then
                    FocusBase = Int(FocusBase * 1.5)
                End If

                ' Only sets 1–10 at stage 2 get this reduction. Scripted sets 11–13 never reach
                ' this branch, and sets above 13 are left unscaled.
                If mPossession.OffenseSet > 0 And mPossession.OffenseSet < 11 And mPossession.PlayStage = 2 Then
                    FocusBase = Int(FocusBase * 0.8)
                End If

                ' TopScoring, the best scoring rating of the five, decides which ladder below
                ' applies: tiers relative to the best player when it is 25 or lower, fixed tiers
                ' otherwise.
                TopScoring = 0
                For i = 1 To 5
                    If mInGame(mWorking.Possession, i).Rating_Scoring > TopScoring Then
                        TopScoring = mInGame(mWorking.Possession, i).Rating_Scoring
                    End If
                Next

                ' Relative tiers use truncated fractions of TopScoring. With TopScoring 20 and a
                ' handler at 15, the 0.85 cutoff is 17 and the 0.7 cutoff is 14, so the handler
                ' gets ×1.1. Under the fixed ladder, a handler rated 50 lands in the ≥45 tier.
                If TopScoring <= 25 Then
                    'low skill team, specific formula designed to force passing
                    If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring = TopScoring Then
                        ' Any handler tied with the team's best doubles the threshold, even when
                        ' several players share that rating.
                        FocusBase = Int(FocusBase * 2)
                    ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring >= Int(TopScoring * 0.85) Then
                        'top shooter
                        FocusBase = Int(FocusBase * 1.15)
                    ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring >= Int(TopScoring * 0.7) Then
                        FocusBase = Int(FocusBase * 1.1)
                    ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring >= Int(TopScoring * 0.6) Then
                        FocusBase = Int(FocusBase * 1.05)
                    ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring >= Int(TopScoring * 0.45) Then
                        FocusBase = Int(FocusBase * 1)
                    ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring >= Int(TopScoring * 0.33) Then
                        FocusBase = Int(FocusBase * 0.95)
                    ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring >= Int(TopScoring * 0.25) Then
                        FocusBase = Int(FocusBase * 0.9)
                    Else
                        'worst shooter
                        FocusBase = Int(FocusBase * 0.85)
                    End If
                Else
                    'above average team
                    If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring >= 75 Then
                        'top shooter
                        FocusBase = Int(FocusBase * 1.25)
                    ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring >= 65 Then
                        FocusBase = Int(FocusBase * 1.15)
                    ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring >= 55 Then
                        FocusBase = Int(FocusBase * 1.1)
                    ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring >= 45 Then
                        FocusBase = Int(FocusBase * 1.05)
                    ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring >= 35 Then
                        FocusBase = Int(FocusBase * 1)
                    ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring >= 25 Then
                        FocusBase = Int(FocusBase * 0.95)
                    ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring >= 20 Then
                        FocusBase = Int(FocusBase * 0.9)
                    ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring >= 15 Then
                        FocusBase = Int(FocusBase * 0.85)
                    Else
                        'worst shooter
                        FocusBase = Int(FocusBase * 0.8)
                    End If
                End If

                ' The defense gap only matters at 15 or more, and only when the defense rating is
                ' at least 30. For example, defense 45 against offense 28 is a gap of 17 in the
                ' 40-tier, giving ×0.92.
                If mTeam(mWorking.Defenders).TeamDefense - mTeam(mWorking.Possession).TeamOffense >= 20 Then
                    'defense much better than offense
                    If mTeam(mWorking.Defenders).TeamDefense >= 50 Then
                        FocusBase = Int(FocusBase * 0.82)
                    ElseIf mTeam(mWorking.Defenders).TeamDefense >= 40 Then
                        FocusBase = Int(FocusBase * 0.87)
                    ElseIf mTeam(mWorking.Defenders).TeamDefense >= 30 Then
                        FocusBase = Int(FocusBase * 0.92)
                    End If

                ElseIf mTeam(mWorking.Defenders).TeamDefense - mTeam(mWorking.Possession).TeamOffense >= 15 Then
                    'defense better than offense
                    If mTeam(mWorking.Defenders).TeamDefense >= 50 Then
                        FocusBase = Int(FocusBase * 0.87)
                    ElseIf mTeam(mWorking.Defenders).TeamDefense >= 40 Then
                        FocusBase = Int(FocusBase * 0.92)
                    ElseIf mTeam(mWorking.Defenders).TeamDefense >= 30 Then
                        FocusBase = Int(FocusBase * 0.97)
                    End If

                End If

                'net change in score
                If mWorking.Minutes = 0 Then
                    ' In the final minute, possession 0 is scored as home minus away and
                    ' possession 1 as away minus home. Trailing by more than 3 replaces all
                    ' earlier scaling with 100, so every roll becomes a shot intent; leading by
                    ' more than 3 halves the threshold.
                    If mWorking.Possession = 0 Then
                        If mWorking.ScoreHome - mWorking.ScoreAway < -3 Then
                            FocusBase = 100
                        ElseIf mWorking.ScoreHome - mWorking.ScoreAway > 3 Then
                            FocusBase = Int(FocusBase * 0.5)
                        End If
                    Else
                        If mWorking.ScoreAway - mWorking.ScoreHome < -3 Then
                            FocusBase = 100
                        ElseIf mWorking.ScoreAway - mWorking.ScoreHome > 3 Then
                            FocusBase = Int(FocusBase * 0.5)
                        End If
                    End If
                End If
                'end score


                If TempInt <= FocusBase Then
                    'player wants to shoot
                    TempInt = ModGlobals.RandomRange(1, 100)
                    ' The opening roll was at or below FocusBase. A fresh roll against PrefDrive
                    ' picks drive intent. A third roll against PrefPerim (positions 1–5) or
                    ' PrefPost (elsewhere) then decides Drive, and failing it falls back to Shot.
                    If TempInt <= mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDrive Then
                        'player wants to drive
                        TempInt = ModGlobals.RandomRange(1, 100)
                        If mWorking.BallPosition <= 5 Then
                            If TempInt <= mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefPerim Then
                                ReturnString = "Drive"
                            Else
                                ReturnString = "Shot"
                            End If
                        Else
                            If TempInt <= mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefPost Then
                                ReturnString = "Drive"
                            Else
                                ReturnString = "Shot"
                            End If
                        End If
                    Else
                        ReturnString = "Shot"
                    End If
                Else
                    ReturnString = "Pass"
                End If

                ' This overrides Pass and Drive as well, and consumes the flag so only the next
                ' decision is affected.
                If mPossession.PassedOffDrive = True Then
                    ReturnString = "Shot"
                    mPossession.PassedOffDrive = False
                End If

                ' The flag is only consumed here and does not change the decision.
                If mPossession.PassedOffDouble = True Then
                    mPossession.PassedOffDouble = False
                End If

                If ReturnString = "Shot" Then
                    'Determine if Shooter wants to shoot or look for a pass
                    'Can shoot now, wants to shoot, or is forced to pass
                    GetShotDesire()

                    ' The Boolean that GetShotDesire returns is ignored here. Its result is read
                    ' from PlayerDecision, which may be a Shot or Pass variant or Dribble/Shot.
                    ReturnString = mPossession.PlayerDecision

                End If


                ' A pass variant returned by GetShotDesire also becomes Shot here. Only
                ' Dribble/Shot survives, and the flag is consumed either way.
                If mPossession.MadeRightPass = True Then
                    'forces shot if they open, otherwise drive/shot
                    If ReturnString <> "Dribble/Shot" Then
                        mPossession.PlayerDecision = "Shot"
                        ReturnString = mPossession.PlayerDecision
                    End If
                    mPossession.MadeRightPass = False
                End If

            End If
        End If

        ' This runs after both the scripted and the free-play branch, so it overrides scripted
        ' results and the MadeRightPass rule too.
        If mWorking.Minutes = 0 And mWorking.Seconds <= 3 Then
            'end of quarter
            'note that if there are fewer than 3 seconds on the clock, there aren't enough to do dribble.  So force shot.
            ReturnString = "Shot"
        End If

        ' For possession 0 this compares away minus home, the reverse of the final-minute rule
        ' above. The shot is forced only from positions 1–5, when the side given by that
        ' comparison is ahead by at least 3.
        If mWorking.Half >= 2 And mWorking.Minutes = 0 And mWorking.Seconds <= 10 Then
            'lead protection
            If mWorking.Possession = 0 Then
                If mWorking.ScoreAway - mWorking.ScoreHome >= 3 Then
                    If mWorking.BallPosition <= 5 Then
                        ReturnString = "Shot"
                    End If
                End If
            Else
                If mWorking.ScoreHome - mWorking.ScoreAway >= 3 Then
                    If mWorking.BallPosition <= 5 Then
                        ReturnString = "Shot"
                    End If
                End If
            End If
        End If

        ' Clearing this on every call limits the play-start pass rule to the first decision of
        ' each play.
        mPossession.NewPlayStarted = False

        ' The entry value of MadeRightPass is used because the flag may already have been cleared
        ' above.
        If mWorking.PotentialAssistBy > 0 Then
            If blnRightPass = False Then
                CheckAssistTakeaway(2)
            End If
        End If

        ' Sets above 13 index the team's play list as PlayIDs(OffenseSet − 13), so set 14 reads
        ' PlayIDs(1). Action 0 turns any pass variant into plain Pass, losing its PBP label, and
        ' action 1 turns it into Dribble. Other action codes keep the variant.
        If mPossession.OffenseSet > 13 And (ReturnString = "Pass" Or ReturnString = "PassDef" Or ReturnString = "PassHt" Or ReturnString = "PassWt" Or ReturnString = "PassDoubled") Then
            'Actions are:
            '0:Pass
            '1:Dribble
            If PlayList(mTeam(mWorking.Possession).PlayIDs(mPossession.OffenseSet - 13)).GetAction(mPossession.PlayStage) = 0 Then
                ReturnString = "Pass"
            ElseIf PlayList(mTeam(mWorking.Possession).PlayIDs(mPossession.OffenseSet - 13)).GetAction(mPossession.PlayStage) = 1 Then
                ReturnString = "Dribble"
            End If

        End If

        ' Each pass variant gets a target from GetPassOption, stored in PassTarget, and shows its
        ' own PBP label before collapsing to Pass. Shot variants likewise collapse to Shot, so
        ' callers see only Pass, Shot, Drive, Dribble, Dribble/Shot or an empty string.
        If ReturnString = "Pass" Then
            'Passing, determine target and display PBP
            TempChoice = GetPassOption()
            mPossession.PassTarget = TempChoice
            DisplayPBP("PassNormal")

        ElseIf ReturnString = "PassDef" Then
            'Passing, determine target and display PBP
            TempChoice = GetPassOption()
            mPossession.PassTarget = TempChoice
            DisplayPBP("PassDef")
            ReturnString = "Pass"

        ElseIf ReturnString = "PassHt" Then
            'Passing, determine target and display PBP
            TempChoice = GetPassOption()
            mPossession.PassTarget = TempChoice
            DisplayPBP("PassHt")
            ReturnString = "Pass"

        ElseIf ReturnString = "PassWt" Then
            'Passing, determine target and display PBP
            TempChoice = GetPassOption()
            mPossession.PassTarget = TempChoice
            DisplayPBP("PassWt")
            ReturnString = "Pass"

        ElseIf ReturnString = "PassDoubled" Then
            'Passing, determine target and display PBP
            TempChoice = GetPassOption()
            mPossession.PassTarget = TempChoice
            DisplayPBP("PassDoubled")
            ReturnString = "Pass"

        ElseIf ReturnString = "Shot" Then
            DisplayPBP("ShotNormal")

        ElseIf ReturnString = "ShotDef" Then
            DisplayPBP("ShotDef")
            ReturnString = "Shot"

        ElseIf ReturnString = "ShotHt" Then
            DisplayPBP("ShotHt")
            ReturnString = "Shot"

        ElseIf ReturnString = "ShotWt" Then
            DisplayPBP("ShotWt")
            ReturnString = "Shot"

        ElseIf ReturnString = "ShotOpen" Then
            DisplayPBP("ShotOpen")
            ReturnString = "Shot"

        ElseIf ReturnString = "Drive" Then
            DisplayPBP("DriveNormal")

        ElseIf ReturnString = "Dribble" Then
            DisplayPBP("Dribble")

        ElseIf ReturnString = "Dribble/Shot" Then
            DisplayPBP("Dribble/Shot")

        End If


        Return ReturnString

    End Function

    ''' <summary>
    ''' Builds a DesireRating from the handler's scoring, the defensive set, team tendencies and the
    ''' clock, then compares one fixed roll against it through staged adjustments. The staged result
    ''' is written to mPossession.PlayerDecision, which is what GetPlayerDecision reads.
    ''' </summary>
    Function GetShotDesire() As Boolean
        Dim ReturnBool As Boolean = False

        Dim TempInt, DesireRating, DesireRating2 As Integer
        Dim TempHt As Integer = 0
        Dim TempWt As Integer = 0

        DesireRating2 = 0
        Dim BoostDueToOpen As Integer = 0
        TempInt = 0

        ' This one roll is compared against every later threshold; only the thresholds move.
        TempInt = ModGlobals.RandomRange(1, 100)

        ReturnBool = True

        ' Scoring 60 gives Int(57.0) = 57. The base spans 15 at scoring 0 to 85 at scoring 100.
        DesireRating = Int(mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring * 0.7 + 15)

        ' BoostDueToOpen is fixed from the base rating here and applied only in the last stage. An
        ' open spot adds the base again, while a DefenseLocation2 entry subtracts 30%: with base
        ' 57 that is Int(−17.1) = −18, since Int rounds down.
        If mPossession.DefenseSet = 1 Then
            'Determine if XO exists.  If yes, try to avoid it by limiting desire.
            If mWorking.DefenseLocation(mWorking.BallPosition) = 0 Then
                BoostDueToOpen = DesireRating
            Else
                If mWorking.DefenseLocation2(mWorking.BallPosition) > 0 Then
                    BoostDueToOpen = Int(DesireRating * -0.3)
                End If
            End If
        ElseIf mPossession.DefenseSet = 2 Then
            ' Set 2 cuts desire at positions 12 and up and raises it everywhere below.
            If mWorking.BallPosition >= 12 Then
                'if in a set 2 and at least in three point, shoot less often
                DesireRating = Int(DesireRating * 0.8)
            Else
                'if in a set 2 underneath, shoot more often
                DesireRating = Int(DesireRating * 1.35)
            End If
        ElseIf mPossession.DefenseSet = 3 Then
            'If in a set 3, shoot less when in center lane
            If mWorking.BallPosition = 10 Or mWorking.BallPosition = 11 _
                    Or mWorking.BallPosition <= 3 Then
                ' Set 3 scales positions 10, 11 and 1–3 by 0.8, 4–7 by 0.9 and 8, 9, 12, 13 by
                ' 1.3. Positions 14 and up are unchanged.
                DesireRating = Int(DesireRating * 0.8)
            ElseIf mWorking.BallPosition <= 7 Then
                DesireRating = Int(DesireRating * 0.9)
            ElseIf mWorking.BallPosition = 8 Or mWorking.BallPosition = 9 _
                    Or mWorking.BallPosition = 12 Or mWorking.BallPosition = 13 Then
                DesireRating = Int(DesireRating * 1.3)
            End If
        ElseIf mPossession.DefenseSet = 4 Then
            'If in a set 4, shoot less at #5 position, more when in protected areas
            If mWorking.BallPosition >= 15 Then
                ' Set 4 scales 15 and up by 0.9, positions 1–3, 6, 7 by 0.85 and 4, 5, 8–11 by
                ' 1.3. Positions 12–14 are unchanged.
                DesireRating = Int(DesireRating * 0.9)
            ElseIf mWorking.BallPosition <= 3 Or mWorking.BallPosition = 6 _
                    Or mWorking.BallPosition = 7 Then
                DesireRating = Int(DesireRating * 0.85)
            ElseIf mWorking.BallPosition = 4 Or mWorking.BallPosition = 5 _
                    Or mWorking.BallPosition = 8 Or mWorking.BallPosition = 9 _
                    Or mWorking.BallPosition = 10 Or mWorking.BallPosition = 11 Then
                DesireRating = Int(DesireRating * 1.3)
            End If
        ElseIf mPossession.DefenseSet = 5 Then
            'if set 5, shoot more outside of #5 and less outside of the lanes
            If mWorking.BallPosition >= 15 Then
                ' Set 5 scales 15 and up by 0.9, positions 2, 3, 6, 7, 10, 11 by 0.85 and 1, 4, 5,
                ' 8, 9 by 1.3. Positions 12–14 are unchanged.
                DesireRating = Int(DesireRating * 0.9)
            ElseIf mWorking.BallPosition = 2 Or mWorking.BallPosition = 3 _
                    Or mWorking.BallPosition = 6 Or mWorking.BallPosition = 7 _
                    Or mWorking.BallPosition = 10 Or mWorking.BallPosition = 11 Then
                DesireRating = Int(DesireRating * 0.85)
            ElseIf mWorking.BallPosition = 1 Or mWorking.BallPosition = 4 _
                    Or mWorking.BallPosition = 5 Or mWorking.BallPosition = 8 _
                    Or mWorking.BallPosition = 9 Then
                DesireRating = Int(DesireRating * 1.3)
            End If
        End If

        'Team factors
        'Team tendencies OffFocus, ShootThrees, FastBreak, TwoForOne, LastShot

        If mWorking.BallPosition < 6 Then
            ' These products are assigned without Int, so the implicit conversion rounds to
            ' nearest rather than truncating. For example, 57 × 2.75 = 156.75 becomes 157.
            If mTeam(mWorking.Possession).ShootThrees = 1 Then
                If mWorking.Minutes <= 0 Then
                    DesireRating = DesireRating * 10
                Else
                    DesireRating = DesireRating * 2.75
                End If
            End If
            'further reduce shooting for players with low 3pt shooting
            If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefPerim < 5 Then
                ' This cut applies whether or not ShootThrees is set, and after any boost above.
                DesireRating = Int(DesireRating * 0.1)
            End If
        Else
            ' With ShootThrees set, positions 6 and up drop to zero desire once Minutes is 1 or
            ' less, and to a tenth before that.
            If mTeam(mWorking.Possession).ShootThrees = 1 Then
                If mWorking.Minutes <= 1 Then
                    DesireRating = 0
                Else
                    DesireRating = Int(DesireRating * 0.1)
                End If
            End If
        End If

        ' Doubles desire with 40 or more seconds left in a minute-zero clock when the team plays
        ' two-for-one.
        If mWorking.Minutes = 0 And mWorking.Seconds >= 40 Then
            If mTeam(mWorking.Possession).TwoForOne = 1 Then
                DesireRating = DesireRating * 2
            End If
        End If

        Dim ForceHold As Boolean = False

        ' The hold applies in the last 30 seconds only when the shot clock will not expire first
        ' and more than 5 seconds remain. It zeroes desire and forces a pass below.
        If mWorking.Minutes = 0 And mWorking.Seconds <= 30 And mWorking.ShotClock >= mWorking.Seconds Then
            If mTeam(mWorking.Possession).LastShot = 1 Then
                If mWorking.Seconds > 5 Then
                    'no point in forcing a shot if there is still 5 seconds on the clock.
                    DesireRating = 0
                    ForceHold = True
                End If
            End If
        ElseIf mTeam(mWorking.Possession).LastShot = 1 Then
            ' Outside that window LastShot caps desire at 5 while the shot clock exceeds 5. For
            ' example, 157 becomes Int(7.85) = 7, then 5.
            If mWorking.ShotClock > 5 Then
                DesireRating = Int(DesireRating * 0.05)
                If DesireRating > 5 Then
                    DesireRating = 5
                End If
            End If
        End If

        ' This first verdict picks which staged path runs below: checks that can downgrade a shot,
        ' or checks that can upgrade a pass.
        If TempInt > DesireRating Or ForceHold = True Then
            ReturnBool = False
        End If

        ' The +100 carries into the staged checks below. The value assigned to GetShotDesire here
        ' is replaced later by whichever branch runs.
        If (mWorking.Minutes = 0 And mWorking.Seconds <= 3) Or (mWorking.ShotClock <= 2) Then
            'end of quarter, lost out of control, force shot
            DesireRating = DesireRating + 100
            GetShotDesire = True
        Else
            GetShotDesire = ReturnBool
        End If

        ' DesireRating2 is a percent adjustment from the defender found through DefendedBy: weaker
        ' defenders raise desire, stronger ones lower it, and ratings above 100 leave it at 0.
        If mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Rating_Defender <= 45 Then
            DesireRating2 = 10
        ElseIf mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Rating_Defender <= 60 Then
            DesireRating2 = 5
        ElseIf mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Rating_Defender <= 70 Then
            DesireRating2 = 0
        ElseIf mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Rating_Defender <= 85 Then
            DesireRating2 = -5
        ElseIf mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Rating_Defender <= 100 Then
            DesireRating2 = -10
        End If

        ' Size mismatches only count from position 12 up, each as ±3 percent. For example, the
        ' handler being 4 or more taller adds 3.
        If mWorking.BallPosition >= 12 Then
            'if outsize half court
            If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Height - mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Height >= 4 Then
                TempHt = 3
            ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Height - mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Height <= -4 Then
                TempHt = -3
            End If

            If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Weight - mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Weight >= 30 Then
                TempWt = 3
            ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Weight - mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Weight <= -30 Then
                TempWt = -3
            End If
        End If

        ' Each stage rescales the previous threshold, and the first one the roll exceeds decides
        ' the pass label. For example, with desire 57, roll 55 and defender 80, Int(57 × 0.95) =
        ' 54 < 55 gives PassDef.
        If ReturnBool = True Then

            mPossession.PlayerDecision = "Shot"

            DesireRating = Int(DesireRating * ((100 + DesireRating2) / 100))
            If TempInt > DesireRating Then
                ReturnBool = False
                mPossession.PlayerDecision = "PassDef"
            End If

            If ReturnBool = True Then
                DesireRating = Int(DesireRating * ((100 + TempHt) / 100))
                If TempInt > DesireRating Then
                    ReturnBool = False
                    mPossession.PlayerDecision = "PassHt"
                End If
            End If

            If ReturnBool = True Then
                DesireRating = Int(DesireRating * ((100 + TempWt) / 100))
                If TempInt > DesireRating Then
                    ReturnBool = False
                    mPossession.PlayerDecision = "PassWt"
                End If
            End If

            If ReturnBool = True Then
                DesireRating = DesireRating + BoostDueToOpen
                If TempInt > DesireRating Then
                    ReturnBool = False
                    mPossession.PlayerDecision = "PassDoubled"
                End If
            End If

            GetShotDesire = ReturnBool
        Else

            ' Each stage rescales the previous threshold, and the first one the roll fits under
            ' upgrades the pass to a shot. For example, with desire 57, roll 60 and defender 40,
            ' Int(57 × 1.1) = 62 ≥ 60 gives ShotDef.
            If ForceHold = False Then

                DesireRating = Int(DesireRating * ((100 + DesireRating2) / 100))
                If TempInt <= DesireRating Then
                    ReturnBool = True
                    mPossession.PlayerDecision = "ShotDef"
                End If

                If ReturnBool = False Then
                    DesireRating = Int(DesireRating * ((100 + TempHt) / 100))
                    If TempInt <= DesireRating Then
                        ReturnBool = True
                        mPossession.PlayerDecision = "ShotHt"
                    End If
                End If

                If ReturnBool = False Then
                    DesireRating = Int(DesireRating * ((100 + TempWt) / 100))
                    If TempInt <= DesireRating Then
                        ReturnBool = True
                        mPossession.PlayerDecision = "ShotWt"
                    End If
                End If

                If ReturnBool = False Then
                    DesireRating = DesireRating + BoostDueToOpen
                    If TempInt <= DesireRating Then
                        ReturnBool = True
                        mPossession.PlayerDecision = "ShotOpen"
                    End If
                End If

                If ReturnBool = True Then
                    GetShotDesire = ReturnBool
                Else
                    GetShotDesire = ReturnBool
                    mPossession.PlayerDecision = "Pass"
                End If

            Else
                ' A forced hold skips all upgrades, so the result is always a pass.
                GetShotDesire = False
                mPossession.PlayerDecision = "Pass"

            End If

        End If

        'look for pullup, limit only to the players who actually have a shot to take it, not bigs.
        If mWorking.BallPosition <= 5 And ReturnBool = True And mInGame(mWorking.Possession, mWorking.PlayerWithBall).Position <= 3 Then
            ' Pull-ups need the final staged verdict to be a shot, positions 1–5 and a player
            ' Position of 3 or less. Position 1 rolls 1–30, so PrefPerim 30 or more never pulls
            ' up; a position-2 player with PrefPerim 20 pulls up on 45 of 65 rolls. A pull-up
            ' replaces any shot label.
            If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Position = 1 Then
                TempInt = ModGlobals.RandomRange(1, 30)
            Else
                TempInt = ModGlobals.RandomRange(1, 65)
            End If

            If TempInt > mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefPerim Then
                mPossession.PlayerDecision = "Dribble/Shot"
            End If
        End If

    End Function

    ''' <summary>
    ''' Picks a slot 1–5 at random, weighted by passing rating among qualifying players.
    ''' </summary>
    Function GetOutlet() As Integer
        Dim ReturnInteger As Integer = 0
        ' Newly dimensioned arrays start at zero, so non-qualifying slots keep a zero share.
        Dim tempArr(5) As Integer
        Dim tempArr2(5) As Integer
        Dim PassTotal As Integer = 0
        Dim i As Integer
        Dim HasQualifiedToBeOutlet As Boolean = False

        For i = 1 To 5
            tempArr(5) = 0
            tempArr2(5) = 0
        Next

        For i = 1 To 5
            ' Qualifying needs passing of at least 30 and handling above 50; each qualifier adds
            ' its passing rating to PassTotal.
            If mInGame(mWorking.Possession, i).Rating_Passing >= 30 And mInGame(mWorking.Possession, i).Rating_Handling > 50 Then
                HasQualifiedToBeOutlet = True
                tempArr(i) = mInGame(mWorking.Possession, i).Rating_Passing
                PassTotal += tempArr(i)
            End If
        Next

        If PassTotal > 0 Then
            For i = 1 To 5
                ' Example: only slots 1–3 qualify, with passing 60, 50 and 40, total 150. Their
                ' shares are 40, 33 and 26, summing to 99, and slots 4 and 5 get 0.
                tempArr2(i) = Int(tempArr(i) / PassTotal * 100)
            Next
        End If

        If HasQualifiedToBeOutlet = False Then
            'if nobody passes well, force Point Guard to be outlet
            ReturnInteger = 1
        Else
            'create ranges and return outlet based on that
            Dim TempChoice As Integer = ModGlobals.RandomRange(1, 100)

            ' Rolls above the summed shares of slots 1–4 go to the last qualifying slot, including
            ' the points lost to truncation. In the example above, a roll of 100 returns 3.
            If TempChoice <= tempArr2(1) Then
                ReturnInteger = 1
            ElseIf TempChoice > tempArr2(1) And TempChoice <= tempArr2(1) + tempArr2(2) Then
                ReturnInteger = 2
            ElseIf TempChoice > tempArr2(1) + tempArr2(2) And TempChoice <= tempArr2(1) + tempArr2(2) + tempArr2(3) Then
                ReturnInteger = 3
            ElseIf TempChoice > tempArr2(1) + tempArr2(2) + tempArr2(3) And TempChoice <= tempArr2(1) + tempArr2(2) + tempArr2(3) + tempArr2(4) Then
                ReturnInteger = 4
            Else
                ReturnInteger = 5
                ' Steps down from slot 5 to the highest qualifying slot. It stops because at least
                ' one slot qualified with a nonzero rating.
                Do While tempArr(ReturnInteger) = 0
                    ReturnInteger -= 1
                Loop
            End If

        End If

        Return ReturnInteger

    End Function

End Class
