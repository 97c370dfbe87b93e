' Decides, once per play step, whether the referee calls a defensive foul, an offensive foul or an
' injury, and applies the outcome to the shared game state. CheckForFoul and CheckForOffFoul each
' build an integer score from a random roll, then scale and shift it by player ratings, ball
' position, clock, team fouls, referee tendencies and team prestige, and compare it with a
' threshold. A called foul sets the dead-ball and new-possession flags on mWorking and
' mPossession, resets the shot clock, charges personal and team fouls, and reports through
' DisplayPBP. CheckForInjury is run from inside a called defensive foul on the fouled ball
' carrier.
Imports System.ComponentModel
Imports System.Windows.Forms.VisualStyles.VisualStyleElement

Partial Public Class CSimEngine

    ''' <summary>
    ''' Returns True when a defensive foul is called and leaves mWorking.FoulOnPlay matching the
    ''' result. A pass uses a small additive percent checked against a 1-100 roll; any other
    ''' decision uses a 1-102 roll scaled by several multipliers and checked against the ball
    ''' handler's Rating_DrawFoul.
    ''' </summary>
    Public Function CheckForFoul() As Boolean
        'DESCRIPTION
        'Checks for foul on a non-shooting play and handles if occurs

        Dim blnFoul As Boolean
        Dim intPercent As Integer
        Dim intTemp As Integer
        Dim i As Integer, u As Integer
        Dim intLocation As Integer

        ' Cleared first so that every exit path, including the no-defender ones, reports no foul
        ' unless one is called below.
        mWorking.FoulOnPlay = False

        If mPossession.PlayerDecision = "Pass" Then
            ' Pass fouls start from a base of 4 and are moved by small integer steps. For example,
            ' a defender with discipline 75 guarding slot 1 gives 4 - 1 - 2 = 1 before the clock
            ' and position steps.
            intPercent = 4
            intLocation = mWorking.DefenseLocation(mWorking.BallPosition)
            If mWorking.DefenseLocation(mWorking.BallPosition) = 0 Then intLocation = 0
            If intLocation > 0 Then
                If mInGame(mWorking.Defenders, intLocation).Rating_Discipline >= 90 Then
                    intPercent = intPercent - 3
                ElseIf mInGame(mWorking.Defenders, intLocation).Rating_Discipline >= 80 And mInGame(mWorking.Defenders, intLocation).Rating_Discipline < 90 Then
                    intPercent = intPercent - 2
                ElseIf mInGame(mWorking.Defenders, intLocation).Rating_Discipline >= 70 And mInGame(mWorking.Defenders, intLocation).Rating_Discipline < 80 Then
                    intPercent = intPercent - 1
                ElseIf mInGame(mWorking.Defenders, intLocation).Rating_Discipline >= 60 And mInGame(mWorking.Defenders, intLocation).Rating_Discipline < 70 Then
                    intPercent = intPercent - 0
                ElseIf mInGame(mWorking.Defenders, intLocation).Rating_Discipline >= 50 And mInGame(mWorking.Defenders, intLocation).Rating_Discipline < 60 Then
                    intPercent = intPercent + 1
                ElseIf mInGame(mWorking.Defenders, intLocation).Rating_Discipline >= 40 And mInGame(mWorking.Defenders, intLocation).Rating_Discipline < 50 Then
                    intPercent = intPercent + 2
                Else
                    intPercent = intPercent + 3
                End If
                If intLocation = 1 Then
                    intPercent = intPercent - 2
                End If
            Else
                ' No defender at the ball's spot means the pass branch cannot call a foul at all.
                intPercent = 0
            End If


            'Minutes and number of fouls matter
            If intLocation > 0 Then
                ' When the defense has IntFoul set, the percent is replaced outright rather than
                ' adjusted, so the discipline steps above are discarded; only the small
                ' corrections below still apply.
                If mTeam(mWorking.Defenders).IntFoul = 1 Then
                    'Prime intentional foul time?
                    If mWorking.Minutes = 0 And mWorking.Seconds <= 10 Then
                        ' Within the last ten seconds of a period with zero minutes left, the
                        ' percent is 100, so the roll at the end of the branch cannot miss.
                        intPercent = 100
                        'Ok, is it nearing the end of Q4 and defense is trailing a little?
                    ElseIf mWorking.Minutes = 0 And mWorking.Seconds <= 30 Then
                        'If PG has ball inbound all bets are off
                        If mWorking.PlayerWithBall = 1 Then
                            intPercent = RandomRange(50, 99)
                        Else
                            intPercent = RandomRange(90, 99)
                        End If
                    ElseIf mWorking.PlayerWithBall = 1 Then
                        'Still a good chance to intentionally foul here
                        intPercent = RandomRange(25, 99)
                        'Not prime time but still an option
                    Else
                        intPercent = RandomRange(75, 99)
                    End If
                End If

                ' Only disciplined defenders (65 or more) back off when in foul trouble: two fouls
                ' in the first half or four in later halves cost one point.
                If mInGame(mWorking.Defenders, intLocation).Rating_Discipline >= 65 Then
                    'Rule of thumb... concerned when a player has two fouls before halftime and 4 after
                    If mWorking.Half = 1 Then
                        If mInGameStats(mWorking.Defenders, intLocation).Fouls >= 2 Then
                            intPercent = intPercent - 1
                        End If
                    ElseIf mWorking.Half >= 2 Then
                        If mInGameStats(mWorking.Defenders, intLocation).Fouls >= 4 Then
                            intPercent = intPercent - 1
                        End If
                    End If
                End If

                'Extra 1 less if 1 foul before halftime
                If mInGameStats(mWorking.Defenders, intLocation).Fouls = 1 And mWorking.Half = 1 And mWorking.Minutes >= 15 Then
                    intPercent = intPercent - 1
                End If

                'Position matters as to whether a foul is called... closer to the basket tougher
                If mWorking.BallPosition <= 5 Then
                    ' Ball positions 5 and below lower the chance, positions 12 and above except
                    ' 14 raise it by two, and everything else raises it by one.
                    intPercent = intPercent - 1
                ElseIf mWorking.BallPosition >= 12 And mWorking.BallPosition <> 14 Then
                    intPercent = intPercent + 2
                Else
                    intPercent = intPercent + 1
                End If


                'If no way to get the ball back, then 0 chance of fouling
                If mWorking.Minutes = 0 And mWorking.Seconds < 5 Then
                    ' With under five seconds left, only a team that is deliberately fouling keeps
                    ' any chance; all others drop to zero.
                    If mTeam(mWorking.Defenders).IntFoul <> 1 Then
                        intPercent = 0
                    End If
                End If
                ' When the defending team's combined current and historical prestige exceeds the
                ' offense's by 50 or more, the percent is cut to 90 percent and truncated, e.g. 7
                ' becomes 6.
                If TeamList(mTeam(mWorking.Defenders).TeamID).CurrentPrestige + TeamList(mTeam(mWorking.Defenders).TeamID).HistoricalPrestige - TeamList(mTeam(mWorking.Possession).TeamID).CurrentPrestige - TeamList(mTeam(mWorking.Possession).TeamID).HistoricalPrestige >= 50 Then intPercent = Int(intPercent * 0.9)

                If RandomRange(1, 100) <= intPercent Then
                    blnFoul = True
                    mWorking.FoulOnPlay = True
                    ' A called foul stops play: the ball is dead, no inbound or timeout is
                    ' pending, and the next step starts a new possession and a new play.
                    ResetShotClock(False)

                    mWorking.IsDeadball = True
                    mWorking.IsInbounds = False
                    mWorking.IsTimeout = False
                    mWorking.IsNewPossession = True
                    mPossession.NewPlayStarted = True
                Else
                    blnFoul = False
                    mWorking.FoulOnPlay = False
                End If
            Else
                blnFoul = False
                mWorking.FoulOnPlay = False
            End If
        Else
            ' For non-pass plays the base is a 1-102 roll; the upper end can exceed 100 before any
            ' scaling.
            intPercent = RandomRange(1, 102)
            'Are we still trying to get FT Closeness in the game?
            Dim intHFTA As Integer = 0
            Dim intAFTA As Integer = 0
            Dim blnDupe As Boolean

            'Home
            For i = 1 To mTeam(0).NumPlayers
                ' A rostered player who is on court in one of the five in-game slots contributes
                ' his in-game FTA; everyone else contributes his mStats FTA. The match is made by
                ' PlayerID.
                blnDupe = False
                For u = 1 To 5
                    If mPlayers(0, i).PlayerID = mInGame(0, u).PlayerID Then
                        blnDupe = True
                        intHFTA += mInGameStats(0, u).FTA
                    End If
                Next u
                If blnDupe = False Then intHFTA += mStats(0, i).FTA
            Next i
            'Away
            For i = 1 To mTeam(1).NumPlayers
                blnDupe = False
                For u = 1 To 5
                    If mPlayers(1, i).PlayerID = mInGame(1, u).PlayerID Then
                        blnDupe = True
                        intAFTA += mInGameStats(1, u).FTA
                    End If
                Next u
                If blnDupe = False Then intAFTA += mStats(1, i).FTA
            Next i

            ' The balancing only starts once the two teams together have 10 or more attempts. If
            ' the team with the ball already has at least triple the other side's attempts, its
            ' roll is cut to 10 percent; if it has a third or less, the roll grows by 25 percent.
            ' For example, home 15 and away 4 with home on offense turns a roll of 80 into 8.
            If intHFTA + intAFTA >= 10 Then
                If mWorking.Possession = 0 Then
                    If intHFTA >= intAFTA * 3 Then
                        intPercent = Int(intPercent * 0.1)
                    ElseIf intAFTA >= intHFTA * 3 Then
                        intPercent = Int(intPercent * 1.25)
                    End If
                Else
                    If intHFTA >= intAFTA * 3 Then
                        intPercent = Int(intPercent * 1.25)
                    ElseIf intAFTA >= intHFTA * 3 Then
                        intPercent = Int(intPercent * 0.1)
                    End If
                End If
            End If

            'Do not call fouls on dead ball situation
            If mWorking.BallPosition > 0 Then
                ' With the ball on the court, the fouling defender is whoever DefenseLocation
                ' assigns to the ball's position, or none when it returns 0.
                intLocation = mWorking.DefenseLocation(mWorking.BallPosition)
                If mWorking.DefenseLocation(mWorking.BallPosition) = 0 Then intLocation = 0
            Else
                ' At ball position 0 only two defensive sets can foul: set 6 uses the defender
                ' recorded in DefendedBy for the ball handler, and set 7 maps ball handler 1 to
                ' defender 3 and handler 2 to defender 2. Every other case leaves no defender.
                intLocation = 0
                If mPossession.DefenseSet = 6 Then
                    intLocation = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                ElseIf mPossession.DefenseSet = 7 Then
                    If mWorking.PlayerWithBall = 1 Then
                        intLocation = 3
                    ElseIf mWorking.PlayerWithBall = 2 Then
                        intLocation = 2
                    End If
                End If
            End If

            If intLocation > 0 Then
                ' Disciplined defenders scale the roll down and careless ones scale it up, from 95
                ' percent for 85 and above to 105 percent below 45; each step truncates.
                If mInGame(mWorking.Defenders, intLocation).Rating_Discipline >= 85 Then
                    intPercent = Int(intPercent * 0.95)
                ElseIf mInGame(mWorking.Defenders, intLocation).Rating_Discipline >= 75 And mInGame(mWorking.Defenders, intLocation).Rating_Discipline < 85 Then
                    intPercent = Int(intPercent * 0.975)
                ElseIf mInGame(mWorking.Defenders, intLocation).Rating_Discipline >= 65 And mInGame(mWorking.Defenders, intLocation).Rating_Discipline < 75 Then
                    intPercent = Int(intPercent * 1)
                ElseIf mInGame(mWorking.Defenders, intLocation).Rating_Discipline >= 45 And mInGame(mWorking.Defenders, intLocation).Rating_Discipline < 65 Then
                    intPercent = Int(intPercent * 1.025)
                Else
                    intPercent = Int(intPercent * 1.05)
                End If
            Else
                ' -1000 keeps the score far below any threshold, and the branch below is skipped
                ' anyway when there is no defender.
                intPercent = -1000
            End If

            'Do not call fouls on dead ball situation
            If intLocation > 0 Then
                ' Pressure 5 adds 4 and pressure 4 adds 2, while pressure 2 or lower subtracts 3;
                ' pressure 3 is left as is.
                If mPossession.DefensePressure = 5 Then
                    intPercent = intPercent + 4
                ElseIf mPossession.DefensePressure = 4 Then
                    intPercent = intPercent + 2
                ElseIf mPossession.DefensePressure <= 2 Then
                    intPercent = intPercent - 3
                End If
                ' Defensive sets 2 through 5 take 10 off when the ball is at position 12 or
                ' closer, and sets 6 and above add 2.
                If mPossession.DefenseSet > 1 And mPossession.DefenseSet < 6 And mWorking.BallPosition <= 12 Then
                    intPercent = intPercent - 10
                ElseIf mPossession.DefenseSet >= 6 Then
                    intPercent = intPercent + 2
                End If

                'Extra less if 1 foul before halftime
                If mInGameStats(mWorking.Defenders, intLocation).Fouls = 1 And mWorking.Half = 1 And mWorking.Minutes >= 15 Then
                    ' A defender with exactly one foul in the first half, with 15 or more minutes
                    ' on the clock, has his score halved.
                    intPercent = Int(intPercent * 0.5)
                End If

                'Position matters as to whether a foul is called... closer to the basket tougher
                If mWorking.BallPosition <= 5 Then
                    intPercent = Int(intPercent * 0.8)
                ElseIf mWorking.BallPosition >= 12 And mWorking.BallPosition <> 14 Then
                    intPercent = Int(intPercent * 1.2)
                Else
                    intPercent = Int(intPercent * 1.05)
                End If

                ' The fatigue term is (100 - energy) * 5 / 75, stored back as an Integer. A
                ' defender at energy 40 adds 300 / 75 = 4, and one at energy 70 adds 2.
                intTemp = Int(100 - mInGame(mWorking.Defenders, intLocation).Rating_CurrentEnergy) * 5
                intTemp /= 75
                intPercent = intPercent + intTemp

                'Ref - yes this is on the defense's possession ;)
                intPercent = Int(intPercent + (mRef.FoulRate - 10) * 0.35)

                'Add ref impact to the equation... a little
                If mWorking.Possession = 0 Then
                    ' The referee's lean toward the team on offense is added, capped at plus 5. A
                    ' lean the other way is negative and is not capped.
                    If mRef.HomeFavor - mRef.VisitorFavor > 5 Then
                        intPercent = intPercent + 5
                    Else
                        intPercent = intPercent + (mRef.HomeFavor - mRef.VisitorFavor)
                    End If
                Else
                    If mRef.VisitorFavor - mRef.HomeFavor > 5 Then
                        intPercent = intPercent + 5
                    Else
                        intPercent = intPercent + (mRef.VisitorFavor - mRef.HomeFavor)
                    End If
                End If

                ' Deliberate fouling replaces the score: 100 in the final five seconds, 80-99
                ' against defensive set 6, 50-99 when ball handler 1 has the ball, otherwise
                ' 75-99. The multipliers after this block still apply to these values.
                If mTeam(mWorking.Defenders).IntFoul = 1 Then
                    'End of game, should intentionally foul
                    If mWorking.Minutes = 0 And mWorking.Seconds < 5 Then
                        intPercent = 100
                        'Check for pressure press
                    ElseIf mPossession.DefenseSet = 6 Then
                        intPercent = RandomRange(80, 99)
                        'If PG has ball inbound all bets are off
                    ElseIf mWorking.PlayerWithBall = 1 Then
                        intPercent = RandomRange(50, 99)
                    Else
                        intPercent = RandomRange(75, 99)
                    End If

                End If

                ' A defender with four or more fouls, while HSeconds is above 30, turns a forced
                ' 100 into 10 and trims any other score by 10 percent.
                If mInGameStats(mWorking.Defenders, intLocation).Fouls >= 4 And mWorking.HSeconds > 30 Then
                    If intPercent >= 100 Then
                        intPercent = 10
                    Else
                        intPercent = Int(intPercent * 0.9)
                    End If
                End If

                ' A defender with Rating_Scoring of 45 or more trims the score by 10 percent, and
                ' a ball handler with the same rating raises it by 5 percent.
                If mInGame(mWorking.Defenders, intLocation).Rating_Scoring >= 45 Then
                    intPercent = Int(intPercent * 0.9)
                End If
                If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring >= 45 Then
                    intPercent = Int(intPercent * 1.05)
                End If
                ' The offense's historical prestige minus the defense's picks one multiplier: 1.1
                ' at +50 or more, 1.05 at +30, 0.95 at -50 or less, 1.02 at -30, otherwise 1.07.
                ' The branches are checked in that order, so a gap of -60 takes 0.95.
                If TeamList(mTeam(mWorking.Possession).TeamID).HistoricalPrestige - TeamList(mTeam(mWorking.Defenders).TeamID).HistoricalPrestige >= 50 Then
                    intPercent = Int(intPercent * 1.1)
                ElseIf TeamList(mTeam(mWorking.Possession).TeamID).HistoricalPrestige - TeamList(mTeam(mWorking.Defenders).TeamID).HistoricalPrestige >= 30 Then
                    intPercent = Int(intPercent * 1.05)
                ElseIf TeamList(mTeam(mWorking.Possession).TeamID).HistoricalPrestige - TeamList(mTeam(mWorking.Defenders).TeamID).HistoricalPrestige <= -50 Then
                    intPercent = Int(intPercent * 0.95)
                ElseIf TeamList(mTeam(mWorking.Possession).TeamID).HistoricalPrestige - TeamList(mTeam(mWorking.Defenders).TeamID).HistoricalPrestige <= -30 Then
                    intPercent = Int(intPercent * 1.02)
                Else
                    intPercent = Int(intPercent * 1.07)
                End If

                'If no way to get the ball back, then 0 chance of fouling
                If mWorking.Minutes = 0 And mWorking.Seconds < 5 Then
                    If mTeam(mWorking.Defenders).IntFoul <> 1 Then
                        intPercent = 0
                    End If
                End If
                ' In halves beyond the second, only a team that is deliberately fouling keeps its
                ' full score; every other score is halved.
                If mWorking.Half > 2 And mTeam(mWorking.Defenders).IntFoul <> 1 Then
                    intPercent = Int(intPercent * 0.5)
                End If

                'If the defense is down 20 or more do not foul...
                If mWorking.Possession = 0 And mWorking.ScoreHome - mWorking.ScoreAway >= 20 Then
                    intPercent = 0
                ElseIf mWorking.Possession = 1 And mWorking.ScoreAway - mWorking.ScoreHome >= 20 Then
                    intPercent = 0
                End If

                ' The foul is called when the score reaches 101 minus the ball handler's
                ' Rating_DrawFoul. A handler rated 60 needs 41, so a better foul drawer needs a
                ' lower score.
                If intPercent >= 101 - mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_DrawFoul Then
                    blnFoul = True
                    'If injury... handle... I know this doesn't belong here
                    mInGame(mWorking.Possession, mWorking.PlayerWithBall).IsOutOfGame = CheckForInjury()
                    If mInGame(mWorking.Possession, mWorking.PlayerWithBall).IsOutOfGame = True Then
                        mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_CurrentEnergy = 0
                        mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Endurance = 0
                    End If

                    mWorking.FoulOnPlay = True
                    ResetShotClock(False)

                    mWorking.IsDeadball = True
                    mWorking.IsInbounds = False
                    mWorking.IsTimeout = False
                    mWorking.IsNewPossession = True
                    mPossession.NewPlayStarted = True
                Else
                    blnFoul = False
                    mWorking.FoulOnPlay = False
                End If
            Else
                blnFoul = False
                mWorking.FoulOnPlay = False
            End If
        End If

        If blnFoul = True Then
            ' The personal foul goes to the defender in slot intLocation, which is always positive
            ' on this path.
            mInGameStats(mWorking.Defenders, intLocation).Fouls = mInGameStats(mWorking.Defenders, intLocation).Fouls + 1
            If mWorking.Defenders = 0 Then
                mWorking.TeamFoulsHome = mWorking.TeamFoulsHome + 1
                ' Team fouls are capped at 10. From the seventh on, the fouled side is in the
                ' bonus, and the current ball handler and possession team are recorded as
                ' ShootingPlayer and ShootingTeam.
                If mWorking.TeamFoulsHome > 10 Then mWorking.TeamFoulsHome = 10
                If mWorking.TeamFoulsHome >= 7 Then
                    mWorking.BonusAway = True
                    ShootingPlayer = mWorking.PlayerWithBall
                    ShootingTeam = mWorking.Possession
                End If
            Else
                mWorking.TeamFoulsAway = mWorking.TeamFoulsAway + 1
                If mWorking.TeamFoulsAway > 10 Then mWorking.TeamFoulsAway = 10
                If mWorking.TeamFoulsAway >= 7 Then
                    mWorking.BonusHome = True
                    ShootingPlayer = mWorking.PlayerWithBall
                    ShootingTeam = mWorking.Possession
                End If
            End If

            ' The fouling defender's slot is stored in intDefender before the play-by-play entry
            ' is written.
            intDefender = intLocation
            DisplayPBP("Foul")

        End If

        Return blnFoul

    End Function

    ''' <summary>
    ''' Returns True when an offensive foul is charged to the ball handler. It mirrors the non-pass
    ''' branch of CheckForFoul but rates the offensive player's discipline and compares against the
    ''' defender's Rating_Defender.
    ''' </summary>
    Public Function CheckForOffFoul() As Boolean
        'DESCRIPTION
        'Checks for offensive foul on a play and handles if occurs

        Dim blnFoul As Boolean
        Dim intPercent As Integer
        Dim intTemp As Integer

        mWorking.FoulOnPlay = False
        ' The base roll is 1 to 97, and intLocation is read straight from DefenseLocation for the
        ' ball's position.
        intPercent = RandomRange(1, 97)
        'Do not call fouls on dead ball situation
        Dim intLocation As Integer = mWorking.DefenseLocation(mWorking.BallPosition)
        If intLocation > 0 Then
            ' The ball handler's discipline scales the roll from 85 percent for 85 and above to
            ' 105 percent below 45, truncating each time.
            If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Discipline >= 85 Then
                intPercent = Int(intPercent * 0.85)
            ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Discipline >= 70 And mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Discipline < 85 Then
                intPercent = Int(intPercent * 0.9)
            ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Discipline >= 60 And mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Discipline < 70 Then
                intPercent = Int(intPercent * 1)
            ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Discipline >= 45 And mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Discipline < 60 Then
                intPercent = Int(intPercent * 1.025)
            Else
                intPercent = Int(intPercent * 1.05)
            End If

            'Bump to like the defender
            If mWorking.BallPosition = 12 Or mWorking.BallPosition = 13 Or mWorking.BallPosition >= 15 Then intPercent = Int(intPercent * 1.05)
        Else
            ' No defender at the ball's spot pushes the score to -1000, so the later additions
            ' cannot reach the threshold.
            intPercent = -1000
        End If

        ' Fatigue weighs more here than for defensive fouls, (100 - energy) * 5 / 50: a handler at
        ' energy 70 adds 3.
        intTemp = Int(100 - mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_CurrentEnergy) * 5
        intTemp /= 50
        intPercent = intPercent + intTemp

        'Ref - yes this is on the defense's possession ;)
        intPercent = intPercent + Int((mRef.FoulRate - 10) * 0.35)

        'Add ref impact to the equation... a little
        If mWorking.Possession = 0 Then
            ' The referee's lean toward the offense is subtracted, capped at 5, so a favored
            ' offense draws fewer charges. A lean toward the defense has no cap and adds to the
            ' score.
            intPercent = intPercent - Math.Min(mRef.HomeFavor - mRef.VisitorFavor, 5)
        Else
            intPercent = intPercent - Math.Min(mRef.VisitorFavor - mRef.HomeFavor, 5)
        End If
        ' A ball handler with exactly four fouls has his score cut to 65 percent, and a scorer
        ' rated 85 or more to 85 percent.
        If mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Fouls = 4 Then intPercent = Int(intPercent * 0.65)
        If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring >= 85 Then intPercent = Int(intPercent * 0.85)

        'No call at end of game.  This would be intentional
        If mWorking.Minutes = 0 And mWorking.Seconds < 5 Then intPercent = 0

        ' The threshold is 100 minus a tenth of the defender's Rating_Defender, so a defender
        ' rated 70 needs a score of 93 or more. A called charge passes True to ResetShotClock,
        ' while the defensive foul passes False.
        If intPercent >= 100 - mInGame(mWorking.Defenders, intLocation).Rating_Defender / 10 Then
            blnFoul = True
            mWorking.FoulOnPlay = True
            ResetShotClock(True)

            mWorking.IsDeadball = True
            mWorking.IsInbounds = False
            mWorking.IsTimeout = False
            mWorking.IsNewPossession = True
            mPossession.NewPlayStarted = True
        Else
            blnFoul = False
            mWorking.FoulOnPlay = False
        End If

        If blnFoul = True Then
            ' The personal foul goes to the ball handler and the team foul to the team with the
            ' ball, capped at 10. No bonus flag or shooter is set here.
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Fouls = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Fouls + 1
            If mWorking.Possession = 0 Then
                mWorking.TeamFoulsHome = mWorking.TeamFoulsHome + 1
                If mWorking.TeamFoulsHome > 10 Then mWorking.TeamFoulsHome = 10
            Else
                mWorking.TeamFoulsAway = mWorking.TeamFoulsAway + 1
                If mWorking.TeamFoulsAway > 10 Then mWorking.TeamFoulsAway = 10
            End If

            intDefender = intLocation
            DisplayPBP("OffFoul")
        End If

        Return blnFoul

    End Function

    ''' <summary>
    ''' Returns True when the ball handler is injured, using a one-in-N roll where N comes from his
    ''' Durability and League.InjuryFactor.
    ''' </summary>
    Public Function CheckForInjury() As Boolean
        'DESCRIPTION
        'Checks for injury to the player with the ball

        Dim blnInjured As Boolean
        Dim intPercent As Integer

        ' Higher durability means a larger N and a rarer injury: 650 at 80 and above, down to 80
        ' below 20.
        If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Durability >= 80 Then
            intPercent = 650
        ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Durability >= 60 And mInGame(mWorking.Possession, mWorking.PlayerWithBall).Durability < 80 Then
            intPercent = 450
        ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Durability >= 40 And mInGame(mWorking.Possession, mWorking.PlayerWithBall).Durability < 60 Then
            intPercent = 300
        ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Durability >= 20 And mInGame(mWorking.Possession, mWorking.PlayerWithBall).Durability < 40 Then
            intPercent = 180
        Else
            intPercent = 80
        End If
        'Is out of game, base injury factor
        If League.InjuryFactor > 0 Then
            ' InjuryFactor acts as a percentage that divides N. At 100, N stays as is; at 200, a
            ' durable player's 650 becomes 325, which doubles the odds. At 50, N doubles.
            intPercent = Int(intPercent / (League.InjuryFactor / 100))

            ' The injury happens only when the roll from 1 to N comes up 1, and it is reported
            ' through DisplayPBP before returning.
            If RandomRange(1, intPercent) = 1 Then
                blnInjured = True
                DisplayPBP("Injury")
            Else
                blnInjured = False
            End If
        Else
            ' A league InjuryFactor of zero or less turns injuries off entirely.
            blnInjured = False
        End If

        Return blnInjured

    End Function

End Class
