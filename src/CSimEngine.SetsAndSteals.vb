Option Explicit On
Imports System.Math
Imports EVVITO.ModGlobals

Partial Public Class CSimEngine


    '-------------------------------------------------
    ' Get Defense Set
    '-------------------------------------------------
    Public Function GetDefenseSet() As Integer
        Dim intOption As Integer
        Dim intPassed As Integer
        Dim intTotal As Integer
        Dim intRoll As Integer
        Dim intDefSet(5) As Integer
        Dim i As Integer
        Dim booNormal, booTrees, booPress, booPlay As Boolean

        booPress = False
        booNormal = False
        booPlay = False
        intOption = 1 'Normal One-on-One

        'If the defense wants to press and they can press
        'A team is giving presses under certain circumstances and on 'auto' option until just before the game ends. Then, they will full court press until the situation no longer warrants it.

        If mWorking.BallPosition = 0 And mWorking.IsInbounds = False Then
            ' A PressOpt of 1 or lower never presses. Options 10, 8 to 9, 6 to 7 and 4 to 5 press
            ' on 90, 75, 50 and 25 percent of rolls. Options 2 to 3 are the automatic mode.
            If mTeam(mWorking.Defenders).PressOpt > 1 Then
                intRoll = RandomRange(1, 100)

                If mTeam(mWorking.Defenders).PressOpt = 10 Then
                    If intRoll <= 90 Then
                        booPress = True
                    Else
                        booPress = False
                    End If
                ElseIf mTeam(mWorking.Defenders).PressOpt >= 8 Then
                    If intRoll <= 75 Then
                        booPress = True
                    Else
                        booPress = False
                    End If
                ElseIf mTeam(mWorking.Defenders).PressOpt >= 6 Then
                    If intRoll <= 50 Then
                        booPress = True
                    Else
                        booPress = False
                    End If
                ElseIf mTeam(mWorking.Defenders).PressOpt >= 4 Then
                    If intRoll <= 25 Then
                        booPress = True
                    Else
                        booPress = False
                    End If
                ElseIf mTeam(mWorking.Defenders).PressOpt >= 2 Then
                    ' Auto mode
                    ' We want the team to play a press for 3-5 minutes at the end of the game if this is close.  If this
                    ' is not a close game, we don't want the team to play a press.
                    If mWorking.Half >= 2 And (mWorking.Minutes <= 3 And mWorking.Minutes > 1) Then
                        If mWorking.Defenders = 0 Then
                            'home team
                            If mWorking.ScoreHome + 3 < mWorking.ScoreAway Then
                                booPress = True
                            Else
                                booPress = False
                            End If

                        Else
                            'away team
                            If mWorking.ScoreAway + 3 < mWorking.ScoreHome Then
                                booPress = True
                            Else
                                booPress = False
                            End If

                        End If

                    ElseIf mWorking.Half >= 2 And mWorking.Minutes <= 1 Then
                        'Whole team presses if behind
                        If mWorking.Defenders = 0 Then
                            'home team
                            If mWorking.ScoreHome < mWorking.ScoreAway Then
                                booPress = True
                            Else
                                booPress = False
                            End If

                        Else
                            'away team
                            If mWorking.ScoreAway < mWorking.ScoreHome Then
                                booPress = True
                            Else
                                booPress = False
                            End If

                        End If

                    End If

                End If

                If booPress Then
                    booPlay = True
                Else
                    booNormal = True
                End If

            Else
                booNormal = True
            End If

        Else
            booNormal = True
        End If
        If booNormal Then
            intRoll = RandomRange(1, 100)
            ' Four times in five the team keeps its last half-court set. A new pick is forced on
            ' the first possession (LastDefense = 0) and after any press set (LastDefense > 5), so
            ' a press never carries over into the half court.
            If intRoll <= 20 Or mTeam(mWorking.Defenders).LastDefense = 0 Or mTeam(mWorking.Defenders).LastDefense > 5 Then
                intRoll = RandomRange(1, 100)
                intPassed = 0
                ' The weights become cumulative thresholds on the 1 to 100 roll. For example, 40,
                ' 20, 20, 10, 10 gives 40, 60, 80, 90, 100. Any shortfall below 100 falls through
                ' to standard man-to-man.
                For i = 1 To 5
                    intDefSet(i) = mTeam(mWorking.Defenders).DefensiveSets(i) + intPassed
                    intPassed = intPassed + mTeam(mWorking.Defenders).DefensiveSets(i)

                Next i

                If intRoll <= intDefSet(1) Then
                    intOption = 1 'Standard Man-to-Man
                ElseIf intRoll <= intDefSet(2) Then
                    intOption = 2 'Aggressive Man-to-Man
                ElseIf intRoll <= intDefSet(3) Then
                    intOption = 3 ' Zone
                ElseIf intRoll <= intDefSet(4) Then
                    intOption = 4 ' Trapping Zone
                ElseIf intRoll <= intDefSet(5) Then
                    intOption = 5 'Loose Man
                Else
                    intOption = 1 'Standard Man-to-Man
                End If
            Else
                ' Stay with the defense they played on their last previous play.
                intOption = mTeam(mWorking.Defenders).LastDefense
            End If
        ElseIf booPlay Then
            intRoll = RandomRange(1, 100)
            intPassed = 0
            ' Press weights are held in DefensiveSets(6 to 10) and use the same cumulative scheme.
            ' A roll past their sum defaults to set 6.
            For i = 1 To 5
                intDefSet(i) = mTeam(mWorking.Defenders).DefensiveSets(i + 5) + intPassed
                intPassed = intPassed + mTeam(mWorking.Defenders).DefensiveSets(i + 5)

            Next i

            If intRoll <= intDefSet(1) Then
                intOption = 6 'Press Man-to-Man
            ElseIf intRoll <= intDefSet(2) Then
                intOption = 7
            ElseIf intRoll <= intDefSet(3) Then
                intOption = 8
            ElseIf intRoll <= intDefSet(4) Then
                intOption = 9
            ElseIf intRoll <= intDefSet(5) Then
                intOption = 10
            Else
                intOption = 6
            End If

        End If

        ' AI is given some advantage.
        If intOption <= 5 Then
            'AI has a rule that it cannot foul in the backcourt in the final two minutes of a game.  It isn't necessary to
            'foul anyway and the AI tends to make mistakes doing so.
            If mTeam(mWorking.Defenders).IntFoul = 1 And mWorking.BallPosition = 0 And mWorking.IsInbounds = False Then
                ' HomeControl or VisitorControl = 0 marks a side that the AI runs. Only that side
                ' is moved off its half-court pick.
                If mWorking.Defenders = 0 And HomeControl = 0 Then
                    intOption = 6
                ElseIf mWorking.Defenders = 1 And VisitorControl = 0 Then
                    intOption = 6
                End If

            End If
        End If

        ' A forced set 6 is stored too, which makes the next normal pick reroll, because
        ' LastDefense > 5.
        mTeam(mWorking.Defenders).LastDefense = intOption
        GetDefenseSet = intOption

    End Function

    '-------------------------------------------------
    ' Get Defense Pressure
    '-------------------------------------------------
    Public Function GetDefensePressure() As Integer
        Dim intOption As Integer
        Dim intRoll As Integer
        Dim intLoose As Integer = 0
        Dim intAverage As Integer = 0
        Dim intTight As Integer = 0
        Dim booNormal As Boolean

        intOption = 3

        ' Determine if we're going to go with the standard method to pick defensive pressure or do an alternate
        ' for certain circumstances
        booNormal = True
        If booNormal Then
            ' Normal decision
            If mCoach(mWorking.Defenders).DefIntensity <= 1 Then
                intLoose = 80
                intTight = 20

            ElseIf mCoach(mWorking.Defenders).DefIntensity = 2 Then
                intLoose = 60
                intTight = 30

            ElseIf mCoach(mWorking.Defenders).DefIntensity = 3 Then
                intLoose = 40
                intTight = 40

            ElseIf mCoach(mWorking.Defenders).DefIntensity = 4 Then
                intLoose = 30
                intTight = 50

            ElseIf mCoach(mWorking.Defenders).DefIntensity = 5 Then
                intLoose = 25
                intTight = 55

            ElseIf mCoach(mWorking.Defenders).DefIntensity = 6 Then
                intLoose = 20
                intTight = 55

            ElseIf mCoach(mWorking.Defenders).DefIntensity = 7 Then
                intLoose = 20
                intTight = 40

            ElseIf mCoach(mWorking.Defenders).DefIntensity = 8 Then
                intLoose = 20
                intTight = 50

            ElseIf mCoach(mWorking.Defenders).DefIntensity = 9 Then
                intLoose = 10
                intTight = 30

            ElseIf mCoach(mWorking.Defenders).DefIntensity <= 10 Then
                intLoose = 0
                intTight = 20

            End If
            intRoll = RandomRange(1, 100)

            If intRoll <= intLoose Then
                intOption = 2
            ElseIf intRoll > intLoose And intRoll <= (intLoose + intTight) Then
                intOption = 3
            Else
                intOption = 4
            End If

        End If

        GetDefensePressure = intOption

    End Function


    '-------------------------------------------------
    ' Get Offense Pace
    '-------------------------------------------------
    Public Function GetOffensePace() As Integer
        Dim intOption As Integer
        Dim intRoll As Integer
        Dim intVeryFast As Integer = 0
        Dim intFast As Integer = 0
        Dim intNormal As Integer = 0
        Dim intSlow As Integer = 0
        Dim intVerySlow As Integer = 0
        Dim booNormal As Boolean

        intOption = 3

        ' Determine if we're going to go with the standard method to pick offensive pace or do an alternate
        ' for certain circumstances
        booNormal = True
        If booNormal Then
            ' Normal decision
            If mTeam(mWorking.Possession).OffPace <= 1 Then
                intVeryFast = 60
                intFast = 35
                intNormal = 5
                intSlow = 0
                intVerySlow = 0


            ElseIf mTeam(mWorking.Possession).OffPace = 2 Then
                intVeryFast = 50
                intFast = 35
                intNormal = 10
                intSlow = 5
                intVerySlow = 0

            ElseIf mTeam(mWorking.Possession).OffPace = 3 Then
                intVeryFast = 40
                intFast = 35
                intNormal = 15
                intSlow = 5
                intVerySlow = 0

            ElseIf mTeam(mWorking.Possession).OffPace = 4 Then
                intVeryFast = 35
                intFast = 30
                intNormal = 20
                intSlow = 10
                intVerySlow = 0

            ElseIf mTeam(mWorking.Possession).OffPace = 5 Then
                intVeryFast = 25
                intFast = 30
                intNormal = 20
                intSlow = 10
                intVerySlow = 0

            ElseIf mTeam(mWorking.Possession).OffPace = 6 Then
                intVeryFast = 20
                intFast = 25
                intNormal = 20
                intSlow = 15
                intVerySlow = 0

            ElseIf mTeam(mWorking.Possession).OffPace = 7 Then
                intVeryFast = 15
                intFast = 20
                intNormal = 15
                intSlow = 20
                intVerySlow = 0

            ElseIf mTeam(mWorking.Possession).OffPace = 8 Then
                intVeryFast = 10
                intFast = 15
                intNormal = 15
                intSlow = 15
                intVerySlow = 0

            ElseIf mTeam(mWorking.Possession).OffPace = 9 Then
                intVeryFast = 5
                intFast = 10
                intNormal = 15
                intSlow = 20
                intVerySlow = 0

            ElseIf mTeam(mWorking.Possession).OffPace >= 10 Then
                intVeryFast = 5
                intFast = 5
                intNormal = 10
                intSlow = 20
                intVerySlow = 0

            End If
            intRoll = RandomRange(1, 100)

            If intRoll <= intVeryFast Then
                intOption = 1
            ElseIf intRoll > intVeryFast And intRoll <= (intVeryFast + intFast) Then
                intOption = 2
            ElseIf intRoll > (intVeryFast + intFast) And intRoll <= (intVeryFast + intFast + intNormal) Then
                intOption = 3
            ElseIf intRoll > (intVeryFast + intFast + intNormal) And intRoll <= (intVeryFast + intFast + intNormal + intSlow) Then
                intOption = 4
            Else
                intOption = 5
            End If

        End If

        'If the team is down big late in the game, they need to always go into the slow down to get to the end faster.
        If mWorking.Half >= 2 And mWorking.Minutes < 3 Then
            If mWorking.Minutes = 0 Then
                If mWorking.Possession = 0 Then
                    If mWorking.ScoreAway - mWorking.ScoreHome > 3 Then
                        intOption = 6
                    End If
                Else
                    If mWorking.ScoreHome - mWorking.ScoreAway > 3 Then
                        intOption = 6
                    End If
                End If
            Else
                If mWorking.Possession = 0 Then
                    If mWorking.ScoreAway - mWorking.ScoreHome > (mWorking.Minutes * 2) + 6 Then
                        intOption = 6
                    End If
                Else
                    If mWorking.ScoreHome - mWorking.ScoreAway > (mWorking.Minutes * 2) + 6 Then
                        intOption = 6
                    End If
                End If
            End If

        End If

        GetOffensePace = intOption

    End Function


    '-------------------------------------------------
    ' Get Offense Set
    '-------------------------------------------------
    Public Function GetOffenseSet() As Integer
        Dim intOption As Integer
        Dim x As Integer
        Dim intRoll As Integer
        Dim totalPoints As Integer
        Dim booNormal As Boolean

        totalPoints = 0
        intOption = 0 'default option is one-on-one
        booNormal = False


        'First need to see if the team has decided what defensive set
        'the team is in and that will determine if they go to half court set,
        'or transition.
        'Team will pick a one-on-one, staggered screen, or zone offense.

        If mPossession.DefenseSet = 1 Then
            intRoll = RandomRange(1, 100)
            ' Against set 1, a team with ShootThrees = 1 always goes to transition (0). Otherwise
            ' TransOff is the percent chance of transition.
            If intRoll <= mTeam(mWorking.Possession).TransOff Or mTeam(mWorking.Possession).ShootThrees = 1 Then
                intOption = 0 'transition offense
            Else
                booNormal = True


            End If
        Else
            intRoll = RandomRange(1, 100)
            If intRoll <= mTeam(mWorking.Possession).TransOff Then
                intOption = 0
            Else
                booNormal = True

            End If
        End If

        If booNormal Then
            'Team will pick a random play based on their playbook
            'weighting by playbook percentages that are set in coaching
            'scheme tendencies.
            'percentage figure points are added up as loop moves along
            'and if intRoll = <= total then pick the offense
            If mPossession.DefenseSet = 1 Then
                totalPoints = 0
                For x = 1 To 7
                    totalPoints = totalPoints + mTeam(mWorking.Possession).OffensiveSets(x)
                Next x

                intRoll = RandomRange(1, 100)
                totalPoints = 0
                For x = 1 To 7
                    totalPoints = totalPoints + mTeam(mWorking.Possession).OffensiveSets(x)

                    If intRoll <= totalPoints Then
                        intOption = x
                        ' Setting the loop variable to its end value makes Next leave the loop, so
                        ' the first band that covers the roll wins. If the seven weights add up to
                        ' less than the roll, intOption stays 0.
                        x = 7
                    End If


                Next x
            ElseIf mPossession.DefenseSet = 2 Then
                intOption = 9
            ElseIf mPossession.DefenseSet = 3 Then
                intOption = 8
            Else
                intOption = 10
            End If
        End If

        'If normal situation or not pressing then switch.
        If mWorking.Possession = 0 And HomeControl = 0 Then
            If mPossession.DefenseSet = 2 Then
                intOption = 9
            ElseIf mPossession.DefenseSet = 3 Then
                intOption = 8
            ElseIf mPossession.DefenseSet = 4 Or mPossession.DefenseSet = 5 Then
                intOption = 10
            End If
        ElseIf mWorking.Possession = 1 And VisitorControl = 0 Then
            If mPossession.DefenseSet = 2 Then
                intOption = 9
            ElseIf mPossession.DefenseSet = 3 Then
                intOption = 8
            ElseIf mPossession.DefenseSet = 4 Or mPossession.DefenseSet = 5 Then
                intOption = 10
            End If

        End If

        'Just make sure that if inbounding, that the play
        'is one-on-one option, off screen, or zone fast.
        If mWorking.PlayerWithBall > 1 And mWorking.IsInbounds = True Then
            If intOption <= 7 Then
                intOption = 0
            End If
        End If

        'Override if a specific play is called.
        If mTeam(mWorking.Possession).PlayCalled > 0 Then
            'Coach selects to go to a specific play.
            mPossession.SpecificPlay = True
        Else
            mPossession.SpecificPlay = False
        End If

        ' This has to run before PlayCalled is cleared below. Two uncalled plays (both 0) also
        ' count as matched when PlayerCalled(2) agrees on both sides.
        If mTeam(mWorking.Possession).PlayCalled = mTeam(mWorking.Defenders).PlayCalled And mTeam(mWorking.Possession).PlayerCalled(2) = mTeam(mWorking.Defenders).PlayerCalled(2) Then
            mPossession.MatchedPlay = True
        Else
            mPossession.MatchedPlay = False
        End If

        ' A called play overrides every choice made above and is returned as PlayCalled + 10, e.g.
        ' play 3 gives 13. It therefore never falls in the 1 to 10 range of normal sets.
        If mTeam(mWorking.Possession).PlayCalled > 0 Then
            intOption = mTeam(mWorking.Possession).PlayCalled + 10
        End If
        ' Both calls are cleared, so a called play is used for one possession only.
        mTeam(mWorking.Possession).PlayCalled = 0
        mTeam(mWorking.Defenders).PlayCalled = 0

        mPossession.PlayStage = 1
        ' Only normal sets 1 to 10 get a random version from 1 to 4. Transition (0) and called
        ' plays get 0.
        If intOption > 0 And intOption <= 10 Then
            mPossession.PlayVersion = RandomRange(1, 4)
        Else
            mPossession.PlayVersion = 0
        End If


        GetOffenseSet = intOption

    End Function


    '------------------------------------------------
    ' Check for One-on-One
    Private Function CheckOneonOne() As String
        ' Part of the one-on-one play has two parts to it. For this function, we're only checking
        ' for the drive. The rebound factor will only be used if the player is shooting a jumper. A one-on-one
        ' play can also lead to an offensive rebound if the player drives to the basket and times it right.

        Dim strResult As String
        Dim intOffense As Integer
        Dim intDefense As Integer
        Dim intRoll As Integer

        ' In the frontcourt the drive uses 60% handling and 40% scoring. In the backcourt it uses
        ' full handling, which makes backcourt drives easier to win.
        If mWorking.BallPosition > 0 Then
            intRoll = RandomRange(1, 10)
            intOffense = Int(mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Handling * 0.6 + mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring * 0.4) + intRoll
        Else
            intRoll = RandomRange(1, 10)
            intOffense = mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Handling + intRoll


        End If


        intRoll = RandomRange(10, 44)
        ' Defense is half the steal rating plus half the defender rating plus a roll of 10 to 44.
        ' For example, ratings of 60 and 70 give 30 + 35 plus the roll. The offense roll is only 1
        ' to 10.
        intDefense = Int(mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Rating_Steal / 2) + Int(mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Rating_Defender / 2) + intRoll

        ' Sets above 5 add 10, or 15 under pressure 4 or more. The other sets range from -15 to
        ' +15 by pressure, and pressure 3 leaves them unchanged.
        If mPossession.DefenseSet > 5 Then
            'man-to-man defense
            'tighter defense makes it tougher to drive past the defender.
            If mPossession.DefensePressure >= 4 Then
                intDefense = intDefense + 15
            Else
                intDefense = intDefense + 10
            End If
        Else
            'zone defense. This is harder to tell and the defender has to more quickly react to slide
            'the defense. Zone defense has less of a pressure effect.
            If mPossession.DefensePressure = 5 Then
                intDefense = intDefense + 15
            ElseIf mPossession.DefensePressure = 4 Then
                intDefense = intDefense + 5
            ElseIf mPossession.DefensePressure = 2 Then
                intDefense = intDefense - 5
            ElseIf mPossession.DefensePressure = 1 Then
                intDefense = intDefense - 15
            End If
        End If

        ' A defender more than 40 pounds heavier loses 60 points, which hands the drive to the
        ' offense in nearly every case.
        If mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Weight - mInGame(mWorking.Possession, mWorking.PlayerWithBall).Weight > 40 Then
            'defending player is more than 40 lbs heavier than the offensive player
            'This should take away from the offense's perspective.
            intDefense = intDefense - 60
        End If

        ' Every check counts as a drive faced. Ties go to the offense, so only a strict defensive
        ' win counts as a stop.
        mInGameStats(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).DrivesFaced = mInGameStats(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).DrivesFaced + 1


        If intOffense >= intDefense Then
            strResult = "Offense"
        Else
            strResult = "Defense"
            mInGameStats(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).DrivesStopped = mInGameStats(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).DrivesStopped + 1

        End If

        CheckOneonOne = strResult

    End Function

    '------------------------------------------------
    ' Check for Stolen Dribble
    '------------------------------------------------
    Private Function CheckForStolenDribble() As Boolean



        ' Calculate the steal numbers
        ' Offense numbers are the dribble control and the decision to hold the dribble or
        ' go to the rim.

        Dim intDef As Integer
        Dim intOff As Integer
        Dim intRoll As Integer
        Dim booReturnValue As Boolean
        Dim intEnergy As Integer

        ' Calculate the steal number
        If mWorking.BallPosition = 0 Then
            intDef = mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Rating_Steal

            If mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Position <= 2 Then
                intDef = Int(intDef * 0.2) + 2
            Else
                intDef = Int(intDef * 0.1) + 0

            End If

            intDefender = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
        Else
            If mWorking.DefenseLocation(mWorking.BallPosition) > 0 Then
                intDef = mInGame(mWorking.Defenders, mWorking.DefenseLocation(mWorking.BallPosition)).Rating_Steal

                If mInGame(mWorking.Defenders, mWorking.DefenseLocation(mWorking.BallPosition)).Position <= 2 Then
                    intDef = Int(intDef * 0.2) + 4
                Else
                    intDef = Int(intDef * 0.1) + 2

                End If

                intDefender = mWorking.DefenseLocation(mWorking.BallPosition)



            Else
                ' No defender there. Now, the defender can only come from the baseline
                intDef = -1000
                intDefender = 0


            End If


        End If

        ' Offense numbers are the dribble control and the decision to hold the dribble or 
        ' go to the rim.

        intOff = mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Handling

        'players that are bad at handling the ball need to hold the ball or they will lose control.
        If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Position > (mWorking.PlayerWithBall + 2) Then
            intOff = Int(intOff * 0.5)

        End If

        If mPossession.DefensePressure <= 2 Then
            intDef = intDef - 5
        ElseIf mPossession.DefensePressure >= 4 Then
            intDef = intDef + 2

        End If

        ' Factor in the energy stat for the ballhandler and for the defender not on the ball
        If intDefender > 0 Then
            ' Each 10 points of energy below 100 cost one point. For example, energy 75 gives
            ' Int(2.5) = 2.
            intEnergy = Int((100 - mInGame(mWorking.Defenders, intDefender).Rating_CurrentEnergy) / 10)
            intDef = intDef - intEnergy

        End If

        intEnergy = Int((100 - mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_CurrentEnergy) / 10)
        intOff = intOff - intEnergy

        ' Get the random values for the player in order to have the battle
        intRoll = RandomRange(1, 50)
        intDef = intDef + intRoll
        intRoll = RandomRange(1, 180)
        intOff = intOff + intRoll

        If (mPossession.DefenseSet <> 1) And (mPossession.DefenseSet <> 6) Then
            intDef = 0
        End If

        If intDef > intOff Then
            booReturnValue = True
        Else
            booReturnValue = False
        End If

        If (mPossession.DefenseSet <> 1) And (mPossession.DefenseSet <> 6) Then
            mWorking.FoulOnPlay = False
        Else
            mWorking.FoulOnPlay = CheckForFoul()
        End If


        ' A foul cancels the steal.
        If mWorking.FoulOnPlay Then
            ' If foul then no dribble steal.
            booReturnValue = False
        Else

            ' If steal then ball goes off the court if this is in the front court.  This means that do not need
            ' to break this play.
            If booReturnValue = True And mWorking.FoulOnPlay = False Then
                ' A dribble steal credits the defender but leaves PlayerWithBall unchanged, unlike
                ' the pass steals.
                mInGameStats(mWorking.Defenders, intDefender).Steals = mInGameStats(mWorking.Defenders, intDefender).Steals + 1
                mWorking.BasketScored = False
                DisplayPBP("DribbleStolen")

            End If

        End If

        CheckForStolenDribble = booReturnValue

    End Function

    '------------------------------------------------
    ' Check for Stolen Pass
    '------------------------------------------------
    Private Function CheckForStolenPass() As Boolean

        ' Calculate the steal numbers
        ' Offense numbers are the passing ability and the decision to hold the dribble or

        Dim intDef As Integer
        Dim intOff As Integer
        Dim intRoll As Integer
        Dim booReturnValue As Boolean
        Dim intEnergy As Integer

        ' Calculate the steal number
        If mPossession.DefenseSet = 1 Or mPossession.DefenseSet = 6 Then
            ' This is a man-to-man or press
            intDef = mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Rating_Steal * 0.2 + 35
            If mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Position <= 2 Then
                intDef = intDef + 1
            Else
                intDef = intDef - 5
            End If
            intDefender = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
        ElseIf mPossession.DefenseSet <= 5 Then
            ' Lets get the defender who has the ballhandler
            intDefender = mWorking.DefenseLocation(mWorking.BallPosition)

            If intDefender > 0 Then

                'Base the number if it they are defending their own
                'ballhandler or not
                intDef = mInGame(mWorking.Defenders, intDefender).Rating_Steal * 0.5 + 50
                If mInGame(mWorking.Defenders, intDefender).Position <= 2 Then
                    intDef = intDef + 1
                Else
                    intDef = intDef - 3
                End If


                ' Factor in the zone effectiveness for this player
                ' Factor in this zone effectiveness
                Dim total, i As Integer
                total = 0
                For i = 1 To 5
                    total = total + mInGame(mWorking.Defenders, i).Rating_DefenseAware(mPossession.DefenseSet)
                Next i
                ' The team's average awareness for this set, plus 35 and capped at 100, scales the
                ' steal number. An average of 50 gives 85, so intDef is cut to 85%.
                total = Int(total / 5) + 35

                If total > 100 Then
                    total = 100
                End If

                intDef = Int(intDef * (total / 100))


            Else
                intDef = -100
                intDefender = 0

            End If

            ' Change based upon the location of defense vs the ball.
            ' If the passer is near the basket, then the odds of the steal downgrades.
            If mWorking.BallPosition <= 5 Then
                intDef = Int(intDef * 1)

            ElseIf mWorking.BallPosition <= 9 Then
                intDef = Int(intDef * 1.025)

            ElseIf mWorking.BallPosition <= 11 Or mWorking.BallPosition = 14 Then
                intDef = Int(intDef * 1.05)

            Else
                intDef = Int(intDef * 1.1)

            End If

        End If

        ' Offense numbers are the handling ability for the passer to throw then ball.
        intOff = 40 + Int(0.25 * mInGame(mWorking.Possession, mWorking.PotentialAssistBy).Rating_Handling)

        'players that are bad at handling the ball need to hold the ball or they will lose control.
        If mInGame(mWorking.Possession, mWorking.PotentialAssistBy).Position > (mWorking.PotentialAssistBy + 2) Then
            intOff = Int(intOff * 0.5)

        End If

        ' Add in the differential in the offensive and defensive passing system
        If mTeam(mWorking.Possession).TeamOffense / mTeam(mWorking.Defenders).TeamOffense >= 1.25 Then
            intDef = Int(intDef * 0.8)
        ElseIf mTeam(mWorking.Possession).TeamOffense / mTeam(mWorking.Defenders).TeamOffense < 0.75 Then
            intDef = Int(intDef * 1.025)

        End If

        ' Change given if there is a big lead for a team.
        If mWorking.Defenders = 0 And mWorking.ScoreHome - mWorking.ScoreAway >= 20 Then
            intDef = Int(intDef * 0.5)
        ElseIf mWorking.Defenders = 1 And mWorking.ScoreAway - mWorking.ScoreHome >= 20 Then
            intDef = Int(intDef * 0.5)
        End If

        ' Factor in the energy stat for the ballhandler and for the defender not on the ball
        intEnergy = Int((100 - mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Rating_CurrentEnergy) / 10)
        intDef = intDef - intEnergy
        intEnergy = Int((100 - mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_CurrentEnergy) / 10)
        intOff = intOff - intEnergy


        ' Without a defender the steal number is -100, below the offense's minimum.
        If intDefender > 0 Then
            ' Get the random values for the player in order to have the battle
            intRoll = RandomRange(1, 60)
            intDef = intDef + intRoll
        Else
            intDef = -100

        End If
        intRoll = RandomRange(15, 194)

        intOff = intOff + intRoll

        If intDef > intOff Then
            booReturnValue = True
        Else
            booReturnValue = False
        End If

        If booReturnValue = True Then
            mInGameStats(mWorking.Defenders, intDefender).Steals = mInGameStats(mWorking.Defenders, intDefender).Steals + 1
            mWorking.BasketScored = False
            ' On a steal the ball goes to the stealing defender's slot.
            mWorking.PlayerWithBall = intDefender

            DisplayPBP("PassStolen")

        End If

        CheckForStolenPass = booReturnValue

    End Function


    '------------------------------------------------
    ' Check for Stolen Pass Against Pressure Defense
    '------------------------------------------------
    Private Function CheckForStolenPressPass(ByVal intOff As Integer, ByVal intDef As Integer) As Boolean
        Dim intDef1 As Integer
        Dim intOff1 As Integer
        Dim intRoll As Integer
        Dim booReturnValue As Boolean
        Dim intEnergy As Integer

        intDefender = intDef

        ' Calculate the steal number
        intDef1 = mInGame(mWorking.Defenders, intDef).Rating_Steal * 0.2 + 30

        ' Athletic tiers scale the base: 90+ x1.5, 80+ x1.3, 70+ x1.1, 50+ x1, and below that
        ' x0.9.
        If mInGame(mWorking.Defenders, intDef).Rating_Athletic >= 90 Then
            intDef1 = Int(intDef1 * 1.5)
        ElseIf mInGame(mWorking.Defenders, intDef).Rating_Athletic >= 80 Then
            intDef1 = Int(intDef1 * 1.3)
        ElseIf mInGame(mWorking.Defenders, intDef).Rating_Athletic >= 70 Then
            intDef1 = Int(intDef1 * 1.1)
        ElseIf mInGame(mWorking.Defenders, intDef).Rating_Athletic >= 50 Then
            intDef1 = Int(intDef1 * 1)
        Else
            intDef1 = Int(intDef1 * 0.9)
        End If

        ' Offense numbers are the handling ability for the passer to throw then ball.
        intOff1 = 40 + Int(0.25 * mInGame(mWorking.Possession, intOff).Rating_Handling)

        ' Factor in the energy stat for the ballhandler and for the defender not on the ball
        intEnergy = Int((100 - mInGame(mWorking.Defenders, intDef).Rating_CurrentEnergy) / 5)
        intDef1 = intDef1 - intEnergy
        intEnergy = Int((100 - mInGame(mWorking.Possession, intOff).Rating_CurrentEnergy) / 10)
        intOff1 = intOff1 - intEnergy

        ' Get the random values for the player in order to have the battle
        intRoll = RandomRange(1, 10)
        intDef1 = intDef1 + intRoll
        intRoll = RandomRange(1, 15)
        intOff1 = intOff1 + intRoll

        If intDef1 > intOff1 Then
            booReturnValue = True
        Else
            booReturnValue = False
        End If

        If booReturnValue = True Then

            mPossession.PlayerDecision = "Pass"
            mInGameStats(mWorking.Defenders, intDef).Steals = mInGameStats(mWorking.Defenders, intDef).Steals + 1
            mWorking.BasketScored = False
            mWorking.PlayerWithBall = intDef

            DisplayPBP("PassStolen")

        End If

        CheckForStolenPressPass = booReturnValue

    End Function


    '----------------------------------------------------------
    ' CheckRightPass
    '----------------------------------------------------------
    Private Function CheckRightPass() As Boolean
        Dim booReturn As Boolean
        Dim i As Integer
        Dim booPass As Boolean
        Dim total As Integer
        Dim totalD As Integer

        booReturn = False

        If mPossession.DefenseSet = 1 Then
            'Standard man-to-man defense
            'If the offense is above 7 then the
            'chance for a mistake is high.
            If mPossession.OffenseSet > 7 Then
                booPass = False
            Else
                booPass = True
            End If
        ElseIf mPossession.DefenseSet = 2 Then
            'Aggressive man-to-man
            If mPossession.OffenseSet < 8 Then
                'perimeter or post or zone
                total = 0
                For i = 1 To 5
                    total = total + mInGame(mWorking.Defenders, i).Rating_DefenseAware(mPossession.DefenseSet)
                Next i
                total = Int(total / 5)
                If total >= 50 Then
                    booPass = False
                Else
                    booPass = True
                End If
            ElseIf mPossession.OffenseSet = 8 Or mPossession.OffenseSet = 10 Then
                If RandomRange(1, 100) <= 25 Then
                    'team can adapt
                    booPass = True
                Else
                    booPass = False
                End If
            Else
                booPass = True
            End If
        ElseIf mPossession.DefenseSet = 3 Then
            'standard zone defense
            If mPossession.OffenseSet < 8 Then
                'perimeter or post or zone
                total = 0
                For i = 1 To 5
                    total = total + mInGame(mWorking.Defenders, i).Rating_DefenseAware(mPossession.DefenseSet)
                Next i
                total = Int(total / 5)
                If total >= 50 Then
                    booPass = False
                Else
                    booPass = True
                End If
            ElseIf mPossession.OffenseSet = 9 Or mPossession.OffenseSet = 10 Then
                If RandomRange(1, 100) <= 25 Then
                    'team can adapt
                    booPass = True
                Else
                    booPass = False
                End If
            Else
                booPass = True
            End If
        ElseIf mPossession.DefenseSet = 4 Or mPossession.DefenseSet = 5 Then
            'trapping zone or loose man defense
            If mPossession.OffenseSet < 8 Then
                'perimeter or post or zone
                total = 0
                For i = 1 To 5
                    total = total + mInGame(mWorking.Defenders, i).Rating_DefenseAware(mPossession.DefenseSet)
                Next i
                total = Int(total / 5)
                If total >= 50 Then
                    booPass = False
                Else
                    booPass = True
                End If
            ElseIf mPossession.OffenseSet = 8 Or mPossession.OffenseSet = 9 Then
                If RandomRange(1, 100) <= 25 Then
                    'team can adapt
                    booPass = True
                Else
                    booPass = False
                End If
            Else
                'at 10 is a zone fast
                booPass = True
            End If

        End If


        ' Called plays (OffenseSet > 10) never pass this test, and press sets leave booPass at its
        ' default False. In both cases the function returns False.
        If booPass = True And mPossession.OffenseSet <= 10 Then
            'percentage play
            total = 0
            totalD = 0
            For i = 1 To 5
                total = total + mInGame(mWorking.Possession, i).Rating_OffenseAware(mPossession.OffenseSet)
                totalD = totalD + mInGame(mWorking.Defenders, i).Rating_DefenseAware(mPossession.DefenseSet)
            Next i
            total = Int(total / 5)
            ' Worked example: an offense awareness average of 70 and a defense average of 60 give
            ' totalD 57 and total Int(70 * 0.43) = 30, about a 30% chance of the right pass.
            totalD = Int((totalD / 5) * 0.95)

            total = Int(total * (1 - (totalD / 100)))

            If RandomRange(1, 100) <= total Then
                'Team found the right combination against this defense and will not cause a mistake.
                booReturn = True
            Else
                booReturn = False
            End If

        End If


        CheckRightPass = booReturn
    End Function
    '-------------------------------------------------------
    ' Factor in 10 seconds
    '-------------------------------------------------------
    Public Function CheckForTenSeconds() As Boolean
        ' Check to see if dribbler is deemed to be a 10 second threat.

        Dim intRoll As Integer
        Dim booReturnValue As Boolean

        intRoll = 0

        ' Calculate the stat to see that a dribbler released the ball

        intRoll = RandomRange(1, 100)

        ' Factor if the defender on the dribbler is a great defender.
        If mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Rating_Defender >= 90 Then
            intRoll = intRoll + 10
        End If

        ' Determine if 10 seconds occurred
        If intRoll > 99 Then
            booReturnValue = True
            mWorking.IsDeadball = True
            mWorking.IsInbounds = False
            mWorking.IsTimeout = False
            ResetShotClock(True)
            DisplayPBP("TenSeconds")

        Else
            booReturnValue = False
        End If

        CheckForTenSeconds = booReturnValue

    End Function


    '-------------------------------------------------------
    ' Check for Offense Mistake
    '-------------------------------------------------------
    Public Function CheckForOffenseMistake() As Boolean
        Dim intRTWStat As Integer
        Dim intRoll As Integer
        Dim intEnergy As Integer
        Dim booReturnValue As Boolean

        intRTWStat = 0
        ' The stats below stay small, so a turnover against this 1 to 1400 roll is rare. For
        ' example, a pass by a passer with handling 60 and an energy of 80 gives 20 + 2 = 22,
        ' about 1.6%.
        intRoll = RandomRange(1, 1400)

        ' Calculate an offensive mistake
        If mPossession.PlayerDecision = "Shot" Then
            intRTWStat = Int((100 - mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Handling) * 0.35)

        ElseIf mPossession.PlayerDecision = "Pass" Then
            intRTWStat = Int((100 - mInGame(mWorking.Possession, mWorking.PotentialAssistBy).Rating_Handling) * 0.5)
            ' The same Position-versus-slot test used for dribbles raises a passer's mistake
            ' number by half.
            If mInGame(mWorking.Possession, mWorking.PotentialAssistBy).Position > (mWorking.PotentialAssistBy + 2) Then
                intRTWStat = Int(intRTWStat * 1.5)
            End If
        Else
            intRTWStat = Int((100 - mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Handling) * 0.4)

        End If


        ' Larger chance to happen against a press
        If mPossession.DefenseSet >= 6 Then
            intRTWStat = intRTWStat + 2
        End If

        ' Add larger offensive group for better protection passing
        If mTeam(mWorking.Possession).TeamOffense / mTeam(mWorking.Defenders).TeamOffense >= 1.25 Then
            intRTWStat = Int(intRTWStat * 0.9)
        ElseIf mTeam(mWorking.Possession).TeamOffense / mTeam(mWorking.Defenders).TeamOffense < 0.55 Then
            intRTWStat = Int(intRTWStat * 1.05)
        End If

        ' Factor in the energy stat for the offensive player
        intEnergy = Int((100 - mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_CurrentEnergy) / 10)
        intRTWStat = intRTWStat + intEnergy


        If intRTWStat >= intRoll Then
            booReturnValue = True
            mWorking.IsDeadball = True
            mWorking.IsInbounds = False
            mWorking.IsTimeout = False
            ResetShotClock(True)

            If mPossession.PlayerDecision = "Shot" Then
                DisplayPBP("BadShotDribble")
            ElseIf mPossession.PlayerDecision = "Pass" Then
                DisplayPBP("BadPass")
            Else
                DisplayPBP("BadDribble")
            End If

            ' This records the ball handler's assigned defender for the caller.
            intDefender = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
        Else
            booReturnValue = False
        End If

        CheckForOffenseMistake = booReturnValue
    End Function


End Class
