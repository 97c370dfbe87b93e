' Animates one frame of a basketball court display. For the move kind held in sMoveType, it works
' out target pixel positions for the ten player sprites and the ball, then moves each stored
' position a fraction iStep / iMaxStep of the distance still remaining toward its target. Targets
' come from the shared game state mWorking (half, possession, ball holder and court-spot
' assignments), from the GetLeftCord / GetTopCord family, from fixed coordinates or, for heaves,
' from random targets drawn on the first step. Positions live in the LocationHome, LocationAway
' and LocationBall fields between calls, so when it is called with iStep counting up, the sprites
' ease into place and reach their targets exactly when iStep equals iMaxStep. Some move kinds also
' run page scripts through g_webUI to hide or pulse the ball, and every call ends with
' UpdateAnimation.
Partial Public Class gamescreen
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    ''' <summary>
    ''' Moves every sprite one step for the current sMoveType. iStep is ByRef, so the clamp below is
    ''' written back to the caller's variable. Each step takes a share of the distance still
    ''' remaining, measured from where the sprite already is, so motion slows as it closes in. With
    ''' iMaxStep 10, a sprite at X 100 heading for 200 goes to 100 + Int(100 * 0.3) = 130 at iStep
    ''' 3, then to 130 + Int(70 * 0.4) = 158 at iStep 4.
    ''' </summary>
    Public Sub MovePlayersReg(ByRef iStep As Integer)

        ' Target arrays are indexed 1 to 5 by player slot, and element 0 is not used. A slot that
        ' no branch fills keeps target 0 and is still eased toward it in any branch that moves
        ' that team.
        Dim iNewHomeX(5) As Integer
        Dim iNewHomeY(5) As Integer
        Dim iNewAwayX(5) As Integer
        Dim iNewAwayY(5) As Integer
        Dim iNewBallX As Integer, iNewBallY As Integer
        Dim iTempX As Integer, iTempY As Integer
        Dim bAlt As Boolean
        Dim i As Integer

        ' Number of steps in one whole movement; a higher GameSimSpeed gives fewer, larger steps.
        ' For example, GameSimSpeed 6 gives (11 - 6) * 2 = 10 steps and GameSimSpeed 10 gives 2.
        Dim iMaxStep As Integer = (11 - GameSimSpeed) * 2

        ' Clamping keeps the fraction iStep / iMaxStep at most 1, so a step number past the end
        ' cannot push any sprite beyond its target.
        If iStep > iMaxStep Then iStep = iMaxStep

        ' HCFB is handled as HC with one difference: bAlt makes the ball snap to its holder
        ' instead of easing toward a court-spot ball position. sMoveType is rewritten to HC in the
        ' shared field, so later calls see plain HC and lose the flag unless HCFB is set again.
        If sMoveType = "HCFB" Then
            bAlt = True
            sMoveType = "HC"
        Else
            bAlt = False
        End If

        ' Targets start at 0 on every call, and each branch overwrites only the slots it computes.
        For i = 1 To 5
            iNewHomeX(i) = 0
            iNewHomeY(i) = 0
            iNewAwayX(i) = 0
            iNewAwayY(i) = 0
        Next i
        iNewBallX = 0
        iNewBallY = 0

        ' Jump ball: the vertical position is set straight to row 312, and X eases toward 673 when
        ' Possession is 0 or toward 361 otherwise. One signed formula serves both directions: if
        ' the ball starts beyond the target, the difference is negative and the ball still moves
        ' toward it.
        If sMoveType = "JumpBall" Then
            If mWorking.Possession = 0 Then
                iTempY = 312
                iTempX = LocationBall_L + (Int((673 - LocationBall_L) * (iStep / iMaxStep)))
            Else
                iTempY = 312
                iTempX = LocationBall_L - (Int((LocationBall_L - 361) * (iStep / iMaxStep)))
            End If

            LocationBall_L = iTempX
            LocationBall_T = iTempY
        ElseIf sMoveType = "HC" Then
            ' Half-court set. Each of mWorking's 16 court spots holds the player slot standing
            ' there, or 0 when empty, so looping over the spots fills the slot-indexed target
            ' arrays. GetLeftCord and GetTopCord take the half, the spot, 0 for the away roster or
            ' 1 for home, and a last argument that is 0 when Possession is 1 and 1 when Possession
            ' is 0.
            If mWorking.Half = 1 Then
                If mWorking.Possession = 1 Then
                    ' With Possession 1, away players fill the OffenseLocation spots and home
                    ' players fill the DefenseLocation spots.
                    For i = 1 To 16
                        If mWorking.OffenseLocation(i) > 0 Then
                            iNewAwayX(mWorking.OffenseLocation(i)) = GetLeftCord(1, i, 0, 0)
                            iNewAwayY(mWorking.OffenseLocation(i)) = GetTopCord(1, i, 0, 0)
                        End If
                    Next i

                    For i = 1 To 16
                        If mWorking.DefenseLocation(i) > 0 Then
                            iNewHomeX(mWorking.DefenseLocation(i)) = GetLeftCord(1, i, 1, 0)
                            iNewHomeY(mWorking.DefenseLocation(i)) = GetTopCord(1, i, 1, 0)
                        End If
                    Next i

                    ' DefenseLocation2 marks a second defender on a spot. That defender is placed
                    ' 12 pixels above the spot. If a first defender shares the spot, the first is
                    ' moved 12 below, leaving the two 24 apart. This loop must run after the
                    ' DefenseLocation loop, because it overwrites the Y that loop gave the first
                    ' defender.
                    For i = 1 To 16
                        If mWorking.DefenseLocation2(i) > 0 Then
                            iNewHomeX(mWorking.DefenseLocation2(i)) = GetLeftCord(1, i, 1, 0)
                            iNewHomeY(mWorking.DefenseLocation2(i)) = GetTopCord(1, i, 1, 0) - 12

                            If mWorking.DefenseLocation(i) > 0 Then
                                iNewHomeY(mWorking.DefenseLocation(i)) = GetTopCord(1, i, 1, 0) + 12
                            End If
                        End If
                    Next i
                Else
                    ' With Possession 0 the roles swap: away players take the defense spots and
                    ' home players take the offense spots, with the same two-defender split.
                    For i = 1 To 16
                        If mWorking.DefenseLocation(i) > 0 Then
                            iNewAwayX(mWorking.DefenseLocation(i)) = GetLeftCord(1, i, 0, 1)
                            iNewAwayY(mWorking.DefenseLocation(i)) = GetTopCord(1, i, 0, 1)
                        End If
                    Next i

                    For i = 1 To 16
                        If mWorking.DefenseLocation2(i) > 0 Then
                            iNewAwayX(mWorking.DefenseLocation2(i)) = GetLeftCord(1, i, 0, 1)
                            iNewAwayY(mWorking.DefenseLocation2(i)) = GetTopCord(1, i, 0, 1) - 12

                            If mWorking.DefenseLocation(i) > 0 Then
                                iNewAwayY(mWorking.DefenseLocation(i)) = GetTopCord(1, i, 0, 1) + 12
                            End If
                        End If
                    Next i

                    ' Home and away targets go into separate arrays, so running the offense loop
                    ' last here does not disturb the defender values set above.
                    For i = 1 To 16
                        If mWorking.OffenseLocation(i) > 0 Then
                            iNewHomeX(mWorking.OffenseLocation(i)) = GetLeftCord(1, i, 1, 1)
                            iNewHomeY(mWorking.OffenseLocation(i)) = GetTopCord(1, i, 1, 1)
                        End If
                    Next i
                End If


                ' The ball target is the ball position for the spot whose offense player is
                ' PlayerWithBall. If no spot holds that player, the ball target stays 0. The loop
                ' does not stop at the first match, so a later matching spot would win.
                For i = 1 To 16
                    If mWorking.PlayerWithBall = mWorking.OffenseLocation(i) Then
                        iNewBallX = GetLeftBallCord(1, i, mWorking.Possession)
                        iNewBallY = GetTopBallCord(1, i, mWorking.Possession)
                    End If
                Next i
            Else
                ' The second half repeats the first-half logic with half argument 2, so the
                ' coordinate functions, not this code, decide how positions differ between halves.
                If mWorking.Possession = 1 Then
                    For i = 1 To 16
                        If mWorking.OffenseLocation(i) > 0 Then
                            iNewAwayX(mWorking.OffenseLocation(i)) = GetLeftCord(2, i, 0, 0)
                            iNewAwayY(mWorking.OffenseLocation(i)) = GetTopCord(2, i, 0, 0)
                        End If
                    Next i

                    For i = 1 To 16
                        If mWorking.DefenseLocation(i) > 0 Then
                            iNewHomeX(mWorking.DefenseLocation(i)) = GetLeftCord(2, i, 1, 0)
                            iNewHomeY(mWorking.DefenseLocation(i)) = GetTopCord(2, i, 1, 0)
                        End If
                    Next i

                    For i = 1 To 16
                        If mWorking.DefenseLocation2(i) > 0 Then
                            iNewHomeX(mWorking.DefenseLocation2(i)) = GetLeftCord(2, i, 1, 0)
                            iNewHomeY(mWorking.DefenseLocation2(i)) = GetTopCord(2, i, 1, 0) - 12

                            If mWorking.DefenseLocation(i) > 0 Then
                                iNewHomeY(mWorking.DefenseLocation(i)) = GetTopCord(2, i, 1, 0) + 12
                            End If
                        End If
                    Next i
                Else
                    For i = 1 To 16
                        If mWorking.DefenseLocation(i) > 0 Then
                            iNewAwayX(mWorking.DefenseLocation(i)) = GetLeftCord(2, i, 0, 1)
                            iNewAwayY(mWorking.DefenseLocation(i)) = GetTopCord(2, i, 0, 1)
                        End If
                    Next i

                    For i = 1 To 16
                        If mWorking.DefenseLocation2(i) > 0 Then
                            iNewAwayX(mWorking.DefenseLocation2(i)) = GetLeftCord(2, i, 0, 1)
                            iNewAwayY(mWorking.DefenseLocation2(i)) = GetTopCord(2, i, 0, 1) - 12

                            If mWorking.DefenseLocation(i) > 0 Then
                                iNewAwayY(mWorking.DefenseLocation(i)) = GetTopCord(2, i, 0, 1) + 12
                            End If
                        End If
                    Next i

                    For i = 1 To 16
                        If mWorking.OffenseLocation(i) > 0 Then
                            iNewHomeX(mWorking.OffenseLocation(i)) = GetLeftCord(2, i, 1, 1)
                            iNewHomeY(mWorking.OffenseLocation(i)) = GetTopCord(2, i, 1, 1)
                        End If
                    Next i
                End If

                For i = 1 To 16
                    If mWorking.PlayerWithBall = mWorking.OffenseLocation(i) Then
                        iNewBallX = GetLeftBallCord(2, i, mWorking.Possession)
                        iNewBallY = GetTopBallCord(2, i, mWorking.Possession)
                    End If
                Next i
            End If


            ' Ease all ten players. Each axis uses two branches so that Int always truncates a
            ' non-negative distance and moves the sprite toward its target. For a gap of 7 at
            ' fraction 0.5, the sprite moves Int(3.5) = 3 in either direction and never passes the
            ' target.
            For i = 1 To 5
                iTempX = LocationAway_L(i)
                If iNewAwayX(i) > iTempX Then
                    iTempX = iTempX + Int((iNewAwayX(i) - iTempX) * (iStep / iMaxStep))
                Else
                    iTempX = iTempX - Int((iTempX - iNewAwayX(i)) * (iStep / iMaxStep))
                End If

                iTempY = LocationAway_T(i)
                If iNewAwayY(i) > iTempY Then
                    iTempY = iTempY + Int((iNewAwayY(i) - iTempY) * (iStep / iMaxStep))
                Else
                    iTempY = iTempY - Int((iTempY - iNewAwayY(i)) * (iStep / iMaxStep))
                End If

                LocationAway_L(i) = iTempX
                LocationAway_T(i) = iTempY

                iTempX = LocationHome_L(i)
                If iNewHomeX(i) > iTempX Then
                    iTempX = iTempX + Int((iNewHomeX(i) - iTempX) * (iStep / iMaxStep))
                Else
                    iTempX = iTempX - Int((iTempX - iNewHomeX(i)) * (iStep / iMaxStep))
                End If

                iTempY = LocationHome_T(i)
                If iNewHomeY(i) > iTempY Then
                    iTempY = iTempY + Int((iNewHomeY(i) - iTempY) * (iStep / iMaxStep))
                Else
                    iTempY = iTempY - Int((iTempY - iNewHomeY(i)) * (iStep / iMaxStep))
                End If

                LocationHome_L(i) = iTempX
                LocationHome_T(i) = iTempY
            Next i

            ' Without the HCFB flag, the ball eases toward the spot-based ball target found above.
            If bAlt = False Then
                iTempX = LocationBall_L
                If iNewBallX > iTempX Then
                    iTempX = iTempX + Int((iNewBallX - iTempX) * (iStep / iMaxStep))
                Else
                    iTempX = iTempX - Int((iTempX - iNewBallX) * (iStep / iMaxStep))
                End If

                iTempY = LocationBall_T
                If iNewBallY > iTempY Then
                    iTempY = iTempY + Int((iNewBallY - iTempY) * (iStep / iMaxStep))
                Else
                    iTempY = iTempY - Int((iTempY - iNewBallY) * (iStep / iMaxStep))
                End If

                LocationBall_L = iTempX
                LocationBall_T = iTempY
            Else
                ' With HCFB, the ball is placed straight on its holder, using the player positions
                ' just updated in the loop above, so it travels with that player every frame. The
                ' X offset is +30 for home in half 1 and away in half 2, and +2 in the other two
                ' cases; Y is always +8. The same offsets recur in Pass, DefReb, BallUp, HalfUp
                ' and Heave.
                If mWorking.Possession = 0 Then
                    If mWorking.Half = 1 Then
                        iNewBallX = LocationHome_L(mWorking.PlayerWithBall) + 30
                        iNewBallY = LocationHome_T(mWorking.PlayerWithBall) + 8
                    Else
                        iNewBallX = LocationHome_L(mWorking.PlayerWithBall) + 2
                        iNewBallY = LocationHome_T(mWorking.PlayerWithBall) + 8
                    End If
                Else
                    If mWorking.Half = 1 Then
                        iNewBallX = LocationAway_L(mWorking.PlayerWithBall) + 2
                        iNewBallY = LocationAway_T(mWorking.PlayerWithBall) + 8
                    Else
                        iNewBallX = LocationAway_L(mWorking.PlayerWithBall) + 30
                        iNewBallY = LocationAway_T(mWorking.PlayerWithBall) + 8
                    End If
                End If

                LocationBall_L = iNewBallX
                LocationBall_T = iNewBallY
            End If
        ElseIf sMoveType = "Pass" Then
            ' Pass: the ball eases toward the new holder's hand offset on the roster picked by
            ' Possession, 0 for home and 1 for away. No player moves in this branch.
            If mWorking.Half = 1 Then
                If mWorking.Possession = 1 Then
                    iNewBallX = LocationAway_L(mWorking.PlayerWithBall) + 2
                    iNewBallY = LocationAway_T(mWorking.PlayerWithBall) + 8
                Else
                    iNewBallX = LocationHome_L(mWorking.PlayerWithBall) + 30
                    iNewBallY = LocationHome_T(mWorking.PlayerWithBall) + 8
                End If
            Else
                If mWorking.Possession = 0 Then
                    iNewBallX = LocationHome_L(mWorking.PlayerWithBall) + 2
                    iNewBallY = LocationHome_T(mWorking.PlayerWithBall) + 8
                Else
                    iNewBallX = LocationAway_L(mWorking.PlayerWithBall) + 30
                    iNewBallY = LocationAway_T(mWorking.PlayerWithBall) + 8
                End If
            End If

            ' Ball easing shared, line for line, by Pass, PassOB, the four shot branches and
            ' DefReb; only the target computation above each copy differs.
            iTempX = LocationBall_L
            If iNewBallX > iTempX Then
                iTempX = iTempX + Int((iNewBallX - iTempX) * (iStep / iMaxStep))
            Else
                iTempX = iTempX - Int((iTempX - iNewBallX) * (iStep / iMaxStep))
            End If
            iTempY = LocationBall_T
            If iNewBallY > iTempY Then
                iTempY = iTempY + Int((iNewBallY - iTempY) * (iStep / iMaxStep))
            Else
                iTempY = iTempY - Int((iTempY - iNewBallY) * (iStep / iMaxStep))
            End If

            LocationBall_L = iTempX
            LocationBall_T = iTempY
        ElseIf sMoveType = "PassOB" Then
            ' Out-of-bounds pass: the ball eases to a point beside a player, 12 pixels to the
            ' smaller-X side or 16 to the larger-X side, and 3 down. The roster is the opposite of
            ' Pass for the same Possession. In half 1, Possession 0 targets an away player and
            ' Possession 1 targets a home player.
            If mWorking.Half = 1 Then
                If mWorking.Possession = 0 Then
                    iNewBallX = LocationAway_L(mWorking.PlayerWithBall) - 12
                    iNewBallY = LocationAway_T(mWorking.PlayerWithBall) + 3
                Else
                    iNewBallX = LocationHome_L(mWorking.PlayerWithBall) + 16
                    iNewBallY = LocationHome_T(mWorking.PlayerWithBall) + 3
                End If
            Else
                If mWorking.Possession = 1 Then
                    iNewBallX = LocationHome_L(mWorking.PlayerWithBall) - 12
                    iNewBallY = LocationHome_T(mWorking.PlayerWithBall) + 3
                Else
                    iNewBallX = LocationAway_L(mWorking.PlayerWithBall) + 16
                    iNewBallY = LocationAway_T(mWorking.PlayerWithBall) + 3
                End If
            End If

            iTempX = LocationBall_L
            If iNewBallX > iTempX Then
                iTempX = iTempX + Int((iNewBallX - iTempX) * (iStep / iMaxStep))
            Else
                iTempX = iTempX - Int((iTempX - iNewBallX) * (iStep / iMaxStep))
            End If
            iTempY = LocationBall_T
            If iNewBallY > iTempY Then
                iTempY = iTempY + Int((iNewBallY - iTempY) * (iStep / iMaxStep))
            Else
                iTempY = iTempY - Int((iTempY - iNewBallY) * (iStep / iMaxStep))
            End If

            LocationBall_L = iTempX
            LocationBall_T = iTempY
            ' On the final step the fraction is 1, so the ball sits exactly on its target when the
            ' page script hides it.
            If iStep = iMaxStep Then
                g_webUI.executeJavaScript("vbHideBall()")
            End If
        ElseIf sMoveType = "ShotOB" Then
            ' Shot out of bounds: no movement is computed, and the ball is hidden on whatever step
            ' this is called with.
            g_webUI.executeJavaScript("vbHideBall()")
        ElseIf sMoveType = "ShotMiss" Then
            ' Missed shot: the ball eases toward one of two fixed points, (79, 312) or (923, 312).
            ' In half 1, Possession 0 picks 79 and Possession 1 picks 923; half 2 reverses this.
            ' ShotMake2 uses the same mapping, while ShotMiss2 and ShotMake use the opposite one,
            ' so renaming a move kind changes which point is chosen.
            If mWorking.Half = 1 Then
                If mWorking.Possession = 0 Then
                    iNewBallX = 79
                    iNewBallY = 312
                Else
                    iNewBallX = 923
                    iNewBallY = 312
                End If
            Else
                If mWorking.Possession = 1 Then
                    iNewBallX = 79
                    iNewBallY = 312
                Else
                    iNewBallX = 923
                    iNewBallY = 312
                End If
            End If

            iTempX = LocationBall_L
            If iNewBallX > iTempX Then
                iTempX = iTempX + Int((iNewBallX - iTempX) * (iStep / iMaxStep))
            Else
                iTempX = iTempX - Int((iTempX - iNewBallX) * (iStep / iMaxStep))
            End If
            iTempY = LocationBall_T
            If iNewBallY > iTempY Then
                iTempY = iTempY + Int((iNewBallY - iTempY) * (iStep / iMaxStep))
            Else
                iTempY = iTempY - Int((iTempY - iNewBallY) * (iStep / iMaxStep))
            End If

            LocationBall_L = iTempX
            LocationBall_T = iTempY
            ' On the last step the ball is pulsed through the page script and MessagePumpSet is
            ' called with 100; the made-shot branches hide the ball instead.
            If iStep = iMaxStep Then
                g_webUI.executeJavaScript("vbPulseBall()")
                MessagePumpSet(100)
            End If
        ElseIf sMoveType = "ShotMiss2" Then
            ' ShotMiss2 flips the ShotMiss mapping: in half 1, Possession 1 now picks 79, and
            ' Possession 0 picks 923.
            If mWorking.Half = 1 Then
                If mWorking.Possession = 1 Then
                    iNewBallX = 79
                    iNewBallY = 312
                Else
                    iNewBallX = 923
                    iNewBallY = 312
                End If
            Else
                If mWorking.Possession = 0 Then
                    iNewBallX = 79
                    iNewBallY = 312
                Else
                    iNewBallX = 923
                    iNewBallY = 312
                End If
            End If

            iTempX = LocationBall_L
            If iNewBallX > iTempX Then
                iTempX = iTempX + Int((iNewBallX - iTempX) * (iStep / iMaxStep))
            Else
                iTempX = iTempX - Int((iTempX - iNewBallX) * (iStep / iMaxStep))
            End If
            iTempY = LocationBall_T
            If iNewBallY > iTempY Then
                iTempY = iTempY + Int((iNewBallY - iTempY) * (iStep / iMaxStep))
            Else
                iTempY = iTempY - Int((iTempY - iNewBallY) * (iStep / iMaxStep))
            End If

            LocationBall_L = iTempX
            LocationBall_T = iTempY

            If iStep = iMaxStep Then
                g_webUI.executeJavaScript("vbPulseBall()")
                MessagePumpSet(100)
            End If
        ElseIf sMoveType = "ShotMake" Then
            ' Made shot: same point mapping as ShotMiss2, and the ball is hidden once it arrives.
            If mWorking.Half = 1 Then
                If mWorking.Possession = 1 Then
                    iNewBallX = 79
                    iNewBallY = 312
                Else
                    iNewBallX = 923
                    iNewBallY = 312
                End If
            Else
                If mWorking.Possession = 0 Then
                    iNewBallX = 79
                    iNewBallY = 312
                Else
                    iNewBallX = 923
                    iNewBallY = 312
                End If
            End If

            iTempX = LocationBall_L
            If iNewBallX > iTempX Then
                iTempX = iTempX + Int((iNewBallX - iTempX) * (iStep / iMaxStep))
            Else
                iTempX = iTempX - Int((iTempX - iNewBallX) * (iStep / iMaxStep))
            End If
            iTempY = LocationBall_T
            If iNewBallY > iTempY Then
                iTempY = iTempY + Int((iNewBallY - iTempY) * (iStep / iMaxStep))
            Else
                iTempY = iTempY - Int((iTempY - iNewBallY) * (iStep / iMaxStep))
            End If

            LocationBall_L = iTempX
            LocationBall_T = iTempY
            If iStep = iMaxStep Then
                g_webUI.executeJavaScript("vbHideBall()")
            End If
        ElseIf sMoveType = "ShotMake2" Then
            ' ShotMake2 uses the ShotMiss mapping and, like ShotMake, hides the ball on the last
            ' step.
            If mWorking.Half = 1 Then
                If mWorking.Possession = 0 Then
                    iNewBallX = 79
                    iNewBallY = 312
                Else
                    iNewBallX = 923
                    iNewBallY = 312
                End If
            Else
                If mWorking.Possession = 1 Then
                    iNewBallX = 79
                    iNewBallY = 312
                Else
                    iNewBallX = 923
                    iNewBallY = 312
                End If
            End If

            iTempX = LocationBall_L
            If iNewBallX > iTempX Then
                iTempX = iTempX + Int((iNewBallX - iTempX) * (iStep / iMaxStep))
            Else
                iTempX = iTempX - Int((iTempX - iNewBallX) * (iStep / iMaxStep))
            End If
            iTempY = LocationBall_T
            If iNewBallY > iTempY Then
                iTempY = iTempY + Int((iNewBallY - iTempY) * (iStep / iMaxStep))
            Else
                iTempY = iTempY - Int((iTempY - iNewBallY) * (iStep / iMaxStep))
            End If

            LocationBall_L = iTempX
            LocationBall_T = iTempY
            If iStep = iMaxStep Then
                g_webUI.executeJavaScript("vbHideBall()")
            End If
        ElseIf sMoveType = "DefReb" Then
            ' Defensive rebound: targets are computed exactly as in Pass, so the ball eases from
            ' wherever it lies to the rebounder's hand offset on the roster given by Possession.
            If mWorking.Half = 1 Then
                If mWorking.Possession = 1 Then
                    iNewBallX = LocationAway_L(mWorking.PlayerWithBall) + 2
                    iNewBallY = LocationAway_T(mWorking.PlayerWithBall) + 8
                Else
                    iNewBallX = LocationHome_L(mWorking.PlayerWithBall) + 30
                    iNewBallY = LocationHome_T(mWorking.PlayerWithBall) + 8
                End If
            Else
                If mWorking.Possession = 0 Then
                    iNewBallX = LocationHome_L(mWorking.PlayerWithBall) + 2
                    iNewBallY = LocationHome_T(mWorking.PlayerWithBall) + 8
                Else
                    iNewBallX = LocationAway_L(mWorking.PlayerWithBall) + 30
                    iNewBallY = LocationAway_T(mWorking.PlayerWithBall) + 8
                End If
            End If

            iTempX = LocationBall_L
            If iNewBallX > iTempX Then
                iTempX = iTempX + Int((iNewBallX - iTempX) * (iStep / iMaxStep))
            Else
                iTempX = iTempX - Int((iTempX - iNewBallX) * (iStep / iMaxStep))
            End If
            iTempY = LocationBall_T
            If iNewBallY > iTempY Then
                iTempY = iTempY + Int((iNewBallY - iTempY) * (iStep / iMaxStep))
            Else
                iTempY = iTempY - Int((iTempY - iNewBallY) * (iStep / iMaxStep))
            End If

            LocationBall_L = iTempX
            LocationBall_T = iTempY
        ElseIf sMoveType = "BallUp" Then
            ' Bringing the ball up: the team with possession heads for one of two fixed
            ' five-player layouts. In half 1, home (Possession 0) uses the first layout and away
            ' uses the second; in half 2, away uses the first and home the second. Slot i always
            ' maps to the same entry; for example, slot 1 goes to (308, 152) or (350, 153).
            If mWorking.Half = 1 Then
                If mWorking.Possession = 0 Then
                    iNewHomeX(1) = 308 : iNewHomeY(1) = 152
                    iNewHomeX(2) = 211 : iNewHomeY(2) = 61
                    iNewHomeX(3) = 223 : iNewHomeY(3) = 223
                    iNewHomeX(4) = 89 : iNewHomeY(4) = 76
                    iNewHomeX(5) = 94 : iNewHomeY(5) = 216
                Else
                    iNewAwayX(1) = 350 : iNewAwayY(1) = 153
                    iNewAwayX(2) = 450 : iNewAwayY(2) = 242
                    iNewAwayX(3) = 394 : iNewAwayY(3) = 61
                    iNewAwayX(4) = 570 : iNewAwayY(4) = 214
                    iNewAwayX(5) = 577 : iNewAwayY(5) = 72
                End If
            Else
                If mWorking.Possession = 1 Then
                    iNewAwayX(1) = 308 : iNewAwayY(1) = 152
                    iNewAwayX(2) = 211 : iNewAwayY(2) = 61
                    iNewAwayX(3) = 223 : iNewAwayY(3) = 223
                    iNewAwayX(4) = 89 : iNewAwayY(4) = 76
                    iNewAwayX(5) = 94 : iNewAwayY(5) = 216
                Else
                    iNewHomeX(1) = 350 : iNewHomeY(1) = 153
                    iNewHomeX(2) = 450 : iNewHomeY(2) = 242
                    iNewHomeX(3) = 394 : iNewHomeY(3) = 61
                    iNewHomeX(4) = 570 : iNewHomeY(4) = 214
                    iNewHomeX(5) = 577 : iNewHomeY(5) = 72
                End If
            End If

            ' With Possession 0 the home team has the ball, so home players are placed first and
            ' their defenders follow.
            If mWorking.Possession = 0 Then
                ' Unless bDefReady is set, each home slot i's defender, the away slot named by
                ' mInGame(0, i).DefendedBy, is aimed 25 pixels to one side of that home player's
                ' target at the same height. If two home players name the same defender, the later
                ' slot wins.
                If bDefReady = False Then
                    For i = 1 To 5
                        If mWorking.Half = 1 Then
                            ' In half 1 the defender stands on the smaller-X side; a home target X
                            ' of 308 puts its defender at 283. In half 2 it stands on the larger-X
                            ' side, at 333.
                            iNewAwayX(mInGame(0, i).DefendedBy) = iNewHomeX(i) - 25
                        Else
                            iNewAwayX(mInGame(0, i).DefendedBy) = iNewHomeX(i) + 25
                        End If
                        iNewAwayY(mInGame(0, i).DefendedBy) = iNewHomeY(i)
                    Next i
                End If


                ' Home players move before the defenders. The ball is pinned to the holder as soon
                ' as that player's new position is stored in this loop, so it sits at the new spot
                ' and not the previous one.
                For i = 1 To 5
                    iTempX = LocationHome_L(i)
                    If iNewHomeX(i) > iTempX Then
                        iTempX = iTempX + Int((iNewHomeX(i) - iTempX) * (iStep / iMaxStep))
                    Else
                        iTempX = iTempX - Int((iTempX - iNewHomeX(i)) * (iStep / iMaxStep))
                    End If
                    iTempY = LocationHome_T(i)
                    If iNewHomeY(i) > iTempY Then
                        iTempY = iTempY + Int((iNewHomeY(i) - iTempY) * (iStep / iMaxStep))
                    Else
                        iTempY = iTempY - Int((iTempY - iNewHomeY(i)) * (iStep / iMaxStep))
                    End If
                    LocationHome_L(i) = iTempX
                    LocationHome_T(i) = iTempY
                    If mWorking.PlayerWithBall = i Then
                        If mWorking.Half = 1 Then
                            iNewBallX = LocationHome_L(mWorking.PlayerWithBall) + 30
                            iNewBallY = LocationHome_T(mWorking.PlayerWithBall) + 8
                        Else
                            iNewBallX = LocationHome_L(mWorking.PlayerWithBall) + 2
                            iNewBallY = LocationHome_T(mWorking.PlayerWithBall) + 8
                        End If

                        LocationBall_L = iNewBallX
                        LocationBall_T = iNewBallY
                    End If
                Next i

                ' When bDefReady is True, the defending team is not moved at all during this call
                ' and keeps its current positions.
                If bDefReady = False Then
                    For i = 1 To 5
                        iTempX = LocationAway_L(i)
                        If iNewAwayX(i) > iTempX Then
                            iTempX = iTempX + Int((iNewAwayX(i) - iTempX) * (iStep / iMaxStep))
                        Else
                            iTempX = iTempX - Int((iTempX - iNewAwayX(i)) * (iStep / iMaxStep))
                        End If
                        iTempY = LocationAway_T(i)
                        If iNewAwayY(i) > iTempY Then
                            iTempY = iTempY + Int((iNewAwayY(i) - iTempY) * (iStep / iMaxStep))
                        Else
                            iTempY = iTempY - Int((iTempY - iNewAwayY(i)) * (iStep / iMaxStep))
                        End If
                        LocationAway_L(i) = iTempX
                        LocationAway_T(i) = iTempY
                    Next i
                End If
            Else
                ' Away possession: the defenders are the home slots named by mInGame(1,
                ' i).DefendedBy. They are aimed 25 pixels to the larger-X side of the away player
                ' in half 1 and to the smaller-X side in half 2, mirroring the home case.
                If bDefReady = False Then
                    For i = 1 To 5
                        If mWorking.Half = 1 Then
                            iNewHomeX(mInGame(1, i).DefendedBy) = iNewAwayX(i) + 25
                        Else
                            iNewHomeX(mInGame(1, i).DefendedBy) = iNewAwayX(i) - 25
                        End If
                        iNewHomeY(mInGame(1, i).DefendedBy) = iNewAwayY(i)
                    Next i
                End If

                ' Away players move first, and the ball is pinned to the holder among them. Home
                ' defenders move only if bDefReady is False.
                For i = 1 To 5
                    iTempX = LocationAway_L(i)
                    If iNewAwayX(i) > iTempX Then
                        iTempX = iTempX + Int((iNewAwayX(i) - iTempX) * (iStep / iMaxStep))
                    Else
                        iTempX = iTempX - Int((iTempX - iNewAwayX(i)) * (iStep / iMaxStep))
                    End If
                    iTempY = LocationAway_T(i)
                    If iNewAwayY(i) > iTempY Then
                        iTempY = iTempY + Int((iNewAwayY(i) - iTempY) * (iStep / iMaxStep))
                    Else
                        iTempY = iTempY - Int((iTempY - iNewAwayY(i)) * (iStep / iMaxStep))
                    End If
                    LocationAway_L(i) = iTempX
                    LocationAway_T(i) = iTempY
                    If mWorking.PlayerWithBall = i Then
                        If mWorking.Half = 1 Then
                            iNewBallX = LocationAway_L(mWorking.PlayerWithBall) + 2
                            iNewBallY = LocationAway_T(mWorking.PlayerWithBall) + 8
                        Else
                            iNewBallX = LocationAway_L(mWorking.PlayerWithBall) + 30
                            iNewBallY = LocationAway_T(mWorking.PlayerWithBall) + 8
                        End If

                        LocationBall_L = iNewBallX
                        LocationBall_T = iNewBallY
                    End If
                Next i

                If bDefReady = False Then
                    For i = 1 To 5
                        iTempX = LocationHome_L(i)
                        If iNewHomeX(i) > iTempX Then
                            iTempX = iTempX + Int((iNewHomeX(i) - iTempX) * (iStep / iMaxStep))
                        Else
                            iTempX = iTempX - Int((iTempX - iNewHomeX(i)) * (iStep / iMaxStep))
                        End If
                        iTempY = LocationHome_T(i)
                        If iNewHomeY(i) > iTempY Then
                            iTempY = iTempY + Int((iNewHomeY(i) - iTempY) * (iStep / iMaxStep))
                        Else
                            iTempY = iTempY - Int((iTempY - iNewHomeY(i)) * (iStep / iMaxStep))
                        End If
                        LocationHome_L(i) = iTempX
                        LocationHome_T(i) = iTempY
                    Next i
                End If
            End If
        ElseIf sMoveType = "HalfUp" Then
            ' Half-court advance: the team with possession shifts 11 pixels along X from where it
            ' stands now. It goes toward smaller X for home in half 1 and away in half 2, and
            ' toward larger X otherwise. Each player's Y also moves 2 pixels toward row 152. A
            ' player at Y 200 aims for 198, one at 100 aims for 102, and one at exactly 152 aims
            ' for 154 because the test is strictly greater.
            If mWorking.Half = 1 Then
                If mWorking.Possession = 0 Then
                    For i = 1 To 5
                        iNewHomeX(i) = LocationHome_L(i) - 11
                        If LocationHome_T(i) > 152 Then
                            iNewHomeY(i) = LocationHome_T(i) - 2
                        Else
                            iNewHomeY(i) = LocationHome_T(i) + 2
                        End If
                    Next i
                Else
                    For i = 1 To 5
                        iNewAwayX(i) = LocationAway_L(i) + 11
                        If LocationAway_T(i) > 152 Then
                            iNewAwayY(i) = LocationAway_T(i) - 2
                        Else
                            iNewAwayY(i) = LocationAway_T(i) + 2
                        End If
                    Next i
                End If
            Else
                If mWorking.Possession = 1 Then
                    For i = 1 To 5
                        iNewAwayX(i) = LocationAway_L(i) - 11
                        If LocationAway_T(i) > 152 Then
                            iNewAwayY(i) = LocationAway_T(i) - 2
                        Else
                            iNewAwayY(i) = LocationAway_T(i) + 2
                        End If
                    Next i
                Else
                    For i = 1 To 5
                        iNewHomeX(i) = LocationHome_L(i) + 11
                        If LocationHome_T(i) > 152 Then
                            iNewHomeY(i) = LocationHome_T(i) - 2
                        Else
                            iNewHomeY(i) = LocationHome_T(i) + 2
                        End If
                    Next i
                End If
            End If

            ' The target is recomputed from the current position on every call, so each step
            ' covers only a share of a fresh 11-pixel gap. With iMaxStep 10 and iStep 1, X changes
            ' by Int(11 * 0.1) = 1 and Y by Int(2 * 0.1) = 0. Defenders always follow here,
            ' because bDefReady is not checked in this branch.
            If mWorking.Possession = 0 Then
                For i = 1 To 5
                    If mWorking.Half = 1 Then
                        iNewAwayX(mInGame(0, i).DefendedBy) = iNewHomeX(i) - 25
                    Else
                        iNewAwayX(mInGame(0, i).DefendedBy) = iNewHomeX(i) + 25
                    End If
                    iNewAwayY(mInGame(0, i).DefendedBy) = iNewHomeY(i)
                Next i

                ' Home players ease and carry the ball, then the away defenders ease toward the
                ' targets set just above.
                For i = 1 To 5
                    iTempX = LocationHome_L(i)
                    If iNewHomeX(i) > iTempX Then
                        iTempX = iTempX + Int((iNewHomeX(i) - iTempX) * (iStep / iMaxStep))
                    Else
                        iTempX = iTempX - Int((iTempX - iNewHomeX(i)) * (iStep / iMaxStep))
                    End If
                    iTempY = LocationHome_T(i)
                    If iNewHomeY(i) > iTempY Then
                        iTempY = iTempY + Int((iNewHomeY(i) - iTempY) * (iStep / iMaxStep))
                    Else
                        iTempY = iTempY - Int((iTempY - iNewHomeY(i)) * (iStep / iMaxStep))
                    End If
                    LocationHome_L(i) = iTempX
                    LocationHome_T(i) = iTempY
                    If mWorking.PlayerWithBall = i Then
                        If mWorking.Half = 1 Then
                            iNewBallX = LocationHome_L(mWorking.PlayerWithBall) + 30
                            iNewBallY = LocationHome_T(mWorking.PlayerWithBall) + 8
                        Else
                            iNewBallX = LocationHome_L(mWorking.PlayerWithBall) + 2
                            iNewBallY = LocationHome_T(mWorking.PlayerWithBall) + 8
                        End If

                        LocationBall_L = iNewBallX
                        LocationBall_T = iNewBallY
                    End If
                Next i

                For i = 1 To 5
                    iTempX = LocationAway_L(i)
                    If iNewAwayX(i) > iTempX Then
                        iTempX = iTempX + Int((iNewAwayX(i) - iTempX) * (iStep / iMaxStep))
                    Else
                        iTempX = iTempX - Int((iTempX - iNewAwayX(i)) * (iStep / iMaxStep))
                    End If
                    iTempY = LocationAway_T(i)
                    If iNewAwayY(i) > iTempY Then
                        iTempY = iTempY + Int((iNewAwayY(i) - iTempY) * (iStep / iMaxStep))
                    Else
                        iTempY = iTempY - Int((iTempY - iNewAwayY(i)) * (iStep / iMaxStep))
                    End If
                    LocationAway_L(i) = iTempX
                    LocationAway_T(i) = iTempY
                Next i
            Else
                For i = 1 To 5
                    If mWorking.Half = 1 Then
                        iNewHomeX(mInGame(1, i).DefendedBy) = iNewAwayX(i) + 25
                    Else
                        iNewHomeX(mInGame(1, i).DefendedBy) = iNewAwayX(i) - 25
                    End If
                    iNewHomeY(mInGame(1, i).DefendedBy) = iNewAwayY(i)
                Next i

                ' Mirror of the home case: away players ease and carry the ball first, then the
                ' home defenders follow.
                For i = 1 To 5
                    iTempX = LocationAway_L(i)
                    If iNewAwayX(i) > iTempX Then
                        iTempX = iTempX + Int((iNewAwayX(i) - iTempX) * (iStep / iMaxStep))
                    Else
                        iTempX = iTempX - Int((iTempX - iNewAwayX(i)) * (iStep / iMaxStep))
                    End If
                    iTempY = LocationAway_T(i)
                    If iNewAwayY(i) > iTempY Then
                        iTempY = iTempY + Int((iNewAwayY(i) - iTempY) * (iStep / iMaxStep))
                    Else
                        iTempY = iTempY - Int((iTempY - iNewAwayY(i)) * (iStep / iMaxStep))
                    End If
                    LocationAway_L(i) = iTempX
                    LocationAway_T(i) = iTempY
                    If mWorking.PlayerWithBall = i Then
                        If mWorking.Half = 1 Then
                            iNewBallX = LocationAway_L(mWorking.PlayerWithBall) + 2
                            iNewBallY = LocationAway_T(mWorking.PlayerWithBall) + 8
                        Else
                            iNewBallX = LocationAway_L(mWorking.PlayerWithBall) + 30
                            iNewBallY = LocationAway_T(mWorking.PlayerWithBall) + 8
                        End If

                        LocationBall_L = iNewBallX
                        LocationBall_T = iNewBallY
                    End If
                Next i
                For i = 1 To 5
                    iTempX = LocationHome_L(i)
                    If iNewHomeX(i) > iTempX Then
                        iTempX = iTempX + Int((iNewHomeX(i) - iTempX) * (iStep / iMaxStep))
                    Else
                        iTempX = iTempX - Int((iTempX - iNewHomeX(i)) * (iStep / iMaxStep))
                    End If
                    iTempY = LocationHome_T(i)
                    If iNewHomeY(i) > iTempY Then
                        iTempY = iTempY + Int((iNewHomeY(i) - iTempY) * (iStep / iMaxStep))
                    Else
                        iTempY = iTempY - Int((iTempY - iNewHomeY(i)) * (iStep / iMaxStep))
                    End If
                    LocationHome_L(i) = iTempX
                    LocationHome_T(i) = iTempY
                Next i
            End If
        ElseIf sMoveType = "Heave" Then
            ' Heave targets are drawn only on step 1 and kept in the class-level iHeave arrays, so
            ' later steps ease toward the same random points. A heave sequence must therefore
            ' start at iStep 1, or it reuses targets left from an earlier heave.
            If iStep = 1 Then
                ' If the ball X is below 500, the possessing team shifts 400 pixels toward larger
                ' X and the holder goes to a random X from RandomRange(550, 600). Otherwise the
                ' team shifts 400 toward smaller X and the holder goes to 450 minus RandomRange(0,
                ' 50). In both cases the holder's Y is RandomRange(150, 450), and the other
                ' players keep their Y.
                If LocationBall_L < 500 Then
                    If mWorking.Possession = 0 Then
                        For i = 1 To 5
                            iHeaveHL(i) = LocationHome_L(i) + 400
                            iHeaveHT(i) = LocationHome_T(i)
                        Next i
                        iHeaveHL(mWorking.PlayerWithBall) = RandomRange(550, 600)
                        iHeaveHT(mWorking.PlayerWithBall) = RandomRange(150, 450)
                    Else
                        For i = 1 To 5
                            iHeaveAL(i) = LocationAway_L(i) + 400
                            iHeaveAT(i) = LocationAway_T(i)
                        Next i
                        iHeaveAL(mWorking.PlayerWithBall) = RandomRange(550, 600)
                        iHeaveAT(mWorking.PlayerWithBall) = RandomRange(150, 450)
                    End If
                Else
                    If mWorking.Possession = 0 Then
                        For i = 1 To 5
                            iHeaveHL(i) = LocationHome_L(i) - 400
                            iHeaveHT(i) = LocationHome_T(i)
                        Next i
                        iHeaveHL(mWorking.PlayerWithBall) = 450 - RandomRange(0, 50)
                        iHeaveHT(mWorking.PlayerWithBall) = RandomRange(150, 450)
                    Else
                        For i = 1 To 5
                            iHeaveAL(i) = LocationAway_L(i) - 400
                            iHeaveAT(i) = LocationAway_T(i)
                        Next i
                        iHeaveAL(mWorking.PlayerWithBall) = 450 - RandomRange(0, 50)
                        iHeaveAT(mWorking.PlayerWithBall) = RandomRange(150, 450)
                    End If
                End If
            End If

            ' Both teams' stored heave targets are copied in, but only the possessing team's were
            ' refreshed above. The defenders named by DefendedBy are overwritten next, so any
            ' other slot of the defending team aims at whatever its iHeave entry already holds.
            For i = 1 To 5
                iNewHomeX(i) = iHeaveHL(i)
                iNewHomeY(i) = iHeaveHT(i)
                iNewAwayX(i) = iHeaveAL(i)
                iNewAwayY(i) = iHeaveAT(i)
            Next i

            If mWorking.Possession = 0 Then
                For i = 1 To 5
                    If mWorking.Half = 1 Then
                        iNewAwayX(mInGame(0, i).DefendedBy) = iNewHomeX(i) - 25
                    Else
                        iNewAwayX(mInGame(0, i).DefendedBy) = iNewHomeX(i) + 25
                    End If
                    iNewAwayY(mInGame(0, i).DefendedBy) = iNewHomeY(i)
                Next i

                ' This is the same easing as elsewhere, applied directly to the Location fields
                ' instead of through iTempX and iTempY; the X result is stored before Y is
                ' computed.
                For i = 1 To 5
                    If iNewHomeX(i) > LocationHome_L(i) Then
                        LocationHome_L(i) = LocationHome_L(i) + Int((iNewHomeX(i) - LocationHome_L(i)) * (iStep / iMaxStep))
                    Else
                        LocationHome_L(i) = LocationHome_L(i) - Int((LocationHome_L(i) - iNewHomeX(i)) * (iStep / iMaxStep))
                    End If
                    If iNewHomeY(i) > LocationHome_T(i) Then
                        LocationHome_T(i) = LocationHome_T(i) + Int((iNewHomeY(i) - LocationHome_T(i)) * (iStep / iMaxStep))
                    Else
                        LocationHome_T(i) = LocationHome_T(i) - Int((LocationHome_T(i) - iNewHomeY(i)) * (iStep / iMaxStep))
                    End If

                    ' The ball is pinned after the holder's position is updated, so it follows the
                    ' holder's new location within the same frame.
                    If mWorking.PlayerWithBall = i Then
                        If mWorking.Half = 1 Then
                            iNewBallX = LocationHome_L(mWorking.PlayerWithBall) + 30
                            iNewBallY = LocationHome_T(mWorking.PlayerWithBall) + 8
                        Else
                            iNewBallX = LocationHome_L(mWorking.PlayerWithBall) + 2
                            iNewBallY = LocationHome_T(mWorking.PlayerWithBall) + 8
                        End If

                        LocationBall_L = iNewBallX
                        LocationBall_T = iNewBallY
                    End If
                Next i

                For i = 1 To 5
                    If iNewAwayX(i) > LocationAway_L(i) Then
                        LocationAway_L(i) = LocationAway_L(i) + Int((iNewAwayX(i) - LocationAway_L(i)) * (iStep / iMaxStep))
                    Else
                        LocationAway_L(i) = LocationAway_L(i) - Int((LocationAway_L(i) - iNewAwayX(i)) * (iStep / iMaxStep))
                    End If
                    If iNewAwayY(i) > LocationAway_T(i) Then
                        LocationAway_T(i) = LocationAway_T(i) + Int((iNewAwayY(i) - LocationAway_T(i)) * (iStep / iMaxStep))
                    Else
                        LocationAway_T(i) = LocationAway_T(i) - Int((LocationAway_T(i) - iNewAwayY(i)) * (iStep / iMaxStep))
                    End If
                Next i
            Else
                ' Away possession mirrors the home case: defenders are set from the away targets,
                ' away players ease with the ball pinned, and then the home defenders ease.
                For i = 1 To 5
                    If mWorking.Half = 1 Then
                        iNewHomeX(mInGame(1, i).DefendedBy) = iNewAwayX(i) + 25
                    Else
                        iNewHomeX(mInGame(1, i).DefendedBy) = iNewAwayX(i) - 25
                    End If
                    iNewHomeY(mInGame(1, i).DefendedBy) = iNewAwayY(i)
                Next i
                For i = 1 To 5
                    If iNewAwayX(i) > LocationAway_L(i) Then
                        LocationAway_L(i) = LocationAway_L(i) + Int((iNewAwayX(i) - LocationAway_L(i)) * (iStep / iMaxStep))
                    Else
                        LocationAway_L(i) = LocationAway_L(i) - Int((LocationAway_L(i) - iNewAwayX(i)) * (iStep / iMaxStep))
                    End If
                    If iNewAwayY(i) > LocationAway_T(i) Then
                        LocationAway_T(i) = LocationAway_T(i) + Int((iNewAwayY(i) - LocationAway_T(i)) * (iStep / iMaxStep))
                    Else
                        LocationAway_T(i) = LocationAway_T(i) - Int((LocationAway_T(i) - iNewAwayY(i)) * (iStep / iMaxStep))
                    End If

                    If mWorking.PlayerWithBall = i Then
                        If mWorking.Half = 1 Then
                            iNewBallX = LocationAway_L(mWorking.PlayerWithBall) + 2
                            iNewBallY = LocationAway_T(mWorking.PlayerWithBall) + 8
                        Else
                            iNewBallX = LocationAway_L(mWorking.PlayerWithBall) + 30
                            iNewBallY = LocationAway_T(mWorking.PlayerWithBall) + 8
                        End If

                        LocationBall_L = iNewBallX
                        LocationBall_T = iNewBallY
                    End If
                Next i

                For i = 1 To 5
                    If iNewHomeX(i) > LocationHome_L(i) Then
                        LocationHome_L(i) = LocationHome_L(i) + Int((iNewHomeX(i) - LocationHome_L(i)) * (iStep / iMaxStep))
                    Else
                        LocationHome_L(i) = LocationHome_L(i) - Int((LocationHome_L(i) - iNewHomeX(i)) * (iStep / iMaxStep))
                    End If
                    If iNewHomeY(i) > LocationHome_T(i) Then
                        LocationHome_T(i) = LocationHome_T(i) + Int((iNewHomeY(i) - LocationHome_T(i)) * (iStep / iMaxStep))
                    Else
                        LocationHome_T(i) = LocationHome_T(i) - Int((LocationHome_T(i) - iNewHomeY(i)) * (iStep / iMaxStep))
                    End If

                Next i
            End If
        End If
        ' UpdateAnimation runs after every branch, including ShotOB and any unrecognised
        ' sMoveType, where no position changes.
        UpdateAnimation()

    End Sub

End Class
