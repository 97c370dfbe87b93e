' Keeps the shared game state in mWorking, mPossession, mInGame, mPlayers and mInGameStats up to
' date as simulated play moves on. TakeTimeOff drives the clock: it takes elapsed seconds off the
' half clock and shot clock, credits playing time, raises media timeouts, and every 25 accumulated
' seconds advances the scoreboard image through UpdateTableBoard. FatiguePlayers drains on-court
' energy according to possession and defensive pressure, then regenerates and clamps whole
' rosters. ResetShotClock limits the shot clock by the game time left, CheckForDoubleTeam moves
' one defender into a second-layer slot beside the ball, and RestartOffense chooses the next play
' stage and version.
Imports ElectricUI

Partial Public Class gamescreen2d
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    'Variables for the game

    Private Sub CheckForDoubleTeam()
        ' Acts only when the ball handler is flagged Doubled = 1 and BallPosition is 2 through 15.
        ' For each position, candidate DefenseLocation slots are tried in a fixed priority order.
        ' The first occupied one (value > 0) is copied into DefenseLocation2 at the ball's index
        ' and then cleared, so at most one defender moves per call. For example, with the ball at
        ' 12, slot 6 empty and slot 8 holding 4, the result is DefenseLocation2(12) = 4 and
        ' DefenseLocation(8) = 0. If no candidate slot is occupied, nothing changes.
        If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Doubled = 1 And mWorking.BallPosition > 1 And mWorking.BallPosition < 16 Then
            If mWorking.BallPosition = 2 Then
                If mWorking.DefenseLocation(1) > 0 Then
                    mWorking.DefenseLocation2(2) = mWorking.DefenseLocation(1)
                    mWorking.DefenseLocation(1) = 0
                End If
            ElseIf mWorking.BallPosition = 3 Then
                If mWorking.DefenseLocation(1) > 0 Then
                    mWorking.DefenseLocation2(3) = mWorking.DefenseLocation(1)
                    mWorking.DefenseLocation(1) = 0
                End If
            ElseIf mWorking.BallPosition = 4 Then
                If mWorking.DefenseLocation(2) > 0 Then
                    mWorking.DefenseLocation2(4) = mWorking.DefenseLocation(2)
                    mWorking.DefenseLocation(2) = 0
                End If
            ElseIf mWorking.BallPosition = 5 Then
                If mWorking.DefenseLocation(3) > 0 Then
                    mWorking.DefenseLocation2(5) = mWorking.DefenseLocation(3)
                    mWorking.DefenseLocation(3) = 0
                End If
            ElseIf mWorking.BallPosition = 6 Then
                ' From position 6 on, several source slots compete for the same target. The
                ' earlier test wins, so here slot 10 is taken before slot 2 even if both are
                ' filled.
                If mWorking.DefenseLocation(10) > 0 Then
                    mWorking.DefenseLocation2(6) = mWorking.DefenseLocation(10)
                    mWorking.DefenseLocation(10) = 0
                ElseIf mWorking.DefenseLocation(2) > 0 Then
                    mWorking.DefenseLocation2(6) = mWorking.DefenseLocation(2)
                    mWorking.DefenseLocation(2) = 0
                End If
            ElseIf mWorking.BallPosition = 7 Then
                If mWorking.DefenseLocation(11) > 0 Then
                    mWorking.DefenseLocation2(7) = mWorking.DefenseLocation(11)
                    mWorking.DefenseLocation(11) = 0
                ElseIf mWorking.DefenseLocation(3) > 0 Then
                    mWorking.DefenseLocation2(7) = mWorking.DefenseLocation(3)
                    mWorking.DefenseLocation(3) = 0
                End If
            ElseIf mWorking.BallPosition = 8 Then
                If mWorking.DefenseLocation(4) > 0 Then
                    mWorking.DefenseLocation2(8) = mWorking.DefenseLocation(4)
                    mWorking.DefenseLocation(4) = 0
                ElseIf mWorking.DefenseLocation(6) > 0 Then
                    mWorking.DefenseLocation2(8) = mWorking.DefenseLocation(6)
                    mWorking.DefenseLocation(6) = 0
                End If
            ElseIf mWorking.BallPosition = 9 Then
                If mWorking.DefenseLocation(5) > 0 Then
                    mWorking.DefenseLocation2(9) = mWorking.DefenseLocation(5)
                    mWorking.DefenseLocation(5) = 0
                ElseIf mWorking.DefenseLocation(7) > 0 Then
                    mWorking.DefenseLocation2(9) = mWorking.DefenseLocation(7)
                    mWorking.DefenseLocation(7) = 0
                End If
            ElseIf mWorking.BallPosition = 10 Then
                If mWorking.DefenseLocation(14) > 0 Then
                    mWorking.DefenseLocation2(10) = mWorking.DefenseLocation(14)
                    mWorking.DefenseLocation(14) = 0
                ElseIf mWorking.DefenseLocation(6) > 0 Then
                    mWorking.DefenseLocation2(10) = mWorking.DefenseLocation(6)
                    mWorking.DefenseLocation(6) = 0
                End If
            ElseIf mWorking.BallPosition = 11 Then
                If mWorking.DefenseLocation(14) > 0 Then
                    mWorking.DefenseLocation2(11) = mWorking.DefenseLocation(14)
                    mWorking.DefenseLocation(14) = 0
                ElseIf mWorking.DefenseLocation(7) > 0 Then
                    mWorking.DefenseLocation2(11) = mWorking.DefenseLocation(7)
                    mWorking.DefenseLocation(7) = 0
                End If
            ElseIf mWorking.BallPosition = 12 Then
                If mWorking.DefenseLocation(6) > 0 Then
                    mWorking.DefenseLocation2(12) = mWorking.DefenseLocation(6)
                    mWorking.DefenseLocation(6) = 0
                ElseIf mWorking.DefenseLocation(8) > 0 Then
                    mWorking.DefenseLocation2(12) = mWorking.DefenseLocation(8)
                    mWorking.DefenseLocation(8) = 0
                ElseIf mWorking.DefenseLocation(15) > 0 Then
                    mWorking.DefenseLocation2(12) = mWorking.DefenseLocation(15)
                    mWorking.DefenseLocation(15) = 0
                End If
            ElseIf mWorking.BallPosition = 13 Then
                If mWorking.DefenseLocation(7) > 0 Then
                    mWorking.DefenseLocation2(13) = mWorking.DefenseLocation(7)
                    mWorking.DefenseLocation(7) = 0
                ElseIf mWorking.DefenseLocation(9) > 0 Then
                    mWorking.DefenseLocation2(13) = mWorking.DefenseLocation(9)
                    mWorking.DefenseLocation(9) = 0
                ElseIf mWorking.DefenseLocation(15) > 0 Then
                    mWorking.DefenseLocation2(13) = mWorking.DefenseLocation(15)
                    mWorking.DefenseLocation(15) = 0
                End If
            ElseIf mWorking.BallPosition = 14 Then
                If mWorking.DefenseLocation(11) > 0 Then
                    mWorking.DefenseLocation2(14) = mWorking.DefenseLocation(11)
                    mWorking.DefenseLocation(11) = 0
                ElseIf mWorking.DefenseLocation(10) > 0 Then
                    mWorking.DefenseLocation2(14) = mWorking.DefenseLocation(10)
                    mWorking.DefenseLocation(10) = 0
                ElseIf mWorking.DefenseLocation(1) > 0 Then
                    mWorking.DefenseLocation2(14) = mWorking.DefenseLocation(1)
                    mWorking.DefenseLocation(1) = 0
                End If
            ElseIf mWorking.BallPosition = 15 Then
                If mWorking.DefenseLocation(11) > 0 Then
                    mWorking.DefenseLocation2(15) = mWorking.DefenseLocation(11)
                    mWorking.DefenseLocation(11) = 0
                ElseIf mWorking.DefenseLocation(10) > 0 Then
                    mWorking.DefenseLocation2(15) = mWorking.DefenseLocation(10)
                    mWorking.DefenseLocation(10) = 0
                ElseIf mWorking.DefenseLocation(14) > 0 Then
                    mWorking.DefenseLocation2(15) = mWorking.DefenseLocation(14)
                    mWorking.DefenseLocation(14) = 0
                End If
            End If
        End If
    End Sub

    Private Sub UpdateTableBoard()

        Dim strString As String

        MaxBoards = 7

        ' Steps a (BoardNumber, BoardVersion) state machine on each call: 0 → 1_1 → 1_2 → 2_1 → …
        ' → 7_2 → blank → 1_1 again. That gives 14 images, then one call that clears the board. On
        ' the wrap, BoardVersion ends up 1 rather than 0, but this has no effect because the next
        ' call sees BoardNumber 0 and restarts at 1_1.
        If BoardNumber = 0 Then
            BoardNumber = 1
            BoardVersion = 1
        Else
            If BoardVersion = 1 Then
                BoardNumber = BoardNumber
                BoardVersion = 2
            Else
                If BoardNumber = MaxBoards Then
                    BoardNumber = 0
                    BoardVersion = 0
                Else
                    BoardNumber = BoardNumber + 1
                    BoardVersion = 1
                End If
                BoardVersion = 1
            End If
        End If

        If BoardNumber = 0 Then
            strString = ""
        Else
            ' For example, board 3 in version 2 becomes the file 3_2.jpg in the boards folder.
            strString = "<img src=app://html/images/gamescreen2d/boards/" & BoardNumber & "_" & BoardVersion & ".jpg>"
        End If

        ' Replaces the content of the tableboard element. The empty string used for board 0 leaves
        ' it blank.
        g_webUI.html("#tableboard", strString, False)

    End Sub

    Private Sub ResetShotClock(ByVal bFull As Boolean)
        'True = Reset to Full
        'False = Reset to at least 20 seconds

        If bFull Then
            ' A full reset gives 30 seconds unless less than 30 seconds remain in the period. In
            ' that case the shot clock equals the game seconds left, e.g. 0:18 remaining gives 18.
            ' Minutes > 0 guarantees at least 60 seconds remain.
            If mWorking.Minutes > 0 Then
                mWorking.ShotClock = 30
            Else
                If mWorking.Seconds >= 30 Then
                    mWorking.ShotClock = 30
                Else
                    mWorking.ShotClock = mWorking.Seconds
                End If
            End If
        Else
            ' A partial reset only raises a shot clock below 20 up to 20 and never lowers a higher
            ' one, except near the end. With under 20 game seconds left, it is set to the seconds
            ' remaining even if that lowers it, e.g. shot clock 25 at 0:15 becomes 15.
            If mWorking.Minutes > 0 Then
                If mWorking.ShotClock < 20 Then
                    mWorking.ShotClock = 20
                End If
            Else
                If mWorking.Seconds >= 20 Then
                    If mWorking.ShotClock < 20 Then
                        mWorking.ShotClock = 20
                    End If
                Else
                    mWorking.ShotClock = mWorking.Seconds
                End If
            End If
        End If

    End Sub

    Private Sub FatiguePlayers()

        Dim t As Integer
        Dim k As Integer
        Dim dblStamCost As Double

        ' Each team gets one of three drain tiers. The team with the ball always hits the first
        ' test, so it always uses the mildest multipliers. The defending team uses the first tier
        ' when DefensePressure is 2 or less, the second at exactly 3, and the third for anything
        ' higher.
        For t = 0 To 1

            'Store if Team has Ball or Defensive Pressure is not full court
            'Use Stat based Fatigue
            If mWorking.Possession = t Or (mWorking.Defenders = t And mPossession.DefensePressure <= 2) Then

                For k = 1 To 5

                    'Some Stamina Drain
                    If mInGame(t, k).Rating_Scoring > 30 Then
                        ' DefenseSet values 6 through 9 get the larger multiplier in every tier.
                        ' Rating_Scoring above 30 versus 30 or less picks between two multiplier
                        ' pairs.
                        If mPossession.DefenseSet >= 6 And mPossession.DefenseSet <= 9 Then
                            'Pressing Defenses are rough on Starters
                            dblStamCost = 0.075 - (mInGame(t, k).Rating_CurrentEnergy * mInGame(t, k).Rating_Endurance) / 150000
                            mInGame(t, k).Rating_CurrentEnergy = mInGame(t, k).Rating_CurrentEnergy - ((9) * dblStamCost) * 1.66
                        Else
                            dblStamCost = 0.075 - (mInGame(t, k).Rating_CurrentEnergy * mInGame(t, k).Rating_Endurance) / 150000
                            mInGame(t, k).Rating_CurrentEnergy = mInGame(t, k).Rating_CurrentEnergy - ((9) * dblStamCost) * 1.15
                        End If
                        ' The drain only clamps at 0. The upper bound of 100 is applied later to
                        ' mPlayers, not to mInGame.
                        If mInGame(t, k).Rating_CurrentEnergy < 0 Then
                            mInGame(t, k).Rating_CurrentEnergy = 0
                        End If
                    Else 'Bench Players
                        If mPossession.DefenseSet >= 6 And mPossession.DefenseSet <= 9 Then
                            'Pressing Defenses are rough on Bench Players
                            dblStamCost = 0.075 - (mInGame(t, k).Rating_CurrentEnergy * mInGame(t, k).Rating_Endurance) / 150000
                            mInGame(t, k).Rating_CurrentEnergy = mInGame(t, k).Rating_CurrentEnergy - ((9) * dblStamCost) * 1.92
                        Else
                            dblStamCost = 0.075 - (mInGame(t, k).Rating_CurrentEnergy * mInGame(t, k).Rating_Endurance) / 150000
                            mInGame(t, k).Rating_CurrentEnergy = mInGame(t, k).Rating_CurrentEnergy - ((9) * dblStamCost) * 1.41
                        End If
                        If mInGame(t, k).Rating_CurrentEnergy < 0 Then
                            mInGame(t, k).Rating_CurrentEnergy = 0
                        End If
                    End If
                Next

            ElseIf mPossession.DefensePressure = 3 Then
                'Use Stat based Fatigue

                For k = 1 To 5

                    'Both sides lose less stamina than on defense vs hold
                    If mInGame(t, k).Rating_Scoring > 30 Then
                        ' The pressure-3 tier uses heavier multipliers for the defending team:
                        ' 3.07/1.62 for higher-rated scorers and 3.71/2.03 for the rest.
                        If mPossession.DefenseSet >= 6 And mPossession.DefenseSet <= 9 Then
                            'Pressing Defenses are rough on Starters
                            dblStamCost = 0.075 - (mInGame(t, k).Rating_CurrentEnergy * mInGame(t, k).Rating_Endurance) / 150000
                            mInGame(t, k).Rating_CurrentEnergy = mInGame(t, k).Rating_CurrentEnergy - ((9) * dblStamCost) * 3.07
                        Else
                            dblStamCost = 0.075 - (mInGame(t, k).Rating_CurrentEnergy * mInGame(t, k).Rating_Endurance) / 150000
                            mInGame(t, k).Rating_CurrentEnergy = mInGame(t, k).Rating_CurrentEnergy - ((9) * dblStamCost) * 1.62
                        End If
                        If mInGame(t, k).Rating_CurrentEnergy < 0 Then
                            mInGame(t, k).Rating_CurrentEnergy = 0
                        End If
                    Else 'Bench Players
                        If mPossession.DefenseSet >= 6 And mPossession.DefenseSet <= 9 Then
                            'Pressing Defenses are rough on Bench Players
                            dblStamCost = 0.075 - (mInGame(t, k).Rating_CurrentEnergy * mInGame(t, k).Rating_Endurance) / 150000
                            mInGame(t, k).Rating_CurrentEnergy = mInGame(t, k).Rating_CurrentEnergy - ((9) * dblStamCost) * 3.71
                        Else
                            dblStamCost = 0.075 - (mInGame(t, k).Rating_CurrentEnergy * mInGame(t, k).Rating_Endurance) / 150000
                            mInGame(t, k).Rating_CurrentEnergy = mInGame(t, k).Rating_CurrentEnergy - ((9) * dblStamCost) * 2.03
                        End If
                        If mInGame(t, k).Rating_CurrentEnergy < 0 Then
                            mInGame(t, k).Rating_CurrentEnergy = 0
                        End If
                    End If
                Next

            Else
                'Use Stat based Fatigue
                For k = 1 To 5

                    ' The highest-pressure tier ignores Rating_Scoring and uses 5.67 when
                    ' pressing, otherwise 2.28, for all five on-court slots.
                    If mPossession.DefenseSet >= 6 And mPossession.DefenseSet <= 9 Then
                        'Pressing Defenses are rough on Starters
                        dblStamCost = 0.075 - (mInGame(t, k).Rating_CurrentEnergy * mInGame(t, k).Rating_Endurance) / 150000
                        mInGame(t, k).Rating_CurrentEnergy = mInGame(t, k).Rating_CurrentEnergy - ((9) * dblStamCost) * 5.67
                    Else
                        dblStamCost = 0.075 - (mInGame(t, k).Rating_CurrentEnergy * mInGame(t, k).Rating_Endurance) / 150000
                        mInGame(t, k).Rating_CurrentEnergy = mInGame(t, k).Rating_CurrentEnergy - ((9) * dblStamCost) * 2.28
                    End If
                    If mInGame(t, k).Rating_CurrentEnergy < 0 Then
                        mInGame(t, k).Rating_CurrentEnergy = 0
                    End If
                Next
            End If
        Next

        'Offense and Defense Regen
        For t = 0 To 1
            ' Regeneration covers every roster entry 1..NumPlayers in mPlayers, using the same
            ' cost formula with a positive sign. With the earlier numbers (9 × cost = 0.387), a
            ' player with Rating_Scoring above 30 gains 0.774 and one at 30 or below gains about
            ' 0.464.
            For k = 1 To mTeam(t).NumPlayers
                If Me.mPlayers(t, k).Rating_Scoring > 30 Then
                    dblStamCost = 0.075 - (mPlayers(t, k).Rating_CurrentEnergy * mPlayers(t, k).Rating_Endurance) / 150000
                    mPlayers(t, k).Rating_CurrentEnergy = mPlayers(t, k).Rating_CurrentEnergy + ((9) * dblStamCost) * 2
                Else
                    dblStamCost = 0.075 - (mPlayers(t, k).Rating_CurrentEnergy * mPlayers(t, k).Rating_Endurance) / 150000
                    mPlayers(t, k).Rating_CurrentEnergy = mPlayers(t, k).Rating_CurrentEnergy + ((9) * dblStamCost) * 1.2
                End If
                ' Keeps energy within 0..100 after regeneration.
                If mPlayers(t, k).Rating_CurrentEnergy > 100 Then
                    mPlayers(t, k).Rating_CurrentEnergy = 100
                ElseIf mPlayers(t, k).Rating_CurrentEnergy < 0 Then
                    mPlayers(t, k).Rating_CurrentEnergy = 0
                End If
            Next
        Next

        For t = 0 To 1
            For k = 1 To Me.mTeam(t).NumPlayers

                ' Players with a nonzero InjuryID cannot have more energy than their
                ' Rating_MaxHealth. This cap runs after regeneration, so an injured player's
                ' recovery stops at that ceiling.
                If mPlayers(t, k).InjuryID > 0 Then
                    If mPlayers(t, k).Rating_CurrentEnergy > mPlayers(t, k).Rating_MaxHealth Then
                        mPlayers(t, k).Rating_CurrentEnergy = mPlayers(t, k).Rating_MaxHealth
                    End If
                End If

                ' Clamps again because Rating_MaxHealth itself is not range-checked here.
                If mPlayers(t, k).Rating_CurrentEnergy > 100 Then
                    mPlayers(t, k).Rating_CurrentEnergy = 100
                ElseIf mPlayers(t, k).Rating_CurrentEnergy < 0 Then
                    mPlayers(t, k).Rating_CurrentEnergy = 0
                End If
            Next
        Next
    End Sub

    Private Sub RestartOffense(ByVal iOff As Integer)
        'Value 1-7 determines how to restart plays
        '*1:  Stack Offense = Go back to Strat 1, Stage 1, Version 1
        '*2:  Alternating Offense = Same Strat, Same Stage, swap versions
        '*3:  Adaptive Options Offense = Same Stage, swap versions and strats
        '*4:  Random Mixed Offense = Same Strat, Same Stage, alternate versions in order
        '*5:  Fixed Offense = Same Strat, Stage and Version you are on
        '*6:  Transformer Offense = Randomly Choose a version on the strat you are using
        '*7:  Open Offense = Go to Strat 1, Stage 1, Version 1

        If iOff = 1 Then
            ' Returns to OffenseSet 0 at stage 1 and leaves PlayVersion as it was. iOff 7 does the
            ' same.
            mPossession.OffenseSet = 0
            mPossession.PlayStage = 1
        ElseIf iOff = 2 Then
            ' Always restarts at stage 1 and swaps versions in pairs, 1↔2 and 3↔4. Any other
            ' version is left unchanged.
            mPossession.PlayStage = 1
            If mPossession.PlayVersion = 1 Then
                mPossession.PlayVersion = 2
            ElseIf mPossession.PlayVersion = 2 Then
                mPossession.PlayVersion = 1
            ElseIf mPossession.PlayVersion = 3 Then
                mPossession.PlayVersion = 4
            ElseIf mPossession.PlayVersion = 4 Then
                mPossession.PlayVersion = 3
            End If
        ElseIf iOff = 3 Then
            ' Versions 1 and 2 swap and move to stage 2. Any other version falls back to
            ' OffenseSet 0, stage 1.
            If mPossession.PlayVersion = 1 Then
                mPossession.PlayStage = 2
                mPossession.PlayVersion = 2
            ElseIf mPossession.PlayVersion = 2 Then
                mPossession.PlayStage = 2
                mPossession.PlayVersion = 1
            Else
                mPossession.OffenseSet = 0
                mPossession.PlayStage = 1
            End If
        ElseIf iOff = 4 Then
            ' Cycles the version 1→2→3→4→1 while the stage alternates: version 2 at stage 1, 3 at
            ' stage 2, 4 at stage 1 and 1 at stage 2.
            If mPossession.PlayVersion = 1 Then
                mPossession.PlayStage = 1
                mPossession.PlayVersion = 2
            ElseIf mPossession.PlayVersion = 2 Then
                mPossession.PlayStage = 2
                mPossession.PlayVersion = 3
            ElseIf mPossession.PlayVersion = 3 Then
                mPossession.PlayStage = 1
                mPossession.PlayVersion = 4
            ElseIf mPossession.PlayVersion = 4 Then
                mPossession.PlayStage = 2
                mPossession.PlayVersion = 1
            End If
        ElseIf iOff = 5 Then
            ' Versions 1 and 2 keep the current set and version and only return to stage 1. Other
            ' versions reset to OffenseSet 0.
            If mPossession.PlayVersion = 1 Then
                mPossession.PlayStage = 1
            ElseIf mPossession.PlayVersion = 2 Then
                mPossession.PlayStage = 1
            Else
                mPossession.OffenseSet = 0
                mPossession.PlayStage = 1
            End If
        ElseIf iOff = 6 Then
            ' The stage returns to 1 and the version is drawn from RandomRange(1, 4). Any iOff
            ' outside 1 through 7 leaves the possession untouched.
            mPossession.PlayStage = 1
            Dim iVer As Integer = RandomRange(1, 4)
            mPossession.PlayVersion = iVer
        ElseIf iOff = 7 Then
            mPossession.OffenseSet = 0
            mPossession.PlayStage = 1
        End If

    End Sub

    Public Sub TakeTimeOff(ByRef intSecs As Integer)

        ' intSecs is ByRef. When the half clock runs out, it is cut to the time that actually
        ' elapsed, and the caller sees that reduced value.
        With mWorking
            Dim intT As Integer
            Dim intP As Integer
            Dim intStartMin As Integer
            intStartMin = .Minutes
            .HSeconds = .HSeconds - intSecs
            ' The shot clock is reduced by the full requested amount, before intSecs is adjusted
            ' below.
            .ShotClock = .ShotClock - intSecs
            If .HSeconds < 0 Then
                ' Example: HSeconds 5 and intSecs 8 leave HSeconds at −3. intSecs becomes 8 + (−3)
                ' = 5 and HSeconds is clamped to 0.
                intSecs = intSecs + .HSeconds
                .HSeconds = 0
            End If
            ' Int floors the quotient, so HSeconds 905 gives Minutes 15 and Seconds 5.
            .Seconds = .HSeconds Mod 60
            .Minutes = Int(.HSeconds / 60)
            If .Seconds <= 0 And .Minutes <= 0 Then
                .Seconds = 0
                .Minutes = 0
            End If
            ' From here on, every counter adds the adjusted intSecs, so no time past zero is
            ' credited.
            .TimeOffClock = .TimeOffClock + intSecs
            For intT = 0 To 1
                For intP = 1 To 5
                    ' Only the five on-court slots of each team gain playing time.
                    mInGameStats(intT, intP).SecondsPlayed = mInGameStats(intT, intP).SecondsPlayed + intSecs
                Next
            Next
            ' A media timeout is flagged only when one call moves the minute value from exactly 16
            ' to 15, 12 to 11, 8 to 7 or 4 to 3. For example, 16:03 minus 5 seconds gives 15:58
            ' and triggers it. A single step from 16 straight to 14 would not. The flag is only
            ' set here, never cleared.
            If (intStartMin = 16 And .Minutes = 15) Or (intStartMin = 12 And .Minutes = 11) Or (intStartMin = 8 And .Minutes = 7) Or (intStartMin = 4 And .Minutes = 3) Then
                mWorking.MediaTimeOut = True
            End If
            ' Both teams' time-since-timeout counters advance by the same elapsed seconds.
            intHTimeSinceTO += intSecs
            intVTimeSinceTO += intSecs
            TableBoardSeconds += intSecs
            ' Once 25 or more seconds have built up, the board advances unless FastForward is set.
            ' The counter then returns to 0 either way, dropping any excess, e.g. 24 + 7 = 31
            ' resets to 0 rather than 6.
            If TableBoardSeconds >= 25 Then
                If FastForward Then
                Else
                    UpdateTableBoard()
                End If
                TableBoardSeconds = 0
            End If
        End With
    End Sub

End Class
