Imports ElectricUI

Partial Public Class gamescreen
    Inherits BasePageHandler
    Implements ICustomPageBackground
   
#Region " Move Players Press "
    ''' <summary>
    ''' Called once per animation step, with iStep as the step number within the current move.
    ''' Targets are fixed screen spots chosen from sMoveType, mWorking.Half, mWorking.Possession,
    ''' and either mWorking.PlayerWithBall for Start moves or mWorking.PotentialAssistBy for Reverse
    ''' moves. Results are written straight into the LocationHome, LocationAway and LocationBall
    ''' fields, so each call starts from where the previous call left everyone.
    ''' </summary>
    Private Sub MovePlayersPress(iStep As Integer)

        ' Moves the players and the ball toward the positions for the current sMoveType.

        Dim iHomeStart_L(5) As Integer, iHomeStart_T(5) As Integer
        ' The away targets mirror the home arrays, index for index. Dim with an upper bound of 5
        ' allocates slots 0 to 5, so slot 0 exists in all four arrays even though every loop here
        ' starts at 1.
        Dim iAwayStart_L(5) As Integer, iAwayStart_T(5) As Integer
        ' Ball target for this step, derived from the carrier's location after he has moved.
        Dim iBallLTemp As Integer, iBallTTemp As Integer
        ' Being local, it starts at 0 on every call. Start moves use it as the loop index for both
        ' teams. Reverse moves instead set it inside their branches to pick the one player to
        ' step, and it stays 0 when PotentialAssistBy is neither 1 nor 2.
        Dim i As Integer

        ' It is recomputed from GameSimSpeed on every call rather than fixed when a move begins.
        ' If GameSimSpeed differs between two steps of one move, the remaining steps use the new
        ' count, so the fraction can jump. For example, at speed 8 the count is 6, and step 3 then
        ' closes half of the remaining gap.
        Dim iThroughStepFinal As Integer

        ' Number of steps a move takes to finish. A higher GameSimSpeed means fewer steps: speed 1
        ' gives 20, speed 6 gives 10 and speed 10 gives 2. The value is used as a divisor below,
        ' so it stays positive only while GameSimSpeed is 10 or less.
        iThroughStepFinal = (11 - GameSimSpeed) * 2

        ' Clamping keeps iStep / iThroughStepFinal at most 1. A late or repeated step then moves
        ' each player the whole remaining distance and no further.
        If iStep > iThroughStepFinal Then iStep = iThroughStepFinal

        ' Players are indexed 1 to 5, and index 0 is never used. Any slot a branch below leaves at
        ' 0 is still treated as a target, so that player is pulled toward 0, 0.
        For i = 1 To 5
            ' Clearing runs for slots 1 to 5 only, matching the loops below. Each player's final
            ' target is whatever the matched branch last wrote into his slot, or 0 if nothing did.
            iHomeStart_L(i) = 0
            iHomeStart_T(i) = 0
            iAwayStart_L(i) = 0
            iAwayStart_T(i) = 0
        Next

        ' In Start moves LocationBall is assigned only when a loop index equals PlayerWithBall. A
        ' PlayerWithBall outside 1 to 5 therefore leaves the ball wherever the previous call put
        ' it.
        iBallLTemp = 0 : iBallTTemp = 0

        ' Start moves give targets to both teams and step all ten players, with the ball riding on
        ' its carrier. Reverse moves give a target to one player only and step the ball toward the
        ' carrier.
        If sMoveType = "Start1211" Then

            ' Half 1 tests Possession = 0, while every other Half value tests Possession = 1. The
            ' possession value that is not tested falls to the Else branch. The second half reuses
            ' the first half's spots with the home and away arrays swapped.
            If mWorking.Half = 1 Then

                ' Together with the Half test this gives four layouts per Start move: first half
                ' with Possession 0, first half with any other value, second half with 1, and
                ' second half with anything else. For Possession values 0 and 1, the team whose
                ' layout holds the carrier spot is the same team the stepping code below ties the
                ' ball to.
                If mWorking.Possession = 0 Then

                    ' Only PlayerWithBall 1 or 2 gets spots here. For any other value, home 1 and
                    ' 2 and away 1 to 4 keep the target 0, 0.
                    If mWorking.PlayerWithBall = 1 Then
                        ' This is the carrier spot for home guard 1. Reverse1211 sends player 1
                        ' back to this same 848, 143 when PotentialAssistBy is 2, so a return pass
                        ' ends with him where he stood as carrier.
                        iHomeStart_L(1) = 848
                        iHomeStart_T(1) = 143

                        ' Whichever of players 1 and 2 does not hold the ball takes 720, 293. The
                        ' carrier gets a spot of his own.
                        iHomeStart_L(2) = 720
                        ' Home 2 is the guard without the ball in this branch. When the carrier
                        ' becomes guard 2, home 1 moves to this 720, 293 spot and home 2 heads to
                        ' his own carrier spot, 866, 448.
                        iHomeStart_T(2) = 293

                        ' The four away targets here lie between 647 and 839 across and between
                        ' 155 and 279 in top. Measured from the carrier's 848, 143, the farthest
                        ' across is away 1, 201 less, and the largest top is away 2, 136 more.
                        iAwayStart_L(1) = 647
                        iAwayStart_T(1) = 179

                        iAwayStart_L(2) = 780
                        iAwayStart_T(2) = 279

                        iAwayStart_L(3) = 798
                        iAwayStart_T(3) = 155

                        iAwayStart_L(4) = 839
                        iAwayStart_T(4) = 203

                    ElseIf mWorking.PlayerWithBall = 2 Then

                        ' With guard 2 carrying, home 1 takes 720, 293, the spot home 2 held in
                        ' the branch above. A carrier change from 1 to 2 therefore moves home 1
                        ' from 848, 143 toward 720, 293: 128 less across and 150 more in top,
                        ' spread over the step count.
                        iHomeStart_L(1) = 720
                        iHomeStart_T(1) = 293

                        ' 866, 448 is guard 2's carrier spot. Reverse1211 returns player 2 here
                        ' when PotentialAssistBy is 1.
                        iHomeStart_L(2) = 866
                        iHomeStart_T(2) = 448

                        ' Away 1 to 4 also shift with the carrier. Away 3 goes from 798, 155 to
                        ' 780, 320 and away 4 from 839, 203 to 844, 402, so a carrier switch
                        ' retargets them on the very next call.
                        iAwayStart_L(1) = 658
                        iAwayStart_T(1) = 416

                        iAwayStart_L(2) = 820
                        iAwayStart_T(2) = 454

                        iAwayStart_L(3) = 780
                        iAwayStart_T(3) = 320

                        iAwayStart_L(4) = 844
                        iAwayStart_T(4) = 402

                    End If

                    ' Home 3 to 5 and away 5 take the same spots whichever guard holds the ball,
                    ' so a change of carrier alone does not move them.
                    iHomeStart_L(3) = 885
                    iHomeStart_T(3) = 306

                    iHomeStart_L(4) = 567
                    iHomeStart_T(4) = 82

                    iHomeStart_L(5) = 574
                    iHomeStart_T(5) = 492

                    ' Player 5 of the team without the ball targets 497, 287 in all four Start1211
                    ' layouts: away 5 here, home 5 in the other first-half possession, home 5 in
                    ' second-half Possession 1, and away 5 in the remaining second-half case.
                    iAwayStart_L(5) = 497
                    iAwayStart_T(5) = 287

                Else

                    ' First half, Possession not 0: the same pattern on a second set of spots,
                    ' with the away guards holding the ball. The away guard without the ball takes
                    ' 268, 293.
                    If mWorking.PlayerWithBall = 1 Then

                        ' This is away guard 1's carrier spot for this possession, and Reverse1211
                        ' sends away 1 back to 144, 456 when PotentialAssistBy is 2. Compared with
                        ' the home carrier's 848, 143 in the other possession, it is 704 less
                        ' across and 313 more in top.
                        iAwayStart_L(1) = 144
                        iAwayStart_T(1) = 456

                        iAwayStart_L(2) = 268
                        iAwayStart_T(2) = 293

                        ' Home 1 to 4 stand between 164 and 338 across here. Home 1 at 338, 438 is
                        ' 194 across from the carrier's 144, 456 and 18 less in top.
                        iHomeStart_L(1) = 338
                        iHomeStart_T(1) = 438

                        iHomeStart_L(2) = 211
                        iHomeStart_T(2) = 336

                        ' In this possession home 3 is assigned inside the carrier branches,
                        ' unlike the first-half home layout where home 3 to 5 are shared. He moves
                        ' from 183, 462 to 211, 263 when guard 2 takes the ball.
                        iHomeStart_L(3) = 183
                        iHomeStart_T(3) = 462

                        iHomeStart_L(4) = 164
                        iHomeStart_T(4) = 410

                    ElseIf mWorking.PlayerWithBall = 2 Then
                        ' As in the other possession, the spot 268, 293 for the guard without the
                        ' ball passes from away 2 to away 1 when guard 2 takes the ball. Away 2
                        ' then heads to his own carrier spot, 150, 141.
                        iAwayStart_L(1) = 268
                        iAwayStart_T(1) = 293

                        iAwayStart_L(2) = 150
                        iAwayStart_T(2) = 141

                        ' Every home target except home 5 changes with the carrier. For example,
                        ' home 1 goes from 338, 438 to 324, 127, a shift of 14 across and 311 in
                        ' top.
                        iHomeStart_L(1) = 324
                        iHomeStart_T(1) = 127

                        iHomeStart_L(2) = 186
                        iHomeStart_T(2) = 133

                        iHomeStart_L(3) = 211
                        iHomeStart_T(3) = 263

                        iHomeStart_L(4) = 168
                        iHomeStart_T(4) = 189

                    End If

                    ' Shared spots, as above: away 3 to 5 and home 5 do not depend on
                    ' PlayerWithBall.
                    iAwayStart_L(3) = 106
                    iAwayStart_T(3) = 304

                    iAwayStart_L(4) = 432
                    iAwayStart_T(4) = 500

                    iAwayStart_L(5) = 430
                    iAwayStart_T(5) = 86

                    iHomeStart_L(5) = 497
                    iHomeStart_T(5) = 287

                End If

            ElseIf mWorking.Possession = 1 Then

                    ' Second half, Possession 1: the exact spots of first-half Possession 0,
                    ' written to the away arrays where that branch wrote the home ones, and the
                    ' other way round.
                    If mWorking.PlayerWithBall = 1 Then

                        ' These are the same numbers as the first-half home carrier spots, so the
                        ' away guards now head toward 848, 143 and 720, 293. The second-half away
                        ' ball offset is 30 across, the same 30 the home carrier used at these
                        ' spots in the first half. The ball therefore keeps the same place
                        ' relative to these coordinates in both halves.
                        iAwayStart_L(1) = 848
                        iAwayStart_T(1) = 143

                        iAwayStart_L(2) = 720
                        iAwayStart_T(2) = 293

                        ' Home 1 to 4 take the away team's first-half spots. For example, home 4
                        ' heads to 839, 203 here, exactly as away 4 did then.
                        iHomeStart_L(1) = 647
                        iHomeStart_T(1) = 179

                        iHomeStart_L(2) = 780
                        iHomeStart_T(2) = 279

                        iHomeStart_L(3) = 798
                        iHomeStart_T(3) = 155

                        iHomeStart_L(4) = 839
                        iHomeStart_T(4) = 203

                    ElseIf mWorking.PlayerWithBall = 2 Then

                        ' The guards swap the spot 720, 293 for the guard without the ball here,
                        ' just as in the first half, now on the away side.
                        iAwayStart_L(1) = 720
                        iAwayStart_T(1) = 293

                        iAwayStart_L(2) = 866
                        iAwayStart_T(2) = 448

                        iHomeStart_L(1) = 658
                        iHomeStart_T(1) = 416

                        iHomeStart_L(2) = 820
                        iHomeStart_T(2) = 454

                        iHomeStart_L(3) = 780
                        iHomeStart_T(3) = 320

                        iHomeStart_L(4) = 844
                        iHomeStart_T(4) = 402

                    End If

                ' These four assignments run after the PlayerWithBall test, so they apply even
                ' when PlayerWithBall is neither 1 nor 2. In that case away 1 and 2 and home 1 to
                ' 4 keep target 0, 0, while away 3 to 5 and home 5 still get spots.
                iAwayStart_L(3) = 885
                iAwayStart_T(3) = 306

                iAwayStart_L(4) = 567
                iAwayStart_T(4) = 82

                iAwayStart_L(5) = 574
                iAwayStart_T(5) = 492

                iHomeStart_L(5) = 497
                iHomeStart_T(5) = 287


            Else

                ' Second half, any Possession other than 1: the spots of the first half's non-zero
                ' possession, again with home and away swapped.
                If mWorking.PlayerWithBall = 1 Then

                    ' With the home team carrying in the second half, the home guards use the
                    ' first-half away carrier spots. The second-half home offset is 2 across, the
                    ' same offset the away carrier had there in the first half, so the ball's spot
                    ' relative to these coordinates does not change between halves.
                    iHomeStart_L(1) = 144
                    iHomeStart_T(1) = 456

                    iHomeStart_L(2) = 268
                    iHomeStart_T(2) = 293

                    ' Away 1 to 4 take the first-half home spots for this layout. Away 2 at 211,
                    ' 336 is 67 across from the carrier's 144, 456 and 120 less in top.
                    iAwayStart_L(1) = 338
                    iAwayStart_T(1) = 438

                    iAwayStart_L(2) = 211
                    iAwayStart_T(2) = 336

                    iAwayStart_L(3) = 183
                    iAwayStart_T(3) = 462

                    iAwayStart_L(4) = 164
                    iAwayStart_T(4) = 410

                ElseIf mWorking.PlayerWithBall = 2 Then

                    iHomeStart_L(1) = 268
                    iHomeStart_T(1) = 293

                    iHomeStart_L(2) = 150
                    iHomeStart_T(2) = 141

                    iAwayStart_L(1) = 324
                    iAwayStart_T(1) = 127

                    iAwayStart_L(2) = 186
                    iAwayStart_T(2) = 133

                    iAwayStart_L(3) = 211
                    iAwayStart_T(3) = 263

                    iAwayStart_L(4) = 168
                    iAwayStart_T(4) = 189

                End If

                iHomeStart_L(3) = 106
                iHomeStart_T(3) = 304

                iHomeStart_L(4) = 432
                iHomeStart_T(4) = 500

                iHomeStart_L(5) = 430
                iHomeStart_T(5) = 86

                iAwayStart_L(5) = 497
                iAwayStart_T(5) = 287

            End If

            ' Possession 0 ties the ball to the home carrier; any other value ties it to the away
            ' carrier. That team's loop runs first. The other team's loop only moves players and
            ' never touches the ball.
            If mWorking.Possession = 0 Then

                ' Stepping starts only after all targets are final. Each pass moves one home
                ' player on both axes and then, if he is the carrier, places the ball.
                For i = 1 To 5

                    ' Each step closes the fraction iStep / iThroughStepFinal of the distance
                    ' still remaining, not of the original distance, because the location is
                    ' overwritten on every call. With 4 steps and 100 pixels to go, steps 1 to 4
                    ' move 25, 37, 28 and 10 pixels. The player lands exactly on the target at the
                    ' last step.
                    If iHomeStart_L(i) > LocationHome_L(i) Then
                        ' A worked example with 20 steps: a player at 500 aiming for 848 moves to
                        ' 517 at step 1 (Int(348 × 0.05) = 17), to 550 at step 2 (Int(331 × 0.10)
                        ' = 33) and to 594 at step 3 (Int(298 × 0.15) = 44). The moves grow as the
                        ' fraction rises, even though the gap shrinks.
                        LocationHome_L(i) = LocationHome_L(i) + Int((iHomeStart_L(i) - LocationHome_L(i)) * (iStep / iThroughStepFinal))
                    Else
                        ' Splitting on direction keeps the value inside Int from going negative.
                        ' Int rounds down, so a negative value would round away from the player.
                        ' For example, at step 2 of 4 a gap of -75 gives Int(-37.5) = -38 instead
                        ' of 37. As written, every move rounds toward the current spot and never
                        ' passes the target. When the player is already on the target, this branch
                        ' subtracts 0.
                        LocationHome_L(i) = LocationHome_L(i) - Int((LocationHome_L(i) - iHomeStart_L(i)) * (iStep / iThroughStepFinal))
                    End If

                    ' Both axes close the same fraction of their own remaining gaps. Apart from
                    ' truncation, the player therefore travels along the straight line to his
                    ' target, moving across and in top in the same step.
                    If iHomeStart_T(i) > LocationHome_T(i) Then
                        ' The / operator divides two Integers into a Double, so iStep /
                        ' iThroughStepFinal is a true fraction such as 3 / 20 = 0.15. Integer
                        ' division would give 0 and hold every player still until the last step.
                        LocationHome_T(i) = LocationHome_T(i) + Int((iHomeStart_T(i) - LocationHome_T(i)) * (iStep / iThroughStepFinal))
                    Else
                        ' An example for the decreasing case: a player at top 448 aiming for 143
                        ' at step 10 of 20 moves by Int(305 × 0.5) = 152, to 296.
                        LocationHome_T(i) = LocationHome_T(i) - Int((LocationHome_T(i) - iHomeStart_T(i)) * (iStep / iThroughStepFinal))
                    End If

                    ' The ball is placed only after the carrier's own location has been updated in
                    ' this pass, so it moves with him in the same step. It is set directly rather
                    ' than stepped, which keeps it attached to the carrier throughout a Start
                    ' move.
                    If mWorking.PlayerWithBall = i Then
                        ' The offset depends on Half alone, not on which set of spots is in use.
                        ' With Possession 0 in the second half, the home carrier stands on 144,
                        ' 456 or 150, 141 and gets the offset of 2.
                        If mWorking.Half = 1 Then
                            ' The ball sits at an offset from the carrier's stored location: 30
                            ' across in the first half, 2 across in the second, and 8 down in
                            ' both. A home carrier at 848, 143 in the first half holds the ball at
                            ' 878, 151.
                            iBallLTemp = LocationHome_L(mWorking.PlayerWithBall) + 30
                            ' This reads back the location just written in this pass, so at the
                            ' final step the ball sits exactly at the carrier's target plus the
                            ' offset.
                            iBallTTemp = LocationHome_T(mWorking.PlayerWithBall) + 8
                        Else
                            iBallLTemp = LocationHome_L(mWorking.PlayerWithBall) + 2
                            iBallTTemp = LocationHome_T(mWorking.PlayerWithBall) + 8
                        End If
                        ' Because LocationBall is assigned directly, any in-flight position left
                        ' by an earlier Reverse move is dropped. At step 1 of a Start move the
                        ' ball jumps straight to the carrier's offset spot.
                        LocationBall_L = iBallLTemp
                        LocationBall_T = iBallTTemp
                    End If

                Next i

                ' These players only move toward their targets; nothing in this loop touches the
                ' ball.
                For i = 1 To 5

                    ' A player whose slot got no assignment in the matched branch has target 0, 0,
                    ' and each step takes the fraction of his current coordinate away. From 400 at
                    ' step 10 of 20 he moves Int(400 × 0.5) = 200, to 200.
                    If iAwayStart_L(i) > LocationAway_L(i) Then
                        LocationAway_L(i) = LocationAway_L(i) + Int((iAwayStart_L(i) - LocationAway_L(i)) * (iStep / iThroughStepFinal))
                    Else
                        LocationAway_L(i) = LocationAway_L(i) - Int((LocationAway_L(i) - iAwayStart_L(i)) * (iStep / iThroughStepFinal))
                    End If

                    If iAwayStart_T(i) > LocationAway_T(i) Then
                        LocationAway_T(i) = LocationAway_T(i) + Int((iAwayStart_T(i) - LocationAway_T(i)) * (iStep / iThroughStepFinal))
                    Else
                        LocationAway_T(i) = LocationAway_T(i) - Int((LocationAway_T(i) - iAwayStart_T(i)) * (iStep / iThroughStepFinal))
                    End If

                Next

            Else

                ' With any Possession other than 0, the away carrier's loop runs first and the
                ' ball follows an away player. In the first half, that is the layout whose carrier
                ' spots are 144, 456 and 150, 141.
                For i = 1 To 5

                    If iAwayStart_L(i) > LocationAway_L(i) Then
                        LocationAway_L(i) = LocationAway_L(i) + Int((iAwayStart_L(i) - LocationAway_L(i)) * (iStep / iThroughStepFinal))
                    Else
                        LocationAway_L(i) = LocationAway_L(i) - Int((LocationAway_L(i) - iAwayStart_L(i)) * (iStep / iThroughStepFinal))
                    End If

                    If iAwayStart_T(i) > LocationAway_T(i) Then
                        LocationAway_T(i) = LocationAway_T(i) + Int((iAwayStart_T(i) - LocationAway_T(i)) * (iStep / iThroughStepFinal))
                    Else
                        LocationAway_T(i) = LocationAway_T(i) - Int((LocationAway_T(i) - iAwayStart_T(i)) * (iStep / iThroughStepFinal))
                    End If

                    ' Same placement rule as the home loop. In the first half the away carrier's
                    ' ball sits 2 across and 8 down, so a carrier at 144, 456 holds it at 146,
                    ' 464.
                    If mWorking.PlayerWithBall = i Then
                        ' This is reached only for the away player whose index equals
                        ' PlayerWithBall, and only after his own move in this pass. The home loop
                        ' that follows never changes the ball.
                        If mWorking.Half = 1 Then
                            iBallLTemp = LocationAway_L(mWorking.PlayerWithBall) + 2
                            iBallTTemp = LocationAway_T(mWorking.PlayerWithBall) + 8
                        Else
                            ' A second-half example: an away carrier on 866, 448 holds the ball at
                            ' 896, 456.
                            iBallLTemp = LocationAway_L(mWorking.PlayerWithBall) + 30
                            iBallTTemp = LocationAway_T(mWorking.PlayerWithBall) + 8
                        End If
                        LocationBall_L = iBallLTemp
                        LocationBall_T = iBallTTemp
                    End If

                Next

                ' Home players move after the away team here. The order does not change their
                ' results, because each player's move reads only his own location and target.
                For i = 1 To 5

                    ' Here the home players are the team without the ball. Their targets come from
                    ' the same branch that placed the away carrier, so both teams reach one layout
                    ' in the same number of steps.
                    If iHomeStart_L(i) > LocationHome_L(i) Then
                        LocationHome_L(i) = LocationHome_L(i) + Int((iHomeStart_L(i) - LocationHome_L(i)) * (iStep / iThroughStepFinal))
                    Else
                        LocationHome_L(i) = LocationHome_L(i) - Int((LocationHome_L(i) - iHomeStart_L(i)) * (iStep / iThroughStepFinal))
                    End If

                    If iHomeStart_T(i) > LocationHome_T(i) Then
                        LocationHome_T(i) = LocationHome_T(i) + Int((iHomeStart_T(i) - LocationHome_T(i)) * (iStep / iThroughStepFinal))
                    Else
                        LocationHome_T(i) = LocationHome_T(i) - Int((LocationHome_T(i) - iHomeStart_T(i)) * (iStep / iThroughStepFinal))
                    End If

                Next

            End If

            '*** shows return pass
        ElseIf sMoveType = "Reverse1211" Then

            ' Only one player, index i, gets a target and moves. Since no loop runs here, everyone
            ' else stays where the previous move left them.
            If mWorking.Half = 1 Then

                ' Reverse1211 mirrors the Half and Possession split of Start1211, but only the
                ' chosen guard's arrays get a value. The other slots stay 0 and are never read,
                ' because the stepping below uses index i alone.
                If mWorking.Possession = 0 Then

                    ' PotentialAssistBy 2 sends player 1 back to 848, 143, and PotentialAssistBy 1
                    ' sends player 2 back to 866, 448. These are the spots each of them had as
                    ' carrier in Start1211.
                    If mWorking.PotentialAssistBy = 2 Then
                        ' The player moved is always the other of the two guards from
                        ' PotentialAssistBy: a value of 2 moves player 1, and a value of 1 moves
                        ' player 2.
                        iHomeStart_L(1) = 848
                        iHomeStart_T(1) = 143
                        ' i carries the chosen player into the single move below. Only
                        ' PotentialAssistBy 1 or 2 sets it in these branches.
                        i = 1
                    ElseIf mWorking.PotentialAssistBy = 1 Then
                        ' An example from the spot 720, 293, with 20 steps: step 1 moves player 2
                        ' by Int(146 × 0.05) = 7 across and Int(155 × 0.05) = 7 in top.
                        iHomeStart_L(2) = 866
                        iHomeStart_T(2) = 448
                        i = 2
                    End If


                Else

                    ' Same rule, using the first-half spots for the other possession. 144, 456 and
                    ' 150, 141 are the Start1211 carrier spots for away players 1 and 2.
                    If mWorking.PotentialAssistBy = 2 Then

                        ' Away guard 1 returns to 144, 456. If he were still at 268, 293, step 10
                        ' of 20 alone would take him to 268 - Int(124 × 0.5) = 206 and 293 +
                        ' Int(163 × 0.5) = 374.
                        iAwayStart_L(1) = 144
                        iAwayStart_T(1) = 456
                        i = 1
                    ElseIf mWorking.PotentialAssistBy = 1 Then
                        iAwayStart_L(2) = 150
                        iAwayStart_T(2) = 141
                        i = 2
                    End If

                End If

            ElseIf mWorking.Possession = 1 Then

                ' Second half, Possession 1: the first-half Possession 0 spots, applied to the
                ' away team.
                If mWorking.PotentialAssistBy = 2 Then

                    ' Second-half Possession 1 writes the away arrays, which matches the stepping
                    ' below: any Possession other than 0 moves away player i.
                    iAwayStart_L(1) = 848
                    iAwayStart_T(1) = 143
                    i = 1
                ElseIf mWorking.PotentialAssistBy = 1 Then

                    iAwayStart_L(2) = 866
                    iAwayStart_T(2) = 448
                    i = 2
                End If

            Else

                ' Second half, other possession: the first half's non-zero possession spots,
                ' applied to the home team.
                If mWorking.PotentialAssistBy = 2 Then
                    ' This branch covers Possession 0 in the second half, and the stepping below
                    ' then moves home player i.
                    iHomeStart_L(1) = 144
                    iHomeStart_T(1) = 456
                    i = 1
                ElseIf mWorking.PotentialAssistBy = 1 Then

                    iHomeStart_L(2) = 150
                    iHomeStart_T(2) = 141
                    i = 2
                End If

            End If

            ' Same stepping rule as the Start loops, applied to the one chosen player.
            If mWorking.Possession = 0 Then

                ' This uses the same rounded fractional step as the Start loops. Because iStep is
                ' clamped, the chosen guard lands on his spot by the last step.
                If iHomeStart_L(i) > LocationHome_L(i) Then
                    LocationHome_L(i) = LocationHome_L(i) + Int((iHomeStart_L(i) - LocationHome_L(i)) * (iStep / iThroughStepFinal))
                Else
                    LocationHome_L(i) = LocationHome_L(i) - Int((LocationHome_L(i) - iHomeStart_L(i)) * (iStep / iThroughStepFinal))
                End If

                If iHomeStart_T(i) > LocationHome_T(i) Then
                    LocationHome_T(i) = LocationHome_T(i) + Int((iHomeStart_T(i) - LocationHome_T(i)) * (iStep / iThroughStepFinal))
                Else
                    LocationHome_T(i) = LocationHome_T(i) - Int((LocationHome_T(i) - iHomeStart_T(i)) * (iStep / iThroughStepFinal))
                End If

                ' The ball's target is the current carrier's offset spot. It is computed after the
                ' chosen player's move, so if he is the carrier it reflects where he stands after
                ' this step.
                If mWorking.Half = 1 Then
                    ' The target comes from PlayerWithBall, not from i, so the ball heads to the
                    ' carrier even when the guard being moved is someone else. Only when i equals
                    ' PlayerWithBall does this target shift during the move.
                    iBallLTemp = LocationHome_L(mWorking.PlayerWithBall) + 30
                    iBallTTemp = LocationHome_T(mWorking.PlayerWithBall) + 8
                Else
                    iBallLTemp = LocationHome_L(mWorking.PlayerWithBall) + 2
                    iBallTTemp = LocationHome_T(mWorking.PlayerWithBall) + 8
                End If
                ' Unlike Start moves, the ball here is stepped toward its target with the same
                ' fraction as the players. It therefore travels over the step count like a pass
                ' and arrives at the final step.
                If iBallLTemp > LocationBall_L Then
                    ' A worked example with 20 steps: a ball at 146, 464 aiming for 878, 151 moves
                    ' at step 1 by Int(732 × 0.05) = 36 across, to 182, and by Int(313 × 0.05) =
                    ' 15 in top, to 449.
                    LocationBall_L = LocationBall_L + Int((iBallLTemp - LocationBall_L) * (iStep / iThroughStepFinal))
                Else
                    LocationBall_L = LocationBall_L - Int((LocationBall_L - iBallLTemp) * (iStep / iThroughStepFinal))
                End If
                If iBallTTemp > LocationBall_T Then
                    LocationBall_T = LocationBall_T + Int((iBallTTemp - LocationBall_T) * (iStep / iThroughStepFinal))
                Else
                    LocationBall_T = LocationBall_T - Int((LocationBall_T - iBallTTemp) * (iStep / iThroughStepFinal))
                End If

            Else

                ' Away-side version of the same single-player move.
                If iAwayStart_L(i) > LocationAway_L(i) Then
                    ' This is the away version of the same move. As in the home case, only i's
                    ' arrays are read, and nothing else on the away side is written.
                    LocationAway_L(i) = LocationAway_L(i) + Int((iAwayStart_L(i) - LocationAway_L(i)) * (iStep / iThroughStepFinal))
                Else
                    LocationAway_L(i) = LocationAway_L(i) - Int((LocationAway_L(i) - iAwayStart_L(i)) * (iStep / iThroughStepFinal))
                End If
                If iAwayStart_T(i) > LocationAway_T(i) Then
                    LocationAway_T(i) = LocationAway_T(i) + Int((iAwayStart_T(i) - LocationAway_T(i)) * (iStep / iThroughStepFinal))
                Else
                    LocationAway_T(i) = LocationAway_T(i) - Int((LocationAway_T(i) - iAwayStart_T(i)) * (iStep / iThroughStepFinal))
                End If

                ' In the first half the away carrier's ball target is 2 across and 8 down from
                ' him.
                If mWorking.Half = 1 Then
                    iBallLTemp = LocationAway_L(mWorking.PlayerWithBall) + 2
                    iBallTTemp = LocationAway_T(mWorking.PlayerWithBall) + 8
                Else
                    ' In the second half the away offset is 30 across, so a carrier on 720, 293
                    ' gives a ball target of 750, 301.
                    iBallLTemp = LocationAway_L(mWorking.PlayerWithBall) + 30
                    iBallTTemp = LocationAway_T(mWorking.PlayerWithBall) + 8
                End If
                ' The target is rebuilt from the carrier's location on every call, so a carrier
                ' who is also moving drags the ball's target with him. At the last step both
                ' fractions are 1, so the ball still lands on the final offset spot.
                If iBallLTemp > LocationBall_L Then
                    LocationBall_L = LocationBall_L + Int((iBallLTemp - LocationBall_L) * (iStep / iThroughStepFinal))
                Else
                    LocationBall_L = LocationBall_L - Int((LocationBall_L - iBallLTemp) * (iStep / iThroughStepFinal))
                End If
                If iBallTTemp > LocationBall_T Then
                    LocationBall_T = LocationBall_T + Int((iBallTTemp - LocationBall_T) * (iStep / iThroughStepFinal))
                Else
                    LocationBall_T = LocationBall_T - Int((LocationBall_T - iBallTTemp) * (iStep / iThroughStepFinal))
                End If

            End If

        ElseIf sMoveType = "Start122" Then

            ' Start122 follows the same layout rules as Start1211 with its own spots. Here every
            ' away player gets a spot inside each PlayerWithBall branch, and the home guard
            ' without the ball takes 631, 295.
            If mWorking.Half = 1 Then

                If mWorking.Possession = 0 Then

                    If mWorking.PlayerWithBall = 1 Then

                        ' Home 1 carrying at 774, 133 puts the ball at 804, 141 in the first half.
                        iHomeStart_L(1) = 774
                        iHomeStart_T(1) = 133

                        iHomeStart_L(2) = 631
                        iHomeStart_T(2) = 295

                        ' All five away players get targets in this branch. A PlayerWithBall
                        ' outside 1 and 2 therefore leaves every away player and home 1 and 2 at
                        ' 0, 0, while home 3 to 5 still move.
                        iAwayStart_L(1) = 753
                        iAwayStart_T(1) = 181

                        iAwayStart_L(2) = 734
                        iAwayStart_T(2) = 127

                        iAwayStart_L(3) = 692
                        iAwayStart_T(3) = 265

                        iAwayStart_L(4) = 571
                        iAwayStart_T(4) = 135

                        ' Away 5 at 402, 291 here is the spot away 4 takes when guard 2 carries.
                        ' On a switch to guard 2, away 4 takes over this spot and away 5 heads to
                        ' 601, 464.
                        iAwayStart_L(5) = 402
                        iAwayStart_T(5) = 291

                    ElseIf mWorking.PlayerWithBall = 2 Then

                        iHomeStart_L(1) = 631
                        iHomeStart_T(1) = 295

                        ' 789, 442 is guard 2's carrier spot, which Reverse122 also uses. With
                        ' guard 2 there, the ball sits at 819, 450 in the first half.
                        iHomeStart_L(2) = 789
                        iHomeStart_T(2) = 442

                        iAwayStart_L(1) = 768
                        iAwayStart_T(1) = 392

                        iAwayStart_L(2) = 714
                        iAwayStart_T(2) = 354

                        iAwayStart_L(3) = 750
                        iAwayStart_T(3) = 448

                        iAwayStart_L(4) = 402
                        iAwayStart_T(4) = 291

                        iAwayStart_L(5) = 601
                        iAwayStart_T(5) = 464

                    End If

                    ' Home 3 to 5 are shared across both carriers.
                    iHomeStart_L(3) = 835
                    iHomeStart_T(3) = 297

                    iHomeStart_L(4) = 546
                    iHomeStart_T(4) = 90

                    iHomeStart_L(5) = 555
                    iHomeStart_T(5) = 494

                Else

                    ' Other possession: all five home players get spots in each branch, and away 3
                    ' to 5 are shared. The away guard without the ball takes 336, 291.
                    If mWorking.PlayerWithBall = 1 Then

                        ' Away 1 carrying at 199, 450 holds the ball at 201, 458 in the first
                        ' half.
                        iAwayStart_L(1) = 199
                        iAwayStart_T(1) = 450

                        iAwayStart_L(2) = 336
                        iAwayStart_T(2) = 291

                        ' All five home targets are set in each carrier branch here, so home 5
                        ' also moves with the carrier. He goes from 592, 293 with guard 1 carrying
                        ' to 402, 113 with guard 2, while home 4 takes over 592, 293.
                        iHomeStart_L(1) = 222
                        iHomeStart_T(1) = 404

                        iHomeStart_L(2) = 238
                        iHomeStart_T(2) = 456

                        iHomeStart_L(3) = 269
                        iHomeStart_T(3) = 342

                        iHomeStart_L(4) = 408
                        iHomeStart_T(4) = 456

                        iHomeStart_L(5) = 592
                        iHomeStart_T(5) = 293

                    ElseIf mWorking.PlayerWithBall = 2 Then

                        iAwayStart_L(1) = 336
                        iAwayStart_T(1) = 291

                        iAwayStart_L(2) = 195
                        iAwayStart_T(2) = 141

                        iHomeStart_L(1) = 210
                        iHomeStart_T(1) = 187

                        iHomeStart_L(2) = 269
                        iHomeStart_T(2) = 237

                        iHomeStart_L(3) = 234
                        iHomeStart_T(3) = 133

                        iHomeStart_L(4) = 592
                        iHomeStart_T(4) = 293

                        iHomeStart_L(5) = 402
                        iHomeStart_T(5) = 113

                    End If

                    iAwayStart_L(3) = 147
                    iAwayStart_T(3) = 304

                    iAwayStart_L(4) = 446
                    iAwayStart_T(4) = 490

                    iAwayStart_L(5) = 446
                    iAwayStart_T(5) = 84

                End If

            ElseIf mWorking.Possession = 1 Then


                    ' Second half, Possession 1: the first-half Possession 0 spots of Start122,
                    ' with home and away swapped.
                    If mWorking.PlayerWithBall = 1 Then

                        ' The second half reuses the first-half Possession 0 numbers on the away
                        ' side. With the second-half away offset of 30, guard 1 at 774, 133 holds
                        ' the ball at 804, 141, the same place as in the first half.
                        iAwayStart_L(1) = 774
                        iAwayStart_T(1) = 133

                        iAwayStart_L(2) = 631
                        iAwayStart_T(2) = 295

                        iHomeStart_L(1) = 753
                        iHomeStart_T(1) = 181

                        iHomeStart_L(2) = 734
                        iHomeStart_T(2) = 127

                        iHomeStart_L(3) = 692
                        iHomeStart_T(3) = 265

                        iHomeStart_L(4) = 571
                        iHomeStart_T(4) = 135

                        iHomeStart_L(5) = 402
                        iHomeStart_T(5) = 291

                    ElseIf mWorking.PlayerWithBall = 2 Then

                        iAwayStart_L(1) = 631
                        iAwayStart_T(1) = 295

                        iAwayStart_L(2) = 789
                        iAwayStart_T(2) = 442

                        iHomeStart_L(1) = 768
                        iHomeStart_T(1) = 392

                        iHomeStart_L(2) = 714
                        iHomeStart_T(2) = 354

                        iHomeStart_L(3) = 750
                        iHomeStart_T(3) = 448

                        iHomeStart_L(4) = 402
                        iHomeStart_T(4) = 291

                        iHomeStart_L(5) = 601
                        iHomeStart_T(5) = 464

                    End If

                iAwayStart_L(3) = 835
                iAwayStart_T(3) = 297

                iAwayStart_L(4) = 546
                iAwayStart_T(4) = 90

                iAwayStart_L(5) = 555
                iAwayStart_T(5) = 494

            Else

                ' Second half, other possession: the first half's non-zero possession spots of
                ' Start122, swapped.
                If mWorking.PlayerWithBall = 1 Then

                    ' The home guards carry here in the second half, on the first-half away
                    ' carrier spots 199, 450 and 195, 141. Reverse122's second-half home branch
                    ' sends them back to these same spots.
                    iHomeStart_L(1) = 199
                    iHomeStart_T(1) = 450

                    iHomeStart_L(2) = 336
                    iHomeStart_T(2) = 291

                    iAwayStart_L(1) = 222
                    iAwayStart_T(1) = 404

                    iAwayStart_L(2) = 238
                    iAwayStart_T(2) = 456

                    iAwayStart_L(3) = 269
                    iAwayStart_T(3) = 342

                    iAwayStart_L(4) = 408
                    iAwayStart_T(4) = 456

                    iAwayStart_L(5) = 592
                    iAwayStart_T(5) = 293

                ElseIf mWorking.PlayerWithBall = 2 Then

                    iHomeStart_L(1) = 336
                    iHomeStart_T(1) = 291

                    iHomeStart_L(2) = 195
                    iHomeStart_T(2) = 141

                    iAwayStart_L(1) = 210
                    iAwayStart_T(1) = 187

                    iAwayStart_L(2) = 269
                    iAwayStart_T(2) = 237

                    iAwayStart_L(3) = 234
                    iAwayStart_T(3) = 133

                    iAwayStart_L(4) = 592
                    iAwayStart_T(4) = 293

                    iAwayStart_L(5) = 402
                    iAwayStart_T(5) = 113

                End If

                iHomeStart_L(3) = 147
                iHomeStart_T(3) = 304

                iHomeStart_L(4) = 446
                iHomeStart_T(4) = 490

                iHomeStart_L(5) = 446
                iHomeStart_T(5) = 84

            End If

            ' Same stepping and ball rules as Start1211; only the targets differ.
            If mWorking.Possession = 0 Then

                ' Unlike the Reverse moves, every player on both teams is stepped here, so the
                ' whole formation changes on each call.
                For i = 1 To 5

                    If iHomeStart_L(i) > LocationHome_L(i) Then
                        ' With GameSimSpeed 6 the count is 10. A home guard at 631 aiming for 774
                        ' moves Int(143 × 0.1) = 14 at step 1, to 645.
                        LocationHome_L(i) = LocationHome_L(i) + Int((iHomeStart_L(i) - LocationHome_L(i)) * (iStep / iThroughStepFinal))
                    Else
                        LocationHome_L(i) = LocationHome_L(i) - Int((LocationHome_L(i) - iHomeStart_L(i)) * (iStep / iThroughStepFinal))
                    End If

                    If iHomeStart_T(i) > LocationHome_T(i) Then
                        LocationHome_T(i) = LocationHome_T(i) + Int((iHomeStart_T(i) - LocationHome_T(i)) * (iStep / iThroughStepFinal))
                    Else
                        LocationHome_T(i) = LocationHome_T(i) - Int((LocationHome_T(i) - iHomeStart_T(i)) * (iStep / iThroughStepFinal))
                    End If

                    ' This is tested inside the home loop after the player's own move, so the ball
                    ' uses his location from this step. Since i runs over distinct values, the
                    ' carrier is matched at most once per call.
                    If mWorking.PlayerWithBall = i Then
                        If mWorking.Half = 1 Then
                            iBallLTemp = LocationHome_L(mWorking.PlayerWithBall) + 30
                            iBallTTemp = LocationHome_T(mWorking.PlayerWithBall) + 8
                        Else
                            iBallLTemp = LocationHome_L(mWorking.PlayerWithBall) + 2
                            iBallTTemp = LocationHome_T(mWorking.PlayerWithBall) + 8
                        End If
                        LocationBall_L = iBallLTemp
                        LocationBall_T = iBallTTemp
                    End If

                Next

                For i = 1 To 5

                    ' When Possession is 0, the away players in this loop are the team without the
                    ' ball. They get the rounded fractional step and no ball handling.
                    If iAwayStart_L(i) > LocationAway_L(i) Then
                        LocationAway_L(i) = LocationAway_L(i) + Int((iAwayStart_L(i) - LocationAway_L(i)) * (iStep / iThroughStepFinal))
                    Else
                        LocationAway_L(i) = LocationAway_L(i) - Int((LocationAway_L(i) - iAwayStart_L(i)) * (iStep / iThroughStepFinal))
                    End If

                    If iAwayStart_T(i) > LocationAway_T(i) Then
                        LocationAway_T(i) = LocationAway_T(i) + Int((iAwayStart_T(i) - LocationAway_T(i)) * (iStep / iThroughStepFinal))
                    Else
                        LocationAway_T(i) = LocationAway_T(i) - Int((LocationAway_T(i) - iAwayStart_T(i)) * (iStep / iThroughStepFinal))
                    End If

                Next

            Else

                For i = 1 To 5

                    If iAwayStart_L(i) > LocationAway_L(i) Then
                        LocationAway_L(i) = LocationAway_L(i) + Int((iAwayStart_L(i) - LocationAway_L(i)) * (iStep / iThroughStepFinal))
                    Else
                        LocationAway_L(i) = LocationAway_L(i) - Int((LocationAway_L(i) - iAwayStart_L(i)) * (iStep / iThroughStepFinal))
                    End If

                    If iAwayStart_T(i) > LocationAway_T(i) Then
                        LocationAway_T(i) = LocationAway_T(i) + Int((iAwayStart_T(i) - LocationAway_T(i)) * (iStep / iThroughStepFinal))
                    Else
                        LocationAway_T(i) = LocationAway_T(i) - Int((LocationAway_T(i) - iAwayStart_T(i)) * (iStep / iThroughStepFinal))
                    End If

                    ' A second-half away carrier on 789, 442 puts the ball at 819, 450 under the
                    ' offset of 30.
                    If mWorking.PlayerWithBall = i Then
                        If mWorking.Half = 1 Then
                            iBallLTemp = LocationAway_L(mWorking.PlayerWithBall) + 2
                            iBallTTemp = LocationAway_T(mWorking.PlayerWithBall) + 8
                        Else
                            iBallLTemp = LocationAway_L(mWorking.PlayerWithBall) + 30
                            iBallTTemp = LocationAway_T(mWorking.PlayerWithBall) + 8
                        End If
                        LocationBall_L = iBallLTemp
                        LocationBall_T = iBallTTemp
                    End If

                Next

                For i = 1 To 5

                    If iHomeStart_L(i) > LocationHome_L(i) Then
                        LocationHome_L(i) = LocationHome_L(i) + Int((iHomeStart_L(i) - LocationHome_L(i)) * (iStep / iThroughStepFinal))
                    Else
                        LocationHome_L(i) = LocationHome_L(i) - Int((LocationHome_L(i) - iHomeStart_L(i)) * (iStep / iThroughStepFinal))
                    End If

                    If iHomeStart_T(i) > LocationHome_T(i) Then
                        LocationHome_T(i) = LocationHome_T(i) + Int((iHomeStart_T(i) - LocationHome_T(i)) * (iStep / iThroughStepFinal))
                    Else
                        LocationHome_T(i) = LocationHome_T(i) - Int((LocationHome_T(i) - iHomeStart_T(i)) * (iStep / iThroughStepFinal))
                    End If

                Next

            End If

            '*** shows return pass
        ElseIf sMoveType = "Reverse122" Then

            If mWorking.Half = 1 Then

                If mWorking.Possession = 0 Then

                    ' Reverse122 returns player 1 to 774, 133 or player 2 to 789, 442, which are
                    ' their Start122 carrier spots.
                    If mWorking.PotentialAssistBy = 2 Then

                        iHomeStart_L(1) = 774
                        iHomeStart_T(1) = 133
                        ' i = 1 is set only when PotentialAssistBy is 2. The stepping below then
                        ' reads iHomeStart_L(1) and iHomeStart_T(1), the single slot written.
                        i = 1
                    ElseIf mWorking.PotentialAssistBy = 1 Then

                        iHomeStart_L(2) = 789
                        iHomeStart_T(2) = 442
                        i = 2

                    End If

                Else

                    ' Other possession: 199, 450 and 195, 141 are the Start122 carrier spots for
                    ' away players 1 and 2.
                    If mWorking.PotentialAssistBy = 2 Then

                        ' Away 1 returns to 199, 450, his Start122 carrier spot. If he were still
                        ' at 336, 291, step 10 of 20 alone would take him to 336 - Int(137 × 0.5)
                        ' = 268 and 291 + Int(159 × 0.5) = 370.
                        iAwayStart_L(1) = 199
                        iAwayStart_T(1) = 450

                        i = 1
                    ElseIf mWorking.PotentialAssistBy = 1 Then

                        iAwayStart_L(2) = 195
                        iAwayStart_T(2) = 141
                        i = 2

                    End If

                End If

            ElseIf mWorking.Possession = 1 Then


                ' Second half, Possession 1: the first-half Possession 0 spots, applied to the
                ' away team.
                If mWorking.PotentialAssistBy = 2 Then

                    ' In second-half Possession 1 the away arrays are written, and the stepping
                    ' below reaches them through its Else branch.
                    iAwayStart_L(1) = 774
                    iAwayStart_T(1) = 133
                    i = 1
                ElseIf mWorking.PotentialAssistBy = 1 Then

                    iAwayStart_L(2) = 789
                    iAwayStart_T(2) = 442
                    i = 2
                End If

            Else

                ' Second half, other possession: the first-half spots for the other possession,
                ' applied to the home team.
                If mWorking.PotentialAssistBy = 2 Then

                    iHomeStart_L(1) = 199
                    iHomeStart_T(1) = 450
                    i = 1
                ElseIf mWorking.PotentialAssistBy = 1 Then

                    iHomeStart_L(2) = 195
                    iHomeStart_T(2) = 141
                    i = 2
                End If


            End If

            ' Same single-player move and stepped ball as Reverse1211.
            If mWorking.Possession = 0 Then

                ' Only index i is stepped. Because iStep is clamped, the guard reaches 774, 133 or
                ' 789, 442 (or the away-team equivalents) at the final step.
                If iHomeStart_L(i) > LocationHome_L(i) Then
                    LocationHome_L(i) = LocationHome_L(i) + Int((iHomeStart_L(i) - LocationHome_L(i)) * (iStep / iThroughStepFinal))
                Else
                    LocationHome_L(i) = LocationHome_L(i) - Int((LocationHome_L(i) - iHomeStart_L(i)) * (iStep / iThroughStepFinal))
                End If

                If iHomeStart_T(i) > LocationHome_T(i) Then
                    LocationHome_T(i) = LocationHome_T(i) + Int((iHomeStart_T(i) - LocationHome_T(i)) * (iStep / iThroughStepFinal))
                Else
                    LocationHome_T(i) = LocationHome_T(i) - Int((LocationHome_T(i) - iHomeStart_T(i)) * (iStep / iThroughStepFinal))
                End If

                If mWorking.Half = 1 Then
                    iBallLTemp = LocationHome_L(mWorking.PlayerWithBall) + 30
                    iBallTTemp = LocationHome_T(mWorking.PlayerWithBall) + 8
                Else
                    iBallLTemp = LocationHome_L(mWorking.PlayerWithBall) + 2
                    iBallTTemp = LocationHome_T(mWorking.PlayerWithBall) + 8
                End If
                ' The ball closes a fraction of its own remaining gap, so a short pass and a long
                ' pass both finish at the last step. The long one simply moves more pixels per
                ' call.
                If iBallLTemp > LocationBall_L Then
                    LocationBall_L = LocationBall_L + Int((iBallLTemp - LocationBall_L) * (iStep / iThroughStepFinal))
                Else
                    LocationBall_L = LocationBall_L - Int((LocationBall_L - iBallLTemp) * (iStep / iThroughStepFinal))
                End If
                If iBallTTemp > LocationBall_T Then
                    LocationBall_T = LocationBall_T + Int((iBallTTemp - LocationBall_T) * (iStep / iThroughStepFinal))
                Else
                    LocationBall_T = LocationBall_T - Int((LocationBall_T - iBallTTemp) * (iStep / iThroughStepFinal))
                End If


            Else

                If iAwayStart_L(i) > LocationAway_L(i) Then
                    LocationAway_L(i) = LocationAway_L(i) + Int((iAwayStart_L(i) - LocationAway_L(i)) * (iStep / iThroughStepFinal))
                Else
                    LocationAway_L(i) = LocationAway_L(i) - Int((LocationAway_L(i) - iAwayStart_L(i)) * (iStep / iThroughStepFinal))
                End If

                If iAwayStart_T(i) > LocationAway_T(i) Then
                    LocationAway_T(i) = LocationAway_T(i) + Int((iAwayStart_T(i) - LocationAway_T(i)) * (iStep / iThroughStepFinal))
                Else
                    LocationAway_T(i) = LocationAway_T(i) - Int((LocationAway_T(i) - iAwayStart_T(i)) * (iStep / iThroughStepFinal))
                End If

                If mWorking.Half = 1 Then
                    iBallLTemp = LocationAway_L(mWorking.PlayerWithBall) + 2
                    iBallTTemp = LocationAway_T(mWorking.PlayerWithBall) + 8
                Else
                    iBallLTemp = LocationAway_L(mWorking.PlayerWithBall) + 30
                    iBallTTemp = LocationAway_T(mWorking.PlayerWithBall) + 8
                End If
                If iBallLTemp > LocationBall_L Then
                    LocationBall_L = LocationBall_L + Int((iBallLTemp - LocationBall_L) * (iStep / iThroughStepFinal))
                Else
                    LocationBall_L = LocationBall_L - Int((LocationBall_L - iBallLTemp) * (iStep / iThroughStepFinal))
                End If
                If iBallTTemp > LocationBall_T Then
                    LocationBall_T = LocationBall_T + Int((iBallTTemp - LocationBall_T) * (iStep / iThroughStepFinal))
                Else
                    LocationBall_T = LocationBall_T - Int((LocationBall_T - iBallTTemp) * (iStep / iThroughStepFinal))
                End If

            End If

        ElseIf sMoveType = "Start221" Then

            ' Start221: in the first half with Possession 0, the home guard without the ball takes
            ' 513, 293. All five away players get spots in each branch, and home 3 to 5 are
            ' shared.
            If mWorking.Half = 1 Then

                If mWorking.Possession = 0 Then

                    If mWorking.PlayerWithBall = 1 Then

                        ' The Start221 carrier spots for the home guards share the across value
                        ' 628, with tops 76 and 517. Reverse221 returns the guards to this same
                        ' pair.
                        iHomeStart_L(1) = 628
                        iHomeStart_T(1) = 76

                        iHomeStart_L(2) = 513
                        iHomeStart_T(2) = 293

                        ' All five away targets are set in each branch. Away 5 gets 195, 285 in
                        ' both, so he does not move on a carrier switch even though he is assigned
                        ' inside the branch.
                        iAwayStart_L(1) = 601
                        iAwayStart_T(1) = 125

                        iAwayStart_L(2) = 555
                        iAwayStart_T(2) = 241

                        iAwayStart_L(3) = 585
                        iAwayStart_T(3) = 66

                        iAwayStart_L(4) = 351
                        iAwayStart_T(4) = 239

                        iAwayStart_L(5) = 195
                        iAwayStart_T(5) = 285

                    ElseIf mWorking.PlayerWithBall = 2 Then

                        ' Home 1 takes the spot 513, 293 that home 2 held. From 628, 76 that is
                        ' 115 less across and 217 more in top.
                        iHomeStart_L(1) = 513
                        iHomeStart_T(1) = 293

                        iHomeStart_L(2) = 628
                        iHomeStart_T(2) = 517

                        ' On a switch to guard 2, away 3 moves from 585, 66 to 342, 342, a shift
                        ' of 243 across and 276 in top.
                        iAwayStart_L(1) = 551
                        iAwayStart_T(1) = 360

                        iAwayStart_L(2) = 615
                        iAwayStart_T(2) = 462

                        iAwayStart_L(3) = 342
                        iAwayStart_T(3) = 342

                        iAwayStart_L(4) = 585
                        iAwayStart_T(4) = 519

                        iAwayStart_L(5) = 195
                        iAwayStart_T(5) = 285

                    End If

                    iHomeStart_L(3) = 729
                    iHomeStart_T(3) = 287

                    iHomeStart_L(4) = 326
                    iHomeStart_T(4) = 103

                    iHomeStart_L(5) = 296
                    iHomeStart_T(5) = 454

                Else

                    ' Other possession: the away guard without the ball takes 470, 304. All five
                    ' home players get spots in each branch, and away 3 to 5 are shared.
                    If mWorking.PlayerWithBall = 1 Then

                        ' The away carrier spots 344, 505 and 344, 94 share the across value 344,
                        ' much as the home pair shares 628.
                        iAwayStart_L(1) = 344
                        iAwayStart_T(1) = 505

                        iAwayStart_L(2) = 470
                        iAwayStart_T(2) = 304

                        ' Home 5 gets 786, 285 in both branches of this possession, even though it
                        ' is assigned inside each branch.
                        iHomeStart_L(1) = 371
                        iHomeStart_T(1) = 460

                        iHomeStart_L(2) = 430
                        iHomeStart_T(2) = 368

                        iHomeStart_L(3) = 382
                        iHomeStart_T(3) = 521

                        iHomeStart_L(4) = 655
                        iHomeStart_T(4) = 384

                        iHomeStart_L(5) = 786
                        iHomeStart_T(5) = 285

                    ElseIf mWorking.PlayerWithBall = 2 Then

                        iAwayStart_L(1) = 470
                        iAwayStart_T(1) = 304

                        iAwayStart_L(2) = 344
                        iAwayStart_T(2) = 94

                        iHomeStart_L(1) = 426
                        iHomeStart_T(1) = 233

                        iHomeStart_L(2) = 359
                        iHomeStart_T(2) = 145

                        iHomeStart_L(3) = 619
                        iHomeStart_T(3) = 219

                        iHomeStart_L(4) = 382
                        iHomeStart_T(4) = 88

                        iHomeStart_L(5) = 786
                        iHomeStart_T(5) = 285

                    End If

                    iAwayStart_L(3) = 271
                    iAwayStart_T(3) = 277

                    iAwayStart_L(4) = 738
                    iAwayStart_T(4) = 496

                    iAwayStart_L(5) = 705
                    iAwayStart_T(5) = 109

                End If

            ElseIf mWorking.Possession = 1 Then


                    ' Second half, Possession 1: the first-half Possession 0 spots of Start221,
                    ' with home and away swapped.
                    If mWorking.PlayerWithBall = 1 Then

                        ' The second-half away guards use 628, 76 and 628, 517, and the
                        ' second-half away offset of 30 puts guard 1's ball at 658, 84.
                        iAwayStart_L(1) = 628
                        iAwayStart_T(1) = 76

                        iAwayStart_L(2) = 513
                        iAwayStart_T(2) = 293

                        iHomeStart_L(1) = 601
                        iHomeStart_T(1) = 125

                        iHomeStart_L(2) = 555
                        iHomeStart_T(2) = 241

                        iHomeStart_L(3) = 585
                        iHomeStart_T(3) = 66

                        iHomeStart_L(4) = 351
                        iHomeStart_T(4) = 239

                        iHomeStart_L(5) = 195
                        iHomeStart_T(5) = 285

                    ElseIf mWorking.PlayerWithBall = 2 Then

                        iAwayStart_L(1) = 513
                        iAwayStart_T(1) = 293

                        iAwayStart_L(2) = 628
                        iAwayStart_T(2) = 517

                        iHomeStart_L(1) = 551
                        iHomeStart_T(1) = 360

                        iHomeStart_L(2) = 615
                        iHomeStart_T(2) = 462

                        iHomeStart_L(3) = 342
                        iHomeStart_T(3) = 342

                        iHomeStart_L(4) = 585
                        iHomeStart_T(4) = 519

                        iHomeStart_L(5) = 195
                        iHomeStart_T(5) = 285

                    End If

                iAwayStart_L(3) = 729
                iAwayStart_T(3) = 287

                iAwayStart_L(4) = 326
                iAwayStart_T(4) = 103

                iAwayStart_L(5) = 296
                iAwayStart_T(5) = 454

            Else

                ' Second half, other possession: the first half's non-zero possession spots of
                ' Start221, swapped.
                If mWorking.PlayerWithBall = 1 Then

                    ' The second-half home carrier spots 344, 505 and 344, 94 take the offset of
                    ' 2, so guard 2 holding the ball puts it at 346, 102.
                    iHomeStart_L(1) = 344
                    iHomeStart_T(1) = 505

                    iHomeStart_L(2) = 470
                    iHomeStart_T(2) = 304

                    iAwayStart_L(1) = 371
                    iAwayStart_T(1) = 460

                    iAwayStart_L(2) = 430
                    iAwayStart_T(2) = 368

                    iAwayStart_L(3) = 382
                    iAwayStart_T(3) = 521

                    iAwayStart_L(4) = 655
                    iAwayStart_T(4) = 384

                    iAwayStart_L(5) = 786
                    iAwayStart_T(5) = 285

                ElseIf mWorking.PlayerWithBall = 2 Then

                    iHomeStart_L(1) = 470
                    iHomeStart_T(1) = 304

                    iHomeStart_L(2) = 344
                    iHomeStart_T(2) = 94

                    iAwayStart_L(1) = 426
                    iAwayStart_T(1) = 233

                    iAwayStart_L(2) = 359
                    iAwayStart_T(2) = 145

                    iAwayStart_L(3) = 619
                    iAwayStart_T(3) = 219

                    iAwayStart_L(4) = 382
                    iAwayStart_T(4) = 88

                    iAwayStart_L(5) = 786
                    iAwayStart_T(5) = 285

                End If

                iHomeStart_L(3) = 271
                iHomeStart_T(3) = 277

                iHomeStart_L(4) = 738
                iHomeStart_T(4) = 496

                iHomeStart_L(5) = 705
                iHomeStart_T(5) = 109

            End If

            ' Same stepping and ball rules as the other Start moves.
            If mWorking.Possession = 0 Then

                For i = 1 To 5

                    If iHomeStart_L(i) > LocationHome_L(i) Then
                        ' An example at speed 9 (4 steps): a home guard at 513 aiming for 628
                        ' moves Int(115 × 0.25) = 28 at step 1, to 541. He then moves Int(87 ×
                        ' 0.5) = 43 to 584, Int(44 × 0.75) = 33 to 617, and 11 to 628.
                        LocationHome_L(i) = LocationHome_L(i) + Int((iHomeStart_L(i) - LocationHome_L(i)) * (iStep / iThroughStepFinal))
                    Else
                        LocationHome_L(i) = LocationHome_L(i) - Int((LocationHome_L(i) - iHomeStart_L(i)) * (iStep / iThroughStepFinal))
                    End If

                    If iHomeStart_T(i) > LocationHome_T(i) Then
                        LocationHome_T(i) = LocationHome_T(i) + Int((iHomeStart_T(i) - LocationHome_T(i)) * (iStep / iThroughStepFinal))
                    Else
                        LocationHome_T(i) = LocationHome_T(i) - Int((LocationHome_T(i) - iHomeStart_T(i)) * (iStep / iThroughStepFinal))
                    End If

                    If mWorking.PlayerWithBall = i Then
                        If mWorking.Half = 1 Then
                            iBallLTemp = LocationHome_L(mWorking.PlayerWithBall) + 30
                            iBallTTemp = LocationHome_T(mWorking.PlayerWithBall) + 8
                        Else
                            iBallLTemp = LocationHome_L(mWorking.PlayerWithBall) + 2
                            iBallTTemp = LocationHome_T(mWorking.PlayerWithBall) + 8
                        End If
                        LocationBall_L = iBallLTemp
                        LocationBall_T = iBallTTemp
                    End If

                Next

                For i = 1 To 5

                    ' Small gaps may not move at early steps. A gap of 3 at step 1 of 20 gives
                    ' Int(3 × 0.05) = 0, and the player waits until step 7, where Int(3 × 0.35) =
                    ' 1.
                    If iAwayStart_L(i) > LocationAway_L(i) Then
                        LocationAway_L(i) = LocationAway_L(i) + Int((iAwayStart_L(i) - LocationAway_L(i)) * (iStep / iThroughStepFinal))
                    Else
                        LocationAway_L(i) = LocationAway_L(i) - Int((LocationAway_L(i) - iAwayStart_L(i)) * (iStep / iThroughStepFinal))
                    End If

                    If iAwayStart_T(i) > LocationAway_T(i) Then
                        LocationAway_T(i) = LocationAway_T(i) + Int((iAwayStart_T(i) - LocationAway_T(i)) * (iStep / iThroughStepFinal))
                    Else
                        LocationAway_T(i) = LocationAway_T(i) - Int((LocationAway_T(i) - iAwayStart_T(i)) * (iStep / iThroughStepFinal))
                    End If

                Next

            Else

                For i = 1 To 5

                    If iAwayStart_L(i) > LocationAway_L(i) Then
                        LocationAway_L(i) = LocationAway_L(i) + Int((iAwayStart_L(i) - LocationAway_L(i)) * (iStep / iThroughStepFinal))
                    Else
                        LocationAway_L(i) = LocationAway_L(i) - Int((LocationAway_L(i) - iAwayStart_L(i)) * (iStep / iThroughStepFinal))
                    End If

                    If iAwayStart_T(i) > LocationAway_T(i) Then
                        LocationAway_T(i) = LocationAway_T(i) + Int((iAwayStart_T(i) - LocationAway_T(i)) * (iStep / iThroughStepFinal))
                    Else
                        LocationAway_T(i) = LocationAway_T(i) - Int((LocationAway_T(i) - iAwayStart_T(i)) * (iStep / iThroughStepFinal))
                    End If

                    If mWorking.PlayerWithBall = i Then
                        If mWorking.Half = 1 Then
                            iBallLTemp = LocationAway_L(mWorking.PlayerWithBall) + 2
                            iBallTTemp = LocationAway_T(mWorking.PlayerWithBall) + 8
                        Else
                            iBallLTemp = LocationAway_L(mWorking.PlayerWithBall) + 30
                            iBallTTemp = LocationAway_T(mWorking.PlayerWithBall) + 8
                        End If
                        LocationBall_L = iBallLTemp
                        LocationBall_T = iBallTTemp
                    End If

                Next

                For i = 1 To 5

                    If iHomeStart_L(i) > LocationHome_L(i) Then
                        LocationHome_L(i) = LocationHome_L(i) + Int((iHomeStart_L(i) - LocationHome_L(i)) * (iStep / iThroughStepFinal))
                    Else
                        LocationHome_L(i) = LocationHome_L(i) - Int((LocationHome_L(i) - iHomeStart_L(i)) * (iStep / iThroughStepFinal))
                    End If

                    If iHomeStart_T(i) > LocationHome_T(i) Then
                        LocationHome_T(i) = LocationHome_T(i) + Int((iHomeStart_T(i) - LocationHome_T(i)) * (iStep / iThroughStepFinal))
                    Else
                        LocationHome_T(i) = LocationHome_T(i) - Int((LocationHome_T(i) - iHomeStart_T(i)) * (iStep / iThroughStepFinal))
                    End If

                Next

            End If

            '*** shows return pass
        ElseIf sMoveType = "Reverse221" Then

            ' As in the other Reverse moves, PotentialAssistBy 2 moves player 1 and
            ' PotentialAssistBy 1 moves player 2.
            If mWorking.Half = 1 Then

                If mWorking.Possession = 0 Then

                    ' Reverse221 returns guard 1 to 628, 76, his Start221 carrier spot, when
                    ' PotentialAssistBy is 2.
                    If mWorking.PotentialAssistBy = 2 Then
                        iHomeStart_L(1) = 628
                        iHomeStart_T(1) = 76
                        i = 1

                    ElseIf mWorking.PotentialAssistBy = 1 Then
                        ' 628, 517 is guard 2's Start221 carrier spot.
                        iHomeStart_L(2) = 628
                        iHomeStart_T(2) = 517
                        i = 2

                    End If

                Else


                    If mWorking.PotentialAssistBy = 2 Then
                        ' Away guard 1 returns to 344, 505 and, in the next case, guard 2 to 344,
                        ' 94. These are the Start221 away carrier spots for this possession.
                        iAwayStart_L(1) = 344
                        iAwayStart_T(1) = 505

                        i = 1
                    ElseIf mWorking.PotentialAssistBy = 1 Then
                        iAwayStart_L(2) = 344
                        iAwayStart_T(2) = 94
                        i = 2
                    End If

                End If

            ElseIf mWorking.Possession = 1 Then

                If mWorking.PotentialAssistBy = 2 Then

                    iAwayStart_L(1) = 628
                    iAwayStart_T(1) = 76
                    i = 1
                ElseIf mWorking.PotentialAssistBy = 1 Then
                    iAwayStart_L(2) = 628
                    iAwayStart_T(2) = 517
                    i = 2
                End If

            Else

                If mWorking.PotentialAssistBy = 2 Then

                    iHomeStart_L(1) = 344
                    iHomeStart_T(1) = 505
                    i = 1
                ElseIf mWorking.PotentialAssistBy = 1 Then

                    iHomeStart_L(2) = 344
                    iHomeStart_T(2) = 94
                    i = 2

                End If

            End If

            ' Same single-player move and stepped ball as the other Reverse moves.
            If mWorking.Possession = 0 Then

                If iHomeStart_L(i) > LocationHome_L(i) Then
                    LocationHome_L(i) = LocationHome_L(i) + Int((iHomeStart_L(i) - LocationHome_L(i)) * (iStep / iThroughStepFinal))
                Else
                    LocationHome_L(i) = LocationHome_L(i) - Int((LocationHome_L(i) - iHomeStart_L(i)) * (iStep / iThroughStepFinal))
                End If

                If iHomeStart_T(i) > LocationHome_T(i) Then
                    LocationHome_T(i) = LocationHome_T(i) + Int((iHomeStart_T(i) - LocationHome_T(i)) * (iStep / iThroughStepFinal))
                Else
                    LocationHome_T(i) = LocationHome_T(i) - Int((LocationHome_T(i) - iHomeStart_T(i)) * (iStep / iThroughStepFinal))
                End If

                ' PlayerWithBall may differ from i. When the carrier is the guard who is not
                ' moved, he stays still during a Reverse call, so the ball's target is fixed for
                ' the whole move and the ball travels to him like a pass.
                If mWorking.Half = 1 Then
                    iBallLTemp = LocationHome_L(mWorking.PlayerWithBall) + 30
                    iBallTTemp = LocationHome_T(mWorking.PlayerWithBall) + 8
                Else
                    iBallLTemp = LocationHome_L(mWorking.PlayerWithBall) + 2
                    iBallTTemp = LocationHome_T(mWorking.PlayerWithBall) + 8
                End If
                If iBallLTemp > LocationBall_L Then
                    LocationBall_L = LocationBall_L + Int((iBallLTemp - LocationBall_L) * (iStep / iThroughStepFinal))
                Else
                    LocationBall_L = LocationBall_L - Int((LocationBall_L - iBallLTemp) * (iStep / iThroughStepFinal))
                End If
                If iBallTTemp > LocationBall_T Then
                    LocationBall_T = LocationBall_T + Int((iBallTTemp - LocationBall_T) * (iStep / iThroughStepFinal))
                Else
                    LocationBall_T = LocationBall_T - Int((LocationBall_T - iBallTTemp) * (iStep / iThroughStepFinal))
                End If

            Else

                If iAwayStart_L(i) > LocationAway_L(i) Then
                    LocationAway_L(i) = LocationAway_L(i) + Int((iAwayStart_L(i) - LocationAway_L(i)) * (iStep / iThroughStepFinal))
                Else
                    LocationAway_L(i) = LocationAway_L(i) - Int((LocationAway_L(i) - iAwayStart_L(i)) * (iStep / iThroughStepFinal))
                End If

                If iAwayStart_T(i) > LocationAway_T(i) Then
                    LocationAway_T(i) = LocationAway_T(i) + Int((iAwayStart_T(i) - LocationAway_T(i)) * (iStep / iThroughStepFinal))
                Else
                    LocationAway_T(i) = LocationAway_T(i) - Int((LocationAway_T(i) - iAwayStart_T(i)) * (iStep / iThroughStepFinal))
                End If

                If mWorking.Half = 1 Then
                    iBallLTemp = LocationAway_L(mWorking.PlayerWithBall) + 2
                    iBallTTemp = LocationAway_T(mWorking.PlayerWithBall) + 8
                Else
                    iBallLTemp = LocationAway_L(mWorking.PlayerWithBall) + 30
                    iBallTTemp = LocationAway_T(mWorking.PlayerWithBall) + 8
                End If
                If iBallLTemp > LocationBall_L Then
                    LocationBall_L = LocationBall_L + Int((iBallLTemp - LocationBall_L) * (iStep / iThroughStepFinal))
                Else
                    LocationBall_L = LocationBall_L - Int((LocationBall_L - iBallLTemp) * (iStep / iThroughStepFinal))
                End If
                If iBallTTemp > LocationBall_T Then
                    LocationBall_T = LocationBall_T + Int((iBallTTemp - LocationBall_T) * (iStep / iThroughStepFinal))
                Else
                    LocationBall_T = LocationBall_T - Int((LocationBall_T - iBallTTemp) * (iStep / iThroughStepFinal))
                End If

            End If

        ElseIf sMoveType = "StartHCTrap" Then

            ' StartHCTrap sets all ten players inside each PlayerWithBall branch and has no shared
            ' spots. Any PlayerWithBall other than 1 or 2 therefore leaves every target at 0, 0.
            If mWorking.Half = 1 Then

                If mWorking.Possession = 0 Then

                    If mWorking.PlayerWithBall = 1 Then

                        ' The home guard without the ball takes 454, 297 in both branches.
                        iHomeStart_L(1) = 411
                        iHomeStart_T(1) = 100

                        iHomeStart_L(2) = 454
                        iHomeStart_T(2) = 297

                        ' Here home 3 to 5 are set inside the branch rather than shared. Home 3
                        ' goes from 82, 90 to 85, 223 when guard 2 takes the ball, a shift of 3
                        ' across and 133 in top.
                        iHomeStart_L(3) = 82
                        iHomeStart_T(3) = 90

                        iHomeStart_L(4) = 289
                        iHomeStart_T(4) = 229

                        iHomeStart_L(5) = 89
                        iHomeStart_T(5) = 384

                        ' Away 1 and 2 also trade spots: away 2's 376, 289 here becomes away 1's
                        ' target when guard 2 carries.
                        iAwayStart_L(1) = 390
                        iAwayStart_T(1) = 149

                        iAwayStart_L(2) = 376
                        iAwayStart_T(2) = 289

                        iAwayStart_L(3) = 226
                        iAwayStart_T(3) = 281

                        iAwayStart_L(4) = 371
                        iAwayStart_T(4) = 96

                        iAwayStart_L(5) = 150
                        iAwayStart_T(5) = 163

                    ElseIf mWorking.PlayerWithBall = 2 Then

                        iHomeStart_L(1) = 454
                        iHomeStart_T(1) = 297

                        iHomeStart_L(2) = 424
                        iHomeStart_T(2) = 482

                        iHomeStart_L(3) = 85
                        iHomeStart_T(3) = 223

                        iHomeStart_L(4) = 289
                        iHomeStart_T(4) = 366

                        iHomeStart_L(5) = 86
                        iHomeStart_T(5) = 496

                        iAwayStart_L(1) = 376
                        iAwayStart_T(1) = 289

                        iAwayStart_L(2) = 403
                        iAwayStart_T(2) = 432

                        iAwayStart_L(3) = 387
                        iAwayStart_T(3) = 480

                        iAwayStart_L(4) = 226
                        iAwayStart_T(4) = 320

                        iAwayStart_L(5) = 185
                        iAwayStart_T(5) = 434

                    End If

                Else

                    ' Other possession: the away guard without the ball takes 540, 297.
                    If mWorking.PlayerWithBall = 1 Then

                        ' The away carrier spots in this possession are 582, 482 and 574, 98. The
                        ' first-half away offset puts guard 1's ball at 584, 490.
                        iAwayStart_L(1) = 582
                        iAwayStart_T(1) = 482

                        iAwayStart_L(2) = 540
                        iAwayStart_T(2) = 297

                        iAwayStart_L(3) = 911
                        iAwayStart_T(3) = 490

                        iAwayStart_L(4) = 705
                        iAwayStart_T(4) = 332

                        iAwayStart_L(5) = 908
                        iAwayStart_T(5) = 211

                        ' On a switch to guard 2, home 4 takes over home 3's spot here, 760, 293.
                        iHomeStart_L(1) = 591
                        iHomeStart_T(1) = 426

                        iHomeStart_L(2) = 612
                        iHomeStart_T(2) = 289

                        iHomeStart_L(3) = 760
                        iHomeStart_T(3) = 293

                        iHomeStart_L(4) = 623
                        iHomeStart_T(4) = 466

                        iHomeStart_L(5) = 780
                        iHomeStart_T(5) = 442

                    ElseIf mWorking.PlayerWithBall = 2 Then

                        ' Away 5 keeps the across value 908 in both branches and moves only in
                        ' top, from 211 to 90. Away 4 keeps 705 and moves from 332 to 237.
                        iAwayStart_L(1) = 540
                        iAwayStart_T(1) = 297

                        iAwayStart_L(2) = 574
                        iAwayStart_T(2) = 98

                        iAwayStart_L(3) = 908
                        iAwayStart_T(3) = 392

                        iAwayStart_L(4) = 705
                        iAwayStart_T(4) = 237

                        iAwayStart_L(5) = 908
                        iAwayStart_T(5) = 90

                        iHomeStart_L(1) = 612
                        iHomeStart_T(1) = 289

                        iHomeStart_L(2) = 592
                        iHomeStart_T(2) = 149

                        iHomeStart_L(3) = 622
                        iHomeStart_T(3) = 105

                        iHomeStart_L(4) = 760
                        iHomeStart_T(4) = 293

                        iHomeStart_L(5) = 804
                        iHomeStart_T(5) = 163

                    End If

                End If

            ElseIf mWorking.Possession = 1 Then


                    ' Second half, Possession 1: the first-half Possession 0 trap spots, with home
                    ' and away swapped.
                    If mWorking.PlayerWithBall = 1 Then

                        ' The second half reuses the first-half Possession 0 trap numbers on the
                        ' away side. Away guard 1 carrying at 411, 100 holds the ball at 441, 108
                        ' with the second-half offset of 30.
                        iAwayStart_L(1) = 411
                        iAwayStart_T(1) = 100

                        iAwayStart_L(2) = 454
                        iAwayStart_T(2) = 297

                        iAwayStart_L(3) = 82
                        iAwayStart_T(3) = 90

                        iAwayStart_L(4) = 289
                        iAwayStart_T(4) = 229

                        iAwayStart_L(5) = 89
                        iAwayStart_T(5) = 384

                        iHomeStart_L(1) = 390
                        iHomeStart_T(1) = 149

                        iHomeStart_L(2) = 376
                        iHomeStart_T(2) = 289

                        iHomeStart_L(3) = 226
                        iHomeStart_T(3) = 281

                        iHomeStart_L(4) = 371
                        iHomeStart_T(4) = 96

                        iHomeStart_L(5) = 150
                        iHomeStart_T(5) = 163

                    ElseIf mWorking.PlayerWithBall = 2 Then

                        iAwayStart_L(1) = 454
                        iAwayStart_T(1) = 297

                        iAwayStart_L(2) = 424
                        iAwayStart_T(2) = 482

                        iAwayStart_L(3) = 85
                        iAwayStart_T(3) = 223

                        iAwayStart_L(4) = 289
                        iAwayStart_T(4) = 366

                        iAwayStart_L(5) = 86
                        iAwayStart_T(5) = 496

                        iHomeStart_L(1) = 376
                        iHomeStart_T(1) = 289

                        iHomeStart_L(2) = 403
                        iHomeStart_T(2) = 432

                        iHomeStart_L(3) = 387
                        iHomeStart_T(3) = 480

                        iHomeStart_L(4) = 226
                        iHomeStart_T(4) = 320

                        iHomeStart_L(5) = 185
                        iHomeStart_T(5) = 434

                    End If

            Else

                ' Second half, other possession: the first half's non-zero possession trap spots,
                ' swapped.
                If mWorking.PlayerWithBall = 1 Then
                    ' These are the home carrier spots 582, 482 and 574, 98, with the second-half
                    ' home offset of 2, so guard 2 holding the ball puts it at 576, 106.
                    iHomeStart_L(1) = 582
                    iHomeStart_T(1) = 482

                    iHomeStart_L(2) = 540
                    iHomeStart_T(2) = 297

                    iHomeStart_L(3) = 911
                    iHomeStart_T(3) = 490

                    iHomeStart_L(4) = 705
                    iHomeStart_T(4) = 332

                    iHomeStart_L(5) = 908
                    iHomeStart_T(5) = 211

                    iAwayStart_L(1) = 591
                    iAwayStart_T(1) = 426

                    iAwayStart_L(2) = 612
                    iAwayStart_T(2) = 289

                    iAwayStart_L(3) = 760
                    iAwayStart_T(3) = 293

                    iAwayStart_L(4) = 623
                    iAwayStart_T(4) = 466

                    iAwayStart_L(5) = 780
                    iAwayStart_T(5) = 442

                ElseIf mWorking.PlayerWithBall = 2 Then
                    iHomeStart_L(1) = 540
                    iHomeStart_T(1) = 297

                    iHomeStart_L(2) = 574
                    iHomeStart_T(2) = 98

                    iHomeStart_L(3) = 908
                    iHomeStart_T(3) = 392

                    iHomeStart_L(4) = 705
                    iHomeStart_T(4) = 237

                    iHomeStart_L(5) = 908
                    iHomeStart_T(5) = 90

                    iAwayStart_L(1) = 612
                    iAwayStart_T(1) = 289

                    iAwayStart_L(2) = 592
                    iAwayStart_T(2) = 149

                    iAwayStart_L(3) = 622
                    iAwayStart_T(3) = 105

                    iAwayStart_L(4) = 760
                    iAwayStart_T(4) = 293

                    iAwayStart_L(5) = 804
                    iAwayStart_T(5) = 163

                End If

            End If

            ' Same stepping and ball rules as the other Start moves.
            If mWorking.Possession = 0 Then

                ' In this move the ball is placed only when a loop index equals PlayerWithBall.
                ' With no shared spots, a carrier outside 1 and 2 sends all ten players toward 0,
                ' 0 and leaves the ball field untouched for the call.
                For i = 1 To 5

                    If iHomeStart_L(i) > LocationHome_L(i) Then
                        LocationHome_L(i) = LocationHome_L(i) + Int((iHomeStart_L(i) - LocationHome_L(i)) * (iStep / iThroughStepFinal))
                    Else
                        LocationHome_L(i) = LocationHome_L(i) - Int((LocationHome_L(i) - iHomeStart_L(i)) * (iStep / iThroughStepFinal))
                    End If

                    If iHomeStart_T(i) > LocationHome_T(i) Then
                        LocationHome_T(i) = LocationHome_T(i) + Int((iHomeStart_T(i) - LocationHome_T(i)) * (iStep / iThroughStepFinal))
                    Else
                        LocationHome_T(i) = LocationHome_T(i) - Int((LocationHome_T(i) - iHomeStart_T(i)) * (iStep / iThroughStepFinal))
                    End If

                    If mWorking.PlayerWithBall = i Then
                        If mWorking.Half = 1 Then
                            iBallLTemp = LocationHome_L(mWorking.PlayerWithBall) + 30
                            iBallTTemp = LocationHome_T(mWorking.PlayerWithBall) + 8
                        Else
                            iBallLTemp = LocationHome_L(mWorking.PlayerWithBall) + 2
                            iBallTTemp = LocationHome_T(mWorking.PlayerWithBall) + 8
                        End If
                        LocationBall_L = iBallLTemp
                        LocationBall_T = iBallTTemp
                    End If

                Next

                For i = 1 To 5

                    ' Each away player in this loop closes the rounded fraction of his own gap. At
                    ' the last step every one of them is exactly on target.
                    If iAwayStart_L(i) > LocationAway_L(i) Then
                        LocationAway_L(i) = LocationAway_L(i) + Int((iAwayStart_L(i) - LocationAway_L(i)) * (iStep / iThroughStepFinal))
                    Else
                        LocationAway_L(i) = LocationAway_L(i) - Int((LocationAway_L(i) - iAwayStart_L(i)) * (iStep / iThroughStepFinal))
                    End If

                    If iAwayStart_T(i) > LocationAway_T(i) Then
                        LocationAway_T(i) = LocationAway_T(i) + Int((iAwayStart_T(i) - LocationAway_T(i)) * (iStep / iThroughStepFinal))
                    Else
                        LocationAway_T(i) = LocationAway_T(i) - Int((LocationAway_T(i) - iAwayStart_T(i)) * (iStep / iThroughStepFinal))
                    End If

                Next

            Else

                For i = 1 To 5

                    If iAwayStart_L(i) > LocationAway_L(i) Then
                        LocationAway_L(i) = LocationAway_L(i) + Int((iAwayStart_L(i) - LocationAway_L(i)) * (iStep / iThroughStepFinal))
                    Else
                        LocationAway_L(i) = LocationAway_L(i) - Int((LocationAway_L(i) - iAwayStart_L(i)) * (iStep / iThroughStepFinal))
                    End If

                    If iAwayStart_T(i) > LocationAway_T(i) Then
                        LocationAway_T(i) = LocationAway_T(i) + Int((iAwayStart_T(i) - LocationAway_T(i)) * (iStep / iThroughStepFinal))
                    Else
                        LocationAway_T(i) = LocationAway_T(i) - Int((LocationAway_T(i) - iAwayStart_T(i)) * (iStep / iThroughStepFinal))
                    End If

                    ' This is the away carrier in StartHCTrap with a Possession other than 0. The
                    ' ball offset is 2 across in the first half and 30 in the second, in both
                    ' cases 8 in top.
                    If mWorking.PlayerWithBall = i Then
                        If mWorking.Half = 1 Then
                            iBallLTemp = LocationAway_L(mWorking.PlayerWithBall) + 2
                            iBallTTemp = LocationAway_T(mWorking.PlayerWithBall) + 8
                        Else
                            iBallLTemp = LocationAway_L(mWorking.PlayerWithBall) + 30
                            iBallTTemp = LocationAway_T(mWorking.PlayerWithBall) + 8
                        End If
                        LocationBall_L = iBallLTemp
                        LocationBall_T = iBallTTemp
                    End If

                Next

                For i = 1 To 5

                    ' This is the last stepping loop in the method. After it, the ball and all ten
                    ' players hold this step's positions when the animation update runs.
                    If iHomeStart_L(i) > LocationHome_L(i) Then
                        LocationHome_L(i) = LocationHome_L(i) + Int((iHomeStart_L(i) - LocationHome_L(i)) * (iStep / iThroughStepFinal))
                    Else
                        LocationHome_L(i) = LocationHome_L(i) - Int((LocationHome_L(i) - iHomeStart_L(i)) * (iStep / iThroughStepFinal))
                    End If

                    If iHomeStart_T(i) > LocationHome_T(i) Then
                        LocationHome_T(i) = LocationHome_T(i) + Int((iHomeStart_T(i) - LocationHome_T(i)) * (iStep / iThroughStepFinal))
                    Else
                        LocationHome_T(i) = LocationHome_T(i) - Int((LocationHome_T(i) - iHomeStart_T(i)) * (iStep / iThroughStepFinal))
                    End If

                Next

            End If

        End If

            ' Runs after every branch, including an sMoveType that matches none of them; in that
            ' case no location changes before it.
            UpdateAnimation()

    End Sub

#End Region


End Class
