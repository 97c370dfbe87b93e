' Simulates fatigue, timeouts, double-team defender shifts and the loss of a pending assist, all
' by editing shared engine state in place. Team index 0 is home and 1 is the visitor. mInGame
' holds each team's five on-court records in slots 1 to 5, and mPlayers and mStats hold the roster
' up to mTeam(t).NumPlayers. FatiguePlayers drains on-court energy in mInGame and recovers roster
' energy in mPlayers. TimeOut copies each on-court record over its roster entry by PlayerID before
' boosting both copies, so they stay equal, then may set plays in mTeam and resets TimeOutTeam to
' -1.
Imports Microsoft.VisualBasic.CompilerServices
Imports System.Math
Imports QlmLicenseLib
Imports System.Windows.Forms
Imports Steamworks
Imports ElectricUI.ElectricControl
Imports Microsoft.Win32

Partial Public Class CSimEngine
    ''' <summary>
    ''' Runs only when the ball handler is flagged Doubled = 1 and BallPosition is 2 through 15; any
    ''' other spot, including 1, changes nothing. It moves at most one defender. The first occupied
    ''' DefenseLocation in a fixed preference list for that spot is copied into DefenseLocation2 at
    ''' the ball's index, and its old slot is set to 0, so the defender never sits in both arrays. A
    ''' value above 0 marks a slot as occupied.
    ''' </summary>
    Private Sub CheckForDoubleTeam()
        'Check for double team
        If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Doubled = 1 Then
            If mWorking.BallPosition > 1 And mWorking.BallPosition < 16 Then
                ' Spots 2 and 3 both draw from slot 1, so the same defender comes over whichever
                ' of those two spots holds the ball.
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
                    ' From spot 6 onward, two or three candidate slots are tried in order, and a
                    ' later one is used only when every earlier one is 0. Example: ball at 8 with
                    ' DefenseLocation(4) = 0 and DefenseLocation(6) = 7 sets DefenseLocation2(8) =
                    ' 7 and clears slot 6.
                    If mWorking.DefenseLocation(10) > 0 Then
                        mWorking.DefenseLocation2(6) = mWorking.DefenseLocation(10)
                        mWorking.DefenseLocation(10) = 0
                    Else
                        If mWorking.DefenseLocation(2) > 0 Then
                            mWorking.DefenseLocation2(6) = mWorking.DefenseLocation(2)
                            mWorking.DefenseLocation(2) = 0
                        End If
                    End If
                ElseIf mWorking.BallPosition = 7 Then
                    If mWorking.DefenseLocation(11) > 0 Then
                        mWorking.DefenseLocation2(7) = mWorking.DefenseLocation(11)
                        mWorking.DefenseLocation(11) = 0
                    Else
                        If mWorking.DefenseLocation(3) > 0 Then
                            mWorking.DefenseLocation2(7) = mWorking.DefenseLocation(3)
                            mWorking.DefenseLocation(3) = 0
                        End If
                    End If
                ElseIf mWorking.BallPosition = 8 Then
                    If mWorking.DefenseLocation(4) > 0 Then
                        mWorking.DefenseLocation2(8) = mWorking.DefenseLocation(4)
                        mWorking.DefenseLocation(4) = 0
                    Else
                        If mWorking.DefenseLocation(6) > 0 Then
                            mWorking.DefenseLocation2(8) = mWorking.DefenseLocation(6)
                            mWorking.DefenseLocation(6) = 0
                        End If
                    End If
                ElseIf mWorking.BallPosition = 9 Then
                    If mWorking.DefenseLocation(5) > 0 Then
                        mWorking.DefenseLocation2(9) = mWorking.DefenseLocation(5)
                        mWorking.DefenseLocation(5) = 0
                    Else
                        If mWorking.DefenseLocation(7) > 0 Then
                            mWorking.DefenseLocation2(9) = mWorking.DefenseLocation(7)
                            mWorking.DefenseLocation(7) = 0
                        End If
                    End If
                ElseIf mWorking.BallPosition = 10 Then
                    ' Spots 10 and 11 both try slot 14 first, so whichever spot triggers a double
                    ' team first takes that defender and leaves the other spot to its fallback.
                    If mWorking.DefenseLocation(14) > 0 Then
                        mWorking.DefenseLocation2(10) = mWorking.DefenseLocation(14)
                        mWorking.DefenseLocation(14) = 0
                    Else
                        If mWorking.DefenseLocation(6) > 0 Then
                            mWorking.DefenseLocation2(10) = mWorking.DefenseLocation(6)
                            mWorking.DefenseLocation(6) = 0
                        End If
                    End If
                ElseIf mWorking.BallPosition = 11 Then
                    If mWorking.DefenseLocation(14) > 0 Then
                        mWorking.DefenseLocation2(11) = mWorking.DefenseLocation(14)
                        mWorking.DefenseLocation(14) = 0
                    Else
                        If mWorking.DefenseLocation(7) > 0 Then
                            mWorking.DefenseLocation2(11) = mWorking.DefenseLocation(7)
                            mWorking.DefenseLocation(7) = 0
                        End If
                    End If
                ElseIf mWorking.BallPosition = 12 Then
                    ' Spots 12 and 13 share slot 15 as their last fallback, tried only when both
                    ' earlier slots are empty.
                    If mWorking.DefenseLocation(6) > 0 Then
                        mWorking.DefenseLocation2(12) = mWorking.DefenseLocation(6)
                        mWorking.DefenseLocation(6) = 0
                    Else
                        If mWorking.DefenseLocation(8) > 0 Then
                            mWorking.DefenseLocation2(12) = mWorking.DefenseLocation(8)
                            mWorking.DefenseLocation(8) = 0
                        Else
                            If mWorking.DefenseLocation(15) > 0 Then
                                mWorking.DefenseLocation2(12) = mWorking.DefenseLocation(15)
                                mWorking.DefenseLocation(15) = 0
                            End If
                        End If
                    End If
                ElseIf mWorking.BallPosition = 13 Then
                    If mWorking.DefenseLocation(7) > 0 Then
                        mWorking.DefenseLocation2(13) = mWorking.DefenseLocation(7)
                        mWorking.DefenseLocation(7) = 0
                    Else
                        If mWorking.DefenseLocation(9) > 0 Then
                            mWorking.DefenseLocation2(13) = mWorking.DefenseLocation(9)
                            mWorking.DefenseLocation(9) = 0
                        Else
                            If mWorking.DefenseLocation(15) > 0 Then
                                mWorking.DefenseLocation2(13) = mWorking.DefenseLocation(15)
                                mWorking.DefenseLocation(15) = 0
                            End If
                        End If
                    End If
                ElseIf mWorking.BallPosition = 14 Then
                    If mWorking.DefenseLocation(11) > 0 Then
                        mWorking.DefenseLocation2(14) = mWorking.DefenseLocation(11)
                        mWorking.DefenseLocation(11) = 0
                    Else
                        If mWorking.DefenseLocation(10) > 0 Then
                            mWorking.DefenseLocation2(14) = mWorking.DefenseLocation(10)
                            mWorking.DefenseLocation(10) = 0
                        Else
                            ' Spot 14's last fallback is slot 1, the same slot that spots 2 and 3
                            ' use.
                            If mWorking.DefenseLocation(1) > 0 Then
                                mWorking.DefenseLocation2(14) = mWorking.DefenseLocation(1)
                                mWorking.DefenseLocation(1) = 0
                            End If
                        End If
                    End If
                ElseIf mWorking.BallPosition = 15 Then
                    If mWorking.DefenseLocation(11) > 0 Then
                        mWorking.DefenseLocation2(15) = mWorking.DefenseLocation(11)
                        mWorking.DefenseLocation(11) = 0
                    Else
                        If mWorking.DefenseLocation(10) > 0 Then
                            mWorking.DefenseLocation2(15) = mWorking.DefenseLocation(10)
                            mWorking.DefenseLocation(10) = 0
                        Else
                            ' Spot 15 takes slot 14 only when slots 11 and 10 are both empty; slot
                            ' 14 is also the first choice for spots 10 and 11.
                            If mWorking.DefenseLocation(14) > 0 Then
                                mWorking.DefenseLocation2(15) = mWorking.DefenseLocation(14)
                                mWorking.DefenseLocation(14) = 0
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Drains energy for the ten players in mInGame, recovers energy for every roster entry in
    ''' mPlayers, then clamps roster energy. Each step is 9 * (0.075 - CurrentEnergy * Endurance /
    ''' 150000) times a branch multiplier. The step therefore shrinks as energy and endurance rise,
    ''' and it flips sign once their product passes 11250.
    ''' </summary>
    Private Sub FatiguePlayers()
        Dim TeamCounter As Integer
        Dim i As Integer
        Dim PlayersOnTeam As Integer
        'There are two different fatigue rates going on here to account for on court fatigue (which is different than a player's mindset resting)
        TeamCounter = 0
        Do While TeamCounter <= 1
            ' VB gives And priority over Or, so this reads Possession Or (Defenders And pressure
            ' <= 2). The team with the ball always uses these multipliers whatever the pressure,
            ' while the defense uses them only at pressure 2 or below.
            If TeamCounter = mWorking.Possession Or (TeamCounter = mWorking.Defenders) And (mPossession.DefensePressure <= 2) Then
                For i = 1 To 5
                    ' Players with Rating_Scoring above 30 tire more slowly: 1.15 against 1.41
                    ' outside sets 6 to 9, and 1.66 against 1.92 inside them.
                    If mInGame(TeamCounter, i).Rating_Scoring > 30 Then
                        If (mPossession.DefenseSet >= 6) And (mPossession.DefenseSet <= 9) Then
                            ' Example: energy 100 and endurance 60 give 6000 / 150000 = 0.04, so
                            ' the drain is 9 * 0.035 * 1.66 = 0.5229 and energy falls to about
                            ' 99.48. The (1.000) and (* 1.0) factors leave the value unchanged.
                            mInGame(TeamCounter, i).Rating_CurrentEnergy = (mInGame(TeamCounter, i).Rating_CurrentEnergy) - ((1.000) * 9 * (0.075 - ((mInGame(TeamCounter, i).Rating_CurrentEnergy * mInGame(TeamCounter, i).Rating_Endurance) / 150000)) * (1.66 * 1.0)) 'Py code line
                        Else
                            ' With the 1.15 multiplier, the same 100/60 player loses about 0.362
                            ' instead.
                            mInGame(TeamCounter, i).Rating_CurrentEnergy = (mInGame(TeamCounter, i).Rating_CurrentEnergy) - ((1.000) * 9 * (0.075 - ((mInGame(TeamCounter, i).Rating_CurrentEnergy * mInGame(TeamCounter, i).Rating_Endurance) / 150000)) * (1.15 * 1.0)) 'Py code line
                        End If
                        ' Only a floor of 0 is enforced for on-court energy. A product above 11250
                        ' makes the step negative, so energy rises instead, with no upper clamp
                        ' here.
                        If mInGame(TeamCounter, i).Rating_CurrentEnergy < 0 Then mInGame(TeamCounter, i).Rating_CurrentEnergy = 0 'Py code line
                    Else
                        If (mPossession.DefenseSet >= 6) And (mPossession.DefenseSet <= 9) Then
                            mInGame(TeamCounter, i).Rating_CurrentEnergy = (mInGame(TeamCounter, i).Rating_CurrentEnergy) - ((1.000) * 9 * (0.075 - ((mInGame(TeamCounter, i).Rating_CurrentEnergy * mInGame(TeamCounter, i).Rating_Endurance) / 150000)) * (1.92 * 1.0)) 'Py code line
                        Else
                            mInGame(TeamCounter, i).Rating_CurrentEnergy = (mInGame(TeamCounter, i).Rating_CurrentEnergy) - ((1.000) * 9 * (0.075 - ((mInGame(TeamCounter, i).Rating_CurrentEnergy * mInGame(TeamCounter, i).Rating_Endurance) / 150000)) * (1.41 * 1.0)) 'Py code line
                        End If
                        If mInGame(TeamCounter, i).Rating_CurrentEnergy < 0 Then mInGame(TeamCounter, i).Rating_CurrentEnergy = 0 'Py code line
                    End If
                Next i
            ElseIf mPossession.DefensePressure = 3 Then
                ' Reached by a team that did not take the first branch when pressure is exactly 3.
                ' Multipliers rise to 1.62 and 3.07 for players scoring above 30, and to 2.03 and
                ' 3.71 for the rest.
                For i = 1 To 5
                    If mInGame(TeamCounter, i).Rating_Scoring > 30 Then
                        If (mPossession.DefenseSet >= 6) And (mPossession.DefenseSet <= 9) Then
                            mInGame(TeamCounter, i).Rating_CurrentEnergy = (mInGame(TeamCounter, i).Rating_CurrentEnergy) - ((1.000) * 9 * (0.075 - ((mInGame(TeamCounter, i).Rating_CurrentEnergy * mInGame(TeamCounter, i).Rating_Endurance) / 150000)) * (3.07 * 1.0)) 'Py code line
                        Else
                            mInGame(TeamCounter, i).Rating_CurrentEnergy = (mInGame(TeamCounter, i).Rating_CurrentEnergy) - ((1.000) * 9 * (0.075 - ((mInGame(TeamCounter, i).Rating_CurrentEnergy * mInGame(TeamCounter, i).Rating_Endurance) / 150000)) * (1.62 * 1.0)) 'Py code line
                        End If
                        If mInGame(TeamCounter, i).Rating_CurrentEnergy < 0 Then mInGame(TeamCounter, i).Rating_CurrentEnergy = 0 'Py code line
                    Else
                        If (mPossession.DefenseSet >= 6) And (mPossession.DefenseSet <= 9) Then
                            mInGame(TeamCounter, i).Rating_CurrentEnergy = (mInGame(TeamCounter, i).Rating_CurrentEnergy) - ((1.000) * 9 * (0.075 - ((mInGame(TeamCounter, i).Rating_CurrentEnergy * mInGame(TeamCounter, i).Rating_Endurance) / 150000)) * (3.71 * 1.0)) 'Py code line
                        Else
                            mInGame(TeamCounter, i).Rating_CurrentEnergy = (mInGame(TeamCounter, i).Rating_CurrentEnergy) - ((1.000) * 9 * (0.075 - ((mInGame(TeamCounter, i).Rating_CurrentEnergy * mInGame(TeamCounter, i).Rating_Endurance) / 150000)) * (2.03 * 1.0)) 'Py code line
                        End If
                        If mInGame(TeamCounter, i).Rating_CurrentEnergy < 0 Then mInGame(TeamCounter, i).Rating_CurrentEnergy = 0 'Py code line
                    End If
                Next i
            Else
                ' Reached by the defense when pressure is above 2 and not 3. The Rating_Scoring
                ' split is dropped, and every player uses 2.28, or 5.67 in sets 6 to 9.
                For i = 1 To 5
                    If (mPossession.DefenseSet >= 6) And (mPossession.DefenseSet <= 9) Then
                        ' Example: energy 100 and endurance 60 give 9 * 0.035 * 5.67, about 1.79
                        ' per call, over three times the offense's 0.52 in the same set.
                        mInGame(TeamCounter, i).Rating_CurrentEnergy = (mInGame(TeamCounter, i).Rating_CurrentEnergy) - ((1.000) * 9 * (0.075 - ((mInGame(TeamCounter, i).Rating_CurrentEnergy * mInGame(TeamCounter, i).Rating_Endurance) / 150000)) * (5.67 * 1.0)) 'Py code line
                    Else
                        mInGame(TeamCounter, i).Rating_CurrentEnergy = (mInGame(TeamCounter, i).Rating_CurrentEnergy) - ((1.000) * 9 * (0.075 - ((mInGame(TeamCounter, i).Rating_CurrentEnergy * mInGame(TeamCounter, i).Rating_Endurance) / 150000)) * (2.28 * 1.0)) 'Py code line
                    End If
                    If mInGame(TeamCounter, i).Rating_CurrentEnergy < 0 Then mInGame(TeamCounter, i).Rating_CurrentEnergy = 0 'Py code line
                Next i
            End If
            TeamCounter = TeamCounter + 1
        Loop
        'Add energy to players not in the game
        TeamCounter = 0
        ' Recovery runs over every roster index from 1 to NumPlayers, on-court players included.
        ' For those players, TimeOut later overwrites the mPlayers values with their mInGame
        ' record.
        Do While TeamCounter <= 1
            PlayersOnTeam = mTeam(TeamCounter).NumPlayers
            For i = 1 To PlayersOnTeam
                If mPlayers(TeamCounter, i).Rating_Scoring > 30 Then
                    ' Example: energy 50 and endurance 60 give 3000 / 150000 = 0.02, so the gain
                    ' is 9 * 0.055 * 2 = 0.99. A player scoring 30 or below gains 0.594 instead,
                    ' because of the 1.2 multiplier.
                    mPlayers(TeamCounter, i).Rating_CurrentEnergy = mPlayers(TeamCounter, i).Rating_CurrentEnergy + ((1.000) * 9 * (0.075 - ((mPlayers(TeamCounter, i).Rating_CurrentEnergy * mPlayers(TeamCounter, i).Rating_Endurance) / 150000)) * (2 * 1.0)) 'Py code line

                Else
                    mPlayers(TeamCounter, i).Rating_CurrentEnergy = mPlayers(TeamCounter, i).Rating_CurrentEnergy + ((1.000) * 9 * (0.075 - ((mPlayers(TeamCounter, i).Rating_CurrentEnergy * mPlayers(TeamCounter, i).Rating_Endurance) / 150000)) * (1.2 * 1.0)) 'Py code line
                End If
                ' Clamps each roster value to 0..100 right after its step, so the next call's
                ' formula starts from a bounded value.
                If mPlayers(TeamCounter, i).Rating_CurrentEnergy > 100 Then
                    mPlayers(TeamCounter, i).Rating_CurrentEnergy = 100
                ElseIf mPlayers(TeamCounter, i).Rating_CurrentEnergy < 0 Then
                    mPlayers(TeamCounter, i).Rating_CurrentEnergy = 0
                End If
            Next i
            TeamCounter = TeamCounter + 1
        Loop
        'This section caps the players current energy at their max energy if they are injured
        TeamCounter = 0
        Do While TeamCounter <= 1
            PlayersOnTeam = mTeam(TeamCounter).NumPlayers
            For i = 1 To PlayersOnTeam
                ' Injured players (InjuryID > 0) cannot hold more energy than Rating_MaxHealth.
                ' This cap runs after recovery, so a rest gain cannot lift them over it.
                If mPlayers(TeamCounter, i).InjuryID > 0 Then
                    If mPlayers(TeamCounter, i).Rating_CurrentEnergy > mPlayers(TeamCounter, i).Rating_MaxHealth Then
                        mPlayers(TeamCounter, i).Rating_CurrentEnergy = mPlayers(TeamCounter, i).Rating_MaxHealth
                    End If
                End If
                ' The 0..100 clamp is repeated after the injury cap, so a Rating_MaxHealth outside
                ' that range cannot leave energy outside it.
                If mPlayers(TeamCounter, i).Rating_CurrentEnergy > 100 Then
                    mPlayers(TeamCounter, i).Rating_CurrentEnergy = 100
                ElseIf mPlayers(TeamCounter, i).Rating_CurrentEnergy < 0 Then
                    mPlayers(TeamCounter, i).Rating_CurrentEnergy = 0
                End If
            Next i
            TeamCounter = TeamCounter + 1
        Loop
    End Sub
    'Time Out Process
    ''' <summary>
    ''' Applies a timeout. It moves momentum, charges the calling team, syncs on-court players back
    ''' to the roster, and restores 3% energy. It may also set a play and targets for each team
    ''' whose Control is 0.
    ''' </summary>
    Private Sub TimeOut()
        Dim TeamCounter As Integer
        Dim Counter As Integer
        Dim i As Integer
        Dim Pick As Integer
        Dim PlayersOnTeam As Integer
        ' PlayerEffect and PlayerPercent are indexed 1 to 5 by court slot; index 0 is not used.
        Dim PlayerEffect(5) As Integer
        Dim PlayerPercent(5) As Integer
        Dim RatingSum As Integer
        Dim HighMainRating As Integer
        Dim HighMainRatingPlayer As Integer
        mWorking.IsNewPossession = True
        ' TimeOutTeam selects the branch: -1 for a dead ball, 0 for home, 1 for the visitor. Any
        ' other value skips the momentum and counter changes, but the sync and energy steps below
        ' still run.
        If TimeOutTeam = -1 Then 'This is a Dead-ball timeout (they'll still set a timeout)
            ' Momentum moves toward 0 and stops there. For example, -6 becomes -2, and -2
            ' becomes 0.
            If mWorking.Momentum < 0 Then
                mWorking.Momentum = mWorking.Momentum + 4
                If mWorking.Momentum > 0 Then mWorking.Momentum = 0
            ElseIf mWorking.Momentum > 0 Then
                ' Positive momentum drops by 3 in Tournament games and by 2 otherwise, stopping at
                ' 0; for example, +2 in a normal game becomes 0.
                If Tournament = True Then
                    mWorking.Momentum = mWorking.Momentum - 3
                Else
                    mWorking.Momentum = mWorking.Momentum - 2
                End If
                If mWorking.Momentum < 0 Then mWorking.Momentum = 0
            End If
            mWorking.IsDeadball = True 'Py code
        ElseIf TimeOutTeam = 0 Then
            'HomeTimeOutTeam
            intHTimeSinceTO = 0
            ' A TimeOutLength of 60 charges a full timeout, and any other length charges a
            ' 30-second one.
            If TimeOutLength = 60 Then
                mWorking.HomeFullTimeOuts = mWorking.HomeFullTimeOuts - 1 'Py code line
            Else
                mWorking.Home30sTimeOuts = mWorking.Home30sTimeOuts - 1 'Py code line
            End If
            sGamePBP = sGamePBP + "<br><br>Timeout called by " + (mTeam(0).SchoolName) + "."
            ' Negative momentum gains 7 for a full timeout or 3 for a short one. For example, -10
            ' with a full timeout becomes -3, and -2 with a short one becomes +1 before the clamp
            ' below.
            If mWorking.Momentum < 0 Then
                If TimeOutLength = 60 Then
                    mWorking.Momentum = mWorking.Momentum + 7 'Py code line
                Else
                    mWorking.Momentum = mWorking.Momentum + 3 'Py code line
                End If
            End If
            ' This runs whether or not momentum was negative, so a home timeout also wipes any
            ' positive momentum to 0.
            If mWorking.Momentum > 0 Then
                mWorking.Momentum = 0
            End If
            mWorking.IsDeadball = True  'Py code
        ElseIf TimeOutTeam = 1 Then
            'VisitorTimeOutTeam
            intVTimeSinceTO = 0
            If TimeOutLength = 60 Then
                mWorking.AwayFullTimeOuts = mWorking.AwayFullTimeOuts - 1 'Py code line
            Else
                mWorking.Away30sTimeOuts = mWorking.Away30sTimeOuts - 1 'Py code line
            End If
            sGamePBP = sGamePBP + "<br><br>Timeout called by " + mTeam(1).SchoolName + "." 'Py code line
            ' Mirrors the home case: positive momentum drops by 6 or 3 in Tournament games and by
            ' 5 or 2 otherwise. For example, +4 with a full timeout in a normal game becomes -1,
            ' then 0.
            If mWorking.Momentum > 0 Then
                If Tournament = True Then
                    If TimeOutLength = 60 Then
                        mWorking.Momentum = mWorking.Momentum - 6 'Py code line
                    Else
                        mWorking.Momentum = mWorking.Momentum - 3 'Py code line
                    End If
                Else
                    If TimeOutLength = 60 Then
                        mWorking.Momentum = mWorking.Momentum - 5 'Py code line
                    Else
                        mWorking.Momentum = mWorking.Momentum - 2 'Py code line
                    End If
                End If
            End If
            ' This is unconditional, so a visitor timeout also resets any negative momentum that
            ' was present to 0.
            If mWorking.Momentum < 0 Then
                mWorking.Momentum = 0
            End If
            mWorking.IsDeadball = True 'Py code
        End If
        'Retrieve the current stats of the players in the game
        TeamCounter = 0
        ' Matches on PlayerID rather than slot, because court slots and roster indexes differ;
        ' each roster entry is compared against all five court slots. Running this before the
        ' energy boost means both copies of an on-court player start equal and get the same 3%.
        Do While TeamCounter <= 1
            PlayersOnTeam = mTeam(TeamCounter).NumPlayers
            For i = 1 To PlayersOnTeam
                For Counter = 1 To 5
                    If mPlayers(TeamCounter, i).PlayerID = mInGame(TeamCounter, Counter).PlayerID Then
                        'Get the players stats
                        mPlayers(TeamCounter, i) = mInGame(TeamCounter, Counter)
                        ' The roster stats record is replaced by the on-court one, not added to
                        ' it.
                        mStats(TeamCounter, i) = mInGameStats(TeamCounter, Counter)
                    End If
                Next Counter
            Next i
            TeamCounter = TeamCounter + 1
        Loop
        'Increase energy for players in-game and out
        TeamCounter = 0
        Do While TeamCounter <= 1
            For i = 1 To 5
                ' Int floors the result, so whole-number energy of 33 or less gains nothing: 33 *
                ' 1.03 = 33.99 becomes 33, while 50 * 1.03 = 51.5 becomes 51.
                mInGame(TeamCounter, i).Rating_CurrentEnergy = (Int(mInGame(TeamCounter, i).Rating_CurrentEnergy * 1.03))
                ' Unlike FatiguePlayers, this Rating_MaxHealth cap applies to every player,
                ' injured or not.
                If mInGame(TeamCounter, i).Rating_CurrentEnergy > mInGame(TeamCounter, i).Rating_MaxHealth Then mInGame(TeamCounter, i).Rating_CurrentEnergy = mInGame(TeamCounter, i).Rating_MaxHealth
            Next i
            TeamCounter = TeamCounter + 1
        Loop
        TeamCounter = 0
        Do While TeamCounter <= 1
            PlayersOnTeam = (mTeam(TeamCounter).NumPlayers)
            For i = 1 To PlayersOnTeam
                ' On-court players' roster copies are boosted here as well, so after the sync both
                ' records move by the same amount.
                mPlayers(TeamCounter, i).Rating_CurrentEnergy = (Int(mPlayers(TeamCounter, i).Rating_CurrentEnergy * 1.03))
                If mPlayers(TeamCounter, i).Rating_CurrentEnergy > mPlayers(TeamCounter, i).Rating_MaxHealth Then mPlayers(TeamCounter, i).Rating_CurrentEnergy = mPlayers(TeamCounter, i).Rating_MaxHealth
            Next i
            TeamCounter = TeamCounter + 1
        Loop
        'This section caps the players current energy at their max energy if they are injured
        TeamCounter = 0
        Do While TeamCounter <= 1
            For i = 1 To 5
                ' In this loop, the injury cap reads mInGame while the 0..100 clamp reads mPlayers
                ' at the same i. For mPlayers, i is a roster index from 1 to 5, not a court slot.
                If mInGame(TeamCounter, i).InjuryID > 0 Then
                    If mInGame(TeamCounter, i).Rating_CurrentEnergy > mInGame(TeamCounter, i).Rating_MaxHealth Then
                        mInGame(TeamCounter, i).Rating_CurrentEnergy = mInGame(TeamCounter, i).Rating_MaxHealth
                    End If
                End If
                If mPlayers(TeamCounter, i).Rating_CurrentEnergy > 100 Then
                    mPlayers(TeamCounter, i).Rating_CurrentEnergy = 100
                ElseIf mPlayers(TeamCounter, i).Rating_CurrentEnergy < 0 Then
                    mPlayers(TeamCounter, i).Rating_CurrentEnergy = 0
                End If
            Next i
            TeamCounter = TeamCounter + 1
        Loop
        TeamCounter = 0
        Do While TeamCounter <= 1
            PlayersOnTeam = (mTeam(TeamCounter).NumPlayers)
            For i = 1 To PlayersOnTeam
                If mPlayers(TeamCounter, i).InjuryID > 0 Then
                    If mPlayers(TeamCounter, i).Rating_CurrentEnergy > mPlayers(TeamCounter, i).Rating_MaxHealth Then
                        mPlayers(TeamCounter, i).Rating_CurrentEnergy = mPlayers(TeamCounter, i).Rating_MaxHealth
                    End If
                End If
            Next i
            TeamCounter = TeamCounter + 1
        Loop
        If (TimeOutTeam >= 0) And (mWorking.FoulOnPlay = False) Then 'A team is calling a time out, the opposing coach will call a play
            ' This first draw decides the home play. The visitor's play choice below reads Pick as
            ' it stands at that point: this draw if the home block was skipped, or the home
            ' shooter draw otherwise.
            Pick = RandomRange(1, 100) 'Py code line
            If HomeControl = 0 Then
                If mWorking.Possession = 0 Then
                    ' The late-clock rules apply only with 0 minutes and under 30 seconds left.
                    ' Subtracting the possessing team's score from the other side's tests whether
                    ' the team with the ball trails. Trailing by exactly 3, or ShootThrees = 1,
                    ' calls play 3; trailing by exactly 2 splits evenly between plays 1 and 2.
                    If (mWorking.Minutes = 0) And (mWorking.Seconds < 30) Then
                        If (mWorking.ScoreAway - mWorking.ScoreHome = 3) Or (mTeam(0).ShootThrees = 1) Then
                            mTeam(0).PlayCalled = 3
                        ElseIf (mWorking.ScoreAway - mWorking.ScoreHome = 2) Then
                            If (Pick > 50) Then
                                mTeam(0).PlayCalled = 1
                            Else
                                mTeam(0).PlayCalled = 2
                            End If
                        Else
                            ' The default split on a 1..100 draw is: 61 to 100 gives play 1, 21 to
                            ' 60 gives play 2, and 1 to 20 gives play 3.
                            If (Pick > 60) Then
                                mTeam(0).PlayCalled = 1
                            ElseIf (Pick > 20) Then
                                mTeam(0).PlayCalled = 2
                            Else
                                mTeam(0).PlayCalled = 3
                            End If
                        End If
                    Else
                        If (Pick > 60) Then
                            mTeam(0).PlayCalled = 1
                        ElseIf (Pick > 20) Then
                            mTeam(0).PlayCalled = 2
                        Else
                            mTeam(0).PlayCalled = 3
                        End If
                    End If
                Else
                    ' This is the same decision when the visitor has the ball; ScoreHome -
                    ' ScoreAway is then the visitor's deficit.
                    If (mWorking.Minutes = 0) And (mWorking.Seconds < 30) Then
                        If (mWorking.ScoreHome - mWorking.ScoreAway = 3) Or (mTeam(0).ShootThrees = 1) Then
                            mTeam(0).PlayCalled = 3
                        ElseIf (mWorking.ScoreHome - mWorking.ScoreAway = 2) Then
                            If (Pick > 50) Then
                                mTeam(0).PlayCalled = 1
                            Else
                                mTeam(0).PlayCalled = 2
                            End If
                        Else
                            If (Pick > 60) Then
                                mTeam(0).PlayCalled = 1
                            ElseIf (Pick > 20) Then
                                mTeam(0).PlayCalled = 2
                            Else
                                mTeam(0).PlayCalled = 3
                            End If
                        End If
                    Else
                        If (Pick > 60) Then
                            mTeam(0).PlayCalled = 1
                        ElseIf (Pick > 20) Then
                            mTeam(0).PlayCalled = 2
                        Else
                            mTeam(0).PlayCalled = 3
                        End If
                    End If
                End If
                RatingSum = 0
                'Pick the player to set a play for
                Pick = RandomRange(1, 100) 'Py code line
                ' Plays 1 and 2 weight the shooter pick by Rating_Scoring, and play 3 weights it
                ' by Rating_PrefPerim. Candidates always come from mWorking.Possession, whichever
                ' team's PlayCalled is being set.
                If mTeam(0).PlayCalled < 3 Then
                    For i = 1 To 5
                        PlayerEffect(i) = mInGame(mWorking.Possession, i).Rating_Scoring
                        RatingSum = RatingSum + PlayerEffect(i)
                    Next i
                Else
                    For i = 1 To 5
                        PlayerEffect(i) = mInGame(mWorking.Possession, i).Rating_PrefPerim
                        RatingSum = RatingSum + PlayerEffect(i)
                    Next i
                End If
                ' Avoids division by zero. When all weights are 0, every percent is 0 and the pick
                ' falls through to slot 5.
                If RatingSum = 0 Then RatingSum = 1
                For i = 1 To 5
                    ' Int truncation can leave the percents summing below 100, and the remainder
                    ' goes to slot 5. Example: weights 1, 1, 1, 0, 0 give 33, 33, 33, 0, 0, so a
                    ' Pick of 100 selects slot 5 even though its weight is 0.
                    PlayerPercent(i) = Int(PlayerEffect(i) / RatingSum * 100)
                Next i
                ' The thresholds are cumulative. With percents 40, 30, 20, 10, 0, a Pick of 75 is
                ' above 40 and 70 but within 90, giving slot 3.
                If Pick <= PlayerPercent(1) Then
                    mTeam(0).PlayerCalled(2) = 1
                ElseIf Pick <= (PlayerPercent(1) + PlayerPercent(2)) Then
                    mTeam(0).PlayerCalled(2) = 2
                ElseIf Pick <= (PlayerPercent(1) + PlayerPercent(2) + PlayerPercent(3)) Then
                    mTeam(0).PlayerCalled(2) = 3
                ElseIf Pick <= (PlayerPercent(1) + PlayerPercent(2) + PlayerPercent(3) + PlayerPercent(4)) Then
                    mTeam(0).PlayerCalled(2) = 4
                Else
                    mTeam(0).PlayerCalled(2) = 5
                End If
                HighMainRating = 0 'Py code line
                HighMainRatingPlayer = 0 'Py code line
                ' The passer is the highest Rating_Passing among the other four slots; the strict
                ' > keeps the lower slot on ties.
                For i = 1 To 5
                    If (mInGame(mWorking.Possession, i).Rating_Passing > HighMainRating) And (i <> mTeam(0).PlayerCalled(2)) Then
                        HighMainRating = mInGame(mWorking.Possession, i).Rating_Passing ' Py code line
                        HighMainRatingPlayer = i ' Py code line
                    End If
                Next i
                ' PlayerCalled(1) must be set first, because the loop above compared slots against
                ' PlayerCalled(2) while it still held a slot number. The next line converts that
                ' slot into a PlayerID.
                mTeam(0).PlayerCalled(1) = mInGame(mWorking.Possession, HighMainRatingPlayer).PlayerID ' Py code line
                mTeam(0).PlayerCalled(2) = mInGame(mWorking.Possession, mTeam(0).PlayerCalled(2)).PlayerID ' Py code line
            End If
            ' Same logic for the visitor. Results go into mTeam(1), but the players weighed still
            ' come from mWorking.Possession.
            If VisitorControl = 0 Then
                If mWorking.Possession = 0 Then
                    If (mWorking.Minutes = 0) And (mWorking.Seconds < 30) Then
                        If (mWorking.ScoreAway - mWorking.ScoreHome = 3) Or (mTeam(1).ShootThrees = 1) Then
                            mTeam(1).PlayCalled = 3
                        ElseIf (mWorking.ScoreAway - mWorking.ScoreHome = 2) Then
                            If (Pick > 50) Then
                                mTeam(1).PlayCalled = 1
                            Else
                                mTeam(1).PlayCalled = 2
                            End If
                        Else
                            If (Pick > 60) Then
                                mTeam(1).PlayCalled = 1
                            ElseIf (Pick > 20) Then
                                mTeam(1).PlayCalled = 2
                            Else
                                mTeam(1).PlayCalled = 3
                            End If
                        End If
                    Else
                        If (Pick > 60) Then
                            mTeam(1).PlayCalled = 1
                        ElseIf (Pick > 20) Then
                            mTeam(1).PlayCalled = 2
                        Else
                            mTeam(1).PlayCalled = 3
                        End If
                    End If
                Else
                    If (mWorking.Minutes = 0) And (mWorking.Seconds < 30) Then
                        If (mWorking.ScoreHome - mWorking.ScoreAway = 3) Or (mTeam(1).ShootThrees = 1) Then
                            mTeam(1).PlayCalled = 3
                        ElseIf (mWorking.ScoreHome - mWorking.ScoreAway = 2) Then
                            If (Pick > 50) Then
                                mTeam(1).PlayCalled = 1
                            Else
                                mTeam(1).PlayCalled = 2
                            End If
                        Else
                            If (Pick > 60) Then
                                mTeam(1).PlayCalled = 1
                            ElseIf (Pick > 20) Then
                                mTeam(1).PlayCalled = 2
                            Else
                                mTeam(1).PlayCalled = 3
                            End If
                        End If
                    Else
                        If (Pick > 60) Then
                            mTeam(1).PlayCalled = 1
                        ElseIf (Pick > 20) Then
                            mTeam(1).PlayCalled = 2
                        Else
                            mTeam(1).PlayCalled = 3
                        End If
                    End If
                End If
                RatingSum = 0
                'Pick the player to set a play for
                Pick = RandomRange(1, 100) 'Py code line
                If mTeam(1).PlayCalled < 3 Then
                    For i = 1 To 5
                        PlayerEffect(i) = mInGame(mWorking.Possession, i).Rating_Scoring
                        RatingSum = RatingSum + PlayerEffect(i)
                    Next i
                Else
                    For i = 1 To 5
                        PlayerEffect(i) = mInGame(mWorking.Possession, i).Rating_PrefPerim
                        RatingSum = RatingSum + PlayerEffect(i)
                    Next i
                End If
                If RatingSum = 0 Then RatingSum = 1
                For i = 1 To 5
                    PlayerPercent(i) = Int(PlayerEffect(i) / RatingSum * 100)
                Next i
                If Pick <= PlayerPercent(1) Then
                    mTeam(1).PlayerCalled(2) = 1
                ElseIf Pick <= (PlayerPercent(1) + PlayerPercent(2)) Then
                    mTeam(1).PlayerCalled(2) = 2
                ElseIf Pick <= (PlayerPercent(1) + PlayerPercent(2) + PlayerPercent(3)) Then
                    mTeam(1).PlayerCalled(2) = 3
                ElseIf Pick <= (PlayerPercent(1) + PlayerPercent(2) + PlayerPercent(3) + PlayerPercent(4)) Then
                    mTeam(1).PlayerCalled(2) = 4 ' Py code line
                Else
                    mTeam(1).PlayerCalled(2) = 5
                End If
                HighMainRating = 0 'Py code line
                HighMainRatingPlayer = 0 'Py code line
                For i = 1 To 5
                    If (mInGame(mWorking.Possession, i).Rating_Passing > HighMainRating) And (i <> mTeam(1).PlayerCalled(2)) Then
                        HighMainRating = mInGame(mWorking.Possession, i).Rating_Passing ' Py code line
                        HighMainRatingPlayer = i ' Py code line
                    End If
                Next i
                ' Uses the same ordering as the home block: the passer ID is stored before
                ' PlayerCalled(2) changes from a slot to an ID.
                mTeam(1).PlayerCalled(1) = mInGame(mWorking.Possession, HighMainRatingPlayer).PlayerID ' Py code line
                mTeam(1).PlayerCalled(2) = mInGame(mWorking.Possession, mTeam(1).PlayerCalled(2)).PlayerID ' Py code line
            End If
        End If
        ' Both are reset at the end, so the next TimeOut call takes the dead-ball branch unless
        ' TimeOutTeam is set first.
        TimeOutTeam = -1
        TimeOutFlag = False
    End Sub
    ''' <summary>
    ''' Decides whether a pending assist is cancelled by clearing mWorking.PotentialAssistBy to 0.
    ''' The odds depend on that passer's Rating_Passing on the possessing team. iType 1 uses the
    ''' steeper table, rising to 35, and any other iType uses the flatter one, rising to 24; passing
    ''' of 80 or above gives Odds 0 in both.
    ''' </summary>
    Private Sub CheckAssistTakeaway(ByVal iType As Integer)
        Dim Odds As Integer
        Dim MainResult As Integer
        'Check for takeaway on assist
        'Check Takeaway
        If iType = 1 Then
            ' Bands are tested from the top down, so the first threshold met decides the odds; the
            ' 90 and 80 bands both give 0.
            If (mInGame(mWorking.Possession, mWorking.PotentialAssistBy).Rating_Passing >= 90.0#) Then 'Py code line
                Odds = 0
            ElseIf (mInGame(mWorking.Possession, mWorking.PotentialAssistBy).Rating_Passing >= 80.0#) Then 'Py code line
                Odds = 0
            ElseIf (mInGame(mWorking.Possession, mWorking.PotentialAssistBy).Rating_Passing >= 70.0#) Then 'Py code line
                Odds = 5
            ElseIf (mInGame(mWorking.Possession, mWorking.PotentialAssistBy).Rating_Passing >= 60.0#) Then 'Py code line
                Odds = 10
            ElseIf (mInGame(mWorking.Possession, mWorking.PotentialAssistBy).Rating_Passing >= 50.0#) Then 'Py code line
                Odds = 20
            ElseIf (mInGame(mWorking.Possession, mWorking.PotentialAssistBy).Rating_Passing >= 40.0#) Then 'Py code line
                Odds = 30
            Else
                Odds = 35
            End If
        Else
            ' Example: passing 55 gives Odds 16 here, against 20 in the iType 1 table.
            If (mInGame(mWorking.Possession, mWorking.PotentialAssistBy).Rating_Passing >= 90.0#) Then 'Py code line
                Odds = 0
            ElseIf (mInGame(mWorking.Possession, mWorking.PotentialAssistBy).Rating_Passing >= 80.0#) Then 'Py code line
                Odds = 0
            ElseIf (mInGame(mWorking.Possession, mWorking.PotentialAssistBy).Rating_Passing >= 70.0#) Then 'Py code line
                Odds = 6
            ElseIf (mInGame(mWorking.Possession, mWorking.PotentialAssistBy).Rating_Passing >= 60.0#) Then 'Py code line
                Odds = 10
            ElseIf (mInGame(mWorking.Possession, mWorking.PotentialAssistBy).Rating_Passing >= 50.0#) Then 'Py code line
                Odds = 16
            ElseIf (mInGame(mWorking.Possession, mWorking.PotentialAssistBy).Rating_Passing >= 40.0#) Then 'Py code line
                Odds = 20
            Else
                Odds = 24
            End If
        End If
        ' The assist is cleared when the draw is at most Odds; for example, Odds 20 clears it on
        ' draws 1 to 20. Nothing follows the If, so the Return changes no outcome.
        MainResult = RandomRange(1, 100) 'Py code line
        If MainResult <= Odds Then
            mWorking.PotentialAssistBy = 0
            Return
        End If
    End Sub
End Class
