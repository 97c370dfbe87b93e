Partial Public Class CSimEngine

#Region "Reall Classes"
    'Everything being calculated this engine is based on the player levels not zones


#End Region

    ''' <summary>
    ''' Returns the handler's next action and, for a pass, stores the receiver in PassTarget. It may
    ''' drop the current play and clears NewPlayStarted, PassedOffDrive, PassedOffDouble and
    ''' MadeRightPass.
    ''' </summary>
    Public Function GetPlayerDecision() As String
        Dim intRoll As Integer
        Dim strDecision As String
        Dim intPassTo As Integer
        Dim blnRightPass As Boolean = mPossession.MadeRightPass

        'boost their odds of shooting the ball on offense normal
        'rating avg of 100, divide that (original and 5 min) by avg
        '# / total = % of odds - make it a 45 min game average?
        'compare to defense - if a guy with odds greater than 29% has ball roll once vs odds% x 2 or 3 (shotclock only)

        'decision on Dribble, Drive, Pass, Shot
        'intRoll after getting ability to pass and shot%, if intRoll < pass or 5 seconds in, than pass, else shot/dribble/drive
        'random roll for avg team, 4 mins good team,  modifiers... then check ability

        Dim intPace As Integer
        intRoll = 0
        strDecision = ""

        ' This one roll decides whether a scripted play is dropped, how set 12 opens and, below,
        ' whether the handler keeps the ball. Later rolls are drawn only for the drive and shot
        ' choices.
        intRoll = RandomRange(1, 100)

        ' Past the first stage the coach must hold the play. With OffSkill 80, a matched play is
        ' dropped on 76-100 and an unmatched one on 81-100, and dropping it sends this call into
        ' the free logic below.
        If mPossession.SpecificPlay And mPossession.PlayStage > 1 Then
            If mPossession.MatchedPlay Then
                If intRoll > mCoach(mWorking.Possession).OffSkill - 5 Then
                    mPossession.SpecificPlay = False
                    mPossession.OffenseSet = 0 'no set


                End If
            Else
                If intRoll > mCoach(mWorking.Possession).OffSkill Then
                    mPossession.SpecificPlay = False
                    mPossession.OffenseSet = 0 'no set


                End If
            End If
        End If

        If mPossession.SpecificPlay Then
            ' Sets 11-13 are scripted: stage 1 moves the ball and later stages shoot without
            ' GetShotDesire. Set 12 opens with 35% drive, 15% shot and 50% pass. Any other set
            ' leaves the decision empty unless the clock rules below replace it.
            If mPossession.OffenseSet = 11 Then
                If mPossession.PlayStage = 1 Then
                    strDecision = "Pass"
                Else
                    strDecision = "Shot"
                End If
            ElseIf mPossession.OffenseSet = 12 Then
                If mPossession.PlayStage = 1 Then
                    If intRoll <= 35 Then
                        strDecision = "Drive"
                    ElseIf intRoll <= 50 Then
                        strDecision = "Shot"
                    Else
                        strDecision = "Pass"
                    End If
                Else
                    strDecision = "Shot"
                End If
            ElseIf mPossession.OffenseSet = 13 Then
                If mPossession.PlayStage = 1 Then
                    strDecision = "Pass"
                Else
                    strDecision = "Shot"
                End If
            End If
        Else


            Dim blnQuickDecision As Boolean
            Dim i As Integer
            Dim intQuickTotal As Integer
            Dim intQuickPercent(5) As Integer
            Dim intQuickAdjRate(5) As Integer
            blnQuickDecision = False
            intQuickTotal = 0
            ' figure out who gets on the shot
            For I = 1 To 5
                ' Each player's share of the five Scoring ratings, truncated: 60, 50, 40, 30, 20
                ' give 30, 25, 20, 15, 10. Slots run 1 to 5, and index 0 is unused.
                intQuickAdjRate(I) = mInGame(mWorking.Possession, I).Rating_Scoring
                intQuickTotal = intQuickTotal + intQuickAdjRate(I)
            Next I
            For I = 1 To 5
                intQuickPercent(I) = Int((intQuickAdjRate(I) / intQuickTotal) * 100)
            Next I
            'ID who has the ball
            If mPossession.OffenseSet = 0 Then
                ' With no set, the handler's own share counts at 40%, so a 30% share fires on
                ' rolls up to 12. Inside a set, slot 1's share counts at 20%.
                If RandomRange(1, 100) <= intQuickPercent(mWorking.PlayerWithBall) * 0.4 Then
                    blnQuickDecision = True
                End If
            Else
                If RandomRange(1, 100) <= intQuickPercent(1) * 0.2 Then
                    blnQuickDecision = True
                End If
            End If

            ' A new play opens with a pass unless the quick decision fired or five seconds or
            ' fewer remain in the period. NewPlayStarted is cleared on every call below, so this
            ' forced pass happens once per play.
            If mPossession.NewPlayStarted And blnQuickDecision = False And (mWorking.Minutes > 0 Or mWorking.Minutes = 0 And mWorking.Seconds > 5) Then
                strDecision = "Pass"
            Else


                'set intPace so only it is changed for each stage of the game
                'how much ot pass
                If mTeam(mWorking.Possession).OffFocus = 1 Then
                    If mWorking.BallPosition <= 5 Then
                        intPace = 60
                    ElseIf mWorking.BallPosition <= 11 Then
                        intPace = 95
                    Else : intPace = 115
                    End If
                ElseIf mTeam(mWorking.Possession).OffFocus = 2 Then
                    If mWorking.BallPosition <= 5 Then
                        intPace = 75
                    ElseIf mWorking.BallPosition <= 11 Then
                        intPace = 100
                    Else : intPace = 105
                    End If
                ElseIf mTeam(mWorking.Possession).OffFocus = 3 Then
                    If mWorking.BallPosition <= 5 Then
                        intPace = 90
                    Else
                        intPace = 100
                    End If
                ElseIf mTeam(mWorking.Possession).OffFocus = 4 Then
                    If mWorking.BallPosition <= 5 Then
                        intPace = 105
                    ElseIf mWorking.BallPosition <= 11 Then
                        intPace = 100
                    Else : intPace = 97
                    End If
                ElseIf mTeam(mWorking.Possession).OffFocus = 5 Then
                    If mWorking.BallPosition <= 5 Then
                        intPace = 110
                    ElseIf mWorking.BallPosition <= 11 Then
                        intPace = 100
                    Else : intPace = 90
                    End If
                End If

                'how quick to pass, then alter based on pace settings
                If mPossession.OffensePace = 1 Then
                    intPace = Int(intPace * 0.45)
                ElseIf mPossession.OffensePace = 2 Then
                    intPace = Int(intPace * 0.8)
                ElseIf mPossession.OffensePace = 3 Then
                    intPace = Int(intPace * 1)
                ElseIf mPossession.OffensePace = 4 Then
                    intPace = Int(intPace * 1.15)
                ElseIf mPossession.OffensePace = 5 Then
                    intPace = Int(intPace * 1.2)
                ElseIf mPossession.OffensePace = 6 Then
                    intPace = Int(intPace * 1.5)
                End If

                If mPossession.OffenseSet > 0 And mPossession.OffenseSet < 11 And mPossession.PlayStage = 2 Then
                    intPace = Int(intPace * 0.8)
                End If

                'how quick to pass, then alter based on what kind of players you have
                'get highest rating on team (or good player), if highest has > rating, we pass quicker
                Dim intHighRating As Integer = 0
                For i = 1 To 5
                    If mInGame(mWorking.Possession, i).Rating_Scoring > intHighRating Then intHighRating = mInGame(mWorking.Possession, i).Rating_Scoring
                Next i

                ' When the team's best Scoring is 25 or less, the handler is banded against that
                ' best, and holding the top rating doubles the pace. Otherwise fixed rating bands
                ' apply.
                If intHighRating <= 25 Then
                    If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring = intHighRating Then
                        intPace = Int(intPace * 2)
                    ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring >= Int(intHighRating * 0.85) Then
                        intPace = Int(intPace * 1.15)
                    ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring >= Int(intHighRating * 0.7) Then
                        intPace = Int(intPace * 1.1)
                    ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring >= Int(intHighRating * 0.6) Then
                        intPace = Int(intPace * 1.05)
                    ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring >= Int(intHighRating * 0.45) Then
                        intPace = Int(intPace * 1)
                    ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring >= Int(intHighRating * 0.33) Then
                        intPace = Int(intPace * 0.95)
                    ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring >= Int(intHighRating * 0.25) Then
                        intPace = Int(intPace * 0.9)
                    Else
                        intPace = Int(intPace * 0.85)
                    End If
                Else
                    If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring >= 75 Then
                        intPace = Int(intPace * 1.25)
                    ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring >= 65 Then
                        intPace = Int(intPace * 1.15)
                    ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring >= 55 Then
                        intPace = Int(intPace * 1.1)
                    ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring >= 45 Then
                        intPace = Int(intPace * 1.05)
                    ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring >= 35 Then
                        intPace = Int(intPace * 1)
                    ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring >= 25 Then
                        intPace = Int(intPace * 0.95)
                    ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring >= 20 Then
                        intPace = Int(intPace * 0.9)
                    ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring >= 15 Then
                        intPace = Int(intPace * 0.85)
                    Else
                        intPace = Int(intPace * 0.8)
                    End If
                End If

                'how quick to pass, then alter based on defensive pressure you are facing
                If (mTeam(mWorking.Defenders).TeamDefense - mTeam(mWorking.Possession).TeamOffense) >= 20 Then
                    If mTeam(mWorking.Defenders).TeamDefense >= 50 Then
                        intPace = Int(intPace * 0.82)
                    ElseIf mTeam(mWorking.Defenders).TeamDefense >= 40 Then
                        intPace = Int(intPace * 0.87)
                    ElseIf mTeam(mWorking.Defenders).TeamDefense >= 30 Then
                        intPace = Int(intPace * 0.92)
                    End If
                ElseIf (mTeam(mWorking.Defenders).TeamDefense - mTeam(mWorking.Possession).TeamOffense) >= 15 Then
                    If mTeam(mWorking.Defenders).TeamDefense >= 50 Then
                        intPace = Int(intPace * 0.87)
                    ElseIf mTeam(mWorking.Defenders).TeamDefense >= 40 Then
                        intPace = Int(intPace * 0.92)
                    ElseIf mTeam(mWorking.Defenders).TeamDefense >= 30 Then
                        intPace = Int(intPace * 0.97)
                    End If
                End If

                'if it is the last minute of a quarter or game, and our team is a few points ahead, up the scoring rate
                If mWorking.Minutes = 0 Then
                    ' Trailing by more than 3 in the final minute replaces every earlier modifier
                    ' with 100, and leading by more than 3 halves it. A margin of exactly 3
                    ' changes nothing.
                    If mWorking.Possession = 0 Then
                        If mWorking.ScoreHome - mWorking.ScoreAway < -3 Then
                            intPace = 100
                        ElseIf mWorking.ScoreHome - mWorking.ScoreAway > 3 Then
                            intPace = Int(intPace * 0.5)
                        End If
                    Else
                        If mWorking.ScoreAway - mWorking.ScoreHome < -3 Then
                            intPace = 100
                        ElseIf mWorking.ScoreAway - mWorking.ScoreHome > 3 Then
                            intPace = Int(intPace * 0.5)
                        End If
                    End If
                End If

                ' Keeping the ball becomes a drive only when two rolls pass: PrefDrive, then
                ' PrefPerim on the perimeter or PrefPost inside. Failing either gives a shot.
                If intRoll <= intPace Then
                    intRoll = RandomRange(1, 100)
                    If intRoll <= mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDrive Then
                        intRoll = RandomRange(1, 100)
                        If mWorking.BallPosition <= 5 Then
                            If intRoll <= mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefPerim Then
                                strDecision = "Drive"
                            Else : strDecision = "Shot"
                            End If
                        Else
                            If intRoll <= mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefPost Then
                                strDecision = "Drive"
                            Else : strDecision = "Shot"
                            End If
                        End If
                    Else : strDecision = "Shot"
                    End If
                Else : strDecision = "Pass"
                End If
                'can alter this more, perhaps focus/tendancy by pressure of defense

                'once ball has been passed to the player in the ideal possiton, don't let it pass back
                ' this is a link to all the off double decisions
                If mPossession.PassedOffDrive Then strDecision = "Shot" : mPossession.PassedOffDrive = False
                If mPossession.PassedOffDouble Then mPossession.PassedOffDouble = False

                ' don't allow the ball to be immediately passed andcheck to see if the gun goes of
                If strDecision = "Shot" Then
                    ' The Boolean result is ignored. The decision comes from PlayerDecision, which
                    ' GetShotDesire sets on every path.
                    GetShotDesire()
                    strDecision = mPossession.PlayerDecision
                End If

                'make sure balls only sent to plsyers who are open (unless it is inbounding and you are in a perfect offense)
                If mPossession.MadeRightPass Then
                    ' This reads the decision made in this call, so only Dribble/Shot is kept.
                    If strDecision <> "Dribble/Shot" Then
                        mPossession.PlayerDecision = "Shot"
                        strDecision = mPossession.PlayerDecision
                    End If

                    mPossession.MadeRightPass = False
                End If
            End If
        End If
        ' now check if we should adjust the strDemcisoon based on other factors
        If mWorking.Minutes = 0 And mWorking.Seconds <= 3 Then strDecision = "Shot"
        ' make sure to check the amount of time ran off the clock when the teams are down by more

        If mWorking.Half >= 2 And mWorking.Minutes = 0 And mWorking.Seconds <= 10 Then
            If mWorking.Possession = 0 Then
                If mWorking.ScoreAway - mWorking.ScoreHome >= 3 Then
                    If mWorking.BallPosition <= 5 Then
                        strDecision = "Shot"
                    End If
                End If
            Else
                If mWorking.ScoreHome - mWorking.ScoreAway >= 3 Then
                    If mWorking.BallPosition <= 5 Then
                        strDecision = "Shot"
                    End If
                End If
            End If
        End If
        'shot clock countdown (not shots in last second, buzzer beater and near end of quarter)


        'if decision is pass, than decide who to pass it to
        'if decision is dribble, than decide of decision is to shoot

        mPossession.NewPlayStarted = False

        If mWorking.PotentialAssistBy > 0 Then
            ' This uses the MadeRightPass value read at the start of this call, before the
            ' free-play path cleared it.
            If blnRightPass = False Then
                CheckAssistTakeaway(2) 'need to remove an assist (oncne new player has possession
            End If
        End If

        ' Sets above 13 are team plays found through PlayIDs(OffenseSet - 13), so set 14 uses the
        ' first entry. Only pass decisions are rewritten: action 0 gives Pass and action 1 gives
        ' Dribble.
        If mPossession.OffenseSet > 13 And (strDecision = "Pass" Or strDecision = "PassDef" Or strDecision = "PassHt" Or strDecision = "PassWt" Or strDecision = "PassDoubled") Then
            If PlayList(mTeam(mWorking.Possession).PlayIDs(mPossession.OffenseSet - 13)).GetAction(mPossession.PlayStage) = 0 Then
                strDecision = "Pass"
            ElseIf PlayList(mTeam(mWorking.Possession).PlayIDs(mPossession.OffenseSet - 13)).GetAction(mPossession.PlayStage) = 1 Then
                strDecision = "Dribble"
            End If
        End If


        ' Each pass variant picks a target and prints its own play-by-play line, then becomes
        ' Pass. Shot variants become Shot, so callers see Pass, Shot, Drive, Dribble, Dribble/Shot
        ' or an empty string that prints nothing.
        If strDecision = "Pass" Then
            intPassTo = GetPassOption()
            mPossession.PassTarget = intPassTo 'only performed normal play now
            DisplayPBP("PassNormal")
        ElseIf strDecision = "PassDef" Then
            intPassTo = GetPassOption()
            mPossession.PassTarget = intPassTo 'only performed normal play now
            DisplayPBP("PassDef")
            strDecision = "Pass"
        ElseIf strDecision = "PassHt" Then
            intPassTo = GetPassOption() 'higher
            mPossession.PassTarget = intPassTo 'only performed normal play now
            DisplayPBP("PassHt")
            strDecision = "Pass"
        ElseIf strDecision = "PassWt" Then
            intPassTo = GetPassOption() 'weaker
            mPossession.PassTarget = intPassTo 'only performed normal play now
            DisplayPBP("PassWt")
            strDecision = "Pass"
        ElseIf strDecision = "PassDoubled" Then
            intPassTo = GetPassOption() 'doubled
            mPossession.PassTarget = intPassTo 'only performed normal play now
            DisplayPBP("PassDoubled")
            strDecision = "Pass"
        ElseIf strDecision = "Shot" Then
            'with a normal shot, our ideal shooter has the ball, otherwis to shoot it, the ball would be passed
            DisplayPBP("ShotNormal")
        ElseIf strDecision = "ShotDef" Then
            'they would pass the ball, but we make the ideal shooter have the ball
            DisplayPBP("ShotDef")
            strDecision = "Shot"
        ElseIf strDecision = "ShotHt" Then
            'they would pass the ball, but we make the ideal shooter have the ball
            DisplayPBP("ShotHt")
            strDecision = "Shot"
        ElseIf strDecision = "ShotWt" Then
            'they would pass the ball, but we make the ideal shooter have the ball
            DisplayPBP("ShotWt")
            strDecision = "Shot"
        ElseIf strDecision = "ShotOpen" Then
            'they would pass the ball, but we make the ideal shooter have the ball
            DisplayPBP("ShotOpen")
            strDecision = "Shot"
        ElseIf strDecision = "Drive" Then
            DisplayPBP("DriveNormal")
        ElseIf strDecision = "Dribble" Then
            DisplayPBP("Dribble")
        ElseIf strDecision = "Dribble/Shot" Then
            DisplayPBP("Dribble/Shot")
        End If


        GetPlayerDecision = strDecision
    End Function
    ''' <summary>
    ''' Decides whether the handler shoots and writes the result to PlayerDecision: Shot or a shot
    ''' variant, Dribble/Shot, Pass, or a pass variant naming what stopped the shot.
    ''' </summary>
    Public Function GetShotDesire() As Boolean
        Dim intRoll As Integer
        Dim intModSkill As Integer
        Dim blnFire As Boolean
        Dim blnReadyToShoot As Boolean
        Dim intPressureMod As Integer
        Dim intHandlingMod As Integer
        Dim intDefLaneMod As Integer
        Dim intDefLaneMod2 As Integer

        intDefLaneMod = 0
        intDefLaneMod2 = 0
        intRoll = 0
        intRoll = RandomRange(1, 100)
        blnFire = True
        ' Base threshold against a 1-100 roll. Scoring 60 gives Int(57) = 57, so ratings 0 to 100
        ' map to 15 to 85 before modifiers.
        intModSkill = Int(mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring * 0.7 + 15) 'num vary based on skill

        'need to alter this based on open look vs not open look
        'normal play +25 on open look
        'vamown + 12 on open loko vs the lane
        'titan + 20 on lane 0 shooter
        'else penaliy
        If mPossession.DefenseSet = 1 Then
            If mWorking.DefenseLocation(mWorking.BallPosition) = 0 Then
                ' An empty lane at the ball adds the whole base skill, but only at the last check
                ' below, after the multiplying steps. A second defender there subtracts 30%
                ' instead.
                intDefLaneMod = intModSkill  'no offfense against 0.  If they have a 2 on 1 or on a 0, the 0 goes on shooter.  There is no open player
            ElseIf mWorking.DefenseLocation2(mWorking.BallPosition) > 0 Then
                intDefLaneMod = Int(intModSkill * -0.3) 'shot may be blocked
            End If

        ElseIf mPossession.DefenseSet = 2 Then  'vamross spider
            If mWorking.BallPosition >= 12 Then
                intModSkill = Int(intModSkill * 0.8) 'best rebounders good rebound
            Else : intModSkill = Int(intModSkill * 1.35)
            End If
        ElseIf mPossession.DefenseSet = 3 Then 'vamross tornado
            If mWorking.BallPosition = 10 Or mWorking.BallPosition = 11 Or mWorking.BallPosition <= 3 Then
                intModSkill = Int(intModSkill * 0.8)  '0,1,2,3,10,11 close contest
            ElseIf mWorking.BallPosition <= 7 Then
                intModSkill = Int(intModSkill * 0.9)  'spin contest
            ElseIf mWorking.BallPosition = 8 Or mWorking.BallPosition = 9 Or mWorking.BallPosition = 12 Or mWorking.BallPosition = 13 Then
                intModSkill = Int(intModSkill * 1.3) 'miss the shot by dividing by 2
            End If
        ElseIf mPossession.DefenseSet = 4 Then  'titan three
            ' Positions 12 to 14 match no branch and keep the threshold.
            If mWorking.BallPosition >= 15 Then
                intModSkill = Int(intModSkill * 0.9)  'strong side contest
            ElseIf mWorking.BallPosition <= 3 Or mWorking.BallPosition = 6 Or mWorking.BallPosition = 7 Then
                intModSkill = Int(intModSkill * 0.85)  'close contest
            ElseIf mWorking.BallPosition = 4 Or mWorking.BallPosition = 5 Or mWorking.BallPosition = 8 Or mWorking.BallPosition = 9 Or mWorking.BallPosition = 10 Or mWorking.BallPosition = 11 Then
                intModSkill = Int(intModSkill * 1.3)  'miss the shot by dividing by 2 (help/weak)
            End If

        ElseIf mPossession.DefenseSet = 5 Then  'metropolis
            ' Positions 0 and 12 to 14 match no branch and keep the threshold.
            If mWorking.BallPosition >= 15 Then
                intModSkill = Int(intModSkill * 0.9)  'strong side contest
            ElseIf mWorking.BallPosition = 2 Or mWorking.BallPosition = 3 Or mWorking.BallPosition = 6 Or mWorking.BallPosition = 7 Or mWorking.BallPosition = 10 Or mWorking.BallPosition = 11 Then
                intModSkill = Int(intModSkill * 0.85)  'close contest
            ElseIf mWorking.BallPosition = 1 Or mWorking.BallPosition = 4 Or mWorking.BallPosition = 5 Or mWorking.BallPosition = 8 Or mWorking.BallPosition = 9 Then
                intModSkill = Int(intModSkill * 1.3)  'miss the shot by dividing by 2 (help/weak)
            End If


        End If


        'this allows for three pt percentage guys to have an advantage (not needed if pressure modified occured)
        If mWorking.BallPosition < 6 Then
            'check offensive focus
            If mTeam(mWorking.Possession).ShootThrees = 1 Then
                If mWorking.Minutes <= 0 Then
                    ' Unlike the Int() steps, these products are rounded on assignment to the
                    ' Integer rather than truncated, so 57 * 2.75 gives 157. With no full minutes
                    ' left, the factor 10 puts the threshold above any 1-100 roll unless the
                    ' perimeter cut below applies.
                    intModSkill = intModSkill * 10
                ElseIf mWorking.Minutes <= 8 Then
                    intModSkill = intModSkill * 2.75
                Else : intModSkill = intModSkill * 1.15
                End If
            End If
            'i think this allow anyone who does good from threes to jack up a shot, and they can from anywhere being 100%... need some cap that they could. make
            If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefPerim < 5 Then
                ' This cut runs after the three-point boost, so a player with PrefPerim under 5
                ' keeps only a tenth of the boosted value.
                intModSkill = Int(intModSkill * 0.1)
            End If


        Else
            If mTeam(mWorking.Possession).ShootThrees = 1 Then
                If mWorking.Minutes <= 1 Then
                    ' Inside the arc, a three-point team with one full minute or less left gets a
                    ' zero threshold that no 1-100 roll meets, so the base decision is always not
                    ' to shoot.
                    intModSkill = 0
                ElseIf mWorking.Minutes <= 8 Then
                    intModSkill = Int(intModSkill * 0.1)
                Else : intModSkill = Int(intModSkill * 0.5)
                End If
            End If

        End If

        'two for one: with 40 or more seconds left in the last minute, up shot decision
        If mWorking.Minutes = 0 And mWorking.Seconds >= 40 Then
            If mTeam(mWorking.Possession).TwoForOne = 1 Then
                intModSkill = intModSkill * 2
            End If
        End If

        ' In the last 30 seconds, when the shot clock cannot run out first, a LastShot team
        ' with more than 5 seconds left gets a zero threshold and blnReadyToShoot, which leads to
        ' the final Else below and returns Pass.
        If mWorking.Minutes = 0 And mWorking.Seconds <= 30 And mWorking.ShotClock >= mWorking.Seconds Then
            'if time is running out don't pass
            If mTeam(mWorking.Possession).LastShot = 1 Then
                If mWorking.Seconds > 5 Then intModSkill = 0 : blnReadyToShoot = True 'this keeps from passing more
            End If
        Else

            'egt ready to shoot
            If mTeam(mWorking.Possession).LastShot = 1 Then 'shoot at end of shot clock (pass 5 or fewer seconds on sc)
                ' Otherwise a LastShot team holds the ball while more than 5 seconds remain on the
                ' shot clock: 5% of the threshold, capped at 5, so 57 becomes 2.
                If mWorking.ShotClock > 5 Then
                    intModSkill = Int(intModSkill * 0.05)  'don't shoot until near end of shot
                    If intModSkill > 5 Then intModSkill = 5 'super cap for pg

                End If
            End If

        End If

        ' The same roll drawn at the top is reused by every check below, so each step compares one
        ' fixed roll against a threshold that the modifiers keep compounding. When the player is
        ' willing to fire, later steps can only take the shot away; when unwilling, they can only
        ' give it back.
        If intRoll > intModSkill Or blnReadyToShoot Then

            blnFire = False
        End If


        'indicate intModSkill for strong defend bonus, shift focus and strong/weak activity

        'if ball on outside position, free throw line or closer half, check shot focus

        'on ideal defenseive set modSkill
        If mWorking.Minutes = 0 And mWorking.Seconds <= 3 Or mWorking.ShotClock <= 2 Then
            intModSkill = intModSkill + 100
            GetShotDesire = True
        Else
            GetShotDesire = blnFire
        End If


        'i think a change may be required.  I think that the defenser should start at 10%? decrease and adjust this to be level based.
        'change by 40% for non vamps off d lane a3
        'no difference for good defenders 60%
        'slight difference for bad defenders 75%+
        ' also i think good defenders need to be less in stopping good players without a d assist... hmm, they have a 20% penalty on shots per ratio
        ' P is about 31%... need to reduce this by somethign.
        'good defenders improve defense by 15%
        'horrible u10 defenders have an advantage of 11% on average.
        'the above only helps the limit but good and bad people have trouble defending non-d followups
        'we will lower the defense for unranked defenders by 5% on average in order for there to be a difference b/w good and bad defenders. (this would still be an advantage... maybe lower it 7%?
        'this helps because it hurts good players 40% of the time

        If mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Rating_Defender <= 45 Then
            intPressureMod = 10
        ElseIf mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Rating_Defender <= 60 Then
            intPressureMod = 5
        ElseIf mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Rating_Defender <= 70 Then
            intPressureMod = 0
        ElseIf mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Rating_Defender <= 85 Then
            intPressureMod = -5
        ElseIf mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Rating_Defender <= 100 Then
            intPressureMod = -10
        End If

        ' Size counts only at positions 12 and up. A height gap of 4 or more, or a weight gap of
        ' 30 or more, moves the threshold 3% either way; smaller gaps leave 0.
        If mWorking.BallPosition >= 12 Then
            Select Case mInGame(mWorking.Possession, mWorking.PlayerWithBall).Height - mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Height
                Case Is >= 4
                    intHandlingMod = 3
                Case Is <= -4
                    intHandlingMod = -3
            End Select
            Select Case mInGame(mWorking.Possession, mWorking.PlayerWithBall).Weight - mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Weight
                Case Is >= 30
                    intDefLaneMod2 = 3
                Case Is <= -30
                    intDefLaneMod2 = -3
            End Select
        End If

        'we first reduce the chance to shoot but beacuse of the godly nature of the 0 lane, this cannot be penalized
        If blnFire Then
            ' Each step that cancels the shot names its factor in PlayerDecision, in the order
            ' pressure, height, weight, lane.
            mPossession.PlayerDecision = "Shot"
            intModSkill = Int(intModSkill * ((100 + intPressureMod) / 100))
            If intRoll > intModSkill Then
                blnFire = False
                mPossession.PlayerDecision = "PassDef"
            End If
            If blnFire Then
                'reduce height diff
                intModSkill = Int(intModSkill * ((100 + intHandlingMod) / 100))

                If intRoll > intModSkill Then
                    blnFire = False
                    mPossession.PlayerDecision = "PassHt"
                End If
            End If
            If blnFire Then
                intModSkill = Int(intModSkill * ((100 + intDefLaneMod2) / 100))
                If intRoll > intModSkill Then
                    blnFire = False
                    mPossession.PlayerDecision = "PassWt"
                End If
            End If
            If blnFire Then
                intModSkill = intModSkill + intDefLaneMod
                If intRoll > intModSkill Then
                    blnFire = False
                    mPossession.PlayerDecision = "PassDoubled"
                End If
            End If

            GetShotDesire = blnFire
            'increase chance with toos

            'finally if dribble chance of not shooting, increase the chance to still shoot before that


        ElseIf blnReadyToShoot = False Then
            intModSkill = Int(intModSkill * ((100 + intPressureMod) / 100))
            If intRoll <= intModSkill Then
                blnFire = True
                mPossession.PlayerDecision = "ShotDef"
            End If
            If blnFire = False Then
                'deal with the dribble penalty
                intModSkill = Int(intModSkill * ((100 + intHandlingMod) / 100))
                'reduce height diff
                If intRoll <= intModSkill Then
                    blnFire = True
                    mPossession.PlayerDecision = "ShotHt"
                End If
            End If
            If blnFire = False Then
                intModSkill = Int(intModSkill * ((100 + intDefLaneMod2) / 100))
                'reduce size penatlty
                If intRoll <= intModSkill Then
                    blnFire = True
                    mPossession.PlayerDecision = "ShotWt"
                End If
            End If
            If blnFire = False Then
                intModSkill = intModSkill + intDefLaneMod
                'decrease the toos for open
                If intRoll <= intModSkill Then
                    blnFire = True
                    mPossession.PlayerDecision = "ShotOpen"
                End If
            End If

            If blnFire = True Then
                GetShotDesire = blnFire
            Else
                GetShotDesire = blnFire
                mPossession.PlayerDecision = "Pass"
            End If
        Else ' ready to shoot (only a few seconds after the shot clock)
            GetShotDesire = False
            mPossession.PlayerDecision = "Pass"
        End If


        'change to shot to free dribble from outiside perimeter
        If mWorking.BallPosition <= 5 And blnFire And mInGame(mWorking.Possession, mWorking.PlayerWithBall).Position <= 3 Then  'only on perimiteer
            If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Position = 1 Then  'the PG (all PG ares at the top)
                intRoll = RandomRange(1, 30)
            Else
                intRoll = RandomRange(1, 65) 'they have a smaller chance
            End If
            If intRoll > mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefPerim Then mPossession.PlayerDecision = "Dribble/Shot"

        End If

    End Function
    ''' <summary>
    ''' Picks the outlet slot, weighted by Passing among players with Passing 30 or more and
    ''' Handling above 50.
    ''' </summary>
    Public Function GetOutlet() As Integer
        'this returns the player number outlet should be given to
        'if new possession occurs, selects a random player (passing dependant) to broadcast
        Dim intBestPass As Integer
        Dim intPercent(5) As Integer
        Dim intRawRate(5) As Integer
        Dim intTotalRating As Integer
        Dim intCount As Integer
        Dim blnPasser As Boolean
        Dim intRoll As Integer

        blnPasser = False
        intTotalRating = 0
        For intCount = 1 To 5
            intRawRate(5) = 0
            intPercent(5) = 0
        Next intCount

        For intCount = 1 To 5
            If mInGame(mWorking.Possession, intCount).Rating_Passing >= 30 And mInGame(mWorking.Possession, intCount).Rating_Handling > 50 Then

                blnPasser = True
                intRawRate(intCount) = mInGame(mWorking.Possession, intCount).Rating_Passing
                intTotalRating = intTotalRating + intRawRate(intCount)
            End If
        Next intCount

        If intTotalRating > 0 Then
            For intCount = 1 To 5
                ' Shares are truncated, so the roll below is drawn over their sum and only
                ' qualifying slots can be picked.
                intPercent(intCount) = Int((intRawRate(intCount) / intTotalRating) * 100)
            Next intCount
        End If

        If blnPasser = False Then
            ' With no qualifying passer, slot 1 takes the outlet.
            intBestPass = 1 '1 has ball/set up best passer
        Else
            'get random roll
            intRoll = RandomRange(1, intPercent(1) + intPercent(2) + intPercent(3) + intPercent(4) + intPercent(5))
            'determine which person (random based on passing ratings
            If intRoll <= intPercent(1) Then
                intBestPass = 1
            ElseIf intRoll > intPercent(1) And intRoll <= intPercent(1) + intPercent(2) Then
                intBestPass = 2
            ElseIf intRoll > intPercent(1) + intPercent(2) And intRoll <= intPercent(1) + intPercent(2) + intPercent(3) Then
                intBestPass = 3
            ElseIf intRoll > intPercent(1) + intPercent(2) + intPercent(3) And intRoll <= intPercent(1) + intPercent(2) + intPercent(3) + intPercent(4) Then
                intBestPass = 4
            Else
                intBestPass = 5
            End If
        End If

        'once get highest, just make sure you are the highest

        GetOutlet = intBestPass
    End Function

End Class
