Partial Public Class gamescreen2d
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

#Region "Animate Possession"


    '==========================================================================================
    '
    '   Move Players into position prior to a play
    '   Determine which players will move
    '   Move them into position
    '   Those players that will be part of the play but are not moved,
    '       stay where they are.
    '
    Private Sub AnimateMovement()

        ' Each call handles one sMoveType. In Pass, Steal, DefReb and the Start and Reverse sets,
        ' Possession 0 selects the home arrays for the ball carrier.
        Dim NewHomeLeft(5) As Integer
        ' Dim x(5) gives indices 0 to 5, six elements each, so a player number from 1 to 5 indexes
        ' these target arrays directly. NewHome and NewAway hold where each player should end up
        ' after this move, and they stay apart from the stored LocationHome and LocationAway
        ' arrays until a branch copies them back.
        Dim NewHomeTop(5) As Integer
        Dim NewAwayLeft(5) As Integer
        Dim NewAwayTop(5) As Integer

        ' iPos is reused for two ranges: player numbers 1 to 5 in the reset and copy loops, and
        ' court spots 1 to 16 in the HC placement loops.
        Dim iPos As Integer
        ' BallLeft and BallTop are the ball target for most branches. Outside the fixed shot
        ' points and ShotBlock, they are taken from a player's point plus 6 across and 30 down.
        Dim BallLeft As Integer
        Dim BallTop As Integer
        ' MoveBallLeft and MoveBallTop are written and read only by the JumpBall and Steal
        ' branches. No other branch uses them.
        Dim MoveBallLeft As Integer
        Dim MoveBallTop As Integer
        ' The shot branches fill ShooterLeft and ShooterTop from the stored arrays. Those branches
        ' move no player, so these values give where the shooter stands when the call is made.
        Dim ShooterLeft As Integer
        Dim ShooterTop As Integer
        ' bClock records that the call came in as HCFB after sMoveType has been rewritten to HC,
        ' because the rewritten field no longer shows it.
        Dim bClock As Boolean

        ' The flag is set before any script is started, so a clear of the flag during the
        ' animation cannot be overwritten afterwards. It must stay ahead of the first
        ' executeJavaScript call below.
        IsAnimating = True
        ' HCFB is handled entirely by the HC branch. sMoveType is not a local, so the change to
        ' "HC" lasts beyond this call. bClock keeps the difference, and it only affects where the
        ' ball position is read from once the players have been stored.
        If sMoveType = "HCFB" Then
            bClock = True
            sMoveType = "HC"
        Else
            bClock = False
        End If

        ' Slots 1 to 5 are player numbers, and slot 0 of each array is never sent. Any slot a
        ' branch leaves untouched goes to the script as 0. In branches that copy the targets back,
        ' it is also stored as 0.
        For iPos = 1 To 5

            NewHomeLeft(iPos) = 0
            NewHomeTop(iPos) = 0
            NewAwayLeft(iPos) = 0
            NewAwayTop(iPos) = 0
        Next iPos
        ' BallLeft and BallTop also start at 0. ShotOB and the move types with no matching branch
        ' never assign them, and those paths neither send nor store them.
        BallLeft = 0
        BallTop = 0
        ' The move types are tested in one If/ElseIf chain, so only one branch runs per call. HC
        ' is tested after the HCFB rewrite above, which is how HCFB reaches it.
        If sMoveType = "JumpBall" Then
            ' Possession 0 and 1 each pick a fixed tip-off layout. The first pair of numbers
            ' handed to the script is also where the ball is stored: 980,350 for Possession 0 and
            ' 500,350 otherwise.
            If mWorking.Possession = 0 Then
                ' Four quoted numbers are passed. The second pair sits 25 below the first. For
                ' Possession 0 it keeps the same left, and for any other Possession it sits 30 to
                ' the left.
                g_webUI.executeJavaScript("vbgsapJumpBallAnimate('980', '350', '980', '375')")
                MoveBallTop = 350
                MoveBallLeft = 980
            Else
                g_webUI.executeJavaScript("vbgsapJumpBallAnimate('500', '350', '470', '375')")
                MoveBallTop = 350
                MoveBallLeft = 500
            End If
            ' Only the ball point is stored here. The player arrays keep whatever the previous
            ' move left in them, so the next branch starts from those values.
            LocationBall_L = MoveBallLeft
            LocationBall_T = MoveBallTop
        ElseIf sMoveType = "InboundFull" Or sMoveType = "InboundHalf" Or sMoveType = "FTset" Then
            ' FTset sends the ball's left unchanged in the last pair, while inbounds send it 15 to
            ' the left. Both send the top 25 lower.
            If sMoveType = "FTset" Then
                ' Neither setup call changes a stored point. Players and ball are sent exactly as
                ' stored, so the next move type starts from the same values. iOrigTopCoord is read
                ' here but is never set in this routine.
                g_webUI.executeJavaScript("vbgsapSetupAnimate('" & LocationAway_L(1) & "', '" & LocationAway_T(1) & "', '" & LocationAway_L(2) & "', '" & LocationAway_T(2) & "', '" & LocationAway_L(3) & "', '" & LocationAway_T(3) & "', '" & LocationAway_L(4) & "', '" & LocationAway_T(4) & "', '" & LocationAway_L(5) & "', '" & LocationAway_T(5) & "', '" & LocationHome_L(1) & "', '" & LocationHome_T(1) & "', '" & LocationHome_L(2) & "', '" & LocationHome_T(2) & "', '" & LocationHome_L(3) & "', '" & LocationHome_T(3) & "', '" & LocationHome_L(4) & "', '" & LocationHome_T(4) & "', '" & LocationHome_L(5) & "', '" & LocationHome_T(5) & "', '" & LocationBall_L & "', '" & LocationBall_T & "', '" & iOrigTopCoord & "', '" & LocationBall_L & "', '" & LocationBall_T + 25 & "')")
            Else
                ' Example: a stored ball at 700,300 gives a last pair of 685,325 for an inbound
                ' and 700,325 for FTset.
                g_webUI.executeJavaScript("vbgsapSetupAnimate('" & LocationAway_L(1) & "', '" & LocationAway_T(1) & "', '" & LocationAway_L(2) & "', '" & LocationAway_T(2) & "', '" & LocationAway_L(3) & "', '" & LocationAway_T(3) & "', '" & LocationAway_L(4) & "', '" & LocationAway_T(4) & "', '" & LocationAway_L(5) & "', '" & LocationAway_T(5) & "', '" & LocationHome_L(1) & "', '" & LocationHome_T(1) & "', '" & LocationHome_L(2) & "', '" & LocationHome_T(2) & "', '" & LocationHome_L(3) & "', '" & LocationHome_T(3) & "', '" & LocationHome_L(4) & "', '" & LocationHome_T(4) & "', '" & LocationHome_L(5) & "', '" & LocationHome_T(5) & "', '" & LocationBall_L & "', '" & LocationBall_T & "', '" & iOrigTopCoord & "', '" & LocationBall_L - 15 & "', '" & LocationBall_T + 25 & "')")
            End If
        ElseIf sMoveType = "HC" Then
            ' Half below 2 takes layout set 1 from GetLeftCord and GetTopCord, and any other Half
            ' takes set 2. The last two arguments follow the team being placed: 0,0 for the away
            ' offense, 1,0 for the home defense, 1,1 for the home offense and 0,1 for the away
            ' defense.
            If mWorking.Half < 2 Then
                'we are on the home court, so action will be coming from top
                'so we either have a team vs team trapping defense or a 2-3 versus a 4th quarter defense or at least a team defense
                If mWorking.Possession = 1 Then
                    'if team coming from top is offensive team

                    'get new positions for offensive team
                    For iPos = 1 To 16
                        ' OffenseLocation maps each of the 16 court spots to a player number from
                        ' 1 to 5, with 0 meaning nobody is on that spot. The offense must be
                        ' placed before the two defense loops, because both of them read these
                        ' targets.
                        If mWorking.OffenseLocation(iPos) > 0 Then
                            ' The target is stored by player number rather than by spot, so
                            ' NewAwayLeft(k) ends up as player k's point. If a number appears on
                            ' two spots, the later spot wins. A player on no spot keeps the 0 from
                            ' the reset.
                            NewAwayLeft(mWorking.OffenseLocation(iPos)) = GetLeftCord(1, iPos, 0, 0)
                            NewAwayTop(mWorking.OffenseLocation(iPos)) = GetTopCord(1, iPos, 0, 0)
                        End If
                    Next iPos

                    'get new positions for defensive team (forward)
                    For iPos = 1 To 16
                        ' A defender assigned to a spot is placed relative to the offensive player
                        ' holding that same spot. Example for Possession 1 with Half below 2: an
                        ' offensive player at 600,250 on spot 2 gives a defender at 635,220. On
                        ' spot 4 the defender is at 595,220. On spot 1 the defender is at 635,250.
                        If mWorking.DefenseLocation(iPos) > 0 Then
                            ' The relative case reads the offense's new target rather than any
                            ' stored point, so a defender follows where his man is going, not
                            ' where he stands now.
                            If mWorking.OffenseLocation(iPos) > 0 Then
                                ' Spots 1 to 3, 6, 7, 10, 11 and 14 to 16 put the defender on one
                                ' side of his man, and every other spot puts him on the other
                                ' side. Which side is which flips with Half and with Possession.
                                If iPos <= 3 Or iPos = 6 Or iPos = 7 Or iPos = 10 Or iPos = 11 Or iPos >= 14 Then
                                    NewHomeLeft(mWorking.DefenseLocation(iPos)) = NewAwayLeft(mWorking.OffenseLocation(iPos)) + 35
                                Else
                                    NewHomeLeft(mWorking.DefenseLocation(iPos)) = NewAwayLeft(mWorking.OffenseLocation(iPos)) - 5
                                End If
                                ' Spots 1 and 14 to 16 keep the same top. The even spots 2 to 12
                                ' move the defender 30 up the screen. All remaining spots move him
                                ' 30 down. These directions are mirrored in the other
                                ' Half/Possession blocks.
                                If iPos = 1 Or iPos = 14 Or iPos = 15 Or iPos = 16 Then
                                    NewHomeTop(mWorking.DefenseLocation(iPos)) = NewAwayTop(mWorking.OffenseLocation(iPos))
                                Else
                                    If iPos = 2 Or iPos = 4 Or iPos = 6 Or iPos = 8 Or iPos = 10 Or iPos = 12 Then
                                        NewHomeTop(mWorking.DefenseLocation(iPos)) = NewAwayTop(mWorking.OffenseLocation(iPos)) - 30
                                    Else
                                        NewHomeTop(mWorking.DefenseLocation(iPos)) = NewAwayTop(mWorking.OffenseLocation(iPos)) + 30
                                    End If
                                End If
                            Else
                                ' When nobody holds the spot, the defender goes to the layout
                                ' point for that spot, with the third argument set to 1 where the
                                ' offense uses 0.
                                NewHomeLeft(mWorking.DefenseLocation(iPos)) = GetLeftCord(1, iPos, 1, 0)
                                NewHomeTop(mWorking.DefenseLocation(iPos)) = GetTopCord(1, iPos, 1, 0)
                            End If
                        End If
                    Next iPos
                    'backcourt defense
                    For iPos = 1 To 16
                        ' DefenseLocation2 is a second assignment list, handled the same way but
                        ' placed tighter: 30 or 10 across and 15 up or down. This loop runs after
                        ' the first defense loop, so a player number found in both lists ends at
                        ' the position set here. Within one list, a player number on two spots
                        ' ends at the later spot.
                        If mWorking.DefenseLocation2(iPos) > 0 Then
                            If mWorking.OffenseLocation(iPos) > 0 Then
                                If iPos <= 3 Or iPos = 6 Or iPos = 7 Or iPos = 10 Or iPos = 11 Or iPos >= 14 Then
                                    ' Worked example for this second list: an offensive player at
                                    ' 600,250 on spot 2 gives a defender at 630,235, and on spot 5
                                    ' gives 590,265.
                                    NewHomeLeft(mWorking.DefenseLocation2(iPos)) = NewAwayLeft(mWorking.OffenseLocation(iPos)) + 30
                                Else
                                    NewHomeLeft(mWorking.DefenseLocation2(iPos)) = NewAwayLeft(mWorking.OffenseLocation(iPos)) - 10
                                End If
                                If iPos = 1 Or iPos = 14 Or iPos = 15 Or iPos = 16 Then
                                    ' On spots 1 and 14 to 16 the top of this second defender gets
                                    ' a RandomRange(-10, 10) shift, so the result differs from one
                                    ' call to the next.
                                    NewHomeTop(mWorking.DefenseLocation2(iPos)) = NewAwayTop(mWorking.OffenseLocation(iPos)) + RandomRange(-10, 10)
                                Else
                                    If iPos = 2 Or iPos = 4 Or iPos = 6 Or iPos = 8 Or iPos = 10 Or iPos = 12 Then
                                        NewHomeTop(mWorking.DefenseLocation2(iPos)) = NewAwayTop(mWorking.OffenseLocation(iPos)) - 15
                                    Else
                                        NewHomeTop(mWorking.DefenseLocation2(iPos)) = NewAwayTop(mWorking.OffenseLocation(iPos)) + 15
                                    End If
                                End If
                            Else
                                ' A vacant spot here gets the same GetLeftCord and GetTopCord
                                ' arguments as the vacant case in the first defense list.
                                NewHomeLeft(mWorking.DefenseLocation2(iPos)) = GetLeftCord(1, iPos, 1, 0)
                                NewHomeTop(mWorking.DefenseLocation2(iPos)) = GetTopCord(1, iPos, 1, 0)
                            End If
                        End If
                    Next iPos

                    ' PlayerWithBall indexes the offense's arrays and must be between 1 and 5. The
                    ' ball is drawn 6 to the right of and 30 below the player's point, so a
                    ' carrier at 700,200 gives 706,230.
                    BallLeft = NewAwayLeft(mWorking.PlayerWithBall) + 6
                    BallTop = NewAwayTop(mWorking.PlayerWithBall) + 30
                Else
                    'if team coming from bottom is defensive team
                    'get new positions for offensive team

                    For iPos = 1 To 16
                        ' With Possession 0 the home team is on offense here, and it takes the
                        ' layout with the last two arguments 1,1.
                        If mWorking.OffenseLocation(iPos) > 0 Then
                            ' These targets go into the home arrays. The defense loops below
                            ' therefore read NewHomeLeft and NewHomeTop for the man and write the
                            ' away arrays.
                            NewHomeLeft(mWorking.OffenseLocation(iPos)) = GetLeftCord(1, iPos, 1, 1)
                            NewHomeTop(mWorking.OffenseLocation(iPos)) = GetTopCord(1, iPos, 1, 1)
                        End If
                    Next iPos

                    'get new positions for defensive team (forward)
                    For iPos = 1 To 16
                        If mWorking.DefenseLocation(iPos) > 0 Then
                            If mWorking.OffenseLocation(iPos) > 0 Then

                                If iPos <= 3 Or iPos = 6 Or iPos = 7 Or iPos = 10 Or iPos = 11 Or iPos >= 14 Then
                                    ' These offsets mirror the Possession 1 block: the left offset
                                    ' changes sign, and the even and odd spots swap their vertical
                                    ' direction. Example: a home player at 600,250 on spot 2 gives
                                    ' an away defender at 565,280, and on spot 4 gives 605,280.
                                    NewAwayLeft(mWorking.DefenseLocation(iPos)) = NewHomeLeft(mWorking.OffenseLocation(iPos)) - 35
                                Else
                                    NewAwayLeft(mWorking.DefenseLocation(iPos)) = NewHomeLeft(mWorking.OffenseLocation(iPos)) + 5
                                End If

                                If iPos = 1 Or iPos = 14 Or iPos = 15 Or iPos = 16 Then
                                    NewAwayTop(mWorking.DefenseLocation(iPos)) = NewHomeTop(mWorking.OffenseLocation(iPos))
                                Else
                                    If iPos = 2 Or iPos = 4 Or iPos = 6 Or iPos = 8 Or iPos = 10 Or iPos = 12 Then
                                        NewAwayTop(mWorking.DefenseLocation(iPos)) = NewHomeTop(mWorking.OffenseLocation(iPos)) + 30
                                    Else
                                        NewAwayTop(mWorking.DefenseLocation(iPos)) = NewHomeTop(mWorking.OffenseLocation(iPos)) - 30
                                    End If
                                End If
                            Else
                                NewAwayLeft(mWorking.DefenseLocation(iPos)) = GetLeftCord(1, iPos, 0, 1)
                                NewAwayTop(mWorking.DefenseLocation(iPos)) = GetTopCord(1, iPos, 0, 1)

                            End If
                        End If
                    Next iPos
                    'backcourt defense
                    For iPos = 1 To 16
                        If mWorking.DefenseLocation2(iPos) > 0 Then
                            If mWorking.OffenseLocation(iPos) > 0 Then

                                If iPos <= 3 Or iPos = 6 Or iPos = 7 Or iPos = 10 Or iPos = 11 Or iPos >= 14 Then
                                    ' Second list for this block: a home player at 600,250 on spot
                                    ' 2 gives 570,265, and on spot 5 gives 610,235.
                                    NewAwayLeft(mWorking.DefenseLocation2(iPos)) = NewHomeLeft(mWorking.OffenseLocation(iPos)) - 30
                                Else
                                    NewAwayLeft(mWorking.DefenseLocation2(iPos)) = NewHomeLeft(mWorking.OffenseLocation(iPos)) + 10
                                End If

                                If iPos = 1 Or iPos = 14 Or iPos = 15 Or iPos = 16 Then
                                    ' The top on spots 1 and 14 to 16 gets the same
                                    ' RandomRange(-10, 10) shift as in the Possession 1 block, so
                                    ' repeated calls can place this defender differently.
                                    NewAwayTop(mWorking.DefenseLocation2(iPos)) = NewHomeTop(mWorking.OffenseLocation(iPos)) + RandomRange(-10, 10)
                                Else
                                    If iPos = 2 Or iPos = 4 Or iPos = 6 Or iPos = 8 Or iPos = 10 Or iPos = 12 Then
                                        NewAwayTop(mWorking.DefenseLocation2(iPos)) = NewHomeTop(mWorking.OffenseLocation(iPos)) + 15
                                    Else
                                        NewAwayTop(mWorking.DefenseLocation2(iPos)) = NewHomeTop(mWorking.OffenseLocation(iPos)) - 15
                                    End If
                                End If
                            Else
                                NewAwayLeft(mWorking.DefenseLocation2(iPos)) = GetLeftCord(1, iPos, 0, 1)
                                NewAwayTop(mWorking.DefenseLocation2(iPos)) = GetTopCord(1, iPos, 0, 1)
                            End If
                        End If
                    Next iPos

                    ' The home team has the ball in this block, so the ball is read from the home
                    ' targets.
                    BallLeft = NewHomeLeft(mWorking.PlayerWithBall) + 6
                    BallTop = NewHomeTop(mWorking.PlayerWithBall) + 30
                End If
            Else
                'we are in 4th quarter, so action will be coming from top
                'so we either have a team vs team trapping defense or a 2-3 versus a 4th quarter defense or at least a team defense
                If mWorking.Possession = 1 Then
                    'if team coming from top is offensive team

                    'get new positions for offensive team
                    For iPos = 1 To 16
                        If mWorking.OffenseLocation(iPos) > 0 Then
                            ' Layout set 2 replaces set 1 here. The placement order is unchanged:
                            ' offense first, then the first defense list, then the second. Only
                            ' the signs of the relative offsets differ from the first-half block
                            ' for the same Possession.
                            NewAwayLeft(mWorking.OffenseLocation(iPos)) = GetLeftCord(2, iPos, 0, 0)
                            NewAwayTop(mWorking.OffenseLocation(iPos)) = GetTopCord(2, iPos, 0, 0)
                        End If
                    Next iPos

                    'get new positions for defensive team (forward)
                    For iPos = 1 To 16
                        If mWorking.DefenseLocation(iPos) > 0 Then
                            If mWorking.OffenseLocation(iPos) > 0 Then
                                If iPos <= 3 Or iPos = 6 Or iPos = 7 Or iPos = 10 Or iPos = 11 Or iPos >= 14 Then
                                    ' From Half 2 on with Possession 1, the home defender takes
                                    ' the offsets that the first-half away defender used. Example:
                                    ' an away player at 600,250 on spot 2 gives a home defender at
                                    ' 565,280, and on spot 1 gives 565,250.
                                    NewHomeLeft(mWorking.DefenseLocation(iPos)) = NewAwayLeft(mWorking.OffenseLocation(iPos)) - 35
                                Else
                                    NewHomeLeft(mWorking.DefenseLocation(iPos)) = NewAwayLeft(mWorking.OffenseLocation(iPos)) + 5
                                End If
                                If iPos = 1 Or iPos = 14 Or iPos = 15 Or iPos = 16 Then
                                    NewHomeTop(mWorking.DefenseLocation(iPos)) = NewAwayTop(mWorking.OffenseLocation(iPos))
                                Else
                                    If iPos = 2 Or iPos = 4 Or iPos = 6 Or iPos = 8 Or iPos = 10 Or iPos = 12 Then
                                        NewHomeTop(mWorking.DefenseLocation(iPos)) = NewAwayTop(mWorking.OffenseLocation(iPos)) + 30
                                    Else
                                        NewHomeTop(mWorking.DefenseLocation(iPos)) = NewAwayTop(mWorking.OffenseLocation(iPos)) - 30
                                    End If
                                End If
                            Else
                                NewHomeLeft(mWorking.DefenseLocation(iPos)) = GetLeftCord(2, iPos, 1, 0)
                                NewHomeTop(mWorking.DefenseLocation(iPos)) = GetTopCord(2, iPos, 1, 0)
                            End If
                        End If
                    Next iPos
                    'backcourt defense
                    For iPos = 1 To 16
                        If mWorking.DefenseLocation2(iPos) > 0 Then
                            If mWorking.OffenseLocation(iPos) > 0 Then
                                If iPos <= 3 Or iPos = 6 Or iPos = 7 Or iPos = 10 Or iPos = 11 Or iPos >= 14 Then
                                    ' Example: an away player at 600,250 on spot 3 gives 570,235
                                    ' for the second list, and on spot 4 gives 610,265.
                                    NewHomeLeft(mWorking.DefenseLocation2(iPos)) = NewAwayLeft(mWorking.OffenseLocation(iPos)) - 30
                                Else
                                    NewHomeLeft(mWorking.DefenseLocation2(iPos)) = NewAwayLeft(mWorking.OffenseLocation(iPos)) + 10
                                End If
                                If iPos = 1 Or iPos = 14 Or iPos = 15 Or iPos = 16 Then
                                    NewHomeTop(mWorking.DefenseLocation2(iPos)) = NewAwayTop(mWorking.OffenseLocation(iPos)) + RandomRange(-10, 10)
                                Else
                                    If iPos = 2 Or iPos = 4 Or iPos = 6 Or iPos = 8 Or iPos = 10 Or iPos = 12 Then
                                        NewHomeTop(mWorking.DefenseLocation2(iPos)) = NewAwayTop(mWorking.OffenseLocation(iPos)) + 15
                                    Else
                                        NewHomeTop(mWorking.DefenseLocation2(iPos)) = NewAwayTop(mWorking.OffenseLocation(iPos)) - 15
                                    End If
                                End If
                            Else
                                NewHomeLeft(mWorking.DefenseLocation2(iPos)) = GetLeftCord(2, iPos, 1, 0)
                                NewHomeTop(mWorking.DefenseLocation2(iPos)) = GetTopCord(2, iPos, 1, 0)
                            End If
                        End If
                    Next iPos

                    BallLeft = NewAwayLeft(mWorking.PlayerWithBall) + 6
                    BallTop = NewAwayTop(mWorking.PlayerWithBall) + 30
                Else
                    'if team coming from bottom is defensive team
                    'get new positions for offensive team

                    For iPos = 1 To 16
                        If mWorking.OffenseLocation(iPos) > 0 Then
                            ' The home offense takes set 2 with 1,1. The away defenders below use
                            ' the same offsets as the first-half Possession 1 block.
                            NewHomeLeft(mWorking.OffenseLocation(iPos)) = GetLeftCord(2, iPos, 1, 1)
                            NewHomeTop(mWorking.OffenseLocation(iPos)) = GetTopCord(2, iPos, 1, 1)
                        End If
                    Next iPos

                    'get new positions for defensive team (forward)
                    For iPos = 1 To 16
                        If mWorking.DefenseLocation(iPos) > 0 Then
                            If mWorking.OffenseLocation(iPos) > 0 Then
                                If iPos <= 3 Or iPos = 6 Or iPos = 7 Or iPos = 10 Or iPos = 11 Or iPos >= 14 Then
                                    ' Example: a home player at 600,250 on spot 6 gives an away
                                    ' defender at 635,220, and on spot 5 gives 595,280.
                                    NewAwayLeft(mWorking.DefenseLocation(iPos)) = NewHomeLeft(mWorking.OffenseLocation(iPos)) + 35
                                Else
                                    NewAwayLeft(mWorking.DefenseLocation(iPos)) = NewHomeLeft(mWorking.OffenseLocation(iPos)) - 5
                                End If

                                If iPos = 1 Or iPos = 14 Or iPos = 15 Or iPos = 16 Then
                                    NewAwayTop(mWorking.DefenseLocation(iPos)) = NewHomeTop(mWorking.OffenseLocation(iPos))
                                Else
                                    If iPos = 2 Or iPos = 4 Or iPos = 6 Or iPos = 8 Or iPos = 10 Or iPos = 12 Then
                                        NewAwayTop(mWorking.DefenseLocation(iPos)) = NewHomeTop(mWorking.OffenseLocation(iPos)) - 30
                                    Else
                                        NewAwayTop(mWorking.DefenseLocation(iPos)) = NewHomeTop(mWorking.OffenseLocation(iPos)) + 30
                                    End If
                                End If
                            Else
                                NewAwayLeft(mWorking.DefenseLocation(iPos)) = GetLeftCord(2, iPos, 0, 1)
                                NewAwayTop(mWorking.DefenseLocation(iPos)) = GetTopCord(2, iPos, 0, 1)

                            End If
                        End If
                    Next iPos
                    'backcourt defense
                    For iPos = 1 To 16
                        If mWorking.DefenseLocation2(iPos) > 0 Then
                            If mWorking.OffenseLocation(iPos) > 0 Then
                                If iPos <= 3 Or iPos = 6 Or iPos = 7 Or iPos = 10 Or iPos = 11 Or iPos >= 14 Then
                                    ' Example: a home player at 600,250 on spot 7 gives 630,265
                                    ' for the second list, and on spot 8 gives 590,235.
                                    NewAwayLeft(mWorking.DefenseLocation2(iPos)) = NewHomeLeft(mWorking.OffenseLocation(iPos)) + 30
                                Else
                                    NewAwayLeft(mWorking.DefenseLocation2(iPos)) = NewHomeLeft(mWorking.OffenseLocation(iPos)) - 10
                                End If

                                If iPos = 1 Or iPos = 14 Or iPos = 15 Or iPos = 16 Then
                                    NewAwayTop(mWorking.DefenseLocation2(iPos)) = NewHomeTop(mWorking.OffenseLocation(iPos)) + RandomRange(-10, 10)
                                Else
                                    If iPos = 2 Or iPos = 4 Or iPos = 6 Or iPos = 8 Or iPos = 10 Or iPos = 12 Then
                                        NewAwayTop(mWorking.DefenseLocation2(iPos)) = NewHomeTop(mWorking.OffenseLocation(iPos)) - 15
                                    Else
                                        NewAwayTop(mWorking.DefenseLocation2(iPos)) = NewHomeTop(mWorking.OffenseLocation(iPos)) + 15
                                    End If
                                End If
                            Else
                                NewAwayLeft(mWorking.DefenseLocation2(iPos)) = GetLeftCord(2, iPos, 0, 1)
                                NewAwayTop(mWorking.DefenseLocation2(iPos)) = GetTopCord(2, iPos, 0, 1)
                            End If
                        End If
                    Next iPos

                    BallLeft = NewHomeLeft(mWorking.PlayerWithBall) + 6
                    BallTop = NewHomeTop(mWorking.PlayerWithBall) + 30
                End If
            End If

            ' Arguments are passed as quoted strings in a fixed order. First come away players 1
            ' to 5 and then home players 1 to 5, each as a left,top pair. Then come the ball,
            ' iOrigTopCoord, the ball shifted 15 left and 25 down, and 'y'. Every movement call in
            ' this routine keeps this positional order.
            g_webUI.executeJavaScript("vbgsapHCMovementAnimate('" & NewAwayLeft(1) & "', '" & NewAwayTop(1) & "', '" & NewAwayLeft(2) & "', '" & NewAwayTop(2) & "', '" & NewAwayLeft(3) & "', '" & NewAwayTop(3) & "', '" & NewAwayLeft(4) & "', '" & NewAwayTop(4) & "', '" & NewAwayLeft(5) & "', '" & NewAwayTop(5) & "', '" & NewHomeLeft(1) & "', '" & NewHomeTop(1) & "', '" & NewHomeLeft(2) & "', '" & NewHomeTop(2) & "', '" & NewHomeLeft(3) & "', '" & NewHomeTop(3) & "', '" & NewHomeLeft(4) & "', '" & NewHomeTop(4) & "', '" & NewHomeLeft(5) & "', '" & NewHomeTop(5) & "', '" & BallLeft & "', '" & BallTop & "', '" & iOrigTopCoord & "', '" & BallLeft - 15 & "', '" & BallTop + 25 & "', 'y')")
            ' The stored positions become the targets as soon as the call is issued, and the next
            ' move type starts from them.
            For iPos = 1 To 5
                LocationAway_L(iPos) = NewAwayLeft(iPos)
                LocationAway_T(iPos) = NewAwayTop(iPos)
                LocationHome_L(iPos) = NewHomeLeft(iPos)
                LocationHome_T(iPos) = NewHomeTop(iPos)
            Next iPos
            ' For HCFB the ball is read back from the stored arrays just filled, with Possession 0
            ' meaning home. For HC the value computed above is kept. Both use the carrier's new
            ' point.
            If bClock = False Then
                LocationBall_L = BallLeft
                LocationBall_T = BallTop
            Else
                If mWorking.Possession = 0 Then
                    BallLeft = LocationHome_L(mWorking.PlayerWithBall) + 6
                    BallTop = LocationHome_T(mWorking.PlayerWithBall) + 30
                Else
                    BallLeft = LocationAway_L(mWorking.PlayerWithBall) + 6
                    BallTop = LocationAway_T(mWorking.PlayerWithBall) + 30
                End If
                LocationBall_L = BallLeft
                LocationBall_T = BallTop
            End If

        ElseIf sMoveType = "Pass" Then
            ' Pass moves no player. The ball goes to the current spot of the carrier, with
            ' Possession 0 taking the home arrays.
            If mWorking.Possession = 0 Then
                BallLeft = LocationHome_L(mWorking.PlayerWithBall) + 6
                BallTop = LocationHome_T(mWorking.PlayerWithBall) + 30
            Else
                BallLeft = LocationAway_L(mWorking.PlayerWithBall) + 6
                BallTop = LocationAway_T(mWorking.PlayerWithBall) + 30
            End If

            ' Player pairs come straight from the stored arrays, so no player moves. This call
            ' takes 24 arguments. It lacks the iOrigTopCoord value and the trailing 'y' that the
            ' HC movement call adds.
            g_webUI.executeJavaScript("vbgsapPassMovementAnimate('" & LocationAway_L(1) & "', '" & LocationAway_T(1) & "', '" & LocationAway_L(2) & "', '" & LocationAway_T(2) & "', '" & LocationAway_L(3) & "', '" & LocationAway_T(3) & "', '" & LocationAway_L(4) & "', '" & LocationAway_T(4) & "', '" & LocationAway_L(5) & "', '" & LocationAway_T(5) & "', '" & LocationHome_L(1) & "', '" & LocationHome_T(1) & "', '" & LocationHome_L(2) & "', '" & LocationHome_T(2) & "', '" & LocationHome_L(3) & "', '" & LocationHome_T(3) & "', '" & LocationHome_L(4) & "', '" & LocationHome_T(4) & "', '" & LocationHome_L(5) & "', '" & LocationHome_T(5) & "', '" & BallLeft & "', '" & BallTop & "', '" & BallLeft - 15 & "', '" & BallTop + 25 & "')")
            ' Only the ball point changes, so a Pass or Steal that follows reads the same player
            ' arrays.
            LocationBall_L = BallLeft
            LocationBall_T = BallTop
        ElseIf sMoveType = "Outlet" Then
            ' Outlet shifts every player 100 along the court. Lefts are clamped to 350 at one end
            ' and 1120 at the other: 420 - 100 = 320 becomes 350, and 1080 + 100 = 1180 becomes
            ' 1120. Tops never change.
            If mWorking.Half < 2 Then
                ' With Half below 2, Possession 0 shifts everyone toward the 350 limit and
                ' Possession 1 shifts everyone toward 1120.
                For iPos = 1 To 5
                    ' Possession is tested inside the loop, and each pass takes one of two
                    ' whole-team branches. Slots 1 to 5 of both teams get a value either way, so
                    ' no target stays at 0 here.
                    If mWorking.Possession = 0 Then
                        If mWorking.PlayerWithBall <> iPos Then
                            If LocationAway_L(iPos) - 100 >= 350 Then
                                NewAwayLeft(iPos) = LocationAway_L(iPos) - 100
                            Else
                                NewAwayLeft(iPos) = 350
                            End If
                            NewAwayTop(iPos) = LocationAway_T(iPos)
                            If LocationHome_L(iPos) - 100 >= 350 Then
                                NewHomeLeft(iPos) = LocationHome_L(iPos) - 100
                            Else
                                NewHomeLeft(iPos) = 350
                            End If
                            NewHomeTop(iPos) = LocationHome_T(iPos)
                        Else
                            ' The away player who shares the carrier's number is on the other
                            ' team, so he still runs the clamped 100 like everyone else.
                            If LocationAway_L(iPos) - 100 >= 350 Then
                                NewAwayLeft(iPos) = LocationAway_L(iPos) - 100
                            Else
                                NewAwayLeft(iPos) = 350
                            End If
                            NewAwayTop(iPos) = LocationAway_T(iPos)
                            ' The carrier does not run 100. He steps 50 toward the stored ball
                            ' left instead, and that step is not clamped.
                            If LocationHome_L(iPos) < LocationBall_L Then
                                ' Example: a carrier at 600 with the stored ball at 706 moves to
                                ' 650, and with the ball at 560 he moves to 550. A carrier exactly
                                ' at the ball's left takes the Else and loses 50.
                                NewHomeLeft(iPos) = LocationHome_L(iPos) + 50
                            Else
                                NewHomeLeft(iPos) = LocationHome_L(iPos) - 50
                            End If
                            NewHomeTop(iPos) = LocationHome_T(iPos)
                        End If
                        ' This is recomputed on every pass of the loop. It holds the carrier's new
                        ' point only from the pass where iPos equals PlayerWithBall onward. The
                        ' value left after iPos = 5 is the one sent.
                        BallLeft = NewHomeLeft(mWorking.PlayerWithBall) + 6
                        BallTop = NewHomeTop(mWorking.PlayerWithBall) + 30
                    Else
                        If mWorking.PlayerWithBall <> iPos Then
                            ' Possession 1 mirrors the shift toward 1120: 1000 + 100 = 1100 stays,
                            ' while 1050 + 100 = 1150 becomes 1120.
                            If LocationAway_L(iPos) + 100 <= 1120 Then
                                NewAwayLeft(iPos) = LocationAway_L(iPos) + 100
                            Else
                                NewAwayLeft(iPos) = 1120
                            End If
                            NewAwayTop(iPos) = LocationAway_T(iPos)
                            If LocationHome_L(iPos) + 100 <= 1120 Then
                                NewHomeLeft(iPos) = LocationHome_L(iPos) + 100
                            Else
                                NewHomeLeft(iPos) = 1120
                            End If
                            NewHomeTop(iPos) = LocationHome_T(iPos)
                        Else
                            ' The away carrier steps 50 toward the stored ball. The test is
                            ' strict, so a carrier exactly at the ball's left takes the Else and
                            ' gains 50.
                            If LocationAway_L(iPos) > LocationBall_L Then
                                NewAwayLeft(iPos) = LocationAway_L(iPos) - 50
                            Else
                                NewAwayLeft(iPos) = LocationAway_L(iPos) + 50
                            End If
                            NewAwayTop(iPos) = LocationAway_T(iPos)
                            ' The home player with the carrier's number is not the carrier, so he
                            ' still shifts the full clamped 100.
                            If LocationHome_L(iPos) + 100 <= 1120 Then
                                NewHomeLeft(iPos) = LocationHome_L(iPos) + 100
                            Else
                                NewHomeLeft(iPos) = 1120
                            End If
                            NewHomeTop(iPos) = LocationHome_T(iPos)
                        End If
                        ' With Possession 1 the carrier is an away player, so the ball is read
                        ' from the away targets.
                        BallLeft = NewAwayLeft(mWorking.PlayerWithBall) + 6
                        BallTop = NewAwayTop(mWorking.PlayerWithBall) + 30
                    End If
                Next iPos
            Else
                ' From Half 2 on, the same shifts run in the opposite direction for each
                ' possession value.
                For iPos = 1 To 5
                    If mWorking.Possession = 0 Then
                        If mWorking.PlayerWithBall <> iPos Then
                            ' From Half 2 on, Possession 0 shifts toward 1120 instead: a left of
                            ' 700 becomes 800, and 1080 becomes 1120.
                            If LocationAway_L(iPos) + 100 <= 1120 Then
                                NewAwayLeft(iPos) = LocationAway_L(iPos) + 100
                            Else
                                NewAwayLeft(iPos) = 1120
                            End If
                            NewAwayTop(iPos) = LocationAway_T(iPos)
                            If LocationHome_L(iPos) + 100 <= 1120 Then
                                NewHomeLeft(iPos) = LocationHome_L(iPos) + 100
                            Else
                                NewHomeLeft(iPos) = 1120
                            End If
                            NewHomeTop(iPos) = LocationHome_T(iPos)
                        Else
                            If LocationAway_L(iPos) + 100 <= 1120 Then
                                NewAwayLeft(iPos) = LocationAway_L(iPos) + 100
                            Else
                                NewAwayLeft(iPos) = 1120
                            End If
                            NewAwayTop(iPos) = LocationAway_T(iPos)
                            ' Example: a home carrier at 800 with the stored ball at 700 goes to
                            ' 750. A carrier at or left of the ball's left gains 50 instead.
                            If LocationHome_L(iPos) > LocationBall_L Then
                                NewHomeLeft(iPos) = LocationHome_L(iPos) - 50
                            Else
                                NewHomeLeft(iPos) = LocationHome_L(iPos) + 50
                            End If
                            NewHomeTop(iPos) = LocationHome_T(iPos)
                        End If
                        BallLeft = NewHomeLeft(mWorking.PlayerWithBall) + 6
                        BallTop = NewHomeTop(mWorking.PlayerWithBall) + 30
                    Else
                        If mWorking.PlayerWithBall <> iPos Then
                            ' From Half 2 on, Possession 1 shifts toward 350: 500 - 100 = 400
                            ' stays, and 400 - 100 = 300 becomes 350.
                            If LocationAway_L(iPos) - 100 >= 350 Then
                                NewAwayLeft(iPos) = LocationAway_L(iPos) - 100
                            Else
                                NewAwayLeft(iPos) = 350
                            End If
                            NewAwayTop(iPos) = LocationAway_T(iPos)
                            If LocationHome_L(iPos) - 100 >= 350 Then
                                NewHomeLeft(iPos) = LocationHome_L(iPos) - 100
                            Else
                                NewHomeLeft(iPos) = 350
                            End If
                            NewHomeTop(iPos) = LocationHome_T(iPos)
                        Else
                            ' The away carrier gains 50 when he is left of the ball and loses 50
                            ' otherwise, including when the two lefts are equal.
                            If LocationAway_L(iPos) < LocationBall_L Then
                                NewAwayLeft(iPos) = LocationAway_L(iPos) + 50
                            Else
                                NewAwayLeft(iPos) = LocationAway_L(iPos) - 50
                            End If
                            NewAwayTop(iPos) = LocationAway_T(iPos)
                            If LocationHome_L(iPos) - 100 >= 350 Then
                                NewHomeLeft(iPos) = LocationHome_L(iPos) - 100
                            Else
                                NewHomeLeft(iPos) = 350
                            End If
                            NewHomeTop(iPos) = LocationHome_T(iPos)
                        End If
                        BallLeft = NewAwayLeft(mWorking.PlayerWithBall) + 6
                        BallTop = NewAwayTop(mWorking.PlayerWithBall) + 30
                    End If
                Next iPos
            End If

            ' The outlet targets go through the same 24-argument pass movement call, with new
            ' targets in place of the stored points.
            g_webUI.executeJavaScript("vbgsapPassMovementAnimate('" & NewAwayLeft(1) & "', '" & NewAwayTop(1) & "', '" & NewAwayLeft(2) & "', '" & NewAwayTop(2) & "', '" & NewAwayLeft(3) & "', '" & NewAwayTop(3) & "', '" & NewAwayLeft(4) & "', '" & NewAwayTop(4) & "', '" & NewAwayLeft(5) & "', '" & NewAwayTop(5) & "', '" & NewHomeLeft(1) & "', '" & NewHomeTop(1) & "', '" & NewHomeLeft(2) & "', '" & NewHomeTop(2) & "', '" & NewHomeLeft(3) & "', '" & NewHomeTop(3) & "', '" & NewHomeLeft(4) & "', '" & NewHomeTop(4) & "', '" & NewHomeLeft(5) & "', '" & NewHomeTop(5) & "', '" & BallLeft & "', '" & BallTop & "', '" & BallLeft - 15 & "', '" & BallTop + 25 & "')")
            ' The copy makes the shifted lefts the starting points for the next move, so clamping
            ' carries over: a player already at 350 stays at 350 on every further Outlet in that
            ' direction.
            For iPos = 1 To 5
                LocationAway_L(iPos) = NewAwayLeft(iPos)
                LocationAway_T(iPos) = NewAwayTop(iPos)
                LocationHome_L(iPos) = NewHomeLeft(iPos)
                LocationHome_T(iPos) = NewHomeTop(iPos)
            Next iPos
            LocationBall_L = BallLeft
            LocationBall_T = BallTop
        ElseIf sMoveType = "Steal" Then
            ' Steal moves only the ball, to the current spot of the player now holding it.
            If mWorking.Possession = 0 Then
                MoveBallLeft = LocationHome_L(mWorking.PlayerWithBall) + 6
                MoveBallTop = LocationHome_T(mWorking.PlayerWithBall) + 30
            Else
                MoveBallLeft = LocationAway_L(mWorking.PlayerWithBall) + 6
                MoveBallTop = LocationAway_T(mWorking.PlayerWithBall) + 30
            End If

            ' Only four values are sent: the ball target, and that target moved 15 left and 25
            ' down. No player points are passed.
            g_webUI.executeJavaScript("vbgsapStealMovementAnimate('" & MoveBallLeft & "', '" & MoveBallTop & "', '" & MoveBallLeft - 15 & "', '" & MoveBallTop + 25 & "')")
            LocationBall_L = MoveBallLeft
            LocationBall_T = MoveBallTop
        ElseIf sMoveType = "PassOB" Then
            ' In both halves, Possession 0 takes the away arrays and 1 takes the home arrays,
            ' which is the reverse of Pass.
            If mWorking.Half < 2 Then
                If mWorking.Possession = 0 Then
                    BallLeft = LocationAway_L(mWorking.PlayerWithBall) + 6
                    BallTop = LocationAway_T(mWorking.PlayerWithBall) + 30
                Else
                    BallLeft = LocationHome_L(mWorking.PlayerWithBall) + 6
                    BallTop = LocationHome_T(mWorking.PlayerWithBall) + 30
                End If
            Else
                ' The Half 2 test is written on Possession 1. For Possession 0 and 1 it still
                ' gives the first-half mapping, where 1 reads home and 0 reads away.
                If mWorking.Possession = 1 Then
                    BallLeft = LocationHome_L(mWorking.PlayerWithBall) + 6
                    BallTop = LocationHome_T(mWorking.PlayerWithBall) + 30
                Else
                    BallLeft = LocationAway_L(mWorking.PlayerWithBall) + 6
                    BallTop = LocationAway_T(mWorking.PlayerWithBall) + 30
                End If
            End If


            ' Players are sent from the stored arrays, so none move. This is the same call that
            ' Pass uses.
            g_webUI.executeJavaScript("vbgsapPassMovementAnimate('" & LocationAway_L(1) & "', '" & LocationAway_T(1) & "', '" & LocationAway_L(2) & "', '" & LocationAway_T(2) & "', '" & LocationAway_L(3) & "', '" & LocationAway_T(3) & "', '" & LocationAway_L(4) & "', '" & LocationAway_T(4) & "', '" & LocationAway_L(5) & "', '" & LocationAway_T(5) & "', '" & LocationHome_L(1) & "', '" & LocationHome_T(1) & "', '" & LocationHome_L(2) & "', '" & LocationHome_T(2) & "', '" & LocationHome_L(3) & "', '" & LocationHome_T(3) & "', '" & LocationHome_L(4) & "', '" & LocationHome_T(4) & "', '" & LocationHome_L(5) & "', '" & LocationHome_T(5) & "', '" & BallLeft & "', '" & BallTop & "', '" & BallLeft - 15 & "', '" & BallTop + 25 & "')")
            LocationBall_L = BallLeft
            LocationBall_T = BallTop
            ' The ball is hidden right after the pass call is issued, and its stored position is
            ' still updated above.
            g_webUI.executeJavaScript("vbHideBall()")
        ElseIf sMoveType = "ShotOB" Then
            ' ShotOB starts no animation, so the flag is cleared here and the wait at the end
            ' returns at once.
            IsAnimating = False
            g_webUI.executeJavaScript("vbHideBall()")
        ElseIf sMoveType = "ShotMiss" Then
            ' The two fixed ball targets, 291,188 and 1195,188, are the two shot points. Which one
            ' is used depends on Half and Possession. ShotMiss2 picks the other point of each
            ' pair.
            If mWorking.Half < 2 Then
                If mWorking.Possession = 0 Then
                    ' Example: Half 1 with Possession 0 sends the ball to 291,188, and Half 2 with
                    ' Possession 0 sends it to 1195,188.
                    BallLeft = 291
                    BallTop = 188
                Else
                    BallLeft = 1195
                    BallTop = 188
                End If
            Else
                If mWorking.Possession = 1 Then
                    BallLeft = 291
                    BallTop = 188
                Else
                    BallLeft = 1195
                    BallTop = 188
                End If

            End If

            ' The shot point is stored before the call, so a ShotBlock that follows lifts the ball
            ' from it. For example, 291,188 becomes 291,168.
            LocationBall_L = BallLeft
            LocationBall_T = BallTop
            If mWorking.Possession = 0 Then
                ' Possession 0 reads the home arrays. That matches the shooter number formed in
                ' the call, where 0 × 5 + k falls between 1 and 5.
                ShooterTop = LocationHome_T(mWorking.PlayerWithBall)
                ShooterLeft = LocationHome_L(mWorking.PlayerWithBall)
            Else
                ShooterTop = LocationAway_T(mWorking.PlayerWithBall)
                ShooterLeft = LocationAway_L(mWorking.PlayerWithBall)
            End If
            ' The third argument numbers the shooter from 1 to 10 as Possession × 5 +
            ' PlayerWithBall. Home player 3 with Possession 0 gives 3, and away player 3 with
            ' Possession 1 gives 8. The last argument is '0' for a miss, '1' for a make and '2'
            ' for a block.
            g_webUI.executeJavaScript("vbgsapShotMovementAnimate('" & BallLeft & "', '" & BallTop & "', '" & mWorking.Possession * 5 + mWorking.PlayerWithBall & "', '" & ShooterLeft & "', '" & ShooterTop & "', '0')")
        ElseIf sMoveType = "ShotMiss2" Then
            ' Example: Half 1 with Possession 0 gives 1195,188 here, where ShotMiss gives 291,188.
            If mWorking.Half < 2 Then
                If mWorking.Possession = 1 Then
                    BallLeft = 291
                    BallTop = 188
                Else
                    BallLeft = 1195
                    BallTop = 188
                End If
            Else
                If mWorking.Possession = 0 Then
                    BallLeft = 291
                    BallTop = 188
                Else
                    BallLeft = 1195
                    BallTop = 188
                End If
            End If

            LocationBall_L = BallLeft
            LocationBall_T = BallTop
            If mWorking.Possession = 0 Then
                ShooterTop = LocationHome_T(mWorking.PlayerWithBall)
                ShooterLeft = LocationHome_L(mWorking.PlayerWithBall)
            Else
                ShooterTop = LocationAway_T(mWorking.PlayerWithBall)
                ShooterLeft = LocationAway_L(mWorking.PlayerWithBall)
            End If
            ' This call differs from ShotMiss only in the ball target. The shooter number and the
            ' miss code '0' are formed the same way.
            g_webUI.executeJavaScript("vbgsapShotMovementAnimate('" & BallLeft & "', '" & BallTop & "', '" & mWorking.Possession * 5 + mWorking.PlayerWithBall & "', '" & ShooterLeft & "', '" & ShooterTop & "', '0')")
        ElseIf sMoveType = "ShotBlock" Then

            ' A blocked shot keeps the ball's left and lifts it 20: a stored 706,230 becomes
            ' 706,210. The new point is stored before the call is issued.
            BallLeft = LocationBall_L
            BallTop = LocationBall_T - 20
            LocationBall_L = BallLeft
            LocationBall_T = BallTop
            ' The shooter is looked up as in ShotMiss, with Possession 0 meaning home.
            If mWorking.Possession = 0 Then
                ShooterTop = LocationHome_T(mWorking.PlayerWithBall)
                ShooterLeft = LocationHome_L(mWorking.PlayerWithBall)
            Else
                ShooterTop = LocationAway_T(mWorking.PlayerWithBall)
                ShooterLeft = LocationAway_L(mWorking.PlayerWithBall)
            End If
            ' Code '2' marks the block. The ball target sent is the lifted point that was just
            ' stored.
            g_webUI.executeJavaScript("vbgsapShotMovementAnimate('" & BallLeft & "', '" & BallTop & "', '" & mWorking.Possession * 5 + mWorking.PlayerWithBall & "', '" & ShooterLeft & "', '" & ShooterTop & "', '2')")
        ElseIf sMoveType = "ShotMake" Then
            'ball go
            If mWorking.Half < 2 Then
                ' The targets match ShotMiss2 for each Half and Possession. For example, Half 1
                ' with Possession 1 gives 291,188.
                If mWorking.Possession = 1 Then
                    BallLeft = 291
                    BallTop = 188
                Else
                    BallLeft = 1195
                    BallTop = 188
                End If
            Else
                If mWorking.Possession = 0 Then
                    BallLeft = 291
                    BallTop = 188
                Else
                    BallLeft = 1195
                    BallTop = 188
                End If
            End If


            LocationBall_L = BallLeft
            LocationBall_T = BallTop
            If mWorking.Possession = 1 Then
                ShooterTop = LocationHome_T(mWorking.PlayerWithBall)
                ShooterLeft = LocationHome_L(mWorking.PlayerWithBall)
            Else
                ShooterTop = LocationAway_T(mWorking.PlayerWithBall)
                ShooterLeft = LocationAway_L(mWorking.PlayerWithBall)
            End If
            ' Code '1' marks the make. The third argument is built from Possession and
            ' PlayerWithBall exactly as in the other shot calls.
            g_webUI.executeJavaScript("vbgsapShotMovementAnimate('" & BallLeft & "', '" & BallTop & "', '" & mWorking.Possession * 5 + mWorking.PlayerWithBall & "', '" & ShooterLeft & "', '" & ShooterTop & "', '1')")
        ElseIf sMoveType = "ShotMake2" Then
            'ball go
            If mWorking.Half < 2 Then
                ' The targets match ShotMiss for each Half and Possession. For example, Half 1
                ' with Possession 0 gives 291,188.
                If mWorking.Possession = 0 Then
                    BallLeft = 291
                    BallTop = 188
                Else
                    BallLeft = 1195
                    BallTop = 188
                End If
            Else
                If mWorking.Possession = 1 Then
                    BallLeft = 291
                    BallTop = 188
                Else
                    BallLeft = 1195
                    BallTop = 188
                End If
            End If


            LocationBall_L = BallLeft
            LocationBall_T = BallTop
            If mWorking.Possession = 0 Then
                ShooterTop = LocationHome_T(mWorking.PlayerWithBall)
                ShooterLeft = LocationHome_L(mWorking.PlayerWithBall)
            Else
                ShooterTop = LocationAway_T(mWorking.PlayerWithBall)
                ShooterLeft = LocationAway_L(mWorking.PlayerWithBall)
            End If
            ' Code '1' marks the make, as in ShotMake, and the shooter number is formed the same
            ' way.
            g_webUI.executeJavaScript("vbgsapShotMovementAnimate('" & BallLeft & "', '" & BallTop & "', '" & mWorking.Possession * 5 + mWorking.PlayerWithBall & "', '" & ShooterLeft & "', '" & ShooterTop & "', '1')")

        ElseIf sMoveType = "DefReb" Then
            ' In both halves, Possession 0 gives the ball to the home rebounder and 1 gives it to
            ' the away one. Only the ball moves.
            If mWorking.Half < 2 Then
                If mWorking.Possession = 1 Then
                    BallLeft = LocationAway_L(mWorking.PlayerWithBall) + 6
                    BallTop = LocationAway_T(mWorking.PlayerWithBall) + 30
                Else
                    BallLeft = LocationHome_L(mWorking.PlayerWithBall) + 6
                    BallTop = LocationHome_T(mWorking.PlayerWithBall) + 30
                End If
            Else
                If mWorking.Possession = 0 Then
                    BallLeft = LocationHome_L(mWorking.PlayerWithBall) + 6
                    BallTop = LocationHome_T(mWorking.PlayerWithBall) + 30
                Else
                    BallLeft = LocationAway_L(mWorking.PlayerWithBall) + 6
                    BallTop = LocationAway_T(mWorking.PlayerWithBall) + 30
                End If

            End If

            ' The rebound point is stored before the call, so it is in place when the wait at the
            ' end begins.
            LocationBall_L = BallLeft
            LocationBall_T = BallTop

            ' Four values are sent: the ball target, and that point moved 15 left and 25 down. No
            ' player points are passed.
            g_webUI.executeJavaScript("vbgsapRebMovementAnimate('" & BallLeft & "', '" & BallTop & "', '" & BallLeft - 15 & "', '" & BallTop + 25 & "')")
        ElseIf sMoveType = "BallUp" Or sMoveType = "Heave" Then

            ' BallUp and Heave shift every player 300, clamped to 350 and 1120 as in Outlet, and
            ' tops are kept. For example, 500 - 300 = 200 becomes 350, so players near an end
            ' gather at the limit.
            If mWorking.Half < 2 Then
                ' With Half below 2, Possession 0 moves everyone toward 350 and Possession 1 moves
                ' everyone toward 1120. From Half 2 on the directions swap.
                For iPos = 1 To 5
                    If mWorking.Possession = 0 Then
                        ' Example: 900 - 300 = 600 stays, and 600 - 300 = 300 becomes 350.
                        If LocationAway_L(iPos) - 300 >= 350 Then
                            NewAwayLeft(iPos) = LocationAway_L(iPos) - 300
                        Else
                            NewAwayLeft(iPos) = 350
                        End If
                        NewAwayTop(iPos) = LocationAway_T(iPos)
                        ' Unlike Outlet, the carrier gets no special step here. He shifts the full
                        ' clamped 300 with everyone else.
                        If LocationHome_L(iPos) - 300 >= 350 Then
                            NewHomeLeft(iPos) = LocationHome_L(iPos) - 300
                        Else
                            NewHomeLeft(iPos) = 350
                        End If
                        NewHomeTop(iPos) = LocationHome_T(iPos)

                        ' As in Outlet, the carrier's new point is only set once iPos reaches him.
                        ' The value left after the last pass is the one sent.
                        BallLeft = NewHomeLeft(mWorking.PlayerWithBall) + 6
                        BallTop = NewHomeTop(mWorking.PlayerWithBall) + 30
                    Else
                        ' Example: 700 + 300 = 1000 stays, and 900 + 300 = 1200 becomes 1120.
                        If LocationAway_L(iPos) + 300 <= 1120 Then
                            NewAwayLeft(iPos) = LocationAway_L(iPos) + 300
                        Else
                            NewAwayLeft(iPos) = 1120
                        End If
                        NewAwayTop(iPos) = LocationAway_T(iPos)
                        If LocationHome_L(iPos) + 300 <= 1120 Then
                            NewHomeLeft(iPos) = LocationHome_L(iPos) + 300
                        Else
                            NewHomeLeft(iPos) = 1120
                        End If
                        NewHomeTop(iPos) = LocationHome_T(iPos)

                        ' With Possession 1 the ball is read from the away targets.
                        BallLeft = NewAwayLeft(mWorking.PlayerWithBall) + 6
                        BallTop = NewAwayTop(mWorking.PlayerWithBall) + 30
                    End If
                Next iPos
            Else
                For iPos = 1 To 5
                    If mWorking.Possession = 0 Then

                        ' From Half 2 on, Possession 0 shifts everyone 300 toward 1120.
                        If LocationAway_L(iPos) + 300 <= 1120 Then
                            NewAwayLeft(iPos) = LocationAway_L(iPos) + 300
                        Else
                            NewAwayLeft(iPos) = 1120
                        End If
                        NewAwayTop(iPos) = LocationAway_T(iPos)
                        If LocationHome_L(iPos) + 300 <= 1120 Then
                            NewHomeLeft(iPos) = LocationHome_L(iPos) + 300
                        Else
                            NewHomeLeft(iPos) = 1120
                        End If
                        NewHomeTop(iPos) = LocationHome_T(iPos)

                        BallLeft = NewHomeLeft(mWorking.PlayerWithBall) + 6
                        BallTop = NewHomeTop(mWorking.PlayerWithBall) + 30
                    Else

                        ' From Half 2 on, Possession 1 shifts everyone 300 toward 350.
                        If LocationAway_L(iPos) - 300 >= 350 Then
                            NewAwayLeft(iPos) = LocationAway_L(iPos) - 300
                        Else
                            NewAwayLeft(iPos) = 350
                        End If
                        NewAwayTop(iPos) = LocationAway_T(iPos)
                        If LocationHome_L(iPos) - 300 >= 350 Then
                            NewHomeLeft(iPos) = LocationHome_L(iPos) - 300
                        Else
                            NewHomeLeft(iPos) = 350
                        End If
                        NewHomeTop(iPos) = LocationHome_T(iPos)

                        BallLeft = NewAwayLeft(mWorking.PlayerWithBall) + 6
                        BallTop = NewAwayTop(mWorking.PlayerWithBall) + 30
                    End If
                Next iPos
            End If

            ' The HC movement call is reused, with iOrigTopCoord and the trailing 'y', giving the
            ' same 26 arguments as in HC.
            g_webUI.executeJavaScript("vbgsapHCMovementAnimate('" & NewAwayLeft(1) & "', '" & NewAwayTop(1) & "', '" & NewAwayLeft(2) & "', '" & NewAwayTop(2) & "', '" & NewAwayLeft(3) & "', '" & NewAwayTop(3) & "', '" & NewAwayLeft(4) & "', '" & NewAwayTop(4) & "', '" & NewAwayLeft(5) & "', '" & NewAwayTop(5) & "', '" & NewHomeLeft(1) & "', '" & NewHomeTop(1) & "', '" & NewHomeLeft(2) & "', '" & NewHomeTop(2) & "', '" & NewHomeLeft(3) & "', '" & NewHomeTop(3) & "', '" & NewHomeLeft(4) & "', '" & NewHomeTop(4) & "', '" & NewHomeLeft(5) & "', '" & NewHomeTop(5) & "', '" & BallLeft & "', '" & BallTop & "', '" & iOrigTopCoord & "',  '" & BallLeft - 15 & "', '" & BallTop + 25 & "', 'y')")
            ' After this copy, the shifted and clamped points become the stored positions that the
            ' next move starts from.
            For iPos = 1 To 5
                LocationAway_L(iPos) = NewAwayLeft(iPos)
                LocationAway_T(iPos) = NewAwayTop(iPos)
                LocationHome_L(iPos) = NewHomeLeft(iPos)
                LocationHome_T(iPos) = NewHomeTop(iPos)
            Next iPos
            LocationBall_L = BallLeft
            LocationBall_T = BallTop
        ElseIf sMoveType = "HalfUp" Then

        ElseIf sMoveType = "Start1211" Then
            'we are going to do UP 1 2 of the screen
            'the easiest way to handle the players position is by placing them in fixed spots
            'we need to check if it is from the top of the screen or the bottom
            If mWorking.Half = 1 Then
                ' These are fixed spots for the opening set. This test is Half = 1, not Half below
                ' 2, so any other Half value takes the Else layouts. Only PlayerWithBall 1 and 2
                ' have layouts for the first two players of each side and the carrier-side
                ' defenders. Any other value leaves those slots at 0, and they are sent and stored
                ' as 0.
                If mWorking.Possession = 0 Then
                    'if from the top of the screen
                    If mWorking.PlayerWithBall = 1 Then
                        NewHomeLeft(1) = 1110 : NewHomeTop(1) = 181
                        NewHomeLeft(2) = 989 : NewHomeTop(2) = 277
                        NewAwayLeft(1) = 877 : NewAwayTop(1) = 194
                        NewAwayLeft(2) = 1037 : NewAwayTop(2) = 269
                        NewAwayLeft(3) = 1067 : NewAwayTop(3) = 187
                        NewAwayLeft(4) = 1109 : NewAwayTop(4) = 204
                    ElseIf mWorking.PlayerWithBall = 2 Then
                        NewHomeLeft(1) = 989 : NewHomeTop(1) = 277
                        NewHomeLeft(2) = 1186 : NewHomeTop(2) = 396
                        NewAwayLeft(1) = 884 : NewAwayTop(1) = 378
                        NewAwayLeft(2) = 1153 : NewAwayTop(2) = 411
                        NewAwayLeft(3) = 1045 : NewAwayTop(3) = 297
                        NewAwayLeft(4) = 1164 : NewAwayTop(4) = 366
                    End If
                    ' These four assignments run for any PlayerWithBall value, so home 3 to 5 and
                    ' away 5 always get a point in this layout.
                    NewHomeLeft(3) = 1185 : NewHomeTop(3) = 281
                    NewHomeLeft(4) = 786 : NewHomeTop(4) = 150
                    NewHomeLeft(5) = 800 : NewHomeTop(5) = 474
                    NewAwayLeft(5) = 720 : NewAwayTop(5) = 277
                Else
                    'if from the bottom of the screen
                    If mWorking.PlayerWithBall = 1 Then
                        ' For Possession 1 in Half 1, the carrier branches fill away 1 and 2 and
                        ' home 1 to 4. The shared lines below fill away 3 to 5 and home 5.
                        NewAwayLeft(1) = 289 : NewAwayTop(1) = 396
                        NewAwayLeft(2) = 466 : NewAwayTop(2) = 278
                        NewHomeLeft(1) = 555 : NewHomeTop(1) = 366
                        NewHomeLeft(2) = 418 : NewHomeTop(2) = 283
                        NewHomeLeft(3) = 330 : NewHomeTop(3) = 402
                        NewHomeLeft(4) = 312 : NewHomeTop(4) = 357
                    ElseIf mWorking.PlayerWithBall = 2 Then
                        NewAwayLeft(1) = 466 : NewAwayTop(1) = 278
                        NewAwayLeft(2) = 339 : NewAwayTop(2) = 187
                        NewHomeLeft(1) = 575 : NewHomeTop(1) = 201
                        NewHomeLeft(2) = 375 : NewHomeTop(2) = 181
                        NewHomeLeft(3) = 419 : NewHomeTop(3) = 261
                        NewHomeLeft(4) = 350 : NewHomeTop(4) = 213
                    End If
                    NewAwayLeft(3) = 278 : NewAwayTop(3) = 277
                    NewAwayLeft(4) = 659 : NewAwayTop(4) = 480
                    NewAwayLeft(5) = 667 : NewAwayTop(5) = 150
                    NewHomeLeft(5) = 750 : NewHomeTop(5) = 278
                End If
            Else
                ' The second-half layouts are the first-half ones with home and away swapped,
                ' keyed on the other Possession value. Both halves therefore use the same screen
                ' points for the attacking team.
                If mWorking.Possession = 1 Then
                    'if from the top of the screen
                    If mWorking.PlayerWithBall = 1 Then
                        ' Example of the swap: Possession 0 in Half 1 and Possession 1 in Half 2
                        ' both put the carrier-1 point at 1110,181, on home player 1 and away
                        ' player 1 in turn.
                        NewAwayLeft(1) = 1110 : NewAwayTop(1) = 181
                        NewAwayLeft(2) = 989 : NewAwayTop(2) = 277
                        NewHomeLeft(1) = 877 : NewHomeTop(1) = 194
                        NewHomeLeft(2) = 1037 : NewHomeTop(2) = 269
                        NewHomeLeft(3) = 1067 : NewHomeTop(3) = 187
                        NewHomeLeft(4) = 1109 : NewHomeTop(4) = 204
                    ElseIf mWorking.PlayerWithBall = 2 Then
                        NewAwayLeft(1) = 989 : NewAwayTop(1) = 277
                        NewAwayLeft(2) = 1186 : NewAwayTop(2) = 396
                        NewHomeLeft(1) = 884 : NewHomeTop(1) = 378
                        NewHomeLeft(2) = 1153 : NewHomeTop(2) = 411
                        NewHomeLeft(3) = 1045 : NewHomeTop(3) = 297
                        NewHomeLeft(4) = 1164 : NewHomeTop(4) = 366
                    End If
                    NewAwayLeft(3) = 1185 : NewAwayTop(3) = 281
                    NewAwayLeft(4) = 786 : NewAwayTop(4) = 150
                    NewAwayLeft(5) = 800 : NewAwayTop(5) = 474
                    NewHomeLeft(5) = 720 : NewHomeTop(5) = 277
                Else
                    'if from the bottom of the screen
                    If mWorking.PlayerWithBall = 1 Then
                        NewHomeLeft(1) = 289 : NewHomeTop(1) = 396
                        NewHomeLeft(2) = 466 : NewHomeTop(2) = 278
                        NewAwayLeft(1) = 555 : NewAwayTop(1) = 366
                        NewAwayLeft(2) = 418 : NewAwayTop(2) = 283
                        NewAwayLeft(3) = 330 : NewAwayTop(3) = 402
                        NewAwayLeft(4) = 312 : NewAwayTop(4) = 357
                    ElseIf mWorking.PlayerWithBall = 2 Then
                        NewHomeLeft(1) = 466 : NewHomeTop(1) = 278
                        NewHomeLeft(2) = 339 : NewHomeTop(2) = 187
                        NewAwayLeft(1) = 575 : NewAwayTop(1) = 201
                        NewAwayLeft(2) = 375 : NewAwayTop(2) = 181
                        NewAwayLeft(3) = 419 : NewAwayTop(3) = 261
                        NewAwayLeft(4) = 350 : NewAwayTop(4) = 213
                    End If
                    NewHomeLeft(3) = 278 : NewHomeTop(3) = 277
                    NewHomeLeft(4) = 659 : NewHomeTop(4) = 480
                    NewHomeLeft(5) = 667 : NewHomeTop(5) = 150
                    NewAwayLeft(5) = 750 : NewAwayTop(5) = 278
                End If
            End If
            ' The ball follows the carrier to his new fixed spot.
            If mWorking.Possession = 0 Then
                ' Example: Half 1, Possession 0 and PlayerWithBall 1 put home player 1 at
                ' 1110,181, so the ball goes to 1116,211.
                BallLeft = NewHomeLeft(mWorking.PlayerWithBall) + 6
                BallTop = NewHomeTop(mWorking.PlayerWithBall) + 30
            Else
                ' Example: Half 1, Possession 1 and PlayerWithBall 2 put away player 2 at 339,187,
                ' giving a ball at 345,217.
                BallLeft = NewAwayLeft(mWorking.PlayerWithBall) + 6
                BallTop = NewAwayTop(mWorking.PlayerWithBall) + 30
            End If
            g_webUI.executeJavaScript("vbgsapHCMovementAnimate('" & NewAwayLeft(1) & "', '" & NewAwayTop(1) & "', '" & NewAwayLeft(2) & "', '" & NewAwayTop(2) & "', '" & NewAwayLeft(3) & "', '" & NewAwayTop(3) & "', '" & NewAwayLeft(4) & "', '" & NewAwayTop(4) & "', '" & NewAwayLeft(5) & "', '" & NewAwayTop(5) & "', '" & NewHomeLeft(1) & "', '" & NewHomeTop(1) & "', '" & NewHomeLeft(2) & "', '" & NewHomeTop(2) & "', '" & NewHomeLeft(3) & "', '" & NewHomeTop(3) & "', '" & NewHomeLeft(4) & "', '" & NewHomeTop(4) & "', '" & NewHomeLeft(5) & "', '" & NewHomeTop(5) & "', '" & BallLeft & "', '" & BallTop & "', '" & iOrigTopCoord & "', '" & BallLeft - 15 & "', '" & BallTop + 25 & "', 'y')")
            ' Slots 1 to 5 of both teams are overwritten, so a Start set fully replaces the stored
            ' layout.
            For iPos = 1 To 5
                LocationAway_L(iPos) = NewAwayLeft(iPos)
                LocationAway_T(iPos) = NewAwayTop(iPos)
                LocationHome_L(iPos) = NewHomeLeft(iPos)
                LocationHome_T(iPos) = NewHomeTop(iPos)
            Next iPos
            LocationBall_L = BallLeft
            LocationBall_T = BallTop
        ElseIf sMoveType = "Reverse1211" Then
            'send the 3 players leaving the center circle back to their half court position while the front court one follows the ball
            For iPos = 1 To 5
                ' A Reverse move starts from every player's current spot, so players 3 to 5 on
                ' both sides stay where they are. Only offensive player 1 or 2 moves, chosen by
                ' PotentialAssistBy: 2 moves player 1, 1 moves player 2, and any other value moves
                ' nobody.
                NewHomeLeft(iPos) = LocationHome_L(iPos)
                NewHomeTop(iPos) = LocationHome_T(iPos)
                NewAwayLeft(iPos) = LocationAway_L(iPos)
                NewAwayTop(iPos) = LocationAway_T(iPos)
            Next iPos
            ' Half = 1 matches the test in Start1211. Any other Half uses the points with the
            ' teams swapped.
            If mWorking.Half = 1 Then
                ' Only the side with Possession moves a player. In Half 1 that is home for
                ' Possession 0 and away otherwise, and in the other halves it is away for
                ' Possession 1 and home otherwise.
                If mWorking.Possession = 0 Then
                    If mWorking.PotentialAssistBy = 2 Then
                        NewHomeLeft(1) = 1129 : NewHomeTop(1) = 187
                    ElseIf mWorking.PotentialAssistBy = 1 Then
                        NewHomeLeft(2) = 1211 : NewHomeTop(2) = 411
                    End If
                Else
                    If mWorking.PotentialAssistBy = 2 Then
                        NewAwayLeft(1) = 213 : NewAwayTop(1) = 421
                    ElseIf mWorking.PotentialAssistBy = 1 Then
                        NewAwayLeft(2) = 339 : NewAwayTop(2) = 187
                    End If
                End If
            Else
                If mWorking.Possession = 1 Then
                    If mWorking.PotentialAssistBy = 2 Then
                        NewAwayLeft(1) = 1129 : NewAwayTop(1) = 187
                    ElseIf mWorking.PotentialAssistBy = 1 Then
                        NewAwayLeft(2) = 1211 : NewAwayTop(2) = 411
                    End If
                Else
                    If mWorking.PotentialAssistBy = 2 Then
                        NewHomeLeft(1) = 213 : NewHomeTop(1) = 421
                    ElseIf mWorking.PotentialAssistBy = 1 Then
                        NewHomeLeft(2) = 339 : NewHomeTop(2) = 187
                    End If
                End If
            End If
            If mWorking.Possession = 0 Then
                ' The ball follows the carrier's point after any return. Example: Half 1,
                ' Possession 0, PotentialAssistBy 2 and PlayerWithBall 1 move home player 1 to
                ' 1129,187, so the ball goes to 1135,217.
                BallLeft = NewHomeLeft(mWorking.PlayerWithBall) + 6
                BallTop = NewHomeTop(mWorking.PlayerWithBall) + 30
            Else
                BallLeft = NewAwayLeft(mWorking.PlayerWithBall) + 6
                BallTop = NewAwayTop(mWorking.PlayerWithBall) + 30
            End If
            ' Players 3 to 5 are sent from the stored arrays, which hold the same values as the
            ' copies made above.
            g_webUI.executeJavaScript("vbgsapPassMovementAnimate('" & NewAwayLeft(1) & "', '" & NewAwayTop(1) & "', '" & NewAwayLeft(2) & "', '" & NewAwayTop(2) & "', '" & LocationAway_L(3) & "', '" & LocationAway_T(3) & "', '" & LocationAway_L(4) & "', '" & LocationAway_T(4) & "', '" & LocationAway_L(5) & "', '" & LocationAway_T(5) & "', '" & NewHomeLeft(1) & "', '" & NewHomeTop(1) & "', '" & NewHomeLeft(2) & "', '" & NewHomeTop(2) & "', '" & LocationHome_L(3) & "', '" & LocationHome_T(3) & "', '" & LocationHome_L(4) & "', '" & LocationHome_T(4) & "', '" & LocationHome_L(5) & "', '" & LocationHome_T(5) & "', '" & BallLeft & "', '" & BallTop & "', '" & BallLeft - 15 & "', '" & BallTop + 25 & "')")
            ' The copy writes slots 3 to 5 back unchanged and stores the moved player 1 or 2.
            For iPos = 1 To 5
                LocationAway_L(iPos) = NewAwayLeft(iPos)
                LocationAway_T(iPos) = NewAwayTop(iPos)
                LocationHome_L(iPos) = NewHomeLeft(iPos)
                LocationHome_T(iPos) = NewHomeTop(iPos)
            Next iPos
            LocationBall_L = BallLeft
            LocationBall_T = BallTop
        ElseIf sMoveType = "Start122" Then
            ' This follows the same rules as Start1211. Half = 1 selects the first layouts, only
            ' PlayerWithBall 1 or 2 fill the carrier-dependent slots, and the second half swaps
            ' the teams.
            If mWorking.Half = 1 Then
                If mWorking.Possession = 0 Then
                    If mWorking.PlayerWithBall = 1 Then
                        ' With carrier 1, this branch sets home 1 and 2 and all five away players.
                        NewHomeLeft(1) = 774 : NewHomeTop(1) = 132
                        NewHomeLeft(2) = 631 : NewHomeTop(2) = 295
                        NewAwayLeft(1) = 753 : NewAwayTop(1) = 181
                        NewAwayLeft(2) = 734 : NewAwayTop(2) = 126
                        NewAwayLeft(3) = 692 : NewAwayTop(3) = 265
                        NewAwayLeft(4) = 571 : NewAwayTop(4) = 134
                        NewAwayLeft(5) = 402 : NewAwayTop(5) = 291
                    ElseIf mWorking.PlayerWithBall = 2 Then
                        NewHomeLeft(1) = 631 : NewHomeTop(1) = 294
                        NewHomeLeft(2) = 788 : NewHomeTop(2) = 476
                        NewAwayLeft(1) = 755 : NewAwayTop(1) = 452
                        NewAwayLeft(2) = 687 : NewAwayTop(2) = 336
                        NewAwayLeft(3) = 736 : NewAwayTop(3) = 490
                        NewAwayLeft(4) = 425 : NewAwayTop(4) = 265
                        NewAwayLeft(5) = 486 : NewAwayTop(5) = 464
                    End If
                    ' Only home 3 to 5 are shared in this set, because each carrier branch already
                    ' places all five away players.
                    NewHomeLeft(3) = 835 : NewHomeTop(3) = 297
                    NewHomeLeft(4) = 507 : NewHomeTop(4) = 135
                    NewHomeLeft(5) = 424 : NewHomeTop(5) = 476
                Else
                    If mWorking.PlayerWithBall = 1 Then
                        NewAwayLeft(1) = 695 : NewAwayTop(1) = 483
                        NewAwayLeft(2) = 832 : NewAwayTop(2) = 324
                        NewHomeLeft(1) = 718 : NewHomeTop(1) = 437
                        NewHomeLeft(2) = 734 : NewHomeTop(2) = 489
                        NewHomeLeft(3) = 765 : NewHomeTop(3) = 374
                        NewHomeLeft(4) = 903 : NewHomeTop(4) = 489
                        NewHomeLeft(5) = 1088 : NewHomeTop(5) = 326
                    ElseIf mWorking.PlayerWithBall = 2 Then
                        NewAwayLeft(1) = 827 : NewAwayTop(1) = 270
                        NewAwayLeft(2) = 690 : NewAwayTop(2) = 138
                        NewHomeLeft(1) = 711 : NewHomeTop(1) = 167
                        NewHomeLeft(2) = 766 : NewHomeTop(2) = 210
                        NewHomeLeft(3) = 734 : NewHomeTop(3) = 138
                        NewHomeLeft(4) = 1042 : NewHomeTop(4) = 271
                        NewHomeLeft(5) = 897 : NewHomeTop(5) = 146
                    End If
                    ' For Possession 1 the roles swap. The carrier branches place away 1 and 2 and
                    ' all five home players, and away 3 to 5 are shared.
                    NewAwayLeft(3) = 639 : NewAwayTop(3) = 290
                    NewAwayLeft(4) = 981 : NewAwayTop(4) = 494
                    NewAwayLeft(5) = 988 : NewAwayTop(5) = 150
                End If
            Else
                If mWorking.Possession = 1 Then
                    If mWorking.PlayerWithBall = 1 Then
                        NewAwayLeft(1) = 774 : NewAwayTop(1) = 132
                        NewAwayLeft(2) = 631 : NewAwayTop(2) = 295
                        NewHomeLeft(1) = 753 : NewHomeTop(1) = 181
                        NewHomeLeft(2) = 734 : NewHomeTop(2) = 126
                        NewHomeLeft(3) = 692 : NewHomeTop(3) = 265
                        NewHomeLeft(4) = 571 : NewHomeTop(4) = 134
                        NewHomeLeft(5) = 402 : NewHomeTop(5) = 291
                    ElseIf mWorking.PlayerWithBall = 2 Then
                        NewAwayLeft(1) = 631 : NewAwayTop(1) = 294
                        NewAwayLeft(2) = 788 : NewAwayTop(2) = 476
                        NewHomeLeft(1) = 755 : NewHomeTop(1) = 452
                        NewHomeLeft(2) = 687 : NewHomeTop(2) = 336
                        NewHomeLeft(3) = 736 : NewHomeTop(3) = 490
                        NewHomeLeft(4) = 425 : NewHomeTop(4) = 265
                        NewHomeLeft(5) = 486 : NewHomeTop(5) = 464
                    End If
                    NewAwayLeft(3) = 835 : NewAwayTop(3) = 297
                    NewAwayLeft(4) = 507 : NewAwayTop(4) = 135
                    NewAwayLeft(5) = 424 : NewAwayTop(5) = 476
                Else
                    If mWorking.PlayerWithBall = 1 Then
                        NewHomeLeft(1) = 695 : NewHomeTop(1) = 483
                        NewHomeLeft(2) = 832 : NewHomeTop(2) = 324
                        NewAwayLeft(1) = 718 : NewAwayTop(1) = 437
                        NewAwayLeft(2) = 734 : NewAwayTop(2) = 489
                        NewAwayLeft(3) = 765 : NewAwayTop(3) = 374
                        NewAwayLeft(4) = 903 : NewAwayTop(4) = 489
                        NewAwayLeft(5) = 1088 : NewAwayTop(5) = 326
                    ElseIf mWorking.PlayerWithBall = 2 Then
                        NewHomeLeft(1) = 827 : NewHomeTop(1) = 270
                        NewHomeLeft(2) = 690 : NewHomeTop(2) = 138
                        NewAwayLeft(1) = 711 : NewAwayTop(1) = 167
                        NewAwayLeft(2) = 766 : NewAwayTop(2) = 210
                        NewAwayLeft(3) = 734 : NewAwayTop(3) = 138
                        NewAwayLeft(4) = 1042 : NewAwayTop(4) = 271
                        NewAwayLeft(5) = 897 : NewAwayTop(5) = 146
                    End If
                    NewHomeLeft(3) = 639 : NewHomeTop(3) = 290
                    NewHomeLeft(4) = 981 : NewHomeTop(4) = 494
                    NewHomeLeft(5) = 988 : NewHomeTop(5) = 150
                End If
            End If
            If mWorking.Possession = 0 Then
                ' Example: Half 1, Possession 0 and PlayerWithBall 2 put home player 2 at 788,476,
                ' giving a ball at 794,506.
                BallLeft = NewHomeLeft(mWorking.PlayerWithBall) + 6
                BallTop = NewHomeTop(mWorking.PlayerWithBall) + 30
            Else
                BallLeft = NewAwayLeft(mWorking.PlayerWithBall) + 6
                BallTop = NewAwayTop(mWorking.PlayerWithBall) + 30
            End If
            g_webUI.executeJavaScript("vbgsapHCMovementAnimate('" & NewAwayLeft(1) & "', '" & NewAwayTop(1) & "', '" & NewAwayLeft(2) & "', '" & NewAwayTop(2) & "', '" & NewAwayLeft(3) & "', '" & NewAwayTop(3) & "', '" & NewAwayLeft(4) & "', '" & NewAwayTop(4) & "', '" & NewAwayLeft(5) & "', '" & NewAwayTop(5) & "', '" & NewHomeLeft(1) & "', '" & NewHomeTop(1) & "', '" & NewHomeLeft(2) & "', '" & NewHomeTop(2) & "', '" & NewHomeLeft(3) & "', '" & NewHomeTop(3) & "', '" & NewHomeLeft(4) & "', '" & NewHomeTop(4) & "', '" & NewHomeLeft(5) & "', '" & NewHomeTop(5) & "', '" & BallLeft & "', '" & BallTop & "', '" & iOrigTopCoord & "', '" & BallLeft - 15 & "', '" & BallTop + 25 & "', 'y')")
            For iPos = 1 To 5
                LocationAway_L(iPos) = NewAwayLeft(iPos)
                LocationAway_T(iPos) = NewAwayTop(iPos)
                LocationHome_L(iPos) = NewHomeLeft(iPos)
                LocationHome_T(iPos) = NewHomeTop(iPos)
            Next iPos
            LocationBall_L = BallLeft
            LocationBall_T = BallTop
        ElseIf sMoveType = "Reverse122" Then
            'send the 3 players leaving the center circle back to their half court position while the front court one follows the ball
            For iPos = 1 To 5
                NewHomeLeft(iPos) = LocationHome_L(iPos)
                NewHomeTop(iPos) = LocationHome_T(iPos)
                NewAwayLeft(iPos) = LocationAway_L(iPos)
                NewAwayTop(iPos) = LocationAway_T(iPos)
            Next iPos
            ' This is the same single-player return as Reverse1211, to the Start122 points.
            If mWorking.Half = 1 Then
                ' Only the side with Possession moves, split the same way as in Reverse1211.
                If mWorking.Possession = 0 Then
                    If mWorking.PotentialAssistBy = 2 Then
                        ' The return point 773,132 is one to the left of the 774,132 that Start122
                        ' gives home player 1 when he carries the ball.
                        NewHomeLeft(1) = 773 : NewHomeTop(1) = 132
                    ElseIf mWorking.PotentialAssistBy = 1 Then
                        ' The point 789,442 is one to the right of the 788,476 that Start122 gives
                        ' home player 2 as carrier, and its top is 34 less.
                        NewHomeLeft(2) = 789 : NewHomeTop(2) = 442
                    End If
                Else
                    If mWorking.PotentialAssistBy = 2 Then
                        ' The point 695,483 is the same one that Start122 gives away player 1 as
                        ' carrier in Half 1.
                        NewAwayLeft(1) = 695 : NewAwayTop(1) = 483
                    ElseIf mWorking.PotentialAssistBy = 1 Then
                        NewAwayLeft(2) = 690 : NewAwayTop(2) = 138
                    End If
                End If
            Else
                If mWorking.Possession = 1 Then
                    If mWorking.PotentialAssistBy = 2 Then
                        NewAwayLeft(1) = 773 : NewAwayTop(1) = 132
                    ElseIf mWorking.PotentialAssistBy = 1 Then
                        NewAwayLeft(2) = 789 : NewAwayTop(2) = 442
                    End If
                Else
                    If mWorking.PotentialAssistBy = 2 Then
                        NewHomeLeft(1) = 695 : NewHomeTop(1) = 483
                    ElseIf mWorking.PotentialAssistBy = 1 Then
                        NewHomeLeft(2) = 690 : NewHomeTop(2) = 138
                    End If
                End If
            End If
            ' Example: Half 1, Possession 1, PotentialAssistBy 2 and PlayerWithBall 1 move away
            ' player 1 to 695,483, so the ball goes to 701,513.
            If mWorking.Possession = 0 Then
                BallLeft = NewHomeLeft(mWorking.PlayerWithBall) + 6
                BallTop = NewHomeTop(mWorking.PlayerWithBall) + 30
            Else
                BallLeft = NewAwayLeft(mWorking.PlayerWithBall) + 6
                BallTop = NewAwayTop(mWorking.PlayerWithBall) + 30
            End If
            g_webUI.executeJavaScript("vbgsapPassMovementAnimate('" & NewAwayLeft(1) & "', '" & NewAwayTop(1) & "', '" & NewAwayLeft(2) & "', '" & NewAwayTop(2) & "', '" & LocationAway_L(3) & "', '" & LocationAway_T(3) & "', '" & LocationAway_L(4) & "', '" & LocationAway_T(4) & "', '" & LocationAway_L(5) & "', '" & LocationAway_T(5) & "', '" & NewHomeLeft(1) & "', '" & NewHomeTop(1) & "', '" & NewHomeLeft(2) & "', '" & NewHomeTop(2) & "', '" & LocationHome_L(3) & "', '" & LocationHome_T(3) & "', '" & LocationHome_L(4) & "', '" & LocationHome_T(4) & "', '" & LocationHome_L(5) & "', '" & LocationHome_T(5) & "', '" & BallLeft & "', '" & BallTop & "', '" & BallLeft - 15 & "', '" & BallTop + 25 & "')")
            For iPos = 1 To 5
                LocationAway_L(iPos) = NewAwayLeft(iPos)
                LocationAway_T(iPos) = NewAwayTop(iPos)
                LocationHome_L(iPos) = NewHomeLeft(iPos)
                LocationHome_T(iPos) = NewHomeTop(iPos)
            Next iPos
            LocationBall_L = BallLeft
            LocationBall_T = BallTop
        ElseIf sMoveType = "Start221" Then
            ' This follows the same rules as the other Start sets. Here the carrier branches fill
            ' both away players 1 to 5 and home players 1 and 2 (or the swapped teams), and home
            ' players 3 to 5 are shared.
            If mWorking.Half = 1 Then
                If mWorking.Possession = 0 Then
                    If mWorking.PlayerWithBall = 1 Then
                        NewHomeLeft(1) = 749 : NewHomeTop(1) = 155
                        NewHomeLeft(2) = 605 : NewHomeTop(2) = 399
                        NewAwayLeft(1) = 726 : NewAwayTop(1) = 187
                        NewAwayLeft(2) = 633 : NewAwayTop(2) = 277
                        NewAwayLeft(3) = 706 : NewAwayTop(3) = 145
                        NewAwayLeft(4) = 466 : NewAwayTop(4) = 208
                        NewAwayLeft(5) = 367 : NewAwayTop(5) = 277
                    ElseIf mWorking.PlayerWithBall = 2 Then
                        NewHomeLeft(1) = 622 : NewHomeTop(1) = 192
                        NewHomeLeft(2) = 774 : NewHomeTop(2) = 481
                        NewAwayLeft(1) = 622 : NewAwayTop(1) = 316
                        NewAwayLeft(2) = 729 : NewAwayTop(2) = 444
                        NewAwayLeft(3) = 456 : NewAwayTop(3) = 386
                        NewAwayLeft(4) = 708 : NewAwayTop(4) = 485
                        ' Away player 5 gets 367,277 in both carrier branches of this layout.
                        NewAwayLeft(5) = 367 : NewAwayTop(5) = 277
                    End If
                    ' For Possession 0, home 3 to 5 are shared, as in Start122.
                    NewHomeLeft(3) = 825 : NewHomeTop(3) = 261
                    NewHomeLeft(4) = 456 : NewHomeTop(4) = 145
                    NewHomeLeft(5) = 414 : NewHomeTop(5) = 467
                Else
                    If mWorking.PlayerWithBall = 1 Then
                        NewAwayLeft(1) = 704 : NewAwayTop(1) = 487
                        NewAwayLeft(2) = 830 : NewAwayTop(2) = 207
                        NewHomeLeft(1) = 731 : NewHomeTop(1) = 443
                        NewHomeLeft(2) = 790 : NewHomeTop(2) = 351
                        NewHomeLeft(3) = 744 : NewHomeTop(3) = 495
                        NewHomeLeft(4) = 1014 : NewHomeTop(4) = 367
                        NewHomeLeft(5) = 1129 : NewHomeTop(5) = 283
                    ElseIf mWorking.PlayerWithBall = 2 Then
                        NewAwayLeft(1) = 836 : NewAwayTop(1) = 350
                        NewAwayLeft(2) = 714 : NewAwayTop(2) = 142
                        NewHomeLeft(1) = 791 : NewHomeTop(1) = 257
                        NewHomeLeft(2) = 738 : NewHomeTop(2) = 166
                        NewHomeLeft(3) = 984 : NewHomeTop(3) = 201
                        NewHomeLeft(4) = 752 : NewHomeTop(4) = 136
                        ' Home player 5 gets 1129,283 in both carrier branches of this layout.
                        NewHomeLeft(5) = 1129 : NewHomeTop(5) = 283
                    End If
                    NewAwayLeft(3) = 620 : NewAwayTop(3) = 287
                    NewAwayLeft(4) = 1098 : NewAwayTop(4) = 479
                    NewAwayLeft(5) = 1033 : NewAwayTop(5) = 145
                End If
            Else
                If mWorking.Possession = 1 Then
                    If mWorking.PlayerWithBall = 1 Then
                        NewAwayLeft(1) = 749 : NewAwayTop(1) = 155
                        NewAwayLeft(2) = 605 : NewAwayTop(2) = 399
                        NewHomeLeft(1) = 726 : NewHomeTop(1) = 187
                        NewHomeLeft(2) = 633 : NewHomeTop(2) = 277
                        NewHomeLeft(3) = 706 : NewHomeTop(3) = 145
                        NewHomeLeft(4) = 466 : NewHomeTop(4) = 208
                        NewHomeLeft(5) = 367 : NewHomeTop(5) = 277
                    ElseIf mWorking.PlayerWithBall = 2 Then
                        NewAwayLeft(1) = 622 : NewAwayTop(1) = 192
                        NewAwayLeft(2) = 774 : NewAwayTop(2) = 481
                        NewHomeLeft(1) = 622 : NewHomeTop(1) = 316
                        NewHomeLeft(2) = 729 : NewHomeTop(2) = 444
                        NewHomeLeft(3) = 456 : NewHomeTop(3) = 386
                        NewHomeLeft(4) = 708 : NewHomeTop(4) = 485
                        NewHomeLeft(5) = 367 : NewHomeTop(5) = 277
                    End If
                    NewAwayLeft(3) = 825 : NewAwayTop(3) = 261
                    NewAwayLeft(4) = 456 : NewAwayTop(4) = 145
                    NewAwayLeft(5) = 414 : NewAwayTop(5) = 467
                Else
                    If mWorking.PlayerWithBall = 1 Then
                        NewHomeLeft(1) = 704 : NewHomeTop(1) = 487
                        NewHomeLeft(2) = 830 : NewHomeTop(2) = 207
                        NewAwayLeft(1) = 731 : NewAwayTop(1) = 443
                        NewAwayLeft(2) = 790 : NewAwayTop(2) = 351
                        NewAwayLeft(3) = 744 : NewAwayTop(3) = 495
                        NewAwayLeft(4) = 1014 : NewAwayTop(4) = 367
                        NewAwayLeft(5) = 1129 : NewAwayTop(5) = 283
                    ElseIf mWorking.PlayerWithBall = 2 Then
                        NewHomeLeft(1) = 836 : NewHomeTop(1) = 350
                        NewHomeLeft(2) = 714 : NewHomeTop(2) = 142
                        NewAwayLeft(1) = 791 : NewAwayTop(1) = 257
                        NewAwayLeft(2) = 738 : NewAwayTop(2) = 166
                        NewAwayLeft(3) = 984 : NewAwayTop(3) = 201
                        NewAwayLeft(4) = 752 : NewAwayTop(4) = 136
                        NewAwayLeft(5) = 1129 : NewAwayTop(5) = 283
                    End If
                    NewHomeLeft(3) = 620 : NewHomeTop(3) = 287
                    NewHomeLeft(4) = 1098 : NewHomeTop(4) = 479
                    NewHomeLeft(5) = 1033 : NewHomeTop(5) = 145
                End If

            End If
            ' Example: Half 1, Possession 0 and PlayerWithBall 1 put home player 1 at 749,155,
            ' giving a ball at 755,185.
            If mWorking.Possession = 0 Then
                BallLeft = NewHomeLeft(mWorking.PlayerWithBall) + 6
                BallTop = NewHomeTop(mWorking.PlayerWithBall) + 30
            Else
                BallLeft = NewAwayLeft(mWorking.PlayerWithBall) + 6
                BallTop = NewAwayTop(mWorking.PlayerWithBall) + 30
            End If

            For iPos = 1 To 5
                If NewAwayLeft(iPos) = 0 Or NewHomeLeft(iPos) = 0 Then
                    PSDoevents()
                End If
            Next iPos
            g_webUI.executeJavaScript("vbgsapHCMovementAnimate('" & NewAwayLeft(1) & "', '" & NewAwayTop(1) & "', '" & NewAwayLeft(2) & "', '" & NewAwayTop(2) & "', '" & NewAwayLeft(3) & "', '" & NewAwayTop(3) & "', '" & NewAwayLeft(4) & "', '" & NewAwayTop(4) & "', '" & NewAwayLeft(5) & "', '" & NewAwayTop(5) & "', '" & NewHomeLeft(1) & "', '" & NewHomeTop(1) & "', '" & NewHomeLeft(2) & "', '" & NewHomeTop(2) & "', '" & NewHomeLeft(3) & "', '" & NewHomeTop(3) & "', '" & NewHomeLeft(4) & "', '" & NewHomeTop(4) & "', '" & NewHomeLeft(5) & "', '" & NewHomeTop(5) & "', '" & BallLeft & "', '" & BallTop & "', '" & iOrigTopCoord & "', '" & BallLeft - 15 & "', '" & BallTop + 25 & "', 'y')")
            For iPos = 1 To 5
                LocationAway_L(iPos) = NewAwayLeft(iPos)
                LocationAway_T(iPos) = NewAwayTop(iPos)
                LocationHome_L(iPos) = NewHomeLeft(iPos)
                LocationHome_T(iPos) = NewHomeTop(iPos)
            Next iPos
            LocationBall_L = BallLeft
            LocationBall_T = BallTop
        ElseIf sMoveType = "Reverse221" Then
            'send the 3 players leaving the center circle back to their half court position while the front court one follows the ball
            For iPos = 1 To 5
                NewHomeLeft(iPos) = LocationHome_L(iPos)
                NewHomeTop(iPos) = LocationHome_T(iPos)
                NewAwayLeft(iPos) = LocationAway_L(iPos)
                NewAwayTop(iPos) = LocationAway_T(iPos)
            Next iPos
            ' This is the same single-player return as Reverse1211, to the Start221 points.
            If mWorking.Half = 1 Then
                If mWorking.Possession = 0 Then
                    If mWorking.PotentialAssistBy = 2 Then
                        NewHomeLeft(1) = 771 : NewHomeTop(1) = 146
                    ElseIf mWorking.PotentialAssistBy = 1 Then
                        NewHomeLeft(2) = 771 : NewHomeTop(2) = 480
                    End If
                Else
                    If mWorking.PotentialAssistBy = 2 Then
                        NewAwayLeft(1) = 705 : NewAwayTop(1) = 479
                    ElseIf mWorking.PotentialAssistBy = 1 Then
                        NewAwayLeft(2) = 705 : NewAwayTop(2) = 150
                    End If
                End If
            Else
                If mWorking.Possession = 0 Then
                    If mWorking.PotentialAssistBy = 2 Then
                        NewHomeLeft(1) = 705 : NewHomeTop(1) = 480
                    ElseIf mWorking.PotentialAssistBy = 1 Then
                        NewHomeLeft(2) = 705 : NewHomeTop(2) = 146
                    End If
                Else
                    If mWorking.PotentialAssistBy = 2 Then
                        NewAwayLeft(1) = 771 : NewAwayTop(1) = 150
                    ElseIf mWorking.PotentialAssistBy = 1 Then
                        NewAwayLeft(2) = 798 : NewAwayTop(2) = 478
                    End If
                End If
            End If
            ' Example: Half 1, Possession 0, PotentialAssistBy 1 and PlayerWithBall 2 move home
            ' player 2 to 771,480, so the ball goes to 777,510.
            If mWorking.Possession = 0 Then
                BallLeft = NewHomeLeft(mWorking.PlayerWithBall) + 6
                BallTop = NewHomeTop(mWorking.PlayerWithBall) + 30
            Else
                BallLeft = NewAwayLeft(mWorking.PlayerWithBall) + 6
                BallTop = NewAwayTop(mWorking.PlayerWithBall) + 30
            End If
            g_webUI.executeJavaScript("vbgsapPassMovementAnimate('" & NewAwayLeft(1) & "', '" & NewAwayTop(1) & "', '" & NewAwayLeft(2) & "', '" & NewAwayTop(2) & "', '" & LocationAway_L(3) & "', '" & LocationAway_T(3) & "', '" & LocationAway_L(4) & "', '" & LocationAway_T(4) & "', '" & LocationAway_L(5) & "', '" & LocationAway_T(5) & "', '" & NewHomeLeft(1) & "', '" & NewHomeTop(1) & "', '" & NewHomeLeft(2) & "', '" & NewHomeTop(2) & "', '" & LocationHome_L(3) & "', '" & LocationHome_T(3) & "', '" & LocationHome_L(4) & "', '" & LocationHome_T(4) & "', '" & LocationHome_L(5) & "', '" & LocationHome_T(5) & "', '" & BallLeft & "', '" & BallTop & "', '" & BallLeft - 15 & "', '" & BallTop + 25 & "')")
            For iPos = 1 To 5
                LocationAway_L(iPos) = NewAwayLeft(iPos)
                LocationAway_T(iPos) = NewAwayTop(iPos)
                LocationHome_L(iPos) = NewHomeLeft(iPos)
                LocationHome_T(iPos) = NewHomeTop(iPos)
            Next iPos
            LocationBall_L = BallLeft
            LocationBall_T = BallTop
        ElseIf sMoveType = "StartHCTrap" Then
            ' StartHCTrap places all ten players inside each carrier branch, with no shared lines.
            ' A PlayerWithBall other than 1 or 2 therefore leaves every slot at 0.
            If mWorking.Half = 1 Then
                ' Half = 1 selects the first layouts. Any other Half uses the points with the
                ' teams swapped.
                If mWorking.Possession = 0 Then
                    If mWorking.PlayerWithBall = 1 Then
                        ' Each carrier branch here sets all ten players, so nothing from an
                        ' earlier move survives into the targets.
                        NewHomeLeft(1) = 653 : NewHomeTop(1) = 161
                        NewHomeLeft(2) = 696 : NewHomeTop(2) = 357
                        NewHomeLeft(3) = 330 : NewHomeTop(3) = 133
                        NewHomeLeft(4) = 531 : NewHomeTop(4) = 289
                        NewHomeLeft(5) = 331 : NewHomeTop(5) = 444
                        NewAwayLeft(1) = 632 : NewAwayTop(1) = 209
                        NewAwayLeft(2) = 618 : NewAwayTop(2) = 349
                        NewAwayLeft(3) = 468 : NewAwayTop(3) = 341
                        NewAwayLeft(4) = 613 : NewAwayTop(4) = 156
                        NewAwayLeft(5) = 392 : NewAwayTop(5) = 223
                    ElseIf mWorking.PlayerWithBall = 2 Then
                        NewHomeLeft(1) = 679 : NewHomeTop(1) = 262
                        NewHomeLeft(2) = 649 : NewHomeTop(2) = 447
                        NewHomeLeft(3) = 338 : NewHomeTop(3) = 171
                        NewHomeLeft(4) = 514 : NewHomeTop(4) = 331
                        NewHomeLeft(5) = 271 : NewHomeTop(5) = 483
                        NewAwayLeft(1) = 602 : NewAwayTop(1) = 254
                        NewAwayLeft(2) = 628 : NewAwayTop(2) = 397
                        NewAwayLeft(3) = 612 : NewAwayTop(3) = 445
                        NewAwayLeft(4) = 438 : NewAwayTop(4) = 279
                        NewAwayLeft(5) = 377 : NewAwayTop(5) = 396
                    End If
                Else
                    If mWorking.PlayerWithBall = 1 Then
                        NewAwayLeft(1) = 827 : NewAwayTop(1) = 473
                        NewAwayLeft(2) = 785 : NewAwayTop(2) = 288
                        NewAwayLeft(3) = 1189 : NewAwayTop(3) = 489
                        NewAwayLeft(4) = 950 : NewAwayTop(4) = 323
                        NewAwayLeft(5) = 1153 : NewAwayTop(5) = 202
                        NewHomeLeft(1) = 852 : NewHomeTop(1) = 427
                        NewHomeLeft(2) = 870 : NewHomeTop(2) = 288
                        NewHomeLeft(3) = 1069 : NewHomeTop(3) = 283
                        NewHomeLeft(4) = 876 : NewHomeTop(4) = 470
                        NewHomeLeft(5) = 1019 : NewHomeTop(5) = 401
                    ElseIf mWorking.PlayerWithBall = 2 Then
                        NewAwayLeft(1) = 774 : NewAwayTop(1) = 288
                        NewAwayLeft(2) = 817 : NewAwayTop(2) = 154
                        NewAwayLeft(3) = 1211 : NewAwayTop(3) = 406
                        NewAwayLeft(4) = 948 : NewAwayTop(4) = 247
                        NewAwayLeft(5) = 1079 : NewAwayTop(5) = 139
                        NewHomeLeft(1) = 862 : NewHomeTop(1) = 283
                        NewHomeLeft(2) = 821 : NewHomeTop(2) = 188
                        NewHomeLeft(3) = 858 : NewHomeTop(3) = 160
                        NewHomeLeft(4) = 1048 : NewHomeTop(4) = 297
                        NewHomeLeft(5) = 1000 : NewHomeTop(5) = 179
                    End If
                End If
            Else
                If mWorking.Possession = 1 Then
                    If mWorking.PlayerWithBall = 1 Then
                        NewAwayLeft(1) = 653 : NewAwayTop(1) = 161
                        NewAwayLeft(2) = 696 : NewAwayTop(2) = 357
                        NewAwayLeft(3) = 330 : NewAwayTop(3) = 133
                        NewAwayLeft(4) = 531 : NewAwayTop(4) = 289
                        NewAwayLeft(5) = 331 : NewAwayTop(5) = 444
                        NewHomeLeft(1) = 632 : NewHomeTop(1) = 209
                        NewHomeLeft(2) = 618 : NewHomeTop(2) = 349
                        NewHomeLeft(3) = 468 : NewHomeTop(3) = 341
                        NewHomeLeft(4) = 613 : NewHomeTop(4) = 156
                        NewHomeLeft(5) = 392 : NewHomeTop(5) = 223
                    ElseIf mWorking.PlayerWithBall = 2 Then
                        NewAwayLeft(1) = 679 : NewAwayTop(1) = 262
                        NewAwayLeft(2) = 649 : NewAwayTop(2) = 447
                        NewAwayLeft(3) = 338 : NewAwayTop(3) = 171
                        NewAwayLeft(4) = 514 : NewAwayTop(4) = 331
                        NewAwayLeft(5) = 271 : NewAwayTop(5) = 483
                        NewHomeLeft(1) = 602 : NewHomeTop(1) = 254
                        NewHomeLeft(2) = 628 : NewHomeTop(2) = 397
                        NewHomeLeft(3) = 612 : NewHomeTop(3) = 445
                        NewHomeLeft(4) = 438 : NewHomeTop(4) = 279
                        NewHomeLeft(5) = 377 : NewHomeTop(5) = 396
                    End If
                Else
                    If mWorking.PlayerWithBall = 1 Then
                        NewHomeLeft(1) = 827 : NewHomeTop(1) = 473
                        NewHomeLeft(2) = 785 : NewHomeTop(2) = 288
                        NewHomeLeft(3) = 1189 : NewHomeTop(3) = 489
                        NewHomeLeft(4) = 950 : NewHomeTop(4) = 323
                        NewHomeLeft(5) = 1153 : NewHomeTop(5) = 202
                        NewAwayLeft(1) = 852 : NewAwayTop(1) = 427
                        NewAwayLeft(2) = 870 : NewAwayTop(2) = 288
                        NewAwayLeft(3) = 1069 : NewAwayTop(3) = 283
                        NewAwayLeft(4) = 876 : NewAwayTop(4) = 470
                        NewAwayLeft(5) = 1019 : NewAwayTop(5) = 401
                    ElseIf mWorking.PlayerWithBall = 2 Then
                        NewHomeLeft(1) = 774 : NewHomeTop(1) = 288
                        NewHomeLeft(2) = 817 : NewHomeTop(2) = 154
                        NewHomeLeft(3) = 1211 : NewHomeTop(3) = 406
                        NewHomeLeft(4) = 948 : NewHomeTop(4) = 247
                        NewHomeLeft(5) = 1079 : NewHomeTop(5) = 139
                        NewAwayLeft(1) = 862 : NewAwayTop(1) = 283
                        NewAwayLeft(2) = 821 : NewAwayTop(2) = 188
                        NewAwayLeft(3) = 858 : NewAwayTop(3) = 160
                        NewAwayLeft(4) = 1048 : NewAwayTop(4) = 297
                        NewAwayLeft(5) = 1000 : NewAwayTop(5) = 179
                    End If
                End If
            End If
            ' Example: Half 1, Possession 0 and PlayerWithBall 2 put home player 2 at 649,447,
            ' giving a ball at 655,477.
            If mWorking.Possession = 0 Then
                BallLeft = NewHomeLeft(mWorking.PlayerWithBall) + 6
                BallTop = NewHomeTop(mWorking.PlayerWithBall) + 30
            Else
                BallLeft = NewAwayLeft(mWorking.PlayerWithBall) + 6
                BallTop = NewAwayTop(mWorking.PlayerWithBall) + 30
            End If
            g_webUI.executeJavaScript("vbgsapHCMovementAnimate('" & NewAwayLeft(1) & "', '" & NewAwayTop(1) & "', '" & NewAwayLeft(2) & "', '" & NewAwayTop(2) & "', '" & NewAwayLeft(3) & "', '" & NewAwayTop(3) & "', '" & NewAwayLeft(4) & "', '" & NewAwayTop(4) & "', '" & NewAwayLeft(5) & "', '" & NewAwayTop(5) & "', '" & NewHomeLeft(1) & "', '" & NewHomeTop(1) & "', '" & NewHomeLeft(2) & "', '" & NewHomeTop(2) & "', '" & NewHomeLeft(3) & "', '" & NewHomeTop(3) & "', '" & NewHomeLeft(4) & "', '" & NewHomeTop(4) & "', '" & NewHomeLeft(5) & "', '" & NewHomeTop(5) & "', '" & BallLeft & "', '" & BallTop & "', '" & iOrigTopCoord & "', '" & BallLeft - 15 & "', '" & BallTop + 25 & "', 'y')")
            For iPos = 1 To 5
                LocationAway_L(iPos) = NewAwayLeft(iPos)
                LocationAway_T(iPos) = NewAwayTop(iPos)
                LocationHome_L(iPos) = NewHomeLeft(iPos)
                LocationHome_T(iPos) = NewHomeTop(iPos)
            Next iPos
            ' As in the other animated branches, the ball and all ten points are stored before the
            ' wait below begins.
            LocationBall_L = BallLeft
            LocationBall_T = BallTop

        End If
        ' The routine does not return until IsAnimating is False again. It was set True at the
        ' start. ShotOB clears it itself. HalfUp, and any move type that no branch matches, make
        ' no script call, so for those the loop keeps running until other code clears the flag.
        ' Every branch that animates has already stored its new positions before this wait starts.
        Do While IsAnimating
            ' The flag is read again before each PSDoevents call, so the loop ends at the first
            ' check after it turns False. If it never changes, the loop does not end.
            PSDoevents()
        Loop
    End Sub


#End Region


End Class
