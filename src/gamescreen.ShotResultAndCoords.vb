' Resolves a single shot attempt and maps court spot numbers to screen pixel positions for the
' ball and the players. GetShotResult reads the shared mWorking state (ball spot, possession,
' defenders, scores, shot clock, momentum) and builds a shot rating from the shooter's ratings
' plus team, fatigue, passer, momentum, block, rebound-crash and foul adjustments. It compares
' that rating with a random roll, writes the outcome into mWorking and mPossession, and returns "3
' Points", "2 Points", "Miss", "Block" or "Block2". The three coordinate functions have no side
' effects: each picks a table by half, possession and, for players, team, and returns 0 for any
' spot outside 1 to 16. The tables come in mirrored pairs, so one side of the court is the
' reflection of the other.
Partial Public Class gamescreen
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    ''' <summary>
    ''' A make happens when a random index, drawn over a range that depends on the spot, is at or
    ''' below the adjusted shot rating, so each rating point shifts the make chance by roughly one
    ''' step of the roll. mWorking must already describe the shot: BallPosition, PlayerWithBall,
    ''' Possession, Defenders and both defense location arrays. On a make it resets the shot clock.
    ''' It always sets BasketScored and IsInbounds, and may set FoulOnPlay; on a foul it also fills
    ''' mPossession and the ShootingPlayer and ShootingTeam fields.
    ''' </summary>
    Public Function GetShotResult() As String
        ' Captures the shot clock as it stands when the shot goes up, before ResetShotClock below
        ' can change it on a make.
        mWorking.SecondsOff = mWorking.ShotClock
        Dim strReturnVal As String
        Dim intShotRating As Integer
        Dim intDRating As Integer
        Dim intDShotIndex As Integer
        Dim intD2Rating As Integer
        Dim intD2ShotIndex As Integer
        ' intDunkAddon and intD2ShotIndex first hold the primary and help defenders' block chances
        ' in percent; after the block roll each becomes either 0 or the 1000 sentinel.
        Dim intDunkAddon As Integer
        Dim intEnergyDrop As Integer
        intShotRating = 0
        intDShotIndex = 0

        ' The roll's upper bound shrinks as the spot gets closer, so the same rating makes more
        ' often: a rating of 60 beats a roll drawn up to 105 less often than one drawn up to 80.
        ' Spots 1 to 5 are also the three-point spots in the scoring step below.
        If mWorking.BallPosition <= 5 Then
            intDShotIndex = ModGlobals.RandomRange(1, 105)
        ElseIf mWorking.BallPosition <= 9 Then
            intDShotIndex = ModGlobals.RandomRange(1, 90)
        Else
            intDShotIndex = ModGlobals.RandomRange(1, 80)
        End If

        ' A putback uses only the dunk spot rating or an inside/dunk blend and skips every team,
        ' fatigue, passer and momentum adjustment in the Else branch. The block, rebound-crash and
        ' foul steps below still apply. Example: FGI 50 and FGD 80 give Int(10 + 64) = 74.
        If bPutback = True Then
            If mWorking.BallPosition = 16 Then
                intShotRating = mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_FGD
            Else
                intShotRating = Int((mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_FGI * 0.2) + (mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_FGD * 0.8))
            End If
        Else

            ' Base rating by spot: 1 to 5 three-point, 6 to 11 and 14 jumper, 12 and 13 inside, 15
            ' a 40/60 inside/dunk blend, 16 dunk. A spot above 16 matches no branch and leaves the
            ' rating at its starting 0.
            If mWorking.BallPosition <= 5 Then
                intShotRating = mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_3PT
            ElseIf mWorking.BallPosition < 12 Or mWorking.BallPosition = 14 Then
                intShotRating = mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_FGJ
            ElseIf mWorking.BallPosition < 15 Then
                intShotRating = mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_FGI
            ElseIf mWorking.BallPosition = 15 Then
                ' Example: FGI 60 and FGD 80 give Int(24 + 48) = 72.
                intShotRating = Int((mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_FGI * 0.4) + (mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_FGD * 0.6))
            ElseIf mWorking.BallPosition = 16 Then
                intShotRating = mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_FGD
            End If

            ' Five mutually exclusive cases scale the rating by the defending team's TeamDefense,
            ' and in each a lower TeamDefense never gives a smaller multiplier. The two lead cases
            ' apply when the defending side leads by 20 or more: team 0 is compared using
            ' ScoreHome minus ScoreAway, team 1 the reverse. These two cases only keep or raise
            ' the rating. Int truncates after each multiply, e.g. 61 at TeamDefense 42 gives
            ' Int(67.1) = 67.
            If mWorking.Defenders = 0 And (mWorking.ScoreHome - mWorking.ScoreAway) >= 20 Then
                'team by 20 points, home defenders
                If mTeam(mWorking.Defenders).TeamDefense >= 50 Then
                    intShotRating = Int(intShotRating * 1)
                ElseIf mTeam(mWorking.Defenders).TeamDefense >= 45 Then
                    intShotRating = Int(intShotRating * 1.05)
                ElseIf mTeam(mWorking.Defenders).TeamDefense >= 40 Then
                    intShotRating = Int(intShotRating * 1.1)
                ElseIf mTeam(mWorking.Defenders).TeamDefense >= 30 Then
                    intShotRating = Int(intShotRating * 1.15)
                Else
                    intShotRating = Int(intShotRating * 1.2)
                End If
            ElseIf mWorking.Defenders = 1 And (mWorking.ScoreAway - mWorking.ScoreHome) >= 20 Then
                'team by 20 points, away defenders
                If mTeam(mWorking.Defenders).TeamDefense >= 50 Then
                    intShotRating = Int(intShotRating * 1)
                ElseIf mTeam(mWorking.Defenders).TeamDefense >= 45 Then
                    intShotRating = Int(intShotRating * 1.05)
                ElseIf mTeam(mWorking.Defenders).TeamDefense >= 40 Then
                    intShotRating = Int(intShotRating * 1.1)
                ElseIf mTeam(mWorking.Defenders).TeamDefense >= 30 Then
                    intShotRating = Int(intShotRating * 1.15)
                Else
                    intShotRating = Int(intShotRating * 1.2)
                End If
            ElseIf mTeam(mWorking.Possession).TeamOffense / mTeam(mWorking.Defenders).TeamOffense >= 1.25 Then
                'offensive team much better than defensive team
                If mTeam(mWorking.Defenders).TeamDefense >= 50 Then
                    ' Reached when the offense's TeamOffense is at least 1.25 times the defenders'
                    ' TeamOffense and neither lead case applied; multipliers run from 0.95 to
                    ' 1.05. Example: 64 / 50 = 1.28 qualifies.
                    intShotRating = Int(intShotRating * 0.95)
                ElseIf mTeam(mWorking.Defenders).TeamDefense >= 45 Then
                    intShotRating = Int(intShotRating * 0.97)
                ElseIf mTeam(mWorking.Defenders).TeamDefense >= 40 Then
                    intShotRating = Int(intShotRating * 0.99)
                ElseIf mTeam(mWorking.Defenders).TeamDefense >= 30 Then
                    intShotRating = Int(intShotRating * 1)
                ElseIf mTeam(mWorking.Defenders).TeamDefense >= 25 Then
                    intShotRating = Int(intShotRating * 1.01)
                ElseIf mTeam(mWorking.Defenders).TeamDefense >= 20 Then
                    intShotRating = Int(intShotRating * 1.03)
                Else
                    intShotRating = Int(intShotRating * 1.05)
                End If
            ElseIf mTeam(mWorking.Possession).TeamOffense / mTeam(mWorking.Defenders).TeamOffense < 0.55 Then
                'defensive team much better than offensive team
                If mTeam(mWorking.Defenders).TeamDefense >= 50 Then
                    ' Reached when the TeamOffense ratio is below 0.55. This table never raises
                    ' the rating, running from 0.85 at TeamDefense 50 up to 1 below 30. Example: a
                    ' rating of 70 at TeamDefense 46 becomes Int(63) = 63.
                    intShotRating = Int(intShotRating * 0.85)
                ElseIf mTeam(mWorking.Defenders).TeamDefense >= 45 Then
                    intShotRating = Int(intShotRating * 0.9)
                ElseIf mTeam(mWorking.Defenders).TeamDefense >= 40 Then
                    intShotRating = Int(intShotRating * 0.93)
                ElseIf mTeam(mWorking.Defenders).TeamDefense >= 35 Then
                    intShotRating = Int(intShotRating * 0.95)
                ElseIf mTeam(mWorking.Defenders).TeamDefense >= 30 Then
                    intShotRating = Int(intShotRating * 0.97)
                Else
                    intShotRating = Int(intShotRating * 1)
                End If
            Else
                'standard team
                If mTeam(mWorking.Defenders).TeamDefense >= 50 Then
                    ' Ratios from 0.55 up to but not including 1.25 land here. For example, a
                    ' rating of 60 against TeamDefense 47 becomes Int(57) = 57, and against
                    ' TeamDefense 18 becomes Int(66) = 66.
                    intShotRating = Int(intShotRating * 0.92)
                ElseIf mTeam(mWorking.Defenders).TeamDefense >= 45 Then
                    intShotRating = Int(intShotRating * 0.95)
                ElseIf mTeam(mWorking.Defenders).TeamDefense >= 40 Then
                    intShotRating = Int(intShotRating * 0.98)
                ElseIf mTeam(mWorking.Defenders).TeamDefense >= 30 Then
                    intShotRating = Int(intShotRating * 1)
                ElseIf mTeam(mWorking.Defenders).TeamDefense >= 25 Then
                    intShotRating = Int(intShotRating * 1.02)
                ElseIf mTeam(mWorking.Defenders).TeamDefense >= 20 Then
                    intShotRating = Int(intShotRating * 1.05)
                Else
                    intShotRating = Int(intShotRating * 1.1)
                End If
            End If

            ' Fatigue costs one point per full 10 energy below 90: energy 68 gives Int(2.2) = 2.
            ' Int rounds toward negative infinity, so energy above 90 turns this into a small
            ' bonus. For example, energy 95 gives Int(-0.5) = -1, and the rating rises by 1.
            intEnergyDrop = Int((90 - mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_CurrentEnergy) / 10)
            intShotRating = intShotRating - intEnergyDrop
            ' A passer index of 0 means no potential assist. Otherwise the passer's
            ' Rating_Passing, read from mPlayers rather than mInGame, adds 1 at 90 or more and
            ' removes 1 at 45 or less.
            If mWorking.PotentialAssistBy <> 0 Then
                If mPlayers(mWorking.Possession, mWorking.PotentialAssistBy).Rating_Passing >= 90 Then
                    intShotRating = intShotRating + 1
                ElseIf mPlayers(mWorking.Possession, mWorking.PotentialAssistBy).Rating_Passing <= 45 Then
                    intShotRating = intShotRating - 1
                End If
            End If

            ' Positive Momentum favours team 0 and negative favours team 1. Only the team with the
            ' ball gains, at one point per full 5 momentum, and no team loses points for the other
            ' side's momentum. Example: Momentum -12 with team 1 shooting adds Int(12 / 5) = 2.
            If mWorking.Possession = 0 And mWorking.Momentum > 0 Then
                intShotRating = intShotRating + Int(mWorking.Momentum / 5)
            ElseIf mWorking.Possession = 1 And mWorking.Momentum < 0 Then
                intShotRating = intShotRating + Int(mWorking.Momentum * -1 / 5)
            End If
        End If

        ' intDefender is not declared in this method, so the index stored here outlives the call,
        ' and it also gates the foul check further down. A value of 0 means no defender at the
        ' ball's spot, which zeroes both the block-strength penalty and the block chance.
        intDefender = mWorking.DefenseLocation(mWorking.BallPosition)
        If intDefender = 0 Then
            intDRating = 0
            intDunkAddon = 0

        Else
            ' Only Rating_Block above 80 produces a direct rating penalty, one point per full 6
            ' above 80: block 95 gives Int(2.5) = 2.
            If mInGame(mWorking.Defenders, intDefender).Rating_Block > 80 Then
                intDRating = Int((mInGame(mWorking.Defenders, intDefender).Rating_Block - 80) / 6)
            Else
                intDRating = 0
            End If

            ' This is the primary defender's block chance in percent, rolled against later. Block
            ' 70 gives Int(56) = 56, block 45 gives Int(37.125) = 37, and block 20 gives 13. The
            ' 26 to 39 band uses the highest factor, so block 39 gives Int(33.15) = 33.
            If mInGame(mWorking.Defenders, intDefender).Rating_Block >= 50 Then
                intDunkAddon = Int(mInGame(mWorking.Defenders, intDefender).Rating_Block * 0.8)
            ElseIf mInGame(mWorking.Defenders, intDefender).Rating_Block >= 40 Then
                intDunkAddon = Int(mInGame(mWorking.Defenders, intDefender).Rating_Block * 0.825)
            ElseIf mInGame(mWorking.Defenders, intDefender).Rating_Block <= 25 Then
                intDunkAddon = Int(mInGame(mWorking.Defenders, intDefender).Rating_Block * 0.65)
            Else
                intDunkAddon = Int(mInGame(mWorking.Defenders, intDefender).Rating_Block * 0.85)
            End If
            ' Scales the chance by spot: halved on spot 16 for a shooter with a dunk preference;
            ' raised 10% on spots 8 to 11; raised 20% on spots 12 and above, including spot 16
            ' when the shooter has no dunk preference; cut to 30% on spots 7 and below. Continuing
            ' block 70, the 56 becomes Int(67.2) = 67 on spot 13.
            If mWorking.BallPosition = 16 And mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDunk > 0 Then
                intDunkAddon = Int(intDunkAddon * 0.5)
            ElseIf mWorking.BallPosition > 7 And mWorking.BallPosition < 12 Then
                intDunkAddon = Int(intDunkAddon * 1.1)
            ElseIf mWorking.BallPosition >= 12 Then
                intDunkAddon = Int(intDunkAddon * 1.2)
            Else
                intDunkAddon = Int(intDunkAddon * 0.3)
            End If
            ' Applied after the spot scaling, so a defender with Position 2 or less keeps three
            ' quarters of the scaled chance: 67 becomes Int(50.25) = 50.
            If mInGame(mWorking.Defenders, intDefender).Position <= 2 Then
                intDunkAddon = Int(intDunkAddon * 0.75)
            End If
        End If
        'Check to see if there is anyone helping defend
        intDefender2 = mWorking.DefenseLocation2(mWorking.BallPosition)
        ' The help defender, also kept outside this method, follows the same pattern with a few
        ' differences. It uses 0.75 instead of 0.8 and 0.8 instead of 0.825, boosts spots 12 and
        ' above by 1.4, and gets no Position-based reduction.
        If intDefender2 = 0 Then
            intD2Rating = 0
            intD2ShotIndex = 0
        Else
            If mInGame(mWorking.Defenders, intDefender2).Rating_Block > 80 Then
                intD2Rating = Int((mInGame(mWorking.Defenders, intDefender2).Rating_Block - 80) / 6)
            Else
                intD2Rating = 0
            End If

            ' Example: help block 70 gives Int(52.5) = 52, which becomes Int(72.8) = 72 on spot
            ' 12.
            If mInGame(mWorking.Defenders, intDefender2).Rating_Block >= 50 Then
                intD2ShotIndex = Int(mInGame(mWorking.Defenders, intDefender2).Rating_Block * 0.75)
            ElseIf mInGame(mWorking.Defenders, intDefender2).Rating_Block >= 40 Then
                intD2ShotIndex = Int(mInGame(mWorking.Defenders, intDefender2).Rating_Block * 0.8)
            ElseIf mInGame(mWorking.Defenders, intDefender2).Rating_Block <= 25 Then
                intD2ShotIndex = Int(mInGame(mWorking.Defenders, intDefender2).Rating_Block * 0.65)
            Else
                intD2ShotIndex = Int(mInGame(mWorking.Defenders, intDefender2).Rating_Block * 0.85)
            End If
            If mWorking.BallPosition = 16 And mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDunk > 0 Then
                intD2ShotIndex = Int(intD2ShotIndex * 0.5)
            ElseIf mWorking.BallPosition > 7 And mWorking.BallPosition < 12 Then
                intD2ShotIndex = Int(intD2ShotIndex * 1.1)
            ElseIf mWorking.BallPosition >= 12 Then
                intD2ShotIndex = Int(intD2ShotIndex * 1.4)
            Else
                intD2ShotIndex = Int(intD2ShotIndex * 0.3)
            End If
        End If

        Dim blnBlocked As Boolean = False
        ' At most one block can happen: the primary defender rolls first, and the helper rolls
        ' only if that fails. The successful defender's value becomes 1000, which after the
        ' subtraction below drives the rating far below any roll; the other value is cleared to 0.
        ' With no defender the chance is 0, so a roll starting at 1 cannot block.
        If ModGlobals.RandomRange(1, 100) <= intDunkAddon Then
            intDunkAddon = 1000
            intD2ShotIndex = 0
            blnBlocked = True
        Else
            intDunkAddon = 0
            If ModGlobals.RandomRange(1, 100) <= intD2ShotIndex Then
                intD2ShotIndex = 1000
                blnBlocked = True
            Else
                intD2ShotIndex = 0
            End If
        End If
        ' Without a block both added values are 0, so on spots 12, 13 and 15 and above only the
        ' Rating_Block penalties from earlier remain. On every other spot, spot 14 included,
        ' defenders cost the shooter nothing beyond the block roll.
        If blnBlocked = False Then
            If mWorking.BallPosition >= 12 And mWorking.BallPosition <> 14 Then
                intDRating = intDRating + intDunkAddon
                intD2Rating = intD2Rating + intD2ShotIndex

                If intDRating < 0 Then intDRating = 0
                If intD2Rating < 0 Then intD2Rating = 0
            Else
                intDRating = 0
                intD2Rating = 0
            End If
        Else
            ' On a block one of these is 1000 and the other 0; the Block and Block2 labelling
            ' below tests them with >= 1000.
            intDRating = intDunkAddon
            intD2Rating = intD2ShotIndex
        End If

        ' Example: a rating of 70 with a primary penalty of 2 and no help penalty leaves 68, while
        ' a block leaves about -930.
        intShotRating = intShotRating - intDRating - intD2Rating

        'Check for offensive rebound here
        If mWorking.ShotClock > 15 Then
            ' Applies only while more than 15 seconds remain on the shot clock. Each coach setting
            ' above 6 moves the rating by its excess. For example, with team 0 shooting, team 0's
            ' CrashDefReb of 9 subtracts 3 and team 1's CrashOffReb of 8 adds 2.
            If mWorking.Possession = 0 Then
                If mCoach(0).CrashDefReb > 6 Then intShotRating = intShotRating - (mCoach(0).CrashDefReb - 6)
                If mCoach(1).CrashOffReb > 6 Then intShotRating = intShotRating + (mCoach(1).CrashOffReb - 6)
            Else
                If mCoach(1).CrashDefReb > 6 Then intShotRating = intShotRating - (mCoach(1).CrashDefReb - 6)
                If mCoach(0).CrashOffReb > 6 Then intShotRating = intShotRating + (mCoach(0).CrashOffReb - 6)
            End If
        End If

        'Check foul
        If intDefender > 0 Then
            ' FoulOnPlay is written only when a primary defender exists; with none, the steps
            ' below read whatever value mWorking already holds.
            mWorking.FoulOnPlay = CheckForFoul(False)

            ' A fouled shot keeps a reduced chance of falling: a rating of 60 becomes Int(27) = 27
            ' on spots above 7 and Int(9) = 9 on spots 7 and below. A blocked shot's negative
            ' rating stays negative.
            If mWorking.FoulOnPlay = True Then
                If mWorking.BallPosition > 7 Then
                    intShotRating = Int(intShotRating * 0.45)
                Else
                    intShotRating = Int(intShotRating * 0.15)
                End If

            End If
        End If

        ' Spots 1 to 5 score three and every other spot two. A make calls ResetShotClock(True) and
        ' sets IsInbounds False, while a miss sets IsInbounds True. Example: on spot 4 with a
        ' rating of 68, a roll of 50 gives "3 Points" and a roll of 90 gives "Miss".
        If mWorking.BallPosition <= 5 Then
            If intDShotIndex <= intShotRating Then
                ResetShotClock(True)
                strReturnVal = "3 Points"
                mWorking.BasketScored = True
                mWorking.IsInbounds = False
            Else
                strReturnVal = "Miss"
                mWorking.BasketScored = False
                mWorking.IsInbounds = True
            End If
        Else
            If intDShotIndex <= intShotRating Then
                ResetShotClock(True)
                strReturnVal = "2 Points"
                mWorking.BasketScored = True
                mWorking.IsInbounds = False
            Else
                strReturnVal = "Miss"
                mWorking.BasketScored = False
                mWorking.IsInbounds = True
            End If
        End If

        ' A fouled miss stays "Miss" even if a block roll succeeded, because this relabelling is
        ' skipped when FoulOnPlay is set.
        If strReturnVal = "Miss" And mWorking.FoulOnPlay = False Then
            If blnBlocked = True And intDRating >= 1000 Then
                strReturnVal = "Block"
            ElseIf blnBlocked = True And intD2Rating >= 1000 Then
                strReturnVal = "Block2"
            Else
                strReturnVal = "Miss"
            End If
        End If

        ' Free throws: 3 for a missed three-point attempt, 2 for a missed two, and 1 for any made
        ' shot.
        If mWorking.FoulOnPlay = True Then
            mPossession.IsShootingFoul = True
            If mWorking.BallPosition <= 5 And (strReturnVal = "Miss" Or strReturnVal = "Block" Or strReturnVal = "Block2") Then
                mPossession.FoulShotsLeft = 3
                DisplayPBP("Foul")
            ElseIf mWorking.BallPosition > 5 And (strReturnVal = "Miss" Or strReturnVal = "Block" Or strReturnVal = "Block2") Then
                mPossession.FoulShotsLeft = 2
                DisplayPBP("Foul")
            Else
                mPossession.FoulShotsLeft = 1
                DisplayPBP("And1") 'Foul on shot where a FG is made. Bonus free throw every time.
            End If
            ' These are not declared in this method, so they hold the free-throw shooter and team
            ' after this call returns.
            ShootingPlayer = mWorking.PlayerWithBall
            ShootingTeam = mWorking.Possession
        End If

        ' Callers must match the returned strings exactly, including case and the space in "2
        ' Points" and "3 Points".
        Return strReturnVal
    End Function

    ''' <summary>
    ''' Returns the ball's horizontal pixel position for a spot. The function has no As clause, so
    ''' the result is typed Object. The ByRef parameters are only read. Any Half other than 2 uses
    ''' the first-half tables, and any spot outside 1 to 16 returns 0.
    ''' </summary>
    Public Function GetLeftBallCord(ByRef Half As Integer, ByRef spot As Integer, ByRef Possession As Integer)
        Dim intLeft = 0
        ' The two tables mirror each other: for every spot their left values sum to 1031, e.g. 632
        ' and 399 for spot 1. Half 2 with possession 0 reuses the first-half possession-1 values,
        ' and half 2 with possession 1 reuses the first-half possession-0 values.
        If Half = 2 Then 'It's the second half, so teams swap court sides
            If Possession = 0 Then 'ball is on top of that court
                If spot = 1 Then
                    intLeft = 632
                ElseIf spot = 2 Then
                    intLeft = 674
                ElseIf spot = 3 Then
                    intLeft = 671
                ElseIf spot = 4 Then
                    intLeft = 862
                ElseIf spot = 5 Then
                    intLeft = 846
                ElseIf spot = 6 Then
                    intLeft = 788
                ElseIf spot = 7 Then
                    intLeft = 778
                ElseIf spot = 8 Then
                    intLeft = 900
                ElseIf spot = 9 Then
                    intLeft = 894
                ElseIf spot = 10 Then
                    intLeft = 752
                ElseIf spot = 11 Then
                    intLeft = 756
                ElseIf spot = 12 Then
                    intLeft = 866
                ElseIf spot = 13 Then
                    intLeft = 862
                ElseIf spot = 14 Then
                    intLeft = 738
                ElseIf spot = 15 Then
                    intLeft = 815
                ElseIf spot = 16 Then
                    intLeft = 886
                End If
            Else 'ball is on the bottom of that court
                If spot = 1 Then
                    intLeft = 399 'SG Corner
                ElseIf spot = 2 Then
                    intLeft = 357 'Side
                ElseIf spot = 3 Then
                    intLeft = 360 'SF Corner
                ElseIf spot = 4 Then
                    intLeft = 169 '3PT bottom
                ElseIf spot = 5 Then
                    intLeft = 185 '3PT SG
                ElseIf spot = 6 Then
                    intLeft = 243 'J SG
                ElseIf spot = 7 Then
                    intLeft = 253 'J
                ElseIf spot = 8 Then
                    intLeft = 131 'Dunk
                ElseIf spot = 9 Then
                    intLeft = 137 'Close SG
                ElseIf spot = 10 Then
                    intLeft = 279 'J SF
                ElseIf spot = 11 Then
                    intLeft = 275 'Close SF
                ElseIf spot = 12 Then
                    intLeft = 165 '3PT Top
                ElseIf spot = 13 Then
                    intLeft = 169 '3PT SF
                ElseIf spot = 14 Then
                    intLeft = 293 'J
                ElseIf spot = 15 Then
                    intLeft = 216 'J
                ElseIf spot = 16 Then
                    intLeft = 145 'D
                End If
            End If
        Else 'It's the first half, so teams stay on their side of the court
            ' Same values as the second-half possession-1 branch above.
            If Possession = 0 Then 'ball is on the bottom of that court
                If spot = 1 Then
                    intLeft = 399 'SG Corner
                ElseIf spot = 2 Then
                    intLeft = 357 'SIDE
                ElseIf spot = 3 Then
                    intLeft = 360 'SF Corner
                ElseIf spot = 4 Then
                    intLeft = 169 '3PT bottom
                ElseIf spot = 5 Then
                    intLeft = 185 '3PT SG
                ElseIf spot = 6 Then
                    intLeft = 243 'J SG
                ElseIf spot = 7 Then
                    intLeft = 253 'J
                ElseIf spot = 8 Then
                    intLeft = 131 'D
                ElseIf spot = 9 Then
                    intLeft = 137 'CLOSE SG
                ElseIf spot = 10 Then
                    intLeft = 279 'J SF
                ElseIf spot = 11 Then
                    intLeft = 275 'CLOSE SF
                ElseIf spot = 12 Then
                    intLeft = 165 '3PT TOP
                ElseIf spot = 13 Then
                    intLeft = 169 '3PT SF
                ElseIf spot = 14 Then
                    intLeft = 293 'J
                ElseIf spot = 15 Then
                    intLeft = 216 'J
                ElseIf spot = 16 Then
                    intLeft = 145 'D
                End If
            Else 'ball is on the top of that court
                ' Same values as the second-half possession-0 branch above.
                If spot = 1 Then
                    intLeft = 632
                ElseIf spot = 2 Then
                    intLeft = 674
                ElseIf spot = 3 Then
                    intLeft = 671
                ElseIf spot = 4 Then
                    intLeft = 862
                ElseIf spot = 5 Then
                    intLeft = 846
                ElseIf spot = 6 Then
                    intLeft = 788
                ElseIf spot = 7 Then
                    intLeft = 778
                ElseIf spot = 8 Then
                    intLeft = 900
                ElseIf spot = 9 Then
                    intLeft = 894
                ElseIf spot = 10 Then
                    intLeft = 752
                ElseIf spot = 11 Then
                    intLeft = 756
                ElseIf spot = 12 Then
                    intLeft = 866
                ElseIf spot = 13 Then
                    intLeft = 862
                ElseIf spot = 14 Then
                    intLeft = 738
                ElseIf spot = 15 Then
                    intLeft = 815
                ElseIf spot = 16 Then
                    intLeft = 886
                End If
            End If
        End If
        Return intLeft
    End Function
    ''' <summary>
    ''' Vertical counterpart of GetLeftBallCord, with the same Half = 2 test and the same swap of
    ''' tables between halves. It is also typed Object and returns 0 for a spot outside 1 to 16.
    ''' </summary>
    Public Function GetTopBallCord(ByRef Half As Integer, ByRef spot As Integer, ByRef Possession As Integer)
        Dim intTop = 0
        ' For every spot the paired top values sum to 620 (spot 2: 484 and 136). Together with
        ' left values that sum to 1031, this makes a possession's second-half ball position its
        ' first-half position rotated half a turn about the court centre. Spots 1 and 15 sit off
        ' the 310 centre line by opposite amounts.
        If Half = 2 Then 'It's the second half, so teams swap court sides
            If Possession = 0 Then
                If spot = 1 Then
                    intTop = 300
                ElseIf spot = 2 Then
                    intTop = 484
                ElseIf spot = 3 Then
                    intTop = 136
                ElseIf spot = 4 Then
                    intTop = 544
                ElseIf spot = 5 Then
                    intTop = 70
                ElseIf spot = 6 Then
                    intTop = 460
                ElseIf spot = 7 Then
                    intTop = 148
                ElseIf spot = 8 Then
                    intTop = 462
                ElseIf spot = 9 Then
                    intTop = 142
                ElseIf spot = 10 Then
                    intTop = 380
                ElseIf spot = 11 Then
                    intTop = 224
                ElseIf spot = 12 Then
                    intTop = 398
                ElseIf spot = 13 Then
                    intTop = 208
                ElseIf spot = 14 Then
                    intTop = 310
                ElseIf spot = 15 Then
                    intTop = 308
                ElseIf spot = 16 Then
                    intTop = 310
                End If
            Else
                If spot = 1 Then
                    intTop = 320
                ElseIf spot = 2 Then
                    intTop = 136
                ElseIf spot = 3 Then
                    intTop = 484
                ElseIf spot = 4 Then
                    intTop = 76
                ElseIf spot = 5 Then
                    intTop = 550
                ElseIf spot = 6 Then
                    intTop = 160
                ElseIf spot = 7 Then
                    intTop = 472
                ElseIf spot = 8 Then
                    intTop = 158
                ElseIf spot = 9 Then
                    intTop = 478
                ElseIf spot = 10 Then
                    intTop = 240
                ElseIf spot = 11 Then
                    intTop = 396
                ElseIf spot = 12 Then
                    intTop = 222
                ElseIf spot = 13 Then
                    intTop = 412
                ElseIf spot = 14 Then
                    intTop = 310
                ElseIf spot = 15 Then
                    intTop = 312
                ElseIf spot = 16 Then
                    intTop = 310
                End If
            End If
        Else 'It's the first half, so teams stay on their side of the court
            ' Same values as the second-half possession-1 branch above.
            If Possession = 0 Then
                If spot = 1 Then
                    intTop = 320
                ElseIf spot = 2 Then
                    intTop = 136
                ElseIf spot = 3 Then
                    intTop = 484
                ElseIf spot = 4 Then
                    intTop = 76
                ElseIf spot = 5 Then
                    intTop = 550
                ElseIf spot = 6 Then
                    intTop = 160
                ElseIf spot = 7 Then
                    intTop = 472
                ElseIf spot = 8 Then
                    intTop = 158
                ElseIf spot = 9 Then
                    intTop = 478
                ElseIf spot = 10 Then
                    intTop = 240
                ElseIf spot = 11 Then
                    intTop = 396
                ElseIf spot = 12 Then
                    intTop = 222
                ElseIf spot = 13 Then
                    intTop = 412
                ElseIf spot = 14 Then
                    intTop = 310
                ElseIf spot = 15 Then
                    intTop = 312
                ElseIf spot = 16 Then
                    intTop = 310
                End If
            Else
                ' Same values as the second-half possession-0 branch above.
                If spot = 1 Then
                    intTop = 300
                ElseIf spot = 2 Then
                    intTop = 484
                ElseIf spot = 3 Then
                    intTop = 136
                ElseIf spot = 4 Then
                    intTop = 544
                ElseIf spot = 5 Then
                    intTop = 70
                ElseIf spot = 6 Then
                    intTop = 460
                ElseIf spot = 7 Then
                    intTop = 148
                ElseIf spot = 8 Then
                    intTop = 462
                ElseIf spot = 9 Then
                    intTop = 142
                ElseIf spot = 10 Then
                    intTop = 380
                ElseIf spot = 11 Then
                    intTop = 224
                ElseIf spot = 12 Then
                    intTop = 398
                ElseIf spot = 13 Then
                    intTop = 208
                ElseIf spot = 14 Then
                    intTop = 310
                ElseIf spot = 15 Then
                    intTop = 308
                ElseIf spot = 16 Then
                    intTop = 310
                End If
            End If
        End If
        Return intTop
    End Function

    ''' <summary>
    ''' Returns a player's horizontal pixel position for a spot, given the player's Team and which
    ''' team has the ball. It is typed Object. The test here is Half = 1, so every other Half value
    ''' uses the second-half layout. Team and Possession are compared only with 0 and 1, so any
    ''' other value falls into an Else branch.
    ''' </summary>
    Public Function GetLeftCord(ByRef Half As Integer, ByRef spot As Integer, ByRef Team As Integer, ByRef Possession As Integer)
        Dim intLeft = 0
        ' In the first half both teams line up on the side of the team with the ball. Possession 0
        ' puts team 0 in the 630 to 898 table and team 1 in the 660 to 910 table. Possession 1
        ' puts team 0 at 89 to 339 and team 1 at 101 to 369. The tables mirror in pairs whose left
        ' values sum to 999: the two with-ball tables (630 with 369 at spot 1) and the two
        ' without-ball tables (339 with 660).
        If Half = 1 Then
            If Team = 0 Then
                If Possession = 0 Then
                    If spot = 1 Then
                        intLeft = 630
                    ElseIf spot = 2 Then
                        intLeft = 672
                    ElseIf spot = 3 Then
                        intLeft = 669
                    ElseIf spot = 4 Then
                        intLeft = 860
                    ElseIf spot = 5 Then
                        intLeft = 844
                    ElseIf spot = 6 Then
                        intLeft = 786
                    ElseIf spot = 7 Then
                        intLeft = 776
                    ElseIf spot = 8 Then
                        intLeft = 898
                    ElseIf spot = 9 Then
                        intLeft = 892
                    ElseIf spot = 10 Then
                        intLeft = 750
                    ElseIf spot = 11 Then
                        intLeft = 754
                    ElseIf spot = 12 Then
                        intLeft = 864
                    ElseIf spot = 13 Then
                        intLeft = 860
                    ElseIf spot = 14 Then
                        intLeft = 736
                    ElseIf spot = 15 Then
                        intLeft = 813
                    ElseIf spot = 16 Then
                        intLeft = 884
                    End If
                Else
                    If spot = 1 Then
                        intLeft = 339 'SG Corner
                    ElseIf spot = 2 Then
                        intLeft = 293 'SIDE
                    ElseIf spot = 3 Then
                        intLeft = 301 'SF Corner
                    ElseIf spot = 4 Then
                        intLeft = 133 '3PT bottom
                    ElseIf spot = 5 Then
                        intLeft = 163 '3PT SG
                    ElseIf spot = 6 Then
                        intLeft = 183 'J SG
                    ElseIf spot = 7 Then
                        intLeft = 197 'J
                    ElseIf spot = 8 Then
                        intLeft = 97 'D
                    ElseIf spot = 9 Then
                        intLeft = 107 'CLOSE SG
                    ElseIf spot = 10 Then
                        intLeft = 221 'J SF
                    ElseIf spot = 11 Then
                        intLeft = 217 'CLOSE SF
                    ElseIf spot = 12 Then
                        intLeft = 115 '3PT Top
                    ElseIf spot = 13 Then
                        intLeft = 115 '3PT SF
                    ElseIf spot = 14 Then
                        intLeft = 233 'J
                    ElseIf spot = 15 Then
                        intLeft = 157 'J
                    ElseIf spot = 16 Then
                        intLeft = 89 'D
                    End If
                End If
            Else
                ' Any Team other than 0 is treated as team 1 in the first half.
                If Possession = 1 Then
                    If spot = 1 Then
                        intLeft = 369 'SG Corner
                    ElseIf spot = 2 Then
                        intLeft = 327 'SIDE
                    ElseIf spot = 3 Then
                        intLeft = 330 'SF Corner
                    ElseIf spot = 4 Then
                        intLeft = 139 '3PT bottom
                    ElseIf spot = 5 Then
                        intLeft = 155 '3PT SG
                    ElseIf spot = 6 Then
                        intLeft = 213 'J SG
                    ElseIf spot = 7 Then
                        intLeft = 223 'J
                    ElseIf spot = 8 Then
                        intLeft = 101 'D
                    ElseIf spot = 9 Then
                        intLeft = 107 'CLOSE SG
                    ElseIf spot = 10 Then
                        intLeft = 249 'J SF
                    ElseIf spot = 11 Then
                        intLeft = 245 'CLOSE SF
                    ElseIf spot = 12 Then
                        intLeft = 135 '3PT Top
                    ElseIf spot = 13 Then
                        intLeft = 139 '3PT SF
                    ElseIf spot = 14 Then
                        intLeft = 263 'J
                    ElseIf spot = 15 Then
                        intLeft = 186 'J
                    ElseIf spot = 16 Then
                        intLeft = 115 'D
                    End If
                Else
                    ' Right-side positions for team 1 while team 0 has the ball; each equals 999
                    ' minus team 0's value at the same spot in the left-side table.
                    If spot = 1 Then
                        intLeft = 660 'SG Corner
                    ElseIf spot = 2 Then
                        intLeft = 706 'SIDE
                    ElseIf spot = 3 Then
                        intLeft = 698 'SF Corner
                    ElseIf spot = 4 Then
                        intLeft = 866 '3PT bottom
                    ElseIf spot = 5 Then
                        intLeft = 836 '3PT SG
                    ElseIf spot = 6 Then
                        intLeft = 816 'J SG
                    ElseIf spot = 7 Then
                        intLeft = 802 'J
                    ElseIf spot = 8 Then
                        intLeft = 902 'D
                    ElseIf spot = 9 Then
                        intLeft = 892 'CLOSE SG
                    ElseIf spot = 10 Then
                        intLeft = 778 'J SF
                    ElseIf spot = 11 Then
                        intLeft = 782 'CLOSE SF
                    ElseIf spot = 12 Then
                        intLeft = 884 '3PT Top
                    ElseIf spot = 13 Then
                        intLeft = 884 '3PT SF
                    ElseIf spot = 14 Then
                        intLeft = 766 'J
                    ElseIf spot = 15 Then
                        intLeft = 842 'J
                    ElseIf spot = 16 Then
                        intLeft = 910 'D
                    End If
                End If
            End If
        Else
            ' The second half swaps the sides. Team 1 with the ball now uses the 630 to 898 table
            ' that team 0 used in the first half, and team 0 defends with the 660 to 910 table.
            ' Possession 0 moves both teams to the left-side tables, so each team's side with the
            ' ball flips between halves.
            If Team = 1 Then
                If Possession = 1 Then
                    If spot = 1 Then
                        intLeft = 630
                    ElseIf spot = 2 Then
                        intLeft = 672
                    ElseIf spot = 3 Then
                        intLeft = 669
                    ElseIf spot = 4 Then
                        intLeft = 860
                    ElseIf spot = 5 Then
                        intLeft = 844
                    ElseIf spot = 6 Then
                        intLeft = 786
                    ElseIf spot = 7 Then
                        intLeft = 776
                    ElseIf spot = 8 Then
                        intLeft = 898
                    ElseIf spot = 9 Then
                        intLeft = 892
                    ElseIf spot = 10 Then
                        intLeft = 750
                    ElseIf spot = 11 Then
                        intLeft = 754
                    ElseIf spot = 12 Then
                        intLeft = 864
                    ElseIf spot = 13 Then
                        intLeft = 860
                    ElseIf spot = 14 Then
                        intLeft = 736
                    ElseIf spot = 15 Then
                        intLeft = 813
                    ElseIf spot = 16 Then
                        intLeft = 884
                    End If
                Else
                    If spot = 1 Then
                        intLeft = 339 'SG Corner
                    ElseIf spot = 2 Then
                        intLeft = 293 'SIDE
                    ElseIf spot = 3 Then
                        intLeft = 301 'SF Corner
                    ElseIf spot = 4 Then
                        intLeft = 133 '3PT bottom
                    ElseIf spot = 5 Then
                        intLeft = 163 '3PT SG
                    ElseIf spot = 6 Then
                        intLeft = 183 'J SG
                    ElseIf spot = 7 Then
                        intLeft = 197 'J
                    ElseIf spot = 8 Then
                        intLeft = 97 'D
                    ElseIf spot = 9 Then
                        intLeft = 107 'CLOSE SG
                    ElseIf spot = 10 Then
                        intLeft = 221 'J SF
                    ElseIf spot = 11 Then
                        intLeft = 217 'CLOSE SF
                    ElseIf spot = 12 Then
                        intLeft = 115 '3PT Top
                    ElseIf spot = 13 Then
                        intLeft = 115 '3PT SF
                    ElseIf spot = 14 Then
                        intLeft = 233 'J
                    ElseIf spot = 15 Then
                        intLeft = 157 'J
                    ElseIf spot = 16 Then
                        intLeft = 89 'D
                    End If
                End If
            Else
                ' Any Team other than 1 is treated as team 0 in the second half.
                If Possession = 0 Then
                    If spot = 1 Then
                        intLeft = 369 'SG Corner
                    ElseIf spot = 2 Then
                        intLeft = 327 'SIDE
                    ElseIf spot = 3 Then
                        intLeft = 330 'SF Corner
                    ElseIf spot = 4 Then
                        intLeft = 139 '3PT bottom
                    ElseIf spot = 5 Then
                        intLeft = 155 '3PT SG
                    ElseIf spot = 6 Then
                        intLeft = 213 'J SG
                    ElseIf spot = 7 Then
                        intLeft = 223 'J
                    ElseIf spot = 8 Then
                        intLeft = 101 'D
                    ElseIf spot = 9 Then
                        intLeft = 107 'CLOSE SG
                    ElseIf spot = 10 Then
                        intLeft = 249 'J SF
                    ElseIf spot = 11 Then
                        intLeft = 245 'CLOSE SF
                    ElseIf spot = 12 Then
                        intLeft = 135 '3PT Top
                    ElseIf spot = 13 Then
                        intLeft = 139 '3PT SF
                    ElseIf spot = 14 Then
                        intLeft = 263 'J
                    ElseIf spot = 15 Then
                        intLeft = 186 'J
                    ElseIf spot = 16 Then
                        intLeft = 115 'D
                    End If
                Else
                    If spot = 1 Then
                        intLeft = 660 'SG Corner
                    ElseIf spot = 2 Then
                        intLeft = 706 'SIDE
                    ElseIf spot = 3 Then
                        intLeft = 698 'SF Corner
                    ElseIf spot = 4 Then
                        intLeft = 866 '3PT bottom
                    ElseIf spot = 5 Then
                        intLeft = 836 '3PT SG
                    ElseIf spot = 6 Then
                        intLeft = 816 'J SG
                    ElseIf spot = 7 Then
                        intLeft = 802 'J
                    ElseIf spot = 8 Then
                        intLeft = 902 'D
                    ElseIf spot = 9 Then
                        intLeft = 892 'CLOSE SG
                    ElseIf spot = 10 Then
                        intLeft = 778 'J SF
                    ElseIf spot = 11 Then
                        intLeft = 782 'CLOSE SF
                    ElseIf spot = 12 Then
                        intLeft = 884 '3PT Top
                    ElseIf spot = 13 Then
                        intLeft = 884 '3PT SF
                    ElseIf spot = 14 Then
                        intLeft = 766 'J
                    ElseIf spot = 15 Then
                        intLeft = 842 'J
                    ElseIf spot = 16 Then
                        intLeft = 910 'D
                    End If
                End If
            End If
        End If
        ' Stays 0 when spot is outside 1 to 16.
        Return intLeft
    End Function


End Class
