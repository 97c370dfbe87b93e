' Advances the game state: the game clock and shot clock, player energy, where defenders stand on
' a double team, and the offense's play position after a stop. TakeTimeOff and ResetShotClock
' share mWorking's clock fields (HSeconds, Minutes, Seconds, ShotClock), so ResetShotClock reads
' the Minutes and Seconds that TakeTimeOff last derived. FatiguePlayers first drains the on-court
' players in mInGame. How much it drains depends on who has the ball and on mPossession's
' defensive pressure and set. It then recovers every rostered player in mPlayers.
' CheckForDoubleTeam rewrites mWorking's two defense location arrays, and RestartOffense rewrites
' mPossession's OffenseSet, PlayStage and PlayVersion.
Imports EVVITO.ModGlobals
Imports ElectricUI

Partial Public Class gamescreen
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' Acts only when the ball carrier's Doubled flag is 1 and BallPosition is 2 through 15. For
    ''' each position it checks a fixed priority list of DefenseLocation slots. It moves the first
    ''' occupied slot (value above 0) into DefenseLocation2 at the ball's position and zeroes the
    ''' source slot, so that defender is not held in two places. At most one defender moves per
    ''' call, and nothing changes if no listed slot is occupied. E.g. ball at 12 with slot 6 empty
    ''' and slot 8 holding 3: DefenseLocation2(12) becomes 3 and DefenseLocation(8) becomes 0.
    ''' </summary>
    Private Sub CheckForDoubleTeam()
        'this figures who's where if it's doubleteamed
        If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Doubled = 1 AndAlso (mWorking.BallPosition > 1 And mWorking.BallPosition < 16) Then
            ' Positions 2 to 5 each have one candidate slot, 6 to 11 have two and 12 to 15 have
            ' three, tried in the order written.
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
                ' Slot 14 is the first choice for both positions 10 and 11 and the last fallback
                ' for 15.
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

    ''' <summary>
    ''' Runs intSecs off the game clock (HSeconds, total seconds left) and the shot clock, then
    ''' re-derives Minutes and Seconds. intSecs is ByRef: when fewer seconds remain than requested,
    ''' it is cut to the seconds actually left and the caller sees the reduced value. That trimmed
    ''' value is what goes into TimeOffClock, minutes played and the time-since-timeout counters.
    ''' E.g. HSeconds 10 and intSecs 15: HSeconds goes to -5, then intSecs becomes 10 and HSeconds
    ''' 0.
    ''' </summary>
    Public Sub TakeTimeOff(ByRef intSecs As Integer)
        Dim intTeam As Integer
        Dim intPlayer As Integer
        Dim intMinutes As Integer

        ' Minutes from before the change, kept for the media timeout check further down.
        intMinutes = mWorking.Minutes
        mWorking.HSeconds = mWorking.HSeconds - intSecs
        ' The shot clock is reduced by the full requested amount, before intSecs is trimmed, and
        ' is not floored here.
        mWorking.ShotClock = mWorking.ShotClock - intSecs

        If mWorking.HSeconds < 0 Then
            intSecs = intSecs + mWorking.HSeconds
            mWorking.HSeconds = 0
        End If

        ' E.g. HSeconds 905 gives Seconds 5 and Minutes 15.
        mWorking.Seconds = mWorking.HSeconds Mod 60
        mWorking.Minutes = CInt(Int(mWorking.HSeconds / 60))

        If mWorking.Seconds <= 0 And mWorking.Minutes <= 0 Then
            mWorking.Seconds = 0
            mWorking.Minutes = 0
        End If

        mWorking.TimeOffClock += intSecs

        ' Players in slots 1 to 5 of both teams are credited with the trimmed elapsed seconds.
        For intTeam = 0 To 1
            For intPlayer = 1 To 5 'need to update the minutes for this timeout
                mInGameStats(intTeam, intPlayer).SecondsPlayed += intSecs
            Next intPlayer
        Next intTeam

        ' A media timeout is flagged only when this call takes the minute value from exactly 16 to
        ' 15, 12 to 11, 8 to 7 or 4 to 3. A single call that skips past a whole minute, say from
        ' 16 to 14, does not set it.
        If (intMinutes = 16 And mWorking.Minutes = 15) Or (intMinutes = 12 And mWorking.Minutes = 11) Or (intMinutes = 8 And mWorking.Minutes = 7) Or (intMinutes = 4 And mWorking.Minutes = 3) Then
            mWorking.MediaTimeOut = True
        End If

        ' Both teams' time-since-timeout counters grow by the same trimmed amount.
        intHTimeSinceTO += intSecs
        intVTimeSinceTO += intSecs
    End Sub

    ''' <summary>
    ''' Sets the shot clock to 30 when bFull is True, else 20, but caps it at the game seconds left
    ''' once Minutes is 0. With 1:10 left it gets the full value; with 0:12 left it becomes 12.
    ''' </summary>
    Private Sub ResetShotClock(bFull As Boolean)
        If bFull = True Then
            If mWorking.Minutes > 0 Then
                mWorking.ShotClock = 30
            ElseIf mWorking.Seconds >= 30 Then
                mWorking.ShotClock = 30
            Else
                mWorking.ShotClock = mWorking.Seconds
            End If
        Else
            If mWorking.Minutes > 0 Then
                mWorking.ShotClock = 20
            ElseIf mWorking.Seconds >= 20 Then
                mWorking.ShotClock = 20
            Else
                mWorking.ShotClock = mWorking.Seconds
            End If
        End If
    End Sub

    ''' <summary>
    ''' Every energy change here uses 9 * (0.075 - Energy * Endurance / 150000) times a multiplier.
    ''' The amount therefore shrinks as energy and endurance rise, and it turns negative once Energy
    ''' * Endurance passes 11250. E.g. energy 100 and endurance 60: 100*60/150000 = 0.04, then 0.035
    ''' * 9 = 0.315, and times 1.15 about 0.36 is lost.
    ''' </summary>
    Private Sub FatiguePlayers()
        Dim intT As Integer
        Dim intP As Integer
        Dim intNumPlayers As Integer

        For intT = 0 To 1
            ' The team with the ball, and a defense playing pressure 2 or lower, get the smallest
            ' drain. Defensive pressure 3 takes the next branch with more drain. Any other
            ' pressure value on defense falls to the last branch with the largest multipliers.
            If mWorking.Possession = intT Or (mWorking.Defenders = intT And mPossession.DefensePressure <= 2) Then
                For intP = 1 To 5
                    ' In each branch, Rating_Scoring above 30 gets the lower multiplier of its
                    ' pair, and DefenseSet 6 to 9 raises the multiplier, e.g. 1.66 instead of 1.15
                    ' here.
                    If mInGame(intT, intP).Rating_Scoring > 30 Then
                        If mPossession.DefenseSet >= 6 And mPossession.DefenseSet <= 9 Then
                            mInGame(intT, intP).Rating_CurrentEnergy -= 9 * (0.075 - mInGame(intT, intP).Rating_CurrentEnergy * mInGame(intT, intP).Rating_Endurance / 150000) * 1.66
                        Else
                            mInGame(intT, intP).Rating_CurrentEnergy -= 9 * (0.075 - mInGame(intT, intP).Rating_CurrentEnergy * mInGame(intT, intP).Rating_Endurance / 150000) * 1.15
                        End If
                        ' On-court energy gets only a floor of 0 here; when the bracketed term is
                        ' negative the subtraction raises energy with no upper cap.
                        If mInGame(intT, intP).Rating_CurrentEnergy < 0 Then mInGame(intT, intP).Rating_CurrentEnergy = 0
                    Else
                        If mPossession.DefenseSet >= 6 And mPossession.DefenseSet <= 9 Then
                            mInGame(intT, intP).Rating_CurrentEnergy -= 9 * (0.075 - mInGame(intT, intP).Rating_CurrentEnergy * mInGame(intT, intP).Rating_Endurance / 150000) * 1.92
                        Else
                            mInGame(intT, intP).Rating_CurrentEnergy -= 9 * (0.075 - mInGame(intT, intP).Rating_CurrentEnergy * mInGame(intT, intP).Rating_Endurance / 150000) * 1.41
                        End If
                        If mInGame(intT, intP).Rating_CurrentEnergy < 0 Then mInGame(intT, intP).Rating_CurrentEnergy = 0
                    End If
                Next intP
            ElseIf mPossession.DefensePressure = 3 Then
                For intP = 1 To 5
                    If mInGame(intT, intP).Rating_Scoring > 30 Then
                        If mPossession.DefenseSet >= 6 And mPossession.DefenseSet <= 9 Then
                            mInGame(intT, intP).Rating_CurrentEnergy -= 9 * (0.075 - mInGame(intT, intP).Rating_CurrentEnergy * mInGame(intT, intP).Rating_Endurance / 150000) * 3.07
                        Else
                            mInGame(intT, intP).Rating_CurrentEnergy -= 9 * (0.075 - mInGame(intT, intP).Rating_CurrentEnergy * mInGame(intT, intP).Rating_Endurance / 150000) * 1.62
                        End If
                        If mInGame(intT, intP).Rating_CurrentEnergy < 0 Then mInGame(intT, intP).Rating_CurrentEnergy = 0
                    Else
                        If mPossession.DefenseSet >= 6 And mPossession.DefenseSet <= 9 Then
                            mInGame(intT, intP).Rating_CurrentEnergy -= 9 * (0.075 - mInGame(intT, intP).Rating_CurrentEnergy * mInGame(intT, intP).Rating_Endurance / 150000) * 3.71
                        Else
                            mInGame(intT, intP).Rating_CurrentEnergy -= 9 * (0.075 - mInGame(intT, intP).Rating_CurrentEnergy * mInGame(intT, intP).Rating_Endurance / 150000) * 2.03
                        End If
                        If mInGame(intT, intP).Rating_CurrentEnergy < 0 Then mInGame(intT, intP).Rating_CurrentEnergy = 0
                    End If
                Next intP
            Else
                ' This branch has no Rating_Scoring split: all five players use 5.67 for
                ' DefenseSet 6 to 9, else 2.28.
                For intP = 1 To 5
                    If mPossession.DefenseSet >= 6 And mPossession.DefenseSet <= 9 Then
                        mInGame(intT, intP).Rating_CurrentEnergy -= 9 * (0.075 - mInGame(intT, intP).Rating_CurrentEnergy * mInGame(intT, intP).Rating_Endurance / 150000) * 5.67
                    Else
                        mInGame(intT, intP).Rating_CurrentEnergy -= 9 * (0.075 - mInGame(intT, intP).Rating_CurrentEnergy * mInGame(intT, intP).Rating_Endurance / 150000) * 2.28
                    End If
                    If mInGame(intT, intP).Rating_CurrentEnergy < 0 Then mInGame(intT, intP).Rating_CurrentEnergy = 0
                Next intP
            End If
        Next intT

        ' Recovery pass over every rostered player in mPlayers, not just the five on-court mInGame
        ' slots. The multiplier is 2 for Rating_Scoring above 30 and 1.2 otherwise, and the result
        ' is clamped to 0 through 100. E.g. energy 50 and endurance 60: 50*60/150000 = 0.02, then
        ' 0.055 * 9 = 0.495, and times 2 about 0.99 is gained.
        For intT = 0 To 1
            intNumPlayers = mTeam(intT).NumPlayers
            For intP = 1 To intNumPlayers
                If mPlayers(intT, intP).Rating_Scoring > 30 Then
                    mPlayers(intT, intP).Rating_CurrentEnergy += 9 * (0.075 - mPlayers(intT, intP).Rating_CurrentEnergy * mPlayers(intT, intP).Rating_Endurance / 150000) * 2
                Else
                    mPlayers(intT, intP).Rating_CurrentEnergy += 9 * (0.075 - mPlayers(intT, intP).Rating_CurrentEnergy * mPlayers(intT, intP).Rating_Endurance / 150000) * 1.2
                End If
                If mPlayers(intT, intP).Rating_CurrentEnergy > 100 Then
                    mPlayers(intT, intP).Rating_CurrentEnergy = 100
                ElseIf mPlayers(intT, intP).Rating_CurrentEnergy < 0 Then
                    mPlayers(intT, intP).Rating_CurrentEnergy = 0
                End If
            Next intP
        Next intT

        ' Players with InjuryID above 0 are capped at Rating_MaxHealth after recovery. The 0 to
        ' 100 clamp then runs again, so the final value stays in that range whatever
        ' Rating_MaxHealth holds.
        For intT = 0 To 1
            intNumPlayers = mTeam(intT).NumPlayers
            For intP = 1 To intNumPlayers
                If mPlayers(intT, intP).InjuryID > 0 Then 'make sure they can't get back above their injury max
                    If mPlayers(intT, intP).Rating_CurrentEnergy > mPlayers(intT, intP).Rating_MaxHealth Then
                        mPlayers(intT, intP).Rating_CurrentEnergy = mPlayers(intT, intP).Rating_MaxHealth
                    End If
                End If
                If mPlayers(intT, intP).Rating_CurrentEnergy > 100 Then
                    mPlayers(intT, intP).Rating_CurrentEnergy = 100
                ElseIf mPlayers(intT, intP).Rating_CurrentEnergy < 0 Then
                    mPlayers(intT, intP).Rating_CurrentEnergy = 0
                End If
            Next intP
        Next intT
    End Sub

    ''' <summary>
    ''' Resets or advances the offense's play after a stop, with iOff choosing the rule. Modes 1 and
    ''' 7 both clear OffenseSet and go back to stage 1. An iOff outside 1 to 7 changes nothing.
    ''' </summary>
    Private Sub RestartOffense(iOff As Integer)
        If iOff = 1 Then
            mPossession.OffenseSet = 0
            mPossession.PlayStage = 1
        ElseIf iOff = 2 Then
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
        ElseIf iOff = 3 Then 'step was interupted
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
        ElseIf iOff = 4 Then 'step was interupted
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
        ElseIf iOff = 5 Then 'step was interupted
            If mPossession.PlayVersion = 1 Then
                mPossession.PlayStage = 1
            ElseIf mPossession.PlayVersion = 2 Then
                mPossession.PlayStage = 1
            Else
                mPossession.OffenseSet = 0
                mPossession.PlayStage = 1
            End If
        ElseIf iOff = 6 Then 'step was interupted
            mPossession.PlayStage = 1
            ' The new version comes from RandomRange(1, 4) and does not depend on the previous
            ' version.
            Dim iRnd As Integer = RandomRange(1, 4)
            mPossession.PlayVersion = iRnd
        ElseIf iOff = 7 Then
            mPossession.OffenseSet = 0
            mPossession.PlayStage = 1
        End If
    End Sub
End Class
