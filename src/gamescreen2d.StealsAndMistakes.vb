' Resolves turnovers during a possession: steals on press passes, dribbles and normal passes,
' whether a pass read is correct, ten-second violations and unforced offensive mistakes. Most
' checks build a defensive score and an offensive score from player ratings, current energy and
' RandomRange draws, then compare them; the ten-second and mistake checks compare against a single
' roll instead. A successful steal or turnover writes shared state in mWorking, credits steals in
' mInGameStats and emits a popup or play-by-play line. The shared intDefender field records the
' defender involved, and bHeldBall tells callers which kind of mistake happened.
Partial Public Class gamescreen2d
    Inherits ElectricUI.BasePageHandler

    ''' <summary>
    ''' Stores intDef in intDefender before any roll, so intDefender is set even when no steal
    ''' happens. The defensive base is Rating_Steal * 0.2 + 30, scaled by athletic tier; e.g. steal
    ''' 75 gives 45, and athletic 85 makes it Int(45 * 1.3) = 58.
    ''' </summary>
    Private Function CheckForStolenPressPass(ByVal intOff As Integer, ByVal intDef As Integer) As Boolean

        intDefender = intDef

        Dim bStolen As Boolean
        Dim intAtkScoreOG As Integer
        Dim intDefScore As Integer
        Dim intValue As Integer

        intDefScore = CInt(System.Math.Round(mInGame(mWorking.Defenders, intDef).Rating_Steal * 0.2 + 30))
        If mInGame(mWorking.Defenders, intDef).Rating_Athletic >= 90 Then
            intDefScore = CInt(Int(intDefScore * 1.5))
        ElseIf mInGame(mWorking.Defenders, intDef).Rating_Athletic >= 80 Then
            intDefScore = CInt(Int(intDefScore * 1.3))
        ElseIf mInGame(mWorking.Defenders, intDef).Rating_Athletic >= 70 Then
            intDefScore = CInt(Int(intDefScore * 1.1))
        ElseIf mInGame(mWorking.Defenders, intDef).Rating_Athletic >= 50 Then
            intDefScore = CInt(Int(intDefScore * 1))
        Else
            intDefScore = CInt(Int(intDefScore * 0.9))
        End If

        ' Attack base is 40 plus a quarter of handling, so handling 80 gives 60.
        intAtkScoreOG = CInt(System.Math.Round(40 + (Int(0.25 * mInGame(mWorking.Possession, intOff).Rating_Handling))))

        '   Adjust skill levels for current energy levels and small random variables
        intValue = CInt(Int((100 - mInGame(mWorking.Defenders, intDef).Rating_CurrentEnergy) / 5))
        intDefScore = intDefScore - intValue
        intValue = CInt(Int((100 - mInGame(mWorking.Possession, intOff).Rating_CurrentEnergy) / 10))
        intAtkScoreOG = intAtkScoreOG - intValue
        ' The attacker's random bonus range (1 to 15) is wider than the defender's (1 to 10).
        intValue = RandomRange(1, 10)
        intDefScore = intDefScore + intValue
        intValue = RandomRange(1, 15)
        intAtkScoreOG = intAtkScoreOG + intValue

        ' A tie goes to the offense because the test is strictly greater.
        If intDefScore > intAtkScoreOG Then
            bStolen = True
        Else
            bStolen = False
        End If

        ' On a steal the decision is marked as a pass and PlayerWithBall becomes the defender's
        ' slot index; mWorking.Possession is not changed here.
        If bStolen = True Then
            mPossession.PlayerDecision = "Pass"
            mInGameStats(mWorking.Defenders, intDef).Steals = mInGameStats(mWorking.Defenders, intDef).Steals + 1
            mWorking.BasketScored = False
            ShowPopup("Steal")

            mWorking.PlayerWithBall = intDef

            DisplayPBP("PassStolen")

        End If

        CheckForStolenPressPass = bStolen

    End Function
    ''' <summary>
    ''' The defender is chosen by BallPosition: 0 means the holder is dribbling, so his DefendedBy
    ''' is used; otherwise the defender at DefenseLocation(BallPosition) is used. An empty spot
    ''' gives -1000 and intDefender 0.
    ''' </summary>
    Public Function CheckForStolenDribble() As Boolean

        Dim bStolen As Boolean
        Dim intAtkScoreOG As Integer
        Dim intDefScore As Integer
        Dim intValue As Integer

        '   Is the player dribbling the ball or waiting for a pass?
        If mWorking.BallPosition = 0 Then

            '   dribbling:  use the defender guarding the ball carrier
            intDefScore = mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Rating_Steal

            ' Positions 1 and 2 keep a fifth of Rating_Steal plus 2, others a tenth; steal 80
            ' gives 18 for a guard and 8 otherwise.
            If mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Position <= 2 Then
                intDefScore = CInt(Int(intDefScore * 0.2) + 2)
            Else
                intDefScore = CInt(Int(intDefScore * 0.1) + 0)
            End If

            intDefender = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
        ElseIf mWorking.DefenseLocation(mWorking.BallPosition) > 0 Then
            '   waiting for pass
            intDefScore = mInGame(mWorking.Defenders, mWorking.DefenseLocation(mWorking.BallPosition)).Rating_Steal

            If mInGame(mWorking.Defenders, mWorking.DefenseLocation(mWorking.BallPosition)).Position <= 2 Then
                intDefScore = CInt(Int(intDefScore * 0.2) + 4)
            Else
                intDefScore = CInt(Int(intDefScore * 0.1) + 2)
            End If

            intDefender = mWorking.DefenseLocation(mWorking.BallPosition)
        Else
            intDefScore = -1000
            intDefender = 0
        End If

        intAtkScoreOG = mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Handling

        ' Handling is halved when the holder's Position exceeds his slot index by more than 2;
        ' slot 1 with position 4 turns handling 70 into 35.
        If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Position > mWorking.PlayerWithBall + 2 Then
            intAtkScoreOG = CInt(Int((intAtkScoreOG * 0.5)))  '50% chance
        End If

        ' Pressure 3 leaves the score unchanged; 1 to 2 costs 5 and 4 or more adds 2.
        If mPossession.DefensePressure <= 2 Then
            intDefScore = intDefScore - 5
        ElseIf mPossession.DefensePressure >= 4 Then
            intDefScore = intDefScore + 2
        End If

        '   Adjust skill levels for current energy levels and small random variables
        If intDefender > 0 Then
            intValue = CInt(Int((100 - mInGame(mWorking.Defenders, intDefender).Rating_CurrentEnergy) / 10))
            intDefScore = intDefScore - intValue
        End If

        intValue = CInt(Int((100 - mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_CurrentEnergy) / 10))
        intAtkScoreOG = intAtkScoreOG - intValue

        ' With both players at full energy, a guard with steal 80 tops out at 18 + 2 + 50 = 70,
        ' while a holder with handling 70 scores at least 71, so no steal is possible.
        intValue = RandomRange(1, 50)
        intDefScore = intDefScore + intValue
        intValue = RandomRange(1, 180)

        intAtkScoreOG = intAtkScoreOG + intValue

        ' Sets other than 1 and 6 zero the defensive score after the roll, so a steal then needs
        ' the attacker total to fall below zero.
        If mPossession.DefenseSet <> 1 And mPossession.DefenseSet <> 6 Then intDefScore = 0

        '   Compare the final score
        If intDefScore > intAtkScoreOG Then
            bStolen = True
        Else
            bStolen = False
        End If

        '   Reset the foul to prevent "and 1" conditions.  Check for fouls in the block handler 
        If mPossession.DefenseSet <> 1 And mPossession.DefenseSet <> 6 Then
            mWorking.FoulOnPlay = False
        Else
            mWorking.FoulOnPlay = CheckForFoul(True)
        End If

        If mWorking.FoulOnPlay = True Then
            bStolen = False
        ElseIf bStolen = True And mWorking.FoulOnPlay = False Then
            '   If stolen, end the shot clock and allow advanceTimers to take it from here
            mInGameStats(mWorking.Defenders, intDefender).Steals = mInGameStats(mWorking.Defenders, intDefender).Steals + 1

            mWorking.BasketScored = False
            ShowPopup("Steal")

            DisplayPBP("DribbleStolen")

        End If

        CheckForStolenDribble = bStolen

    End Function
    ''' <summary>
    ''' Returns True only when snottyPass is set and the awareness roll succeeds. DefenseSet 1 sets
    ''' snottyPass for OffenseSet 7 or lower. Sets 2 to 5 clear it for OffenseSet below 8 when
    ''' average defensive awareness is 50 or more, give it a 25% roll for two offense sets specific
    ''' to each defense, and set it otherwise. Any other DefenseSet leaves it False.
    ''' </summary>
    Private Function CheckRightPass() As Boolean

        Dim bRightPass As Boolean = False

        Dim snottyPass As Boolean
        Dim defenderScore As Integer
        Dim ctr As Integer

        If mPossession.DefenseSet = 1 Then
            If mPossession.OffenseSet > 7 Then
                snottyPass = False
            Else
                snottyPass = True
            End If

        ElseIf mPossession.DefenseSet = 2 Then
            '********************************       Is the Defense Getting Aware?
            If mPossession.OffenseSet < 8 Then
                ' Sums the five defenders' awareness for this set and tests the truncated average,
                ' so a sum of 250 averages to 50 and clears snottyPass.
                defenderScore = 0
                For ctr = 1 To 5
                    defenderScore = defenderScore + mInGame(mWorking.Defenders, ctr).Rating_DefenseAware(mPossession.DefenseSet)
                Next

                If Int(defenderScore / 5) >= 50 Then
                    snottyPass = False
                Else
                    snottyPass = True
                End If

            ElseIf mPossession.OffenseSet = 8 Or mPossession.OffenseSet = 10 Then
                If RandomRange(1, 100) <= 25 Then
                    snottyPass = True
                Else
                    snottyPass = False
                End If
            Else
                snottyPass = True
            End If

        ElseIf mPossession.DefenseSet = 3 Then
            '********************************       Is the Defense Getting Aware?
            If mPossession.OffenseSet < 8 Then
                defenderScore = 0
                For ctr = 1 To 5
                    defenderScore = defenderScore + mInGame(mWorking.Defenders, ctr).Rating_DefenseAware(mPossession.DefenseSet)
                Next

                If Int(defenderScore / 5) >= 50 Then
                    snottyPass = False
                Else
                    snottyPass = True
                End If

            ElseIf mPossession.OffenseSet = 9 Or mPossession.OffenseSet = 10 Then
                If RandomRange(1, 100) <= 25 Then
                    snottyPass = True
                Else
                    snottyPass = False
                End If
            Else
                snottyPass = True
            End If

        ElseIf mPossession.DefenseSet = 4 Or mPossession.DefenseSet = 5 Then
            '********************************       Is the Defense Getting Aware?
            If mPossession.OffenseSet < 8 Then
                defenderScore = 0
                For ctr = 1 To 5
                    defenderScore = defenderScore + mInGame(mWorking.Defenders, ctr).Rating_DefenseAware(mPossession.DefenseSet)
                Next

                If Int(defenderScore / 5) >= 50 Then
                    snottyPass = False
                Else
                    snottyPass = True
                End If

            ElseIf mPossession.OffenseSet = 8 Or mPossession.OffenseSet = 9 Then
                If RandomRange(1, 100) <= 25 Then
                    snottyPass = True
                Else
                    snottyPass = False
                End If
            Else
                snottyPass = True
            End If

        End If

        ' Offense sets above 10 never get a right pass, even with snottyPass set.
        If snottyPass = True And mPossession.OffenseSet <= 10 Then
            '   Booting right pass if the Defense is getting aware
            Dim intAtkScore, intDefScore As Integer
            Dim ctr2 As Integer

            intAtkScore = 0
            intDefScore = 0
            For ctr2 = 1 To 5
                intAtkScore = intAtkScore + mInGame(mWorking.Possession, ctr2).Rating_OffenseAware(mPossession.OffenseSet)
                intDefScore = intDefScore + mInGame(mWorking.Defenders, ctr2).Rating_DefenseAware(mPossession.DefenseSet)
            Next

            ' The chance is offensive awareness reduced by 95% of defensive awareness as a
            ' percentage; averages 80 and 60 give Int(57) = 57 and Int(80 * 0.43) = 34, so a roll
            ' of 34 or lower succeeds.
            intAtkScore = CInt(Int(intAtkScore / 5))
            intDefScore = CInt(Int(intDefScore / 5 * 0.95))
            intAtkScore = CInt(Int((intAtkScore * (1 - intDefScore / 100))))


            '   Showing the PlayerWithBall will know if the pass setup is correct or not
            If RandomRange(1, 100) <= intAtkScore Then
                bRightPass = True
            Else
                bRightPass = False
            End If
        End If

        CheckRightPass = bRightPass

    End Function
    ''' <summary>
    ''' Sets 1 and 6 use the holder's man defender; sets 5 and below use the defender at the
    ''' receiving spot, scaled by team awareness and ball position. For sets above 6 neither branch
    ''' runs, so intDefScore starts at 0 and intDefender keeps whatever an earlier call left.
    ''' </summary>
    Public Function CheckForStolenPass() As Boolean

        '   There are three outcomes:  bad pass, safe pass, attempted pass
        Dim intAtkScoreOG As Integer
        Dim intDefScore As Integer
        Dim intValue As Integer
        Dim bStolen As Boolean

        If mPossession.DefenseSet = 1 Or mPossession.DefenseSet = 6 Then
            ' Steal 70 gives Round(14 + 35) = 49, then 50 for a guard or 44 otherwise.
            intDefScore = CInt(System.Math.Round(mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Rating_Steal * 0.2 + 35))
            If mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Position <= 2 Then
                intDefScore = intDefScore + 1
            Else
                intDefScore = intDefScore - 5
            End If

            intDefender = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
        ElseIf mPossession.DefenseSet <= 5 Then
            ' The defender at the receiving spot is the one credited with a steal, and the
            ' ratings below come from him too.
            intDefender = mWorking.DefenseLocation(mWorking.BallPosition)

            If intDefender > 0 Then
                ' Zone steals use half of Rating_Steal plus 50; steal 70 gives 85, or 82 for a
                ' non-guard.
                intDefScore = CInt(System.Math.Round(mInGame(mWorking.Defenders, intDefender).Rating_Steal * 0.5 + 50))
                If mInGame(mWorking.Defenders, intDefender).Position <= 2 Then
                    intDefScore = intDefScore + 1
                Else
                    intDefScore = intDefScore - 3
                End If

                Dim intDefenderScore As Integer
                Dim ctr As Integer

                intDefenderScore = 0

                For ctr = 1 To 5
                    intDefenderScore = intDefenderScore + mInGame(mWorking.Defenders, ctr).Rating_DefenseAware(mPossession.DefenseSet)
                Next

                ' The awareness factor is the average plus 35, capped at 100, so it can only
                ' shrink the score; average 60 gives 95, and 82 becomes Int(77.9) = 77.
                intDefenderScore = CInt(System.Math.Round(Int(intDefenderScore / 5) + 35))
                If intDefenderScore > 100 Then intDefenderScore = 100
                intDefScore = CInt(Int(intDefScore * (intDefenderScore / 100)))

            Else
                intDefScore = -100
                intDefender = 0
            End If

            ' Spots 0 to 5 keep the score, 6 to 9 add 2.5%, 10, 11 and 14 add 5%, and all other
            ' spots add 10%.
            If mWorking.BallPosition <= 5 Then
                intDefScore = CInt(Int((intDefScore * 1)))
            ElseIf mWorking.BallPosition <= 9 Then
                intDefScore = CInt(Int((intDefScore * 1.025)))
            ElseIf mWorking.BallPosition <= 11 Or mWorking.BallPosition = 14 Then
                intDefScore = CInt(Int((intDefScore * 1.05)))
            Else
                intDefScore = CInt(Int((intDefScore * 1.1)))
            End If

        End If

        ' The attacker here is the passer (PotentialAssistBy), not the current holder, with 40
        ' plus a quarter of handling.
        intAtkScoreOG = CInt(System.Math.Round(40 + Int(0.25 * mInGame(mWorking.Possession, mWorking.PotentialAssistBy).Rating_Handling)))
        If mInGame(mWorking.Possession, mWorking.PotentialAssistBy).Position > mWorking.PotentialAssistBy + 2 Then
            intAtkScoreOG = CInt(Int(intAtkScoreOG * 0.5))  '50% chance
        End If

        ' An offense at least 1.25 times the defenders' TeamOffense cuts the defense by 20%; below
        ' 0.75 it adds 2.5%.
        If (mTeam(mWorking.Possession).TeamOffense / mTeam(mWorking.Defenders).TeamOffense) >= 1.25 Then
            intDefScore = CInt(Int(intDefScore * 0.8))
        ElseIf (mTeam(mWorking.Possession).TeamOffense / mTeam(mWorking.Defenders).TeamOffense) < 0.75 Then
            intDefScore = CInt(Int(intDefScore * 1.025))
        End If

        ' Team index 0 is paired with ScoreHome and 1 with ScoreAway; when that team leads by 20
        ' or more, its defensive score is halved.
        If mWorking.Defenders = 0 And (mWorking.ScoreHome - mWorking.ScoreAway) >= 20 Then
            intDefScore = CInt(Int(intDefScore * 0.5))
        ElseIf mWorking.Defenders = 1 And (mWorking.ScoreAway - mWorking.ScoreHome) >= 20 Then
            intDefScore = CInt(Int(intDefScore * 0.5))
        End If

        ' The energy penalty reads the holder's man defender even when a zone defender is
        ' involved.
        intValue = CInt(Int((100 - mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Rating_CurrentEnergy) / 10))
        intDefScore = intDefScore - intValue

        intValue = CInt(Int((100 - mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_CurrentEnergy) / 10))
        intAtkScoreOG = intAtkScoreOG - intValue

        ' Without a defender the score is pinned at -100 after all adjustments, so any attacker
        ' total above that prevents a steal.
        If intDefender > 0 Then
            intValue = RandomRange(1, 60)
            intDefScore = intDefScore + intValue
        Else
            intDefScore = -100
        End If
        ' The attacker draws from 15 to 194 against the defender's 1 to 60, so the offense wins
        ' most contests.
        intValue = RandomRange(15, 194)

        intAtkScoreOG = intAtkScoreOG + intValue

        If intDefScore > intAtkScoreOG Then
            bStolen = True
        Else
            bStolen = False
        End If

        ' On a steal, PlayerWithBall becomes the defender's slot index.
        If bStolen = True Then
            mInGameStats(mWorking.Defenders, intDefender).Steals = mInGameStats(mWorking.Defenders, intDefender).Steals + 1

            mWorking.BasketScored = False
            ShowPopup("Steal")

            mWorking.PlayerWithBall = intDefender

            DisplayPBP("PassStolen")
        End If

        CheckForStolenPass = bStolen

    End Function
    ''' <summary>
    ''' A violation needs a total above 99, so without the bonus only a roll of 100 qualifies, and
    ''' against a man defender rated 90 or more any roll of 90 or higher does.
    ''' </summary>
    Public Function CheckForTenSeconds() As Boolean

        Dim intTemp As Integer = 0
        intTemp = RandomRange(1, 100)
        If mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Rating_Defender >= 90 Then
            intTemp = intTemp + 10
        End If
        If intTemp > 99 Then
            'Throw a ten second violation
            CheckForTenSeconds = True
            ' Makes the ball dead with no inbound or timeout pending, then resets the shot clock
            ' before logging.
            mWorking.IsDeadball = True
            mWorking.IsInbounds = False
            mWorking.IsTimeout = False
            ResetShotClock(True)

            DisplayPBP("TenSeconds")
        Else
            CheckForTenSeconds = False
        End If

    End Function
    ''' <summary>
    ''' The mistake threshold is compared with a roll from 1 to 1400. bHeldBall is cleared first so
    ''' a previous held ball does not linger. A shot with handling 60 and energy 80 gives Int(40 *
    ''' 0.35) + 2 = 16, so a roll of 16 or lower is a mistake.
    ''' </summary>
    Public Function CheckForOffenseMistake() As Boolean

        Dim intDefScore As Integer = 0
        bHeldBall = False
        Dim intRandom As Integer = RandomRange(1, 1400)

        If mPossession.PlayerDecision = "Shot" Then
            intDefScore = CInt(Int((100 - mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Handling) * 0.35))
        ElseIf mPossession.PlayerDecision = "Pass" Then
            ' Passes use the passer's handling with a larger factor, and a position more than 2
            ' above the slot index raises the score by half.
            intDefScore = CInt(Int((100 - mInGame(mWorking.Possession, mWorking.PotentialAssistBy).Rating_Handling) * 0.5))
            If mInGame(mWorking.Possession, mWorking.PotentialAssistBy).Position > mWorking.PotentialAssistBy + 2 Then
                intDefScore = CInt(Int(intDefScore * 1.5))  '50% chance
            End If
        Else
            intDefScore = CInt(Int((100 - mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Handling) * 0.4))
        End If

        ' Defense sets 6 and up add 2 to the threshold.
        If mPossession.DefenseSet >= 6 Then
            intDefScore = intDefScore + 2
        End If

        ' A clearly stronger offense lowers the threshold by 10%, and one below 0.55 of the
        ' defense raises it by 5%.
        If (mTeam(mWorking.Possession).TeamOffense / mTeam(mWorking.Defenders).TeamOffense) >= 1.25 Then
            intDefScore = CInt(Int(intDefScore * 0.9))
        ElseIf (mTeam(mWorking.Possession).TeamOffense / mTeam(mWorking.Defenders).TeamOffense) < 0.55 Then
            intDefScore = CInt(Int(intDefScore * 1.05))
        End If

        ' Despite the name, this is a fatigue term: a point per 10 missing energy of the holder.
        Dim intLuckMod As Integer = CInt(Int((100 - mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_CurrentEnergy) / 10))
        intDefScore = intDefScore + intLuckMod


        If intDefScore >= intRandom Then
            CheckForOffenseMistake = True
            mWorking.IsDeadball = True
            mWorking.IsInbounds = False
            mWorking.IsTimeout = False

            ResetShotClock(True)
            If mPossession.PlayerDecision = "Shot" Then
                DisplayPBP("BadShotDribble")
            ElseIf mPossession.PlayerDecision = "Pass" Then
                DisplayPBP("BadPass")
            Else
                ' Mistakes that are neither shots nor passes become a held ball 10% of the time
                ' and a bad dribble otherwise, and bHeldBall records which.
                If RandomRange(1, 100) <= 10 Then
                    bHeldBall = True
                    DisplayPBP("HeldBall")
                Else
                    bHeldBall = False
                    DisplayPBP("BadDribble")
                End If
            End If
            ' Every mistake sets intDefender to the holder's man defender and hides the ball in
            ' the web page through a script call.
            intDefender = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
            g_webUI.executeJavaScript("vbHideBall()")
        Else
            CheckForOffenseMistake = False
        End If

    End Function

End Class
