' Handles a stoppage on the 2D game screen: a media timeout when TimeOutTeam is -1, or a timeout
' charged to the home (0) or away (1) side. It shifts mWorking.Momentum toward zero, charges the
' team's full or 30-second allowance according to TimeOutLength, and appends to the play-by-play
' HTML, which is pushed to the page unless fast-forwarding. It then copies on-court players back
' into the roster arrays and restores 3% energy to everyone. For team timeouts with no foul on the
' play, each computer-controlled side picks a play, shooter and passer. TimeOutTeam and
' TimeOutFlag are reset at the end, so callers must set them before each call.
Imports System.Drawing

Partial Public Class gamescreen2d
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    Public Sub TimeOut()
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim x As Integer
        Dim r As Integer
        Dim intOld As Integer
        Dim intNew As Integer
        Dim Percent() As Integer
        ' Percent and Rating are used only at indices 1 to 5, one per on-court slot; index 0 is
        ' left unused.
        Percent = New Integer(5) {}
        Dim Rating() As Integer
        Rating = New Integer(5) {}
        PlayGameSound("whistle")
        g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/timeout.png'>", False)
        ' Every kind of timeout marks the next play as a new possession.
        mWorking.IsNewPossession = True
        ' A media timeout pulls momentum toward zero from either side without crossing it. For
        ' example, -3 becomes +1 and is clamped to 0, while +5 becomes 2 in a tournament or 3
        ' otherwise.
        If TimeOutTeam = -1 Then
            If mWorking.Momentum < 0 Then
                mWorking.Momentum = mWorking.Momentum + 4
                If mWorking.Momentum > 0 Then mWorking.Momentum = 0
            ElseIf mWorking.Momentum > 0 Then
                If Tournament = True Then
                    mWorking.Momentum = mWorking.Momentum - 3
                Else
                    mWorking.Momentum = mWorking.Momentum - 2
                End If
                If mWorking.Momentum < 0 Then mWorking.Momentum = 0
            End If
            ' The text is appended even when fast-forwarding, so the full log is still there when
            ' the page is next refreshed.
            sGamePBP = sGamePBP & "<br><br>Media Timeout."
            If FastForward = False Then
                g_webUI.html("#pbptxt", sGamePBP, False)
                g_webUI.executeJavaScript("vbUpdateScroll()")
            End If
            mWorking.IsDeadball = True
        ElseIf TimeOutTeam = 0 Then
            intHTimeSinceTO = 0
            If TimeOutLength = 60 Then
                mWorking.HomeFullTimeOuts = mWorking.HomeFullTimeOuts - 1
            Else
                mWorking.Home30sTimeOuts = mWorking.Home30sTimeOuts - 1
            End If
            ' Negative momentum is raised by 7 for a full timeout or 3 for a short one. The check
            ' below then sets any positive result, or momentum that was already positive, to 0, so
            ' a home timeout never leaves momentum above zero. For example, -5 with a full timeout
            ' becomes +2 and ends at 0.
            If mWorking.Momentum < 0 Then
                If TimeOutLength = 60 Then
                    mWorking.Momentum = mWorking.Momentum + 7
                Else
                    mWorking.Momentum = mWorking.Momentum + 3
                End If
            End If
            If mWorking.Momentum > 0 Then
                mWorking.Momentum = 0
            End If
            mWorking.IsDeadball = True
            sGamePBP = sGamePBP & "<br><br>Timeout called by " & mTeam(0).SchoolName & "."
            If FastForward = False Then
                g_webUI.html("#pbptxt", sGamePBP, False)
                g_webUI.executeJavaScript("vbUpdateScroll()")
            End If
        ElseIf TimeOutTeam = 1 Then
            intVTimeSinceTO = 0
            If TimeOutLength = 60 Then
                mWorking.AwayFullTimeOuts = mWorking.AwayFullTimeOuts - 1
            Else
                mWorking.Away30sTimeOuts = mWorking.Away30sTimeOuts - 1
            End If
            If mWorking.Momentum > 0 Then
                If Tournament = True Then
                    If TimeOutLength = 60 Then
                        mWorking.Momentum = mWorking.Momentum - 6
                    Else
                        mWorking.Momentum = mWorking.Momentum - 3
                    End If
                Else
                    If TimeOutLength = 60 Then
                        mWorking.Momentum = mWorking.Momentum - 5
                    Else
                        mWorking.Momentum = mWorking.Momentum - 2
                    End If
                End If
            End If
            If mWorking.Momentum < 0 Then
                mWorking.Momentum = 0
            End If
            mWorking.IsDeadball = True
            sGamePBP = sGamePBP & "<br><br>Timeout called by " & mTeam(1).SchoolName & "."
            If FastForward = False Then
                g_webUI.html("#pbptxt", sGamePBP, False)
                g_webUI.executeJavaScript("vbUpdateScroll()")
            End If
        End If
        ' Passes fixed flag arguments to the page's script functions after every kind of timeout.
        g_webUI.executeJavaScript("vbUpdatePlay('Y')")
        g_webUI.executeJavaScript("vbUpdateTimeout('N', 'N', 'N', 'N')")
        ' Writes each on-court player record and its in-game stats back into the roster slot with
        ' the same PlayerID. This runs before the energy boost, so the roster holds current game
        ' data when it is updated below.
        For j = 0 To 1
            For k = 1 To mTeam(j).NumPlayers
                For i = 1 To 5
                    If mPlayers(j, k).PlayerID = mInGame(j, i).PlayerID Then
                        mPlayers(j, k) = mInGame(j, i)
                        mStats(j, k) = mInGameStats(j, i)
                    End If
                Next i
            Next k
        Next j
        ' Recovery adds 3% energy, truncated by Int, and caps it at Rating_MaxHealth. For example,
        ' 80 becomes Int(82.4) = 82.
        For j = 0 To 1
            For i = 1 To 5
                mInGame(j, i).Rating_CurrentEnergy = Int(mInGame(j, i).Rating_CurrentEnergy * 1.03)
                If mInGame(j, i).Rating_CurrentEnergy > mInGame(j, i).Rating_MaxHealth Then
                    mInGame(j, i).Rating_CurrentEnergy = mInGame(j, i).Rating_MaxHealth
                End If
            Next i
        Next j
        For j = 0 To 1
            For i = 1 To mTeam(j).NumPlayers
                mPlayers(j, i).Rating_CurrentEnergy = Int(mPlayers(j, i).Rating_CurrentEnergy * 1.03)
                If mPlayers(j, i).Rating_CurrentEnergy > mPlayers(j, i).Rating_MaxHealth Then
                    mPlayers(j, i).Rating_CurrentEnergy = mPlayers(j, i).Rating_MaxHealth
                End If
            Next i
        Next j
        ' Injured on-court players are capped at their MaxHealth. Only roster slots 1 to 5 are
        ' clamped to the 0–100 range here; later roster slots get just the MaxHealth cap from the
        ' loops before and after.
        For j = 0 To 1
            For i = 1 To 5
                If mInGame(j, i).InjuryID > 0 Then If mInGame(j, i).Rating_CurrentEnergy > mInGame(j, i).Rating_MaxHealth Then mInGame(j, i).Rating_CurrentEnergy = mInGame(j, i).Rating_MaxHealth
                If mPlayers(j, i).Rating_CurrentEnergy > 100 Then
                    mPlayers(j, i).Rating_CurrentEnergy = 100
                ElseIf mPlayers(j, i).Rating_CurrentEnergy < 0 Then
                    mPlayers(j, i).Rating_CurrentEnergy = 0
                End If
            Next i
        Next j
        For j = 0 To 1
            For i = 1 To mTeam(j).NumPlayers
                If mPlayers(j, i).InjuryID > 0 Then If mPlayers(j, i).Rating_CurrentEnergy > mPlayers(j, i).Rating_MaxHealth Then mPlayers(j, i).Rating_CurrentEnergy = mPlayers(j, i).Rating_MaxHealth
            Next i
        Next j
        ' AI play calling runs only for a team timeout, since a media timeout leaves TimeOutTeam
        ' at -1, and only when no foul is pending on the play. The single roll x drives the
        ' play-type choice.
        If TimeOutTeam >= 0 And mWorking.FoulOnPlay = False Then
            'Home Team AI
            x = RandomRange(1, 100)
            ' Runs only when the home side is computer-controlled (HomeControl = 0). The branch on
            ' Possession changes which score difference is checked in the final 30 seconds, when
            ' Minutes = 0 and Seconds < 30.
            If HomeControl = 0 Then
                If mWorking.Possession = 0 Then
                    If mWorking.Minutes = 0 And mWorking.Seconds < 30 Then
                        ' In the final 30 seconds, play 3 is forced when the checked deficit is
                        ' exactly 3 or the team's ShootThrees flag is 1. A deficit of exactly 2
                        ' splits 50/50 between plays 1 and 2. Otherwise the normal odds apply: x
                        ' 61–100 gives play 1 (40%), 21–60 gives play 2 (40%) and 1–20 gives play
                        ' 3 (20%).
                        If mWorking.ScoreAway - mWorking.ScoreHome = 3 Or mTeam(0).ShootThrees = 1 Then
                            mTeam(0).PlayCalled = 3
                        ElseIf mWorking.ScoreAway - mWorking.ScoreHome = 2 Then
                            If x > 50 Then
                                mTeam(0).PlayCalled = 1
                            Else
                                mTeam(0).PlayCalled = 2
                            End If
                        Else
                            If x > 60 Then
                                mTeam(0).PlayCalled = 1
                            ElseIf x > 20 Then
                                mTeam(0).PlayCalled = 2
                            Else
                                mTeam(0).PlayCalled = 3
                            End If
                        End If
                    Else
                        If x > 60 Then
                            mTeam(0).PlayCalled = 1
                        ElseIf x > 20 Then
                            mTeam(0).PlayCalled = 2
                        Else
                            mTeam(0).PlayCalled = 3
                        End If
                    End If
                Else
                    If mWorking.Minutes = 0 And mWorking.Seconds < 30 Then
                        If mWorking.ScoreHome - mWorking.ScoreAway = 3 Or mTeam(0).ShootThrees = 1 Then
                            mTeam(0).PlayCalled = 3
                        ElseIf mWorking.ScoreHome - mWorking.ScoreAway = 2 Then
                            If x > 50 Then
                                mTeam(0).PlayCalled = 1
                            Else
                                mTeam(0).PlayCalled = 2
                            End If
                        Else
                            If x > 60 Then
                                mTeam(0).PlayCalled = 1
                            ElseIf x > 20 Then
                                mTeam(0).PlayCalled = 2
                            Else
                                mTeam(0).PlayCalled = 3
                            End If
                        End If
                    Else
                        If x > 60 Then
                            mTeam(0).PlayCalled = 1
                        ElseIf x > 20 Then
                            mTeam(0).PlayCalled = 2
                        Else
                            mTeam(0).PlayCalled = 3
                        End If
                    End If
                End If
                ' A fresh roll picks the shooter, weighted by Rating_Scoring for plays 1 and 2 or
                ' Rating_PrefPerim for play 3. The ratings come from the side that has possession,
                ' whichever team is calling. Setting r to 1 when every rating is zero avoids
                ' dividing by zero; all shares are then 0 and slot 5 is chosen.
                r = 0
                x = RandomRange(1, 100)
                If mTeam(0).PlayCalled < 3 Then
                    For i = 1 To 5
                        Rating(i) = mInGame(mWorking.Possession, i).Rating_Scoring
                        r = r + Rating(i)
                    Next i
                Else
                    For i = 1 To 5
                        Rating(i) = mInGame(mWorking.Possession, i).Rating_PrefPerim
                        r = r + Rating(i)
                    Next i
                End If
                If r = 0 Then r = 1
                For i = 1 To 5
                    ' Int truncates each share, so the shares can total less than 100 and slot 5
                    ' takes the leftover. For example, ratings 60, 50, 40, 30 and 20 (r = 200)
                    ' give 30, 25, 20, 15 and 10, so x = 1–30 picks slot 1 and x = 91–100 picks
                    ' slot 5.
                    Percent(i) = Int(Rating(i) / r * 100)
                Next i
                If x <= Percent(1) Then
                    mTeam(0).PlayerCalled(2) = 1
                ElseIf x <= Percent(1) + Percent(2) Then
                    mTeam(0).PlayerCalled(2) = 2
                ElseIf x <= Percent(1) + Percent(2) + Percent(3) Then
                    mTeam(0).PlayerCalled(2) = 3
                ElseIf x <= Percent(1) + Percent(2) + Percent(3) + Percent(4) Then
                    mTeam(0).PlayerCalled(2) = 4
                Else
                    mTeam(0).PlayerCalled(2) = 5
                End If
                ' The passer is the highest Rating_Passing among the other four slots. Only a
                ' strictly higher rating replaces the current best, so on a tie the lower slot
                ' wins. PlayerCalled(2) still holds a slot number here and must stay one until the
                ' loop ends.
                intOld = 0
                intNew = 0
                For i = 1 To 5
                    If mInGame(mWorking.Possession, i).Rating_Passing > intOld And i <> mTeam(0).PlayerCalled(2) Then
                        intOld = mInGame(mWorking.Possession, i).Rating_Passing
                        intNew = i
                    End If
                Next i
                ' Both picks are converted from slot numbers to PlayerIDs only after the passer
                ' loop, because the loop compares against the shooter's slot.
                mTeam(0).PlayerCalled(1) = mInGame(mWorking.Possession, intNew).PlayerID
                mTeam(0).PlayerCalled(2) = mInGame(mWorking.Possession, mTeam(0).PlayerCalled(2)).PlayerID
            End If
            ' Same logic for the away side when VisitorControl = 0. If the home AI ran, x is still
            ' its second roll from the shooter pick; otherwise it is the roll made before the home
            ' block.
            If VisitorControl = 0 Then
                If mWorking.Possession = 0 Then
                    If mWorking.Minutes = 0 And mWorking.Seconds < 30 Then
                        If mWorking.ScoreAway - mWorking.ScoreHome = 3 Or mTeam(1).ShootThrees = 1 Then
                            mTeam(1).PlayCalled = 3
                        ElseIf mWorking.ScoreAway - mWorking.ScoreHome = 2 Then
                            If x > 50 Then
                                mTeam(1).PlayCalled = 1
                            Else
                                mTeam(1).PlayCalled = 2
                            End If
                        Else
                            If x > 60 Then
                                mTeam(1).PlayCalled = 1
                            ElseIf x > 20 Then
                                mTeam(1).PlayCalled = 2
                            Else
                                mTeam(1).PlayCalled = 3
                            End If
                        End If
                    Else
                        If x > 60 Then
                            mTeam(1).PlayCalled = 1
                        ElseIf x > 20 Then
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
                            If x > 50 Then
                                mTeam(1).PlayCalled = 1
                            Else
                                mTeam(1).PlayCalled = 2
                            End If
                        Else
                            If x > 60 Then
                                mTeam(1).PlayCalled = 1
                            ElseIf x > 20 Then
                                mTeam(1).PlayCalled = 2
                            Else
                                mTeam(1).PlayCalled = 3
                            End If
                        End If
                    Else
                        If x > 60 Then
                            mTeam(1).PlayCalled = 1
                        ElseIf x > 20 Then
                            mTeam(1).PlayCalled = 2
                        Else
                            mTeam(1).PlayCalled = 3
                        End If
                    End If
                End If
                r = 0
                x = RandomRange(1, 100)
                If mTeam(1).PlayCalled < 3 Then
                    For i = 1 To 5
                        Rating(i) = mInGame(mWorking.Possession, i).Rating_Scoring
                        r = r + Rating(i)
                    Next i
                Else
                    For i = 1 To 5
                        Rating(i) = mInGame(mWorking.Possession, i).Rating_PrefPerim
                        r = r + Rating(i)
                    Next i
                End If
                If r = 0 Then r = 1
                For i = 1 To 5
                    Percent(i) = Int(Rating(i) / r * 100)
                Next i
                If x <= Percent(1) Then
                    mTeam(1).PlayerCalled(2) = 1
                ElseIf x <= Percent(1) + Percent(2) Then
                    mTeam(1).PlayerCalled(2) = 2
                ElseIf x <= Percent(1) + Percent(2) + Percent(3) Then
                    mTeam(1).PlayerCalled(2) = 3
                ElseIf x <= Percent(1) + Percent(2) + Percent(3) + Percent(4) Then
                    mTeam(1).PlayerCalled(2) = 4
                Else
                    mTeam(1).PlayerCalled(2) = 5
                End If
                intOld = 0
                intNew = 0
                For i = 1 To 5
                    If mInGame(mWorking.Possession, i).Rating_Passing > intOld And i <> mTeam(1).PlayerCalled(2) Then
                        intOld = mInGame(mWorking.Possession, i).Rating_Passing
                        intNew = i
                    End If
                Next i
                mTeam(1).PlayerCalled(1) = mInGame(mWorking.Possession, intNew).PlayerID
                mTeam(1).PlayerCalled(2) = mInGame(mWorking.Possession, mTeam(1).PlayerCalled(2)).PlayerID
            End If
        End If
        ' Restoring -1 means a later call without a new team assignment is handled as a media
        ' timeout. UpdateScoreboard then shows the updated timeout counts and score state.
        TimeOutTeam = -1
        TimeOutFlag = False
        UpdateScoreboard()
    End Sub

End Class
