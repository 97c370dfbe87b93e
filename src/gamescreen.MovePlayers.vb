' Runs the timeout sequence of a simulated basketball game and sends each movement step to one of
' two movement routines. TimeOut reads the shared TimeOutTeam, TimeOutLength and Tournament
' fields. It adjusts mWorking momentum and timeout counts, appends to the play-by-play HTML
' through g_webUI, copies on-court players back into the roster arrays and restores energy on
' both. It then picks a play, shooter and passer for each side whose control flag is 0, clears
' TimeOutTeam and TimeOutFlag, and refreshes the scoreboard. Callers set TimeOutTeam to -1, 0 or
' 1, and TimeOutLength, before calling it.
Imports System.Math

Partial Public Class gamescreen
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

#Region "Variable Declarations"

    'Variables to keep track of time since last timeout


#End Region

#Region "Timeout Subs"

    ''' <summary>
    ''' TimeOutTeam picks the branch: -1 is a media timeout, 0 the home team and 1 the away team.
    ''' Any other value skips the momentum and timeout-count changes but still runs the energy
    ''' steps. A TimeOutLength of 60 costs a full timeout, and any other length costs a 30-second
    ''' one.
    ''' </summary>
    Public Sub TimeOut()

        Dim iChance As Integer

        Dim a As Integer
        Dim b As Integer
        Dim i As Integer

        PlayGameSound("whistle")

        g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/timeout.png'>", False)

        ' Every timeout, media or called, marks the next play as the start of a new possession.
        mWorking.IsNewPossession = True

        If TimeOutTeam = -1 Then 'In this case, we are using up the media timeout (end of period)

            ' A media timeout pulls momentum toward zero and stops there. For example, -6 becomes
            ' -2, and -2 becomes 0.
            If mWorking.Momentum < 0 Then
                mWorking.Momentum += 4
                If mWorking.Momentum > 0 Then mWorking.Momentum = 0
            ElseIf mWorking.Momentum > 0 Then
                ' Positive momentum falls by 3 in tournament games and by 2 otherwise, never below
                ' zero. So 5 becomes 2 in a tournament and 3 otherwise, and 1 becomes 0 either
                ' way.
                If Tournament = True Then
                    mWorking.Momentum -= 3
                Else
                    mWorking.Momentum -= 2
                End If
                If mWorking.Momentum < 0 Then mWorking.Momentum = 0
            End If

            ' The note is appended to the running play-by-play text, and the whole text is written
            ' back into #pbptxt.
            sGamePBP = sGamePBP + "<br><br>Media Timeout."
            g_webUI.html("#pbptxt", sGamePBP, False)

            mWorking.IsDeadball = True

        ElseIf TimeOutTeam = 0 Then 'In this case, the home team requested a timeout

            ' Resets the home counter of time since the last timeout; the away branch resets its
            ' own counter.
            intHTimeSinceTO = 0

            If TimeOutLength = 60 Then
                mWorking.HomeFullTimeOuts -= 1
            Else
                mWorking.Home30sTimeOuts -= 1
            End If

            ' Negative momentum rises by 7 after a full timeout or by 3 after a 30-second one, and
            ' the next check clears any positive result. So -5 with a full timeout becomes 2 and
            ' then 0, while -5 with a 30-second timeout ends at -2.
            If mWorking.Momentum < 0 Then
                If TimeOutLength = 60 Then
                    mWorking.Momentum += 7
                Else
                    mWorking.Momentum += 3
                End If
            End If

            If mWorking.Momentum > 0 Then 'Reset to 0 if we were on a run - each run gets the team benefit once
                mWorking.Momentum = 0
            End If

            mWorking.IsDeadball = True

            sGamePBP = sGamePBP + "<br><br>Timeout called by " & mTeam(0).SchoolName & "."
            g_webUI.html("#pbptxt", sGamePBP, False)

        ElseIf TimeOutTeam = 1 Then 'In this case, the away team requested a timeout

            intVTimeSinceTO = 0

            If TimeOutLength = 60 Then
                mWorking.AwayFullTimeOuts -= 1
            Else
                mWorking.Away30sTimeOuts -= 1
            End If

            ' Mirror of the home branch: positive momentum drops by 6 or 3 in tournaments and by 5
            ' or 2 otherwise, for full and 30-second timeouts. For example, 4 after a regular
            ' 30-second timeout becomes 2.
            If mWorking.Momentum > 0 Then
                If Tournament = True Then
                    If TimeOutLength = 60 Then
                        mWorking.Momentum -= 6
                    Else
                        mWorking.Momentum -= 3
                    End If
                Else
                    If TimeOutLength = 60 Then
                        mWorking.Momentum -= 5
                    Else
                        mWorking.Momentum -= 2
                    End If
                End If
            End If

            ' This clamp also clears momentum that was already negative before the away timeout,
            ' so the away branch never leaves momentum below zero.
            If mWorking.Momentum < 0 Then
                mWorking.Momentum = 0
            End If

            mWorking.IsDeadball = True

            sGamePBP = sGamePBP + "<br><br>Timeout called by " & mTeam(1).SchoolName & "."
            g_webUI.html("#pbptxt", sGamePBP, False)

        End If

        g_webUI.executeJavaScript("vbUpdatePlay('Y')")

        g_webUI.executeJavaScript("vbUpdateTimeout('N', 'N', 'N', 'N')")

        'Allow Players that have subbed in to recover some energy
        For a = 0 To 1
            ' Copies each on-court player and their in-game stats back into the roster arrays,
            ' matched by PlayerID, so the roster holds the latest values before energy recovery. A
            ' roster player not on court keeps their entry unchanged.
            For b = 1 To mTeam(a).NumPlayers
                For i = 1 To 5
                    If mPlayers(a, b).PlayerID = mInGame(a, i).PlayerID Then
                        mPlayers(a, b) = mInGame(a, i)
                        mStats(a, b) = mInGameStats(a, i)
                    End If
                Next
            Next
        Next

        For a = 0 To 1
            For i = 1 To 5
                ' Energy grows by 3% and is truncated, so 80 becomes 82 and 50 becomes 51. Any
                ' value of 33 or less stays the same (33 × 1.03 = 33.99 → 33). The result is
                ' capped at Rating_MaxHealth.
                mInGame(a, i).Rating_CurrentEnergy = Int(mInGame(a, i).Rating_CurrentEnergy * 1.03)
                If mInGame(a, i).Rating_CurrentEnergy > mInGame(a, i).Rating_MaxHealth Then mInGame(a, i).Rating_CurrentEnergy = mInGame(a, i).Rating_MaxHealth
            Next
        Next

        For a = 0 To 1
            For b = 1 To mTeam(a).NumPlayers
                ' Roster entries get the same 3% recovery. Entries copied from the court above are
                ' raised here separately from their mInGame counterparts, which the previous loop
                ' already raised.
                mPlayers(a, b).Rating_CurrentEnergy = Int(mPlayers(a, b).Rating_CurrentEnergy * 1.03)
                If mPlayers(a, b).Rating_CurrentEnergy > mPlayers(a, b).Rating_MaxHealth Then mPlayers(a, b).Rating_CurrentEnergy = mPlayers(a, b).Rating_MaxHealth
            Next
        Next

        'Because we may have movement of energy between the in game players and those not in the game
        For a = 0 To 1
            For i = 1 To 5
                ' Injured on-court players are held to Rating_MaxHealth again after the boosts
                ' above.
                If mInGame(a, i).InjuryID > 0 Then
                    If mInGame(a, i).Rating_CurrentEnergy > mInGame(a, i).Rating_MaxHealth Then
                        mInGame(a, i).Rating_CurrentEnergy = mInGame(a, i).Rating_MaxHealth
                    End If
                End If
                ' This clamp to the range 0 to 100 uses slot index i, so it touches only the first
                ' five roster entries of each team, not the on-court players.
                If mPlayers(a, i).Rating_CurrentEnergy > 100 Then
                    mPlayers(a, i).Rating_CurrentEnergy = 100
                ElseIf mPlayers(a, i).Rating_CurrentEnergy < 0 Then
                    mPlayers(a, i).Rating_CurrentEnergy = 0
                End If
            Next
        Next
        For a = 0 To 1
            For b = 1 To mTeam(a).NumPlayers
                ' Every injured roster entry is capped at Rating_MaxHealth once more.
                If mPlayers(a, b).InjuryID > 0 Then
                    If mPlayers(a, b).Rating_CurrentEnergy > mPlayers(a, b).Rating_MaxHealth Then
                        mPlayers(a, b).Rating_CurrentEnergy = mPlayers(a, b).Rating_MaxHealth
                    End If
                End If
            Next
        Next

        'The coach whose team called TO gets to choose the next play
        If TimeOutTeam >= 0 And mWorking.FoulOnPlay = False Then
            ' One draw from 1 to 100 chooses the home play. The visitor block reuses iChance,
            ' which by then holds the home shooter draw from below if the home block ran.
            iChance = RandomRange(1, 100)
            ' A play is chosen only for a side whose control flag is 0. The check does not look at
            ' which team called the timeout, so both sides can get one.
            If HomeControl = 0 Then
                If mWorking.Possession = 0 Then
                    ' In the last 30 seconds of the final minute, the margin is the score of the
                    ' side without the ball minus the side with it. A 3-point deficit, or
                    ' ShootThrees = 1, forces play 3, and a 2-point deficit splits plays 1 and 2
                    ' evenly.
                    If mWorking.Minutes = 0 And mWorking.Seconds < 30 Then
                        If mWorking.ScoreAway - mWorking.ScoreHome = 3 Or mTeam(0).ShootThrees = 1 Then
                            mTeam(0).PlayCalled = 3
                        ElseIf mWorking.ScoreAway - mWorking.ScoreHome = 2 Then
                            If iChance > 50 Then
                                mTeam(0).PlayCalled = 1
                            Else
                                mTeam(0).PlayCalled = 2
                            End If
                        ElseIf iChance > 60 Then
                            mTeam(0).PlayCalled = 1
                        ElseIf iChance > 20 Then
                            mTeam(0).PlayCalled = 2
                        Else
                            mTeam(0).PlayCalled = 3
                        End If
                    Else
                        If iChance > 60 Then
                            mTeam(0).PlayCalled = 1
                        ElseIf iChance > 20 Then
                            mTeam(0).PlayCalled = 2
                        Else
                            mTeam(0).PlayCalled = 3
                        End If
                    End If
                Else
                    ' The same rules apply when the away team has the ball, with the margin taken
                    ' as home minus away.
                    If mWorking.Minutes = 0 And mWorking.Seconds < 30 Then
                        If mWorking.ScoreHome - mWorking.ScoreAway = 3 Or mTeam(0).ShootThrees = 1 Then
                            mTeam(0).PlayCalled = 3
                        ElseIf mWorking.ScoreHome - mWorking.ScoreAway = 2 Then
                            If iChance > 50 Then
                                mTeam(0).PlayCalled = 1
                            Else
                                mTeam(0).PlayCalled = 2
                            End If
                        ElseIf iChance > 60 Then
                            mTeam(0).PlayCalled = 1
                        ElseIf iChance > 20 Then
                            mTeam(0).PlayCalled = 2
                        Else
                            mTeam(0).PlayCalled = 3
                        End If
                    Else
                        If iChance > 60 Then
                            mTeam(0).PlayCalled = 1
                        ElseIf iChance > 20 Then
                            mTeam(0).PlayCalled = 2
                        Else
                            mTeam(0).PlayCalled = 3
                        End If
                    End If
                End If

                ' These arrays and the total are local to this block and are declared again for
                ' the visitor block; index 0 is unused.
                Dim aryTempMod(5) As Integer
                Dim aryRelMod(5) As Integer
                Dim iTot As Integer = 0

                iChance = RandomRange(1, 100)

                ' Plays 1 and 2 weight the shooter by Rating_Scoring, and play 3 by
                ' Rating_PrefPerim. The players come from the team in possession, which is not
                ' always the home team.
                If mTeam(0).PlayCalled < 3 Then 'There is a shot before the next timeout
                    'Find the player most likely to shoot based on starters
                    For i = 1 To 5
                        aryTempMod(i) = mInGame(mWorking.Possession, i).Rating_Scoring
                        iTot = iTot + aryTempMod(i)
                    Next
                Else
                    For i = 1 To 5
                        aryTempMod(i) = mInGame(mWorking.Possession, i).Rating_PrefPerim
                        iTot = iTot + aryTempMod(i)
                    Next
                End If


                If iTot = 0 Then iTot = 1 'Avoid a divide by zero situation
                'This is setting up the % chance each player would be selected based on aryTempMod
                For i = 1 To 5
                    ' Each weight becomes a truncated whole percentage, so the shares can sum
                    ' below 100 and the rest falls to slot 5. With weights 10, 10, 10, 0, 0, each
                    ' of the first three gets 33, and a draw of 100 picks slot 5. If every weight
                    ' is 0, every draw picks slot 5.
                    aryRelMod(i) = Int((aryTempMod(i) / iTot) * 100)
                Next
                ' Walks the running total of percentages. With five equal weights of 20, a draw of
                ' 45 lands in the third band and picks slot 3.
                If iChance <= aryRelMod(1) Then
                    mTeam(0).PlayerCalled(2) = 1
                ElseIf iChance <= aryRelMod(1) + aryRelMod(2) Then
                    mTeam(0).PlayerCalled(2) = 2
                ElseIf iChance <= aryRelMod(1) + aryRelMod(2) + aryRelMod(3) Then
                    mTeam(0).PlayerCalled(2) = 3
                ElseIf iChance <= aryRelMod(1) + aryRelMod(2) + aryRelMod(3) + aryRelMod(4) Then
                    mTeam(0).PlayerCalled(2) = 4
                Else
                    mTeam(0).PlayerCalled(2) = 5
                End If

                'Now for the assist
                Dim iHighestPass As Integer = 0
                ' The passer is the other slot with the highest Rating_Passing, and the strict
                ' comparison gives ties to the lower slot. If no other slot has passing above 0,
                ' the index stays 0 and slot 0 of mInGame is read.
                Dim iHighestPassPlayer As Integer = 0
                For i = 1 To 5
                    If mInGame(mWorking.Possession, i).Rating_Passing > iHighestPass Then
                        ' PlayerCalled(2) still holds a slot number from 1 to 5 here, which is why
                        ' it is compared with i; it becomes a PlayerID only after this loop.
                        If i <> mTeam(0).PlayerCalled(2) Then
                            iHighestPass = mInGame(mWorking.Possession, i).Rating_Passing
                            iHighestPassPlayer = i
                        End If
                    End If
                Next
                ' Both calls are stored as PlayerIDs. The passer is converted first because the
                ' shooter's slot number is still needed as an index on the next line.
                mTeam(0).PlayerCalled(1) = mInGame(mWorking.Possession, iHighestPassPlayer).PlayerID
                mTeam(0).PlayerCalled(2) = mInGame(mWorking.Possession, mTeam(0).PlayerCalled(2)).PlayerID
            End If

            ' Visitor selection repeats the home logic for mTeam(1), including taking the shooter
            ' and passer from the team in possession.
            If VisitorControl = 0 Then
                If mWorking.Possession = 0 Then
                    If mWorking.Minutes = 0 And mWorking.Seconds < 30 Then
                        If mWorking.ScoreAway - mWorking.ScoreHome = 3 Or mTeam(1).ShootThrees = 1 Then
                            mTeam(1).PlayCalled = 3
                        ElseIf mWorking.ScoreAway - mWorking.ScoreHome = 2 Then
                            If iChance > 50 Then
                                mTeam(1).PlayCalled = 1
                            Else
                                mTeam(1).PlayCalled = 2
                            End If
                        ElseIf iChance > 60 Then
                            mTeam(1).PlayCalled = 1
                        ElseIf iChance > 20 Then
                            mTeam(1).PlayCalled = 2
                        Else
                            mTeam(1).PlayCalled = 3
                        End If
                    Else
                        If iChance > 60 Then
                            mTeam(1).PlayCalled = 1
                        ElseIf iChance > 20 Then
                            mTeam(1).PlayCalled = 2
                        Else
                            mTeam(1).PlayCalled = 3
                        End If
                    End If
                Else
                    If mWorking.Minutes = 0 And mWorking.Seconds < 30 Then
                        If mWorking.ScoreHome - mWorking.ScoreAway = 3 Or mTeam(1).ShootThrees = 1 Then
                            mTeam(1).PlayCalled = 3
                        ElseIf mWorking.ScoreHome - mWorking.ScoreAway = 2 Then
                            If iChance > 50 Then
                                mTeam(1).PlayCalled = 1
                            Else
                                mTeam(1).PlayCalled = 2
                            End If
                        ElseIf iChance > 60 Then
                            mTeam(1).PlayCalled = 1
                        ElseIf iChance > 20 Then
                            mTeam(1).PlayCalled = 2
                        Else
                            mTeam(1).PlayCalled = 3
                        End If
                    Else
                        If iChance > 60 Then
                            mTeam(1).PlayCalled = 1
                        ElseIf iChance > 20 Then
                            mTeam(1).PlayCalled = 2
                        Else
                            mTeam(1).PlayCalled = 3
                        End If
                    End If
                End If

                Dim aryTempMod(5) As Integer
                Dim aryRelMod(5) As Integer
                Dim iTot As Integer = 0

                ' A fresh draw picks the visitor shooter, using the same percentage bands as the
                ' home block.
                iChance = RandomRange(1, 100)

                If mTeam(1).PlayCalled < 3 Then 'There is a shot before the next timeout
                    'Find the player most likely to shoot based on starters
                    For i = 1 To 5
                        aryTempMod(i) = mInGame(mWorking.Possession, i).Rating_Scoring
                        iTot = iTot + aryTempMod(i)
                    Next
                Else
                    For i = 1 To 5
                        aryTempMod(i) = mInGame(mWorking.Possession, i).Rating_PrefPerim
                        iTot = iTot + aryTempMod(i)
                    Next
                End If

                If iTot = 0 Then iTot = 1 'Avoid a divide by zero situation
                'This is setting up the % chance each player would be selected based on aryTempMod
                For i = 1 To 5
                    aryRelMod(i) = Int((aryTempMod(i) / iTot) * 100)
                Next
                If iChance <= aryRelMod(1) Then
                    mTeam(1).PlayerCalled(2) = 1
                ElseIf iChance <= aryRelMod(1) + aryRelMod(2) Then
                    mTeam(1).PlayerCalled(2) = 2
                ElseIf iChance <= aryRelMod(1) + aryRelMod(2) + aryRelMod(3) Then
                    mTeam(1).PlayerCalled(2) = 3
                ElseIf iChance <= aryRelMod(1) + aryRelMod(2) + aryRelMod(3) + aryRelMod(4) Then
                    mTeam(1).PlayerCalled(2) = 4
                Else
                    mTeam(1).PlayerCalled(2) = 5
                End If

                'Now for the assist
                Dim iHighestPass As Integer = 0
                Dim iHighestPassPlayer As Integer = 0
                For i = 1 To 5
                    If mInGame(mWorking.Possession, i).Rating_Passing > iHighestPass Then
                        If i <> mTeam(1).PlayerCalled(2) Then
                            iHighestPass = mInGame(mWorking.Possession, i).Rating_Passing
                            iHighestPassPlayer = i
                        End If
                    End If
                Next
                mTeam(1).PlayerCalled(1) = mInGame(mWorking.Possession, iHighestPassPlayer).PlayerID
                mTeam(1).PlayerCalled(2) = mInGame(mWorking.Possession, mTeam(1).PlayerCalled(2)).PlayerID

            End If

        End If


        ' Clearing these restores the media-timeout default, so a later call without a new
        ' TimeOutTeam takes the media branch.
        TimeOutTeam = -1
        TimeOutFlag = False

        ' Redraws the scoreboard after the timeout counts and momentum have changed.
        UpdateScoreboard()

    End Sub

#End Region

    ''' <summary>
    ''' Passes iStep unchanged to the chosen routine, which depends only on sMoveType.
    ''' </summary>
    Public Sub MovePlayers(ByVal iStep As Integer)

        ' The seven press set-ups, with the exact spellings listed here, go to MovePlayersPress;
        ' any other value goes to MovePlayersReg.
        If sMoveType = "Start1211" Or sMoveType = "Reverse1211" Or sMoveType = "Start1222" Or sMoveType = "Reverse122" Or sMoveType = "Start221" Or sMoveType = "Reverse221" Or sMoveType = "StartHCTrap" Then
            MovePlayersPress(iStep)
        Else
            MovePlayersReg(iStep)
        End If

    End Sub

End Class
