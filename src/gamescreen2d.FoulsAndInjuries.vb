' Rolls random chances for defensive fouls, offensive fouls and injuries during a simulated
' possession. The odds come from player ratings, the game clock, the score, referee tendencies and
' team prestige. CheckForFoul and CheckForOffFoul read the shared mWorking and mPossession state.
' On a foul, each one resets the shot clock, marks a dead ball and a new possession, raises player
' and team foul counts, copies the fouling defender into the class field intDefender and writes a
' play-by-play entry. CheckForFoul calls CheckForInjury when the ball handler draws a non-pass
' foul; an injury takes that player out by zeroing his energy and endurance.
Imports ElectricUI.CustomUIControls
Imports ElectricUI

Partial Public Class gamescreen2d
    Inherits BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    ''' <summary>
    ''' Returns True when the defense commits a foul. Passes use a small base chance out of 100,
    ''' while other plays take a roll from 1 to 102 that is scaled and shifted, then compared with
    ''' 101 minus the ball handler's DrawFoul rating. bDisplayNow only controls the immediate
    ''' play-by-play line; stats and team fouls are updated either way.
    ''' </summary>
    Public Function CheckForFoul(ByVal bDisplayNow As Boolean) As Boolean

        Dim bFoul As Boolean
        Dim intDefender As Integer

        ' Cleared up front so a flag left over from an earlier play cannot survive a play with no
        ' foul.
        mWorking.FoulOnPlay = False

        If mPossession.PlayerDecision = "Pass" Then
            'Check For Foul During A Pass
            Dim intOdds2 As Integer = 4
            'Chance Of Foul Based On Defender's Discipline
            intDefender = mWorking.DefenseLocation(mWorking.BallPosition)
            If mWorking.DefenseLocation(mWorking.BallPosition) = 0 Then intDefender = 0
            ' Pass odds start at 4 in 100 and move with the defender's discipline, for example 85
            ' gives 4 - 2 = 2 and 35 gives 4 + 3 = 7. Defender slot 1 takes 2 more off. Results of
            ' zero or below can never pass the roll at the end.
            If intDefender > 0 Then
                If mInGame(mWorking.Defenders, intDefender).Rating_Discipline >= 90 Then
                    intOdds2 = intOdds2 - 3
                ElseIf mInGame(mWorking.Defenders, intDefender).Rating_Discipline >= 80 And mInGame(mWorking.Defenders, intDefender).Rating_Discipline < 90 Then
                    intOdds2 = intOdds2 - 2
                ElseIf mInGame(mWorking.Defenders, intDefender).Rating_Discipline >= 70 And mInGame(mWorking.Defenders, intDefender).Rating_Discipline < 80 Then
                    intOdds2 = intOdds2 - 1
                ElseIf mInGame(mWorking.Defenders, intDefender).Rating_Discipline >= 60 And mInGame(mWorking.Defenders, intDefender).Rating_Discipline < 70 Then
                    intOdds2 = intOdds2 - 0
                ElseIf mInGame(mWorking.Defenders, intDefender).Rating_Discipline >= 50 And mInGame(mWorking.Defenders, intDefender).Rating_Discipline < 60 Then
                    intOdds2 = intOdds2 + 1
                ElseIf mInGame(mWorking.Defenders, intDefender).Rating_Discipline >= 40 And mInGame(mWorking.Defenders, intDefender).Rating_Discipline < 50 Then
                    intOdds2 = intOdds2 + 2
                Else
                    intOdds2 = intOdds2 + 3
                End If
                'If Passing Into The Stack Decrease Chance Of Foul
                If intDefender = 1 Then intOdds2 = intOdds2 - 2
            Else
                ' With nobody guarding the ball spot, the odds are zero and the whole adjustment
                ' block below is skipped, so no pass foul is possible.
                intOdds2 = 0
            End If

            'Adjust For Intentional Foul
            If intDefender > 0 Then
                ' When the defense is fouling on purpose, the computed odds are replaced by large
                ' values, highest near the end of the period and for ball handlers other than slot
                ' 1. The steps that follow still adjust them, so even 100 can be trimmed, for
                ' example to 99 near the basket and then to 89 by the prestige cut.
                If mTeam(mWorking.Defenders).IntFoul = 1 Then
                    If mWorking.Minutes = 0 And mWorking.Seconds <= 10 Then
                        intOdds2 = 100
                    ElseIf mWorking.Minutes = 0 And mWorking.Seconds <= 30 Then
                        If mWorking.PlayerWithBall = 1 Then
                            intOdds2 = RandomRange(50, 99)
                        Else
                            intOdds2 = RandomRange(90, 99)
                        End If
                    ElseIf mWorking.PlayerWithBall = 1 Then
                        intOdds2 = RandomRange(25, 99)
                    Else
                        intOdds2 = RandomRange(75, 99)
                    End If
                End If

                ' Defenders with discipline of 65 or more back off when in foul trouble: two or
                ' more fouls in half 1, or four or more in half 2 or later.
                If mInGame(mWorking.Defenders, intDefender).Rating_Discipline >= 65 Then
                    If mWorking.Half = 1 Then
                        If mInGameStats(mWorking.Defenders, intDefender).Fouls >= 2 Then intOdds2 = intOdds2 - 1
                    ElseIf mWorking.Half >= 2 Then
                        If mInGameStats(mWorking.Defenders, intDefender).Fouls >= 4 Then intOdds2 = intOdds2 - 1
                    End If
                End If
                If mInGameStats(mWorking.Defenders, intDefender).Fouls = 1 And mWorking.Half = 1 And mWorking.Minutes >= 15 Then intOdds2 = intOdds2 - 1

                'Decrease Chance Of Foul Near Basket
                If mWorking.BallPosition <= 5 Then
                    ' Ball spots 5 and lower lose one point, spots 12 and higher except 14 gain
                    ' two, and everything else, including 14, gains one.
                    intOdds2 = intOdds2 - 1
                ElseIf mWorking.BallPosition >= 12 And mWorking.BallPosition <> 14 Then
                    intOdds2 = intOdds2 + 2
                Else
                    intOdds2 = intOdds2 + 1
                End If

                'Adjust For Time Remaining
                If (mWorking.Minutes = 0 And mWorking.Seconds < 5) And mTeam(mWorking.Defenders).IntFoul <> 1 Then intOdds2 = 0

                ' Applies when the defense's combined current and historical prestige beats the
                ' offense's by 50 or more; the cut truncates, so 7 becomes 6.
                If (TeamList.Item(mTeam(mWorking.Defenders).TeamID).CurrentPrestige + TeamList.Item(mTeam(mWorking.Defenders).TeamID).HistoricalPrestige) - (TeamList.Item(mTeam(mWorking.Possession).TeamID).CurrentPrestige + TeamList.Item(mTeam(mWorking.Possession).TeamID).HistoricalPrestige) >= 50 Then
                    intOdds2 = Int(intOdds2 * 0.9)
                End If

                ' A foul needs a roll of 1 to 100 at or below the odds, so 2 means roughly a 2
                ' percent chance.
                If RandomRange(1, 100) <= intOdds2 Then
                    bFoul = True
                    mWorking.FoulOnPlay = True
                    ' These flags stop play and mark a fresh possession and play, so the next
                    ' simulation step starts from a dead ball.
                    ResetShotClock(False)
                    mWorking.IsDeadball = True
                    mWorking.IsInbounds = False
                    mWorking.IsTimeout = False
                    mWorking.IsNewPossession = True
                    mPossession.NewPlayStarted = True
                Else
                    bFoul = False
                    mWorking.FoulOnPlay = False
                End If
            Else
                bFoul = False
                mWorking.FoulOnPlay = False
            End If
        Else
            'Check For Normal Foul
            Dim intOdds As Integer = RandomRange(1, 102)

            'Get Total FTA's For Each Team
            Dim intTempStats As Integer = 0
            Dim intHomeOdds As Integer = 0
            Dim intAwayOdds As Integer = 0
            Dim blnFound As Boolean
            ' Sums the home side's free throw attempts. A roster player found among the five on
            ' the floor, matched by PlayerID, contributes his mInGameStats line; anyone else
            ' contributes his mStats line.
            For intCount As Integer = 1 To mTeam(0).NumPlayers
                blnFound = False
                'Is Player In The Game?
                For intCount2 As Integer = 1 To 5
                    If mPlayers(0, intCount).PlayerID = mInGame(0, intCount2).PlayerID Then
                        blnFound = True
                        intTempStats = intTempStats + mInGameStats(0, intCount2).FTA
                    End If
                Next
                'If Not In Game Grab From Stats Table
                If blnFound = False Then intTempStats = intTempStats + mStats(0, intCount).FTA
            Next
            'Set Home's FTA
            intHomeOdds = intTempStats
            ' Reset so the away tally does not include the home total.
            intTempStats = 0
            'Do The Same For The Visiting Team
            For intCount As Integer = 1 To mTeam(1).NumPlayers
                blnFound = False
                'Is Player in the game?
                For intCount2 As Integer = 1 To 5
                    If mPlayers(1, intCount).PlayerID = mInGame(1, intCount2).PlayerID Then
                        blnFound = True
                        intTempStats = intTempStats + mInGameStats(1, intCount2).FTA
                    End If
                Next
                If blnFound = False Then intTempStats = intTempStats + mStats(1, intCount).FTA
            Next
            intAwayOdds = intTempStats

            'Team With The Most FTA's Will Start To Catch Up
            If intHomeOdds + intAwayOdds >= 10 Then
                ' Only once both sides together have 10 or more attempts. If the team with the
                ' ball already has at least three times the other side's attempts, its roll is cut
                ' to a tenth (90 becomes 9). If it trails by that factor, the roll grows by a
                ' quarter (80 becomes 100). Home with 12 and away with 3 meets the first test,
                ' since 12 >= 9.
                If mWorking.Possession = 0 Then
                    If intHomeOdds >= intAwayOdds * 3 Then
                        intOdds = Int(intOdds * 0.1)
                    ElseIf intAwayOdds >= intHomeOdds * 3 Then
                        intOdds = Int(intOdds * 1.25)
                    End If
                Else
                    If intHomeOdds >= intAwayOdds * 3 Then
                        intOdds = Int(intOdds * 1.25)
                    ElseIf intAwayOdds >= intHomeOdds * 3 Then
                        intOdds = Int(intOdds * 0.1)
                    End If
                End If
            End If

            'Check For Normal Foul
            If mWorking.BallPosition > 0 Then
                ' The spot's defender is used directly; ball spot 0 falls to the defense-set rules
                ' below instead.
                intDefender = mWorking.DefenseLocation(mWorking.BallPosition)
                If mWorking.DefenseLocation(mWorking.BallPosition) = 0 Then intDefender = 0
            Else
                ' At spot 0, only defense sets 6 and 7 name a defender. Set 6 uses whoever guards
                ' the ball handler; set 7 maps ball handler 1 to defender 3 and 2 to 2. Any other
                ' case leaves 0, which means no foul.
                intDefender = 0
                'Following Defense
                If mPossession.DefenseSet = 6 Then
                    intDefender = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                ElseIf mPossession.DefenseSet = 7 Then 'Tandem Defense
                    If mWorking.PlayerWithBall = 1 Then
                        intDefender = 3
                    ElseIf mWorking.PlayerWithBall = 2 Then
                        intDefender = 2
                    End If
                End If
            End If

            'Discipline Affects Foul Chance
            If intDefender > 0 Then
                ' Discipline only nudges the roll by a few percent, from 0.95 for 85 and up to
                ' 1.05 below 45.
                If mInGame(mWorking.Defenders, intDefender).Rating_Discipline >= 85 Then
                    intOdds = Int(intOdds * 0.95)
                ElseIf mInGame(mWorking.Defenders, intDefender).Rating_Discipline >= 75 And mInGame(mWorking.Defenders, intDefender).Rating_Discipline < 85 Then
                    intOdds = Int(intOdds * 0.975)
                ElseIf mInGame(mWorking.Defenders, intDefender).Rating_Discipline >= 65 And mInGame(mWorking.Defenders, intDefender).Rating_Discipline < 75 Then
                    intOdds = Int(intOdds * 1)
                ElseIf mInGame(mWorking.Defenders, intDefender).Rating_Discipline >= 45 And mInGame(mWorking.Defenders, intDefender).Rating_Discipline < 65 Then
                    intOdds = Int(intOdds * 1.025)
                Else
                    intOdds = Int(intOdds * 1.05)
                End If
            Else
                ' Without a defender no foul is possible, and the If below skips every later step.
                intOdds = -1000
            End If

            If intDefender > 0 Then
                'Defensive Pressure Affects Foul Chance
                If mPossession.DefensePressure = 5 Then
                    ' Pressure 5 adds four, 4 adds two, 2 or below takes three off, and 3 leaves
                    ' the odds unchanged.
                    intOdds = intOdds + 4
                ElseIf mPossession.DefensePressure = 4 Then
                    intOdds = intOdds + 2
                ElseIf mPossession.DefensePressure <= 2 Then
                    intOdds = intOdds - 3
                End If

                'Defensive Set Affects Foul Chance
                If ((mPossession.DefenseSet > 1) And (mPossession.DefenseSet < 6)) And mWorking.BallPosition <= 12 Then
                    ' Sets 2 through 5 take ten off when the ball is at spot 12 or lower; sets 6
                    ' and up add two; set 1 is unchanged.
                    intOdds = intOdds - 10
                ElseIf mPossession.DefenseSet >= 6 Then
                    intOdds = intOdds + 2
                End If

                'Player Already Has One Foul
                If mInGameStats(mWorking.Defenders, intDefender).Fouls = 1 And mWorking.Half = 1 And mWorking.Minutes >= 15 Then
                    ' Halves the odds under the same one-foul, first-half, Minutes >= 15 condition
                    ' used in the pass branch.
                    intOdds = Int(intOdds * 0.5)
                End If

                If mWorking.BallPosition <= 5 Then 'Decrease Chance Of Foul Near Basket
                    ' Scales by ball spot: 0.8 at spot 5 or lower, 1.2 at spot 12 or higher except
                    ' 14, and 1.05 everywhere else.
                    intOdds = Int(intOdds * 0.8)
                ElseIf mWorking.BallPosition >= 12 And mWorking.BallPosition <> 14 Then  'Increase Chance Of Foul With The Dribbler Near Half Court
                    intOdds = Int(intOdds * 1.2)
                Else
                    intOdds = Int(intOdds * 1.05)
                End If

                'Endurance Affects Foul Chance
                Dim intPerCent As Integer = Int(100 - mInGame(mWorking.Defenders, intDefender).Rating_CurrentEnergy) * 5
                ' Fatigue bonus of (100 - energy) * 5 / 75, rounded on assignment to Integer.
                ' Energy 70 gives 150 / 75 = 2, and energy 40 gives 4.
                intPerCent = intPerCent / 75
                intOdds = intOdds + intPerCent

                'Referee Affects Foul Odds
                intOdds = Int(intOdds + ((mRef.FoulRate - 10) * 0.35))
                ' The referee's FoulRate first shifts the odds by 0.35 per point above 10;
                ' FoulRate 20 adds 3.5, which Int truncates to 3. Then the favor gap toward the
                ' team with the ball is added. It is capped at +5 but has no lower cap, so a
                ' referee leaning the other way can cut the odds by more than five.
                If mWorking.Possession = 0 Then
                    If (mRef.HomeFavor - mRef.VisitorFavor) > 5 Then
                        intOdds = intOdds + 5
                    Else
                        intOdds = intOdds + (mRef.HomeFavor - mRef.VisitorFavor)
                    End If
                Else
                    If (mRef.VisitorFavor - mRef.HomeFavor) > 5 Then
                        intOdds = intOdds + 5
                    Else
                        intOdds = intOdds + (mRef.VisitorFavor - mRef.HomeFavor)
                    End If
                End If

                'Adjust For Intentional Foul
                If mTeam(mWorking.Defenders).IntFoul = 1 Then
                    ' Intentional fouling overwrites everything computed so far. The checks after
                    ' this block, such as foul trouble, scoring ratings, prestige and the 20-point
                    ' rule, can still change the value.
                    If (mWorking.Minutes = 0 And mWorking.Seconds < 5) Then
                        intOdds = 100
                    ElseIf mPossession.DefenseSet = 6 Then
                        intOdds = RandomRange(80, 99)
                    ElseIf mWorking.PlayerWithBall = 1 Then
                        intOdds = RandomRange(50, 99)
                    Else
                        intOdds = RandomRange(75, 99)
                    End If
                End If

                'Expert Foul Avoidance
                If mInGameStats(mWorking.Defenders, intDefender).Fouls >= 4 And mWorking.HSeconds > 30 Then
                    ' A defender with four or more fouls while HSeconds is above 30 avoids
                    ' fouling. A forced value of 100 or more drops to 10, and anything else
                    ' shrinks by a tenth.
                    If intOdds >= 100 Then
                        intOdds = 10
                    Else
                        intOdds = Int(intOdds * 0.9)
                    End If
                End If
                'Scorer On Defense
                If mInGame(mWorking.Defenders, intDefender).Rating_Scoring >= 45 Then
                    ' A defender with a scoring rating of 45 or more is protected with a 0.9
                    ' factor; the next check gives a ball handler with the same rating 1.05.
                    intOdds = Int(intOdds * 0.9)
                End If
                'Scorer On Offense

                If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring >= 45 Then
                    intOdds = Int(intOdds * 1.05)
                End If

                'Prestige Affects Foul Rate
                If (TeamList.Item(mTeam(mWorking.Possession).TeamID).HistoricalPrestige - TeamList.Item(mTeam(mWorking.Defenders).TeamID).HistoricalPrestige) >= 50 Then
                    ' Uses only historical prestige, offense minus defense. A gap of 50 or more
                    ' gives 1.1, 30 or more gives 1.05, -50 or less gives 0.95, and -30 or less
                    ' gives 1.02. Any other gap, including zero, gives 1.07.
                    intOdds = Int(intOdds * 1.1)
                ElseIf (TeamList.Item(mTeam(mWorking.Possession).TeamID).HistoricalPrestige - TeamList.Item(mTeam(mWorking.Defenders).TeamID).HistoricalPrestige) >= 30 Then
                    intOdds = Int(intOdds * 1.05)
                ElseIf (TeamList.Item(mTeam(mWorking.Possession).TeamID).HistoricalPrestige - TeamList.Item(mTeam(mWorking.Defenders).TeamID).HistoricalPrestige) <= -50 Then
                    intOdds = Int(intOdds * 0.95)
                ElseIf (TeamList.Item(mTeam(mWorking.Possession).TeamID).HistoricalPrestige - TeamList.Item(mTeam(mWorking.Defenders).TeamID).HistoricalPrestige) <= -30 Then
                    intOdds = Int(intOdds * 1.02)
                Else
                    intOdds = Int(intOdds * 1.07)
                End If
                'Adjust For Time Remaining
                If (mWorking.Minutes = 0 And mWorking.Seconds < 5) And mTeam(mWorking.Defenders).IntFoul <> 1 Then intOdds = 0

                'Foul Avoidance In O.T.
                If mWorking.Half > 2 And mTeam(mWorking.Defenders).IntFoul <> 1 Then
                    ' Half numbers above 2 halve the odds unless the defense is fouling on
                    ' purpose.
                    intOdds = Int(intOdds * 0.5)
                End If

                'No Foul If Team Up By 20 Or Lose By 20
                If mWorking.Possession = 0 And mWorking.ScoreHome - mWorking.ScoreAway >= 20 Then
                    ' Only a lead of 20 or more by the team with the ball cancels the foul.
                    intOdds = 0
                ElseIf mWorking.Possession = 1 And mWorking.ScoreAway - mWorking.ScoreHome >= 20 Then
                    intOdds = 0
                End If

                ' A higher DrawFoul rating lowers the bar: 70 requires final odds of 31 or more,
                ' and 0 requires 101.
                If intOdds >= 101 - mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_DrawFoul Then
                    bFoul = True
                    'Check For Injury
                    mInGame(mWorking.Possession, mWorking.PlayerWithBall).IsOutOfGame = CheckForInjury()
                    If mInGame(mWorking.Possession, mWorking.PlayerWithBall).IsOutOfGame = True Then
                        DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", ("<b>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " will leave the game with an injury</b>"), mWorking.ScoreAway & " - " & mWorking.ScoreHome)
                        mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_CurrentEnergy = 0
                        mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Endurance = 0
                    End If
                    ' Same dead-ball setup as a pass foul.
                    mWorking.FoulOnPlay = True
                    ResetShotClock(False)
                    mWorking.IsDeadball = True
                    mWorking.IsInbounds = False
                    mWorking.IsTimeout = False
                    mWorking.IsNewPossession = True
                    mPossession.NewPlayStarted = True
                Else
                    bFoul = False
                    mWorking.FoulOnPlay = False
                End If
            Else
                bFoul = False
                mWorking.FoulOnPlay = False
            End If
        End If

        If bFoul = True Then
            ' Charges the foul to the defender chosen above. Team fouls stop at 10, and from the
            ' seventh foul on, the other side is put in the bonus, with the fouled ball handler
            ' and his team stored as the shooters.
            mInGameStats(mWorking.Defenders, intDefender).Fouls = mInGameStats(mWorking.Defenders, intDefender).Fouls + 1
            If mWorking.Defenders = 0 Then
                mWorking.TeamFoulsHome = mWorking.TeamFoulsHome + 1
                If mWorking.TeamFoulsHome > 10 Then mWorking.TeamFoulsHome = 10
                If mWorking.TeamFoulsHome >= 7 Then mWorking.BonusAway = True : ShootingPlayer = mWorking.PlayerWithBall : ShootingTeam = mWorking.Possession
            Else
                mWorking.TeamFoulsAway = mWorking.TeamFoulsAway + 1
                If mWorking.TeamFoulsAway > 10 Then mWorking.TeamFoulsAway = 10
                If mWorking.TeamFoulsAway >= 7 Then mWorking.BonusHome = True : ShootingPlayer = mWorking.PlayerWithBall : ShootingTeam = mWorking.Possession
            End If
            ' Me. is needed because the local variable has the same name as the class field it
            ' copies into.
            Me.intDefender = intDefender
            ' Skipped when the caller wants to show the foul later; the stat changes above have
            ' already been made.
            If bDisplayNow Then DisplayPBP("Foul")
        End If

        Return bFoul

    End Function

    ''' <summary>
    ''' Decides whether the ball handler commits an offensive foul on the defender at the ball spot.
    ''' A roll from 1 to 97 is adjusted, then compared with 100 minus a tenth of that defender's
    ''' Rating_Defender. For example, a rating of 80 gives a bar of 92.
    ''' </summary>
    Public Function CheckForOffFoul() As Boolean
        Dim bFoul As Boolean

        'Clear Foul Boolean
        mWorking.FoulOnPlay = False

        'Check For Off Foul
        Dim intOdds As Integer = RandomRange(1, 97)

        'Defender Location
        Dim intDefender As Integer = mWorking.DefenseLocation(mWorking.BallPosition)
        ' Here discipline is the ball handler's, not the defender's, and the factors range from
        ' 0.85 to 1.05.
        If intDefender > 0 Then
            'Discipline Affects Foul Chance
            If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Discipline >= 85 Then
                intOdds = Int(intOdds * 0.85)
            ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Discipline >= 70 And mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Discipline < 85 Then
                intOdds = Int(intOdds * 0.9)
            ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Discipline >= 60 And mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Discipline < 70 Then
                intOdds = Int(intOdds * 1)
            ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Discipline >= 45 And mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Discipline < 60 Then
                intOdds = Int(intOdds * 1.025)
            Else
                intOdds = Int(intOdds * 1.05)
            End If

            ' Spots 12, 13 and 15 and up raise the odds by 5 percent; spot 14 does not.
            If mWorking.BallPosition = 12 Or mWorking.BallPosition = 13 Or mWorking.BallPosition >= 15 Then
                intOdds = Int(intOdds * 1.05)
            End If
        Else
            ' The few points of fatigue and referee bonus added later cannot lift -1000 anywhere
            ' near the bar.
            intOdds = -1000
        End If

        'Endurance Affects Foul Chance
        Dim intPerCent As Integer = Int(100 - mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_CurrentEnergy) * 5
        ' Fatigue counts more here than for defensive fouls: (100 - energy) * 5 / 50, so energy 60
        ' adds 4.
        intPerCent = intPerCent / 50
        intOdds = intOdds + intPerCent

        'Referee Affects Foul Odds
        intOdds = intOdds + Int((mRef.FoulRate - 10) * 0.35)
        If mWorking.Possession = 0 Then
            ' A referee who favors the team with the ball lowers its charge odds by at most five.
            ' A referee who leans the other way raises them by the full gap.
            intOdds = intOdds - Math.Min(mRef.HomeFavor - mRef.VisitorFavor, 5)
        Else
            intOdds = intOdds - Math.Min(mRef.VisitorFavor - mRef.HomeFavor, 5)
        End If

        'If the baller has 4 fouls...
        If mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Fouls = 4 Then
            ' Only a ball handler with exactly four fouls gets this 0.65 factor.
            intOdds = Int(intOdds * 0.65)
        End If

        'Scorer On Offense
        If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring >= 85 Then
            ' Ball handlers with a scoring rating of 85 or higher get a 0.85 factor.
            intOdds = Int(intOdds * 0.85)
        End If
        'Adjust For Time Remaining
        If mWorking.Minutes = 0 And mWorking.Seconds < 5 Then intOdds = 0

        ' The bar compares the integer odds with a fractional value, so a Rating_Defender of 85
        ' needs odds of 92 or more to pass 91.5.
        If intOdds >= (100 - (mInGame(mWorking.Defenders, intDefender).Rating_Defender / 10)) Then
            bFoul = True
            'Set FoulOnPlay Boolean
            mWorking.FoulOnPlay = True
            ' The offensive foul passes True to ResetShotClock, where the defensive foul passes
            ' False.
            ResetShotClock(True)
            mWorking.IsDeadball = True
            mWorking.IsInbounds = False
            mWorking.IsTimeout = False
            mWorking.IsNewPossession = True
            mPossession.NewPlayStarted = True
        Else
            bFoul = False
            mWorking.FoulOnPlay = False
        End If

        'Update Stats
        If bFoul = True Then
            ' The foul goes to the ball handler and his own team's count, capped at 10. No bonus
            ' is set here.
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Fouls = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Fouls + 1
            If mWorking.Possession = 0 Then
                mWorking.TeamFoulsHome = mWorking.TeamFoulsHome + 1
                If mWorking.TeamFoulsHome > 10 Then mWorking.TeamFoulsHome = 10
            Else
                mWorking.TeamFoulsAway = mWorking.TeamFoulsAway + 1
                If mWorking.TeamFoulsAway > 10 Then mWorking.TeamFoulsAway = 10
            End If
            'Set Defender
            Me.intDefender = intDefender

            ' Hides the ball in the web view before the play-by-play line is written.
            g_webUI.executeJavaScript("vbHideBall()")
            DisplayPBP("OffFoul")
        End If

        Return bFoul
    End Function

    ''' <summary>
    ''' Returns True with a chance of one in a base number set by the ball handler's durability, so
    ''' the caller must invoke it while the injured candidate still holds the ball. The base runs
    ''' from 650 for durability of 80 and up down to 80 below 20.
    ''' </summary>
    Public Function CheckForInjury() As Boolean
        Dim bInjury As Boolean
        Dim intOdds2 As Integer

        'Get Standard Injury Rate
        'Durability Affects Injury Rate
        If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Durability >= 80 Then
            intOdds2 = 650
        ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Durability >= 60 And mInGame(mWorking.Possession, mWorking.PlayerWithBall).Durability < 80 Then
            intOdds2 = 450
        ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Durability >= 40 And mInGame(mWorking.Possession, mWorking.PlayerWithBall).Durability < 60 Then
            intOdds2 = 300
        ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Durability >= 20 And mInGame(mWorking.Possession, mWorking.PlayerWithBall).Durability < 40 Then
            intOdds2 = 180
        Else
            intOdds2 = 80
        End If
        ' InjuryFactor acts as a percentage: 150 turns durability 70's base of 450 into 450 / 1.5
        ' = 300, or one in 300. A factor of zero or less disables injuries.
        If League.InjuryFactor > 0 Then
            intOdds2 = Int(intOdds2 / (League.InjuryFactor / 100))
            ' Only a roll of exactly 1 injures; the play-by-play injury line is written right
            ' away.
            If RandomRange(1, intOdds2) = 1 Then
                bInjury = True
                'Display the Injury in the play by play
                DisplayPBP("Injury")
            Else
                bInjury = False
            End If
        Else
            bInjury = False
        End If

        Return bInjury
    End Function

End Class
