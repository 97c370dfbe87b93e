Option Strict Off
Option Explicit On

Imports ElectricUI
Imports ElectricUI.Legacy
Imports SystemColors = System.Drawing.SystemColors
Imports Steamworks


Partial Public Class CSimEngine

#Region "HC Logic"
    
''' <summary>
''' Places the five offensive players and then the five defenders for the current possession.
''' OffenseLocation and DefenseLocation are indexed by court spot 1 to 16. Each entry holds a player
''' slot 1 to 5, and 0 marks an empty spot. OffenseSet picks the layout: 0 is free motion, 1 to 13
''' are named sets, and anything above 13 is a playbook play. PlayVersion and PlayStage pick the
''' variant and step within a set.
''' </summary>
Private Sub SetHCPlaces()

        ' i counts court spots in the clearing loop and the ball scan, and player slots 1 to 5 in
        ' every placement loop. Within the placement code, no loop on i is nested inside another
        ' loop on i. Its value therefore holds for the whole of one player's placement.
        Dim i As Integer
        ' j holds a spot, but what it means depends on the branch. It is a try counter in the
        ' fixed post order, a drawn spot in the random searches, and a loop counter when a placed
        ' player's entries are wiped from PrevOffense. Each branch sets j before it reads it.
        Dim j As Integer
        ' k is used only in motion after stage 1. There it scans PrevOffense for a player's old
        ' spot, and it is the spot he keeps when he stays in the group he drew.
        Dim k As Integer
        ' rndnbr carries the playbook abandon draw at the top. It is then overwritten by the
        ' motion preference draw, the single draw of sets 8 to 10, or the spot pick of set 13.
        ' Each of these sets it before reading it, so no value passes from one use to the next.
        Dim rndnbr As Integer
        ' rndnbr2 is read only in set 11. Each player placed there by preference gets a fresh draw
        ' before the three-way split.
        Dim rndnbr2 As Integer
        ' opentest ends each Do that searches for a spot. Every search sets it to False first,
        ' because a True left over from the previous player would end the next Do before any spot
        ' was tried and leave that player off the court.
        Dim opentest As Boolean
        ' PrevOffense is local, with bounds 0 to 16, so every call starts with it all zero. A
        ' layout reaches the next call only through mWorking.OffenseLocation, and this array is
        ' just a working copy of that layout inside one call.
        Dim PrevOffense(16) As Integer
        ' PrevDefense has the same bounds and lifetime. It holds DefenseLocation as it stood on
        ' entry, and only the fallback of the 2-3 zone reads it.
        Dim PrevDefense(16) As Integer

        ' A playbook play must be checked before the clearing loop below. That loop decides from
        ' OffenseSet whether to save the old layout into PrevOffense. A play that falls back to
        ' motion here at stage 2 or later therefore has its last layout saved, and motion moves on
        ' from it.
        If mPossession.OffenseSet > 13 Then
            ' A playbook play is stored at PlayIDs(OffenseSet - 13). Once PlayStage reaches the
            ' play's TotalStages it has no more layouts, and the possession drops to free motion.
            ' This also keeps GetLocation further down from being asked for a stage the play does
            ' not have.
            If mPossession.PlayStage >= PlayList.Item(mTeam(mWorking.Possession).PlayIDs(mPossession.OffenseSet - 13)).TotalStages Then
                ' Writing 0 into mPossession makes the switch last beyond this call. Nothing in
                ' this method raises OffenseSet above 13 again, so later calls take the motion
                ' branch too. For example, with TotalStages 4, stages 1 to 3 come from the play
                ' and stage 4 goes to motion.
                mPossession.OffenseSet = 0
            Else
                ' Each stage of a play that is still running may also be abandoned at random. A
                ' draw below PlaybookUse sends the possession to motion. With PlaybookUse at 5,
                ' draws of 2, 3 or 4 abandon the play. A PlaybookUse of 2 or less never abandons
                ' it, because the draw starts at 2, and a higher value abandons more often.
                rndnbr = RandomRange(2, 16)
                ' PlaybookUse is indexed by the same OffenseSet - 13 offset as PlayIDs, so each
                ' play in the team's book carries its own abandon rate. The draw is repeated at
                ' every stage the play reaches. Unless PlaybookUse is 2 or less, a longer play
                ' faces more draws and is more likely to be dropped before its last stage.
                If rndnbr < mTeam(mWorking.Possession).PlaybookUse(mPossession.OffenseSet - 13) Then
                    ' Unlike the TotalStages check, this draw can end a play at stage 1 as well.
                    ' The clearing loop then treats the call as motion at stage 1, and the Select
                    ' places all five players from scratch in this same call.
                    mPossession.OffenseSet = 0
                End If
            End If
        End If

        ' PrevDefense is copied on every call, before anything is cleared. The 2-3 zone falls back
        ' to it when the ball sits on a spot that zone has no layout for. Index 0 of all these
        ' arrays is never used.
        For i = 1 To 16
            ' The copy is taken whatever DefenseSet is. If the previous call used another defence,
            ' the 2-3 fallback restores that other layout rather than a 2-3 shape.
            PrevDefense(i) = mWorking.DefenseLocation(i)
            ' Sets 11 to 13 at stage 2 leave all three location arrays exactly as they are. Cases
            ' 11 to 13 write nothing at stage 2, so the layout placed at their first stage stays
            ' on the court for the second.
            If mPossession.OffenseSet > 10 And mPossession.OffenseSet <= 13 And mPossession.PlayStage = 2 Then

                mWorking.OffenseLocation(i) = mWorking.OffenseLocation(i)
                mWorking.DefenseLocation(i) = mWorking.DefenseLocation(i)
                ' No branch of this method writes DefenseLocation2. It is either kept as it was,
                ' in this branch, or set to zero in the other two. After any call outside stage 2
                ' of sets 11 to 13 it holds all zeros.
                mWorking.DefenseLocation2(i) = mWorking.DefenseLocation2(i)

            ElseIf mPossession.OffenseSet = 0 And mPossession.PlayStage >= 2 Then

                ' PrevOffense is filled only for free motion after its first stage. Only that
                ' branch reads it, to let players hold or move off their last spot. It must be
                ' saved here, before OffenseLocation is zeroed on the next line.
                PrevOffense(i) = mWorking.OffenseLocation(i)
                ' Each spot is saved and then zeroed in the same pass. After the loop, PrevOffense
                ' holds the whole previous layout and OffenseLocation is empty, ready for the
                ' motion placement to fill.
                mWorking.OffenseLocation(i) = 0
                mWorking.DefenseLocation(i) = 0
                mWorking.DefenseLocation2(i) = 0

            Else

                ' Every other set starts from an empty court, so only the spots written by the
                ' Select below are occupied. A stage or ball spot that matches no branch leaves
                ' all five players unplaced.
                mWorking.OffenseLocation(i) = 0
                ' The fixed defences write only five spots, and man-to-man writes only occupied
                ' spots, so both rely on this clearing. Without it, defenders from the previous
                ' layout would stay on spots the new layout does not touch, and two copies of one
                ' defender could appear.
                mWorking.DefenseLocation(i) = 0
                mWorking.DefenseLocation2(i) = 0

            End If
        Next i

        ' Only OffenseLocation is filled here, plus BallPosition in set 12. An OffenseSet below 0
        ' matches no Case, so the court stays as the clearing loop left it.
        Select Case mPossession.OffenseSet

            ' Free motion: at stage 1 every player is placed from scratch. At later stages players
            ' are placed relative to where they stood last time.
            Case Is = 0

                'Pass until shot available

                If mPossession.PlayStage = 1 Then

                    ' At stage 1 the ball handler always starts on spot 1. None of the three
                    ' random draws below can then land another player there: the post and jumper
                    ' spots do not include 1, and a perimeter draw only takes a free spot.
                    mWorking.OffenseLocation(1) = mWorking.PlayerWithBall
                    ' Slots are handled in order 1 to 5, so a lower slot gets first pick. In the
                    ' post order this decides the result: if slots 2 and 4 both draw post, slot 2
                    ' takes low block 12 and slot 4 takes 13. Neither the jumper nor the perimeter
                    ' group can fill either of those spots.
                    For i = 1 To 5
                        ' The ball handler is skipped because he already stands on spot 1. Without
                        ' this test he would be placed a second time and appear on two spots.
                        If i <> mWorking.PlayerWithBall Then
                            ' With ShootThrees on and a minute or less left, the draw is fixed at
                            ' 95 instead of random. A player then goes to the perimeter spots 1 to
                            ' 5 unless PrefPost plus PrefJumper reaches 95. For example, PrefPost
                            ' 30 and PrefJumper 40 make 70, so he goes to the perimeter.
                            If mTeam(mWorking.Possession).ShootThrees = 1 And mWorking.Minutes <= 1 Then
                                rndnbr = 95
                            Else
                                ' The draw is made per player, so two players with identical
                                ' ratings can still land in different groups on the same
                                ' possession.
                                rndnbr = RandomRange(1, 100)
                            End If
                            opentest = False
                            ' The draw splits players by shot preference. With PrefPost 25 and
                            ' PrefJumper 35, draws of 1 to 25 go to a post spot, 26 to 60 to a
                            ' jumper spot, and 61 to 100 to the perimeter.
                            If rndnbr <= mInGame(mWorking.Possession, i).Rating_PrefPost Then
                                ' j counts tries through the post order. It starts at 0 and is
                                ' raised before each test, so the first try is spot 12 and the
                                ' fifth is spot 9.
                                j = 0
                                ' The post group is not drawn at random. Spots are tried in the
                                ' fixed order 12, 13, 15, 8, 9 and the first empty one is taken,
                                ' so the low blocks fill first. Only four players are placed here,
                                ' so at least one of the five spots is always free.
                                Do Until opentest = True
                                    ' A try whose spot is taken changes nothing. The next pass of
                                    ' the Do raises j and tests the next spot in the order.
                                    j = j + 1
                                    If j = 1 Then
                                        If mWorking.OffenseLocation(12) = 0 Then
                                            mWorking.OffenseLocation(12) = i
                                            opentest = True
                                        End If
                                    ElseIf j = 2 Then
                                        If mWorking.OffenseLocation(13) = 0 Then
                                            mWorking.OffenseLocation(13) = i
                                            opentest = True
                                        End If
                                    ElseIf j = 3 Then
                                        If mWorking.OffenseLocation(15) = 0 Then
                                            mWorking.OffenseLocation(15) = i
                                            opentest = True
                                        End If
                                    ElseIf j = 4 Then
                                        ' High post 8 is tried only after 12, 13 and 15 are all
                                        ' taken. Jumper players can already stand on 8 or 9, since
                                        ' their range is 6 to 11. That is why these spots are
                                        ' tested here rather than assumed free.
                                        If mWorking.OffenseLocation(8) = 0 Then
                                            mWorking.OffenseLocation(8) = i
                                            opentest = True
                                        End If
                                    ElseIf j = 5 Then
                                        If mWorking.OffenseLocation(9) = 0 Then
                                            mWorking.OffenseLocation(9) = i
                                            opentest = True
                                        End If
                                    End If
                                Loop
                            ElseIf rndnbr <= mInGame(mWorking.Possession, i).Rating_PrefPost + mInGame(mWorking.Possession, i).Rating_PrefJumper Then
                                Do Until opentest = True
                                    ' Jumper spots are 6 to 11 plus 14. A draw of 12 is moved to
                                    ' 14, so this group never lands on spot 12, which belongs to
                                    ' the post order. The draw repeats until an empty spot comes
                                    ' up, and with four players placed one always remains among
                                    ' the seven.
                                    j = RandomRange(6, 12)
                                    If j = 12 Then j = 14
                                    ' A spot found taken is simply drawn again. Because a draw of
                                    ' 12 becomes 14, each of the seven spots 6 to 11 and 14
                                    ' answers to exactly one draw value.
                                    If mWorking.OffenseLocation(j) = 0 Then
                                        mWorking.OffenseLocation(j) = i
                                        opentest = True
                                    End If
                                Loop
                            Else
                                Do Until opentest = True
                                    ' Perimeter spots 1 to 5 are drawn until an empty one comes
                                    ' up. Spot 1 already holds the ball handler, which leaves four
                                    ' spots for at most four players.
                                    j = RandomRange(1, 5)
                                    If mWorking.OffenseLocation(j) = 0 Then
                                        mWorking.OffenseLocation(j) = i
                                        opentest = True
                                    End If
                                Loop
                            End If
                        End If
                    Next i

                Else

                    ' The ball handler stays on the spot where the ball is now. His entries are
                    ' then cleared from PrevOffense, so his old spot no longer counts as reserved
                    ' for him and does not block other players.
                    mWorking.OffenseLocation(mWorking.BallPosition) = mWorking.PlayerWithBall
                    ' The wipe scans all 16 spots because the saved layout may hold the handler's
                    ' slot on any of them. Once it is done, his old spot passes the reservation
                    ' test of every later search, so another player can move onto it in this same
                    ' call.
                    For j = 1 To 16
                        If PrevOffense(j) = mWorking.PlayerWithBall Then PrevOffense(j) = 0
                    Next j

                    ' Slots go in order. A lower slot that moves has his old spot freed in
                    ' PrevOffense before higher slots search, while a higher slot's old spot is
                    ' still reserved when lower slots search. For example, if slot 2 leaves 12 for
                    ' a jumper spot, slot 4 can take 12 later in the same call.
                    For i = 1 To 5
                        If i <> mWorking.PlayerWithBall Then

                            ' The same preference draw as stage 1, but without the late-game
                            ' three-point override. Each group keeps a player on his previous spot
                            ' when that spot already belongs to the group.
                            rndnbr = RandomRange(1, 100)
                            opentest = False

                            If rndnbr <= mInGame(mWorking.Possession, i).Rating_PrefPost Then 'Post Up Group

                                ' Placement is driven by finding the player in PrevOffense. A
                                ' player who held no spot in the last layout is not found, and
                                ' gets no spot in this pass.
                                For k = 1 To 16

                                    ' k is the player's old spot. Whether k lies in the group he
                                    ' drew decides between staying put and searching. The search
                                    ' below runs only for a player who drew a different group from
                                    ' the one he stood in.
                                    If PrevOffense(k) = i Then

                                        ' A player already on one of the five post spots (8, 9,
                                        ' 12, 13, 15) simply stays there.
                                        If k = 8 Or k = 9 Or k = 12 Or k = 13 Or k = 15 Then

                                            ' Staying writes the old spot without checking it. The
                                            ' other searches leave it alone because PrevOffense
                                            ' still shows it as his, and his entry is not wiped on
                                            ' this path, so it stays reserved for the rest of the
                                            ' call.
                                            mWorking.OffenseLocation(k) = i

                                        Else

                                            ' Reset so that this player's walk through the post
                                            ' order starts again at spot 12, whatever value
                                            ' earlier players left in j.
                                            j = 0

                                            ' The same fixed order as stage 1, with one extra
                                            ' rule: a spot counts as free only if it is empty now
                                            ' and was also empty last time. A spot another player
                                            ' held last time stays reserved for him until he has
                                            ' been processed.
                                            Do Until opentest = True 'Cycle until placement found

                                                j = j + 1

                                                ' The player's own old spot cannot come up in this
                                                ' order, because he would have kept it above if it
                                                ' were a post spot. Every spot tested here is
                                                ' therefore empty, taken now by someone else, or
                                                ' reserved for another player.
                                                If j = 1 Then 'Low Block

                                                    ' When a spot is taken, all of the player's old
                                                    ' entries are zeroed in PrevOffense. That frees his
                                                    ' old spot for the players handled after him.
                                                    If mWorking.OffenseLocation(12) = 0 And PrevOffense(12) = 0 Then

                                                        mWorking.OffenseLocation(12) = i
                                                        ' This inner For reuses j, the counter of the
                                                        ' surrounding Do. That only works because opentest
                                                        ' is set straight afterwards, so the Do ends before
                                                        ' j is read again.
                                                        For j = 1 To 16
                                                            If PrevOffense(j) = i Then PrevOffense(j) = 0
                                                        Next j
                                                        opentest = True

                                                    End If

                                                ElseIf j = 2 Then 'Low Block

                                                    ' Reached when 12 is taken now or still reserved for
                                                    ' another player. Each spot further down the order
                                                    ' faces the same pair of checks before it is taken.
                                                    If mWorking.OffenseLocation(13) = 0 And PrevOffense(13) = 0 Then

                                                        mWorking.OffenseLocation(13) = i
                                                        For j = 1 To 16
                                                            If PrevOffense(j) = i Then PrevOffense(j) = 0
                                                        Next j
                                                        opentest = True

                                                    End If

                                                ElseIf j = 3 Then 'Low Post

                                                    If mWorking.OffenseLocation(15) = 0 And PrevOffense(15) = 0 Then

                                                        mWorking.OffenseLocation(15) = i
                                                        For j = 1 To 16
                                                            If PrevOffense(j) = i Then PrevOffense(j) = 0
                                                        Next j
                                                        opentest = True

                                                    End If

                                                ElseIf j = 4 Then 'High Post

                                                    If mWorking.OffenseLocation(8) = 0 And PrevOffense(8) = 0 Then

                                                        mWorking.OffenseLocation(8) = i
                                                        For j = 1 To 16
                                                            If PrevOffense(j) = i Then PrevOffense(j) = 0
                                                        Next j
                                                        opentest = True

                                                    End If

                                                ElseIf j = 5 Then 'High Post

                                                    If mWorking.OffenseLocation(9) = 0 And PrevOffense(9) = 0 Then

                                                        mWorking.OffenseLocation(9) = i
                                                        For j = 1 To 16
                                                            If PrevOffense(j) = i Then PrevOffense(j) = 0
                                                        Next j
                                                        opentest = True

                                                    End If

                                                End If
                                            Loop

                                        End If

                                        ' Setting k to 16 ends the For after this player's first
                                        ' previous spot, so he is never placed twice.
                                        k = 16

                                    End If

                                Next k


                            ElseIf rndnbr <= mInGame(mWorking.Possession, i).Rating_PrefPost + mInGame(mWorking.Possession, i).Rating_PrefJumper Then 'Jumper Spot Up

                                ' The jumper group looks for the player in PrevOffense the same
                                ' way. A player missing from the saved layout is skipped here as
                                ' well and gets no spot in this call.
                                For k = 1 To 16

                                    If PrevOffense(k) = i Then

                                        ' A player whose last spot was 6 to 11 or 14 keeps it. Any
                                        ' other old spot sends him into the random jumper draw below.
                                        If (k >= 6 And k <= 11) Or k = 14 Then

                                            ' Keeping the spot is unconditional, as in the post
                                            ' group. His PrevOffense entry stays in place, so no
                                            ' later search in this call takes the spot from him.
                                            mWorking.OffenseLocation(k) = i

                                        Else

                                            ' Each draw picks one of the seven jumper spots, 6 to
                                            ' 11 or 14. It repeats until the spot is both empty
                                            ' now and unheld in the saved layout.
                                            Do Until opentest = True
                                                j = RandomRange(6, 12)
                                                If j = 12 Then j = 14
                                                ' A drawn spot must be empty now and also unheld in
                                                ' the last layout, the same reservation rule as the
                                                ' post group.
                                                If mWorking.OffenseLocation(j) = 0 And PrevOffense(j) = 0 Then
                                                    mWorking.OffenseLocation(j) = i
                                                    ' As in the post group, j is reused as the wipe
                                                    ' counter. The Do tests opentest before j could be
                                                    ' read again as a spot, so the changed value is
                                                    ' never used as one.
                                                    For j = 1 To 16
                                                        If PrevOffense(j) = i Then PrevOffense(j) = 0
                                                    Next j
                                                    opentest = True
                                                End If
                                            Loop

                                        End If

                                        ' Stops the scan once this player has been handled.
                                        k = 16

                                    End If

                                Next k

                            Else 'Catch and Shoot

                                ' Every draw above PrefPost plus PrefJumper lands here. With both
                                ' ratings at 0, each draw from 1 up misses the first two tests, so
                                ' every such player ends in this group.
                                For k = 1 To 16

                                    If PrevOffense(k) = i Then

                                        ' A player already on a perimeter spot 1 to 5 stays there.
                                        ' Otherwise he draws a perimeter spot that is empty now
                                        ' and was empty last time.
                                        If k >= 1 And k <= 5 Then

                                            ' All of spots 1 to 5 count here, including spot 1,
                                            ' which at stage 1 was set aside for the ball handler.
                                            ' A player who stood on 1 last time keeps it.
                                            mWorking.OffenseLocation(k) = i

                                        Else

                                            ' The draw covers spots 1 to 5, so the spot where the
                                            ' ball handler now stands is passed over only because
                                            ' the emptiness check finds him there.
                                            Do Until opentest = True
                                                j = RandomRange(1, 5)
                                                If mWorking.OffenseLocation(j) = 0 And PrevOffense(j) = 0 Then
                                                    mWorking.OffenseLocation(j) = i
                                                    For j = 1 To 16
                                                        If PrevOffense(j) = i Then PrevOffense(j) = 0
                                                    Next j
                                                    opentest = True
                                                End If
                                            Loop

                                        End If

                                        ' Stops the scan once this player has been handled.
                                        k = 16

                                    End If

                                Next k

                            End If

                        End If

                    Next i

                End If

            ' Named sets 1 to 7 are fixed layouts. Each one puts players 1 to 5 on five distinct
            ' spots, keyed by version and stage. The stage checks use exact values, except where a
            ' branch tests for at least a stage.
            Case Is = 1

                ' Stage 1 of set 1 is the same in all four versions: player 1 on spot 1, players 2
                ' and 3 on the high posts 8 and 9, and players 4 and 5 on the low blocks 12 and
                ' 13.
                If mPossession.PlayVersion = 1 Then

                    ' Version 1 moves player 2 out from high post 8 to spot 3 and player 3 down
                    ' from 9 to spot 15 at stage 2. It then brings player 3 out to spot 2. Players
                    ' 4 and 5 hold the low blocks at every stage.
                    If mPossession.PlayStage = 1 Then

                        ' Fixed sets place slots, not the ball. Whichever slot holds the ball, the
                        ' scan after this Select moves BallPosition to that slot's new spot. If
                        ' player 3 has the ball here, it ends on high post 9.
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(8) = 2
                        mWorking.OffenseLocation(9) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(13) = 5

                    ElseIf mPossession.PlayStage = 2 Then

                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(15) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(13) = 5

                    ElseIf mPossession.PlayStage >= 3 Then

                        'set version is completed after initial shot

                        mWorking.OffenseLocation(1) = 1
                        ' Every stage from 3 upward takes this same layout, so version 1 never
                        ' runs out of positions however high PlayStage goes.
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(13) = 5

                    End If

                ElseIf mPossession.PlayVersion = 2 Then

                    ' Version 2 differs from version 1 only at stage 2, where player 2 goes to 15
                    ' and player 3 to spot 2. From stage 3 on, both versions use one layout.
                    If mPossession.PlayStage = 1 Then

                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(8) = 2
                        mWorking.OffenseLocation(9) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(13) = 5

                    ElseIf mPossession.PlayStage = 2 Then

                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(15) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(13) = 5

                    ElseIf mPossession.PlayStage >= 3 Then

                        'set version is completed after initial shot

                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(13) = 5

                    End If

                ElseIf mPossession.PlayVersion = 3 Then

                    ' Version 3 ends with the low blocks moved. At stage 3 player 4 rises to spot
                    ' 14 and player 5 shifts from 13 to 12, while players 2 and 3 stand on 6 and
                    ' 7.
                    If mPossession.PlayStage = 1 Then

                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(8) = 2
                        mWorking.OffenseLocation(9) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(13) = 5

                    ElseIf mPossession.PlayStage = 2 Then

                        ' At stage 2 of version 3, player 2 steps out to spot 2 and player 3 to
                        ' spot 7, which leaves both high posts empty.
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(7) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(13) = 5

                    ElseIf mPossession.PlayStage >= 3 Then

                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(6) = 2
                        mWorking.OffenseLocation(7) = 3
                        mWorking.OffenseLocation(14) = 4
                        mWorking.OffenseLocation(12) = 5

                    End If

                ElseIf mPossession.PlayVersion = 4 Then

                    ' Version 4 moves three players at stage 3: player 1 leaves spot 1 for 11,
                    ' player 2 goes to 10 and player 3 to wing 4. Spot 1 is empty from then on, at
                    ' every later stage.
                    If mPossession.PlayStage = 1 Then

                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(8) = 2
                        mWorking.OffenseLocation(9) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(13) = 5

                    ElseIf mPossession.PlayStage = 2 Then

                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(15) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(13) = 5

                    ElseIf mPossession.PlayStage >= 3 Then

                        'set version is completed after initial shot

                        mWorking.OffenseLocation(11) = 1
                        mWorking.OffenseLocation(10) = 2
                        mWorking.OffenseLocation(4) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(13) = 5

                    End If

                End If

            ' Set 2 has layouts for stages 1 to 5 in every version. A higher stage matches no
            ' branch and leaves the court empty.
            Case Is = 2

                ' In version 1, player 1 goes 1, 4, 4, 13, 1 over the five stages and ends where
                ' he began. Player 2 goes 4, 13, 11, 11, 5.
                If mPossession.PlayVersion = 1 Then

                    If mPossession.PlayStage = 1 Then

                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(4) = 2
                        mWorking.OffenseLocation(5) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(11) = 5

                    ElseIf mPossession.PlayStage = 2 Then

                        ' At stage 2 player 1 takes wing spot 4, which player 2 held at stage 1,
                        ' and player 2 drops to low block 13.
                        mWorking.OffenseLocation(4) = 1
                        mWorking.OffenseLocation(13) = 2
                        mWorking.OffenseLocation(5) = 3
                        mWorking.OffenseLocation(10) = 4
                        mWorking.OffenseLocation(11) = 5

                    ElseIf mPossession.PlayStage = 3 Then

                        mWorking.OffenseLocation(4) = 1
                        mWorking.OffenseLocation(11) = 2
                        mWorking.OffenseLocation(12) = 3
                        mWorking.OffenseLocation(10) = 4
                        mWorking.OffenseLocation(5) = 5

                    ElseIf mPossession.PlayStage = 4 Then

                        ' Stage 4 puts player 1 on low block 13, which player 2 left at stage 3.
                        mWorking.OffenseLocation(13) = 1
                        mWorking.OffenseLocation(11) = 2
                        mWorking.OffenseLocation(10) = 3
                        mWorking.OffenseLocation(4) = 4
                        mWorking.OffenseLocation(5) = 5

                    ElseIf mPossession.PlayStage = 5 Then

                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(5) = 2
                        mWorking.OffenseLocation(10) = 3
                        mWorking.OffenseLocation(4) = 4
                        mWorking.OffenseLocation(12) = 5

                    End If

                ElseIf mPossession.PlayVersion = 2 Then

                    ' Version 2 gives player 1 the same path as version 1: 1, 4, 4, 13, 1. The
                    ' others differ. Player 2 holds wing 5 for two stages and then goes to 12, 10
                    ' and 10.
                    If mPossession.PlayStage = 1 Then

                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(5) = 2
                        mWorking.OffenseLocation(4) = 3
                        mWorking.OffenseLocation(11) = 4
                        mWorking.OffenseLocation(12) = 5

                    ElseIf mPossession.PlayStage = 2 Then

                        mWorking.OffenseLocation(4) = 1
                        mWorking.OffenseLocation(5) = 2
                        mWorking.OffenseLocation(13) = 3
                        mWorking.OffenseLocation(11) = 4
                        mWorking.OffenseLocation(10) = 5

                    ElseIf mPossession.PlayStage = 3 Then

                        mWorking.OffenseLocation(4) = 1
                        mWorking.OffenseLocation(12) = 2
                        mWorking.OffenseLocation(11) = 3
                        mWorking.OffenseLocation(5) = 4
                        mWorking.OffenseLocation(10) = 5

                    ElseIf mPossession.PlayStage = 4 Then

                        mWorking.OffenseLocation(13) = 1
                        mWorking.OffenseLocation(10) = 2
                        mWorking.OffenseLocation(11) = 3
                        mWorking.OffenseLocation(5) = 4
                        mWorking.OffenseLocation(4) = 5

                    ElseIf mPossession.PlayStage = 5 Then

                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(10) = 2
                        mWorking.OffenseLocation(5) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(4) = 5

                    End If

                ElseIf mPossession.PlayVersion = 3 Then

                    ' In version 3 player 1 goes down to low block 12 for stages 2 and 3. Player 4
                    ' takes spot 1 from stage 2 to stage 4 and returns to low block 13 at stage 5.
                    If mPossession.PlayStage = 1 Then

                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(5) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(12) = 5

                    ElseIf mPossession.PlayStage = 2 Then

                        mWorking.OffenseLocation(12) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(5) = 3
                        mWorking.OffenseLocation(1) = 4
                        mWorking.OffenseLocation(10) = 5

                    ElseIf mPossession.PlayStage = 3 Then

                        mWorking.OffenseLocation(12) = 1
                        mWorking.OffenseLocation(13) = 2
                        mWorking.OffenseLocation(5) = 3
                        mWorking.OffenseLocation(1) = 4
                        mWorking.OffenseLocation(10) = 5

                    ElseIf mPossession.PlayStage = 4 Then

                        mWorking.OffenseLocation(2) = 1
                        mWorking.OffenseLocation(13) = 2
                        mWorking.OffenseLocation(5) = 3
                        mWorking.OffenseLocation(1) = 4
                        mWorking.OffenseLocation(4) = 5

                    ElseIf mPossession.PlayStage = 5 Then

                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(12) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(4) = 5

                    End If

                ElseIf mPossession.PlayVersion = 4 Then

                    ' Stage 1 of version 4 is exactly the layout that version 3 reaches at stage
                    ' 5.
                    If mPossession.PlayStage = 1 Then

                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(12) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(4) = 5

                    ElseIf mPossession.PlayStage = 2 Then

                        ' Version 4 sends player 1 to low block 13 for stages 2 and 3 and puts
                        ' player 3 on spot 1 for stages 2 to 4. It is the same shape as version 3,
                        ' with 13 in place of 12 and player 3 in place of player 4.
                        mWorking.OffenseLocation(13) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(1) = 3
                        mWorking.OffenseLocation(11) = 4
                        mWorking.OffenseLocation(4) = 5

                    ElseIf mPossession.PlayStage = 3 Then

                        mWorking.OffenseLocation(13) = 1
                        mWorking.OffenseLocation(12) = 2
                        mWorking.OffenseLocation(1) = 3
                        mWorking.OffenseLocation(11) = 4
                        mWorking.OffenseLocation(4) = 5

                    ElseIf mPossession.PlayStage = 4 Then

                        mWorking.OffenseLocation(3) = 1
                        mWorking.OffenseLocation(12) = 2
                        mWorking.OffenseLocation(1) = 3
                        mWorking.OffenseLocation(5) = 4
                        mWorking.OffenseLocation(4) = 5

                    ElseIf mPossession.PlayStage = 5 Then

                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(12) = 3
                        mWorking.OffenseLocation(5) = 4
                        mWorking.OffenseLocation(13) = 5

                    End If

                End If

            ' In set 3, versions 1 and 2 list stages 1 to 5 exactly. Versions 3 and 4 hold their
            ' last layout from stage 4 onward.
            Case Is = 3

                ' Stage 1 of version 2 equals stage 5 of version 1, and stage 5 of version 2
                ' equals stage 1 of version 1. Each of these two versions therefore ends on the
                ' other's opening layout.
                If mPossession.PlayVersion = 1 Then

                    If mPossession.PlayStage = 1 Then

                        mWorking.OffenseLocation(3) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(7) = 4
                        mWorking.OffenseLocation(14) = 5

                    ElseIf mPossession.PlayStage = 2 Then

                        ' Player 3 goes inside to 12 at stage 2 and stays there for stage 3. He
                        ' moves to 15 at stage 4 and comes back out to spot 1 at stage 5.
                        mWorking.OffenseLocation(2) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(12) = 3
                        mWorking.OffenseLocation(3) = 4
                        mWorking.OffenseLocation(11) = 5

                    ElseIf mPossession.PlayStage = 3 Then

                        mWorking.OffenseLocation(2) = 1
                        mWorking.OffenseLocation(13) = 2
                        mWorking.OffenseLocation(12) = 3
                        mWorking.OffenseLocation(3) = 4
                        mWorking.OffenseLocation(1) = 5

                    ElseIf mPossession.PlayStage = 4 Then

                        mWorking.OffenseLocation(2) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(15) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(1) = 5

                    ElseIf mPossession.PlayStage = 5 Then

                        mWorking.OffenseLocation(2) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(1) = 3
                        mWorking.OffenseLocation(6) = 4
                        mWorking.OffenseLocation(14) = 5

                    End If

                ElseIf mPossession.PlayVersion = 2 Then

                    ' In version 2 it is player 2 who goes to low block 13, for stages 2 and 3.
                    ' Player 3 holds spot 1 through stage 2 and goes inside to 12 at stage 3.
                    If mPossession.PlayStage = 1 Then

                        mWorking.OffenseLocation(2) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(1) = 3
                        mWorking.OffenseLocation(6) = 4
                        mWorking.OffenseLocation(14) = 5

                    ElseIf mPossession.PlayStage = 2 Then

                        mWorking.OffenseLocation(3) = 1
                        mWorking.OffenseLocation(13) = 2
                        mWorking.OffenseLocation(1) = 3
                        mWorking.OffenseLocation(2) = 4
                        mWorking.OffenseLocation(10) = 5

                    ElseIf mPossession.PlayStage = 3 Then

                        mWorking.OffenseLocation(3) = 1
                        mWorking.OffenseLocation(13) = 2
                        mWorking.OffenseLocation(12) = 3
                        mWorking.OffenseLocation(2) = 4
                        mWorking.OffenseLocation(1) = 5

                    ElseIf mPossession.PlayStage = 4 Then

                        mWorking.OffenseLocation(3) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(15) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(1) = 5

                    ElseIf mPossession.PlayStage = 5 Then

                        mWorking.OffenseLocation(3) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(7) = 4
                        mWorking.OffenseLocation(14) = 5

                    End If

                ElseIf mPossession.PlayVersion = 3 Then

                    ' Version 3 puts player 1 on spot 2 and player 3 on wing 5 from stage 2
                    ' onward. Stage 4 differs from stage 3 only by player 2 moving from 3 to 15.
                    If mPossession.PlayStage = 1 Then

                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(7) = 4
                        mWorking.OffenseLocation(14) = 5

                    ElseIf mPossession.PlayStage = 2 Then

                        mWorking.OffenseLocation(2) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(5) = 3
                        mWorking.OffenseLocation(1) = 4
                        mWorking.OffenseLocation(11) = 5

                    ElseIf mPossession.PlayStage = 3 Then

                        mWorking.OffenseLocation(2) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(5) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(7) = 5

                    ElseIf mPossession.PlayStage >= 4 Then

                        mWorking.OffenseLocation(2) = 1
                        mWorking.OffenseLocation(15) = 2
                        mWorking.OffenseLocation(5) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(7) = 5

                    End If

                ElseIf mPossession.PlayVersion = 4 Then

                    ' Version 4 puts player 1 on spot 3 and player 2 on wing 4 from stage 2
                    ' onward. Stage 4 differs from stage 3 only by player 3 moving from 2 to 15.
                    If mPossession.PlayStage = 1 Then

                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(6) = 4
                        mWorking.OffenseLocation(14) = 5

                    ElseIf mPossession.PlayStage = 2 Then

                        mWorking.OffenseLocation(3) = 1
                        mWorking.OffenseLocation(4) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(1) = 4
                        mWorking.OffenseLocation(10) = 5

                    ElseIf mPossession.PlayStage = 3 Then

                        mWorking.OffenseLocation(3) = 1
                        mWorking.OffenseLocation(4) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(6) = 5

                    ElseIf mPossession.PlayStage >= 4 Then

                        mWorking.OffenseLocation(3) = 1
                        mWorking.OffenseLocation(4) = 2
                        mWorking.OffenseLocation(15) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(6) = 5

                    End If

                End If

            ' Set 4 runs five stages in versions 1 and 3 and six stages in versions 2 and 4.
            ' Stages beyond those match no branch.
            Case Is = 4

                ' Version 3 is version 1 reflected across the court. Swapping spots 2 and 3, 8 and
                ' 9, 10 and 11, and 12 and 13 in a version 1 layout gives the version 3 layout of
                ' the same stage. Version 4 relates to version 2 in the same way, so an edit to
                ' one side has a matching edit on the other.
                If mPossession.PlayVersion = 1 Then

                    If mPossession.PlayStage = 1 Then

                        mWorking.OffenseLocation(3) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(9) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(11) = 5

                    ElseIf mPossession.PlayStage = 2 Then

                        ' Stage 2 moves one player only: player 4 comes up from low block 12 to
                        ' spot 2, and the others hold their stage 1 spots.
                        mWorking.OffenseLocation(3) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(9) = 3
                        mWorking.OffenseLocation(2) = 4
                        mWorking.OffenseLocation(11) = 5

                    ElseIf mPossession.PlayStage = 3 Then

                        mWorking.OffenseLocation(12) = 1
                        mWorking.OffenseLocation(13) = 2
                        mWorking.OffenseLocation(10) = 3
                        mWorking.OffenseLocation(2) = 4
                        mWorking.OffenseLocation(1) = 5

                    ElseIf mPossession.PlayStage = 4 Then

                        mWorking.OffenseLocation(8) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(10) = 3
                        mWorking.OffenseLocation(2) = 4
                        mWorking.OffenseLocation(1) = 5

                    ElseIf mPossession.PlayStage = 5 Then

                        mWorking.OffenseLocation(11) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(1) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(12) = 5

                    End If

                ElseIf mPossession.PlayVersion = 2 Then

                    ' Version 2 runs to stage 6. There players 3 and 4 end on the two low blocks
                    ' and player 5 on 10.
                    If mPossession.PlayStage = 1 Then

                        mWorking.OffenseLocation(11) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(1) = 3
                        mWorking.OffenseLocation(9) = 4
                        mWorking.OffenseLocation(2) = 5

                    ElseIf mPossession.PlayStage = 2 Then

                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(12) = 2
                        mWorking.OffenseLocation(13) = 3
                        mWorking.OffenseLocation(10) = 4
                        mWorking.OffenseLocation(2) = 5

                    ElseIf mPossession.PlayStage = 3 Then

                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(8) = 2
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(10) = 4
                        mWorking.OffenseLocation(2) = 5

                    ElseIf mPossession.PlayStage = 4 Then

                        mWorking.OffenseLocation(12) = 1
                        mWorking.OffenseLocation(11) = 2
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(1) = 4
                        mWorking.OffenseLocation(13) = 5

                    ElseIf mPossession.PlayStage = 5 Then

                        mWorking.OffenseLocation(2) = 1
                        mWorking.OffenseLocation(11) = 2
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(1) = 4
                        mWorking.OffenseLocation(9) = 5

                    ElseIf mPossession.PlayStage = 6 Then

                        mWorking.OffenseLocation(2) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(12) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(10) = 5

                    End If

                ElseIf mPossession.PlayVersion = 3 Then

                    If mPossession.PlayStage = 1 Then

                        mWorking.OffenseLocation(2) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(8) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(10) = 5

                    ElseIf mPossession.PlayStage = 2 Then

                        mWorking.OffenseLocation(2) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(8) = 3
                        mWorking.OffenseLocation(3) = 4
                        mWorking.OffenseLocation(10) = 5

                    ElseIf mPossession.PlayStage = 3 Then

                        mWorking.OffenseLocation(13) = 1
                        mWorking.OffenseLocation(12) = 2
                        mWorking.OffenseLocation(11) = 3
                        mWorking.OffenseLocation(3) = 4
                        mWorking.OffenseLocation(1) = 5

                    ElseIf mPossession.PlayStage = 4 Then

                        mWorking.OffenseLocation(9) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(11) = 3
                        mWorking.OffenseLocation(3) = 4
                        mWorking.OffenseLocation(1) = 5

                    ElseIf mPossession.PlayStage = 5 Then

                        mWorking.OffenseLocation(10) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(1) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(13) = 5

                    End If

                ElseIf mPossession.PlayVersion = 4 Then

                    ' Version 4 opens with player 1 on 10 and player 4 on high post 8, the
                    ' reflection of version 2's 11 and 9.
                    If mPossession.PlayStage = 1 Then

                        mWorking.OffenseLocation(10) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(1) = 3
                        mWorking.OffenseLocation(8) = 4
                        mWorking.OffenseLocation(3) = 5

                    ElseIf mPossession.PlayStage = 2 Then

                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(13) = 2
                        mWorking.OffenseLocation(12) = 3
                        mWorking.OffenseLocation(11) = 4
                        mWorking.OffenseLocation(3) = 5

                    ElseIf mPossession.PlayStage = 3 Then

                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(9) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(11) = 4
                        mWorking.OffenseLocation(3) = 5

                    ElseIf mPossession.PlayStage = 4 Then

                        mWorking.OffenseLocation(13) = 1
                        mWorking.OffenseLocation(10) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(1) = 4
                        mWorking.OffenseLocation(12) = 5

                    ElseIf mPossession.PlayStage = 5 Then

                        mWorking.OffenseLocation(3) = 1
                        mWorking.OffenseLocation(10) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(1) = 4
                        mWorking.OffenseLocation(8) = 5

                    ElseIf mPossession.PlayStage = 6 Then

                        mWorking.OffenseLocation(3) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(13) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(11) = 5

                    End If

                End If

            ' Set 5 runs six stages in versions 1 and 2 and seven stages in versions 3 and 4.
            Case Is = 5

                ' Versions 1 and 2 share layouts three stages apart. Version 1's stages 5 and 6
                ' are version 2's stages 2 and 3, and version 2's stages 5 and 6 are version 1's
                ' stages 2 and 3. At stage 4 they differ only in which of players 4 and 5 takes
                ' low block 12.
                If mPossession.PlayVersion = 1 Then

                    If mPossession.PlayStage = 1 Then

                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(4) = 4
                        mWorking.OffenseLocation(13) = 5

                    ElseIf mPossession.PlayStage = 2 Then

                        ' Stage 2 rotates three players among spots 1, 2 and 4: player 1 goes to
                        ' 4, player 2 to 1 and player 4 to 2. Players 3 and 5 stay on 3 and 13.
                        mWorking.OffenseLocation(4) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(2) = 4
                        mWorking.OffenseLocation(13) = 5

                    ElseIf mPossession.PlayStage = 3 Then

                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(12) = 2
                        mWorking.OffenseLocation(5) = 3
                        mWorking.OffenseLocation(2) = 4
                        mWorking.OffenseLocation(13) = 5

                    ElseIf mPossession.PlayStage = 4 Then

                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(13) = 5

                    ElseIf mPossession.PlayStage = 5 Then

                        mWorking.OffenseLocation(5) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(1) = 3
                        mWorking.OffenseLocation(3) = 4
                        mWorking.OffenseLocation(12) = 5

                    ElseIf mPossession.PlayStage = 6 Then

                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(4) = 2
                        mWorking.OffenseLocation(13) = 3
                        mWorking.OffenseLocation(3) = 4
                        mWorking.OffenseLocation(12) = 5

                    End If

                ElseIf mPossession.PlayVersion = 2 Then

                    If mPossession.PlayStage = 1 Then

                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(5) = 4
                        mWorking.OffenseLocation(12) = 5

                    ElseIf mPossession.PlayStage = 2 Then

                        mWorking.OffenseLocation(5) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(1) = 3
                        mWorking.OffenseLocation(3) = 4
                        mWorking.OffenseLocation(12) = 5

                    ElseIf mPossession.PlayStage = 3 Then

                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(4) = 2
                        mWorking.OffenseLocation(13) = 3
                        mWorking.OffenseLocation(3) = 4
                        mWorking.OffenseLocation(12) = 5

                    ElseIf mPossession.PlayStage = 4 Then

                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(12) = 5

                    ElseIf mPossession.PlayStage = 5 Then

                        mWorking.OffenseLocation(4) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(2) = 4
                        mWorking.OffenseLocation(13) = 5

                    ElseIf mPossession.PlayStage = 6 Then

                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(12) = 2
                        mWorking.OffenseLocation(5) = 3
                        mWorking.OffenseLocation(2) = 4
                        mWorking.OffenseLocation(13) = 5

                    End If

                ElseIf mPossession.PlayVersion = 3 Then

                    ' Versions 3 and 4 run to stage 7. In version 3 player 1 ends on low block 13,
                    ' and player 5 goes from 12 to 10 for three stages and then to 11 for three.
                    If mPossession.PlayStage = 1 Then

                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(7) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(3) = 4
                        mWorking.OffenseLocation(12) = 5

                    ElseIf mPossession.PlayStage = 2 Then

                        mWorking.OffenseLocation(5) = 1
                        mWorking.OffenseLocation(7) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(3) = 4
                        mWorking.OffenseLocation(10) = 5

                    ElseIf mPossession.PlayStage = 3 Then

                        mWorking.OffenseLocation(5) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(12) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(10) = 5

                    ElseIf mPossession.PlayStage = 4 Then

                        mWorking.OffenseLocation(5) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(4) = 3
                        mWorking.OffenseLocation(2) = 4
                        mWorking.OffenseLocation(10) = 5

                    ElseIf mPossession.PlayStage = 5 Then

                        mWorking.OffenseLocation(3) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(12) = 3
                        mWorking.OffenseLocation(2) = 4
                        mWorking.OffenseLocation(11) = 5

                    ElseIf mPossession.PlayStage = 6 Then

                        mWorking.OffenseLocation(3) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(4) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(11) = 5

                    ElseIf mPossession.PlayStage = 7 Then

                        mWorking.OffenseLocation(13) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(4) = 3
                        mWorking.OffenseLocation(6) = 4
                        mWorking.OffenseLocation(11) = 5

                    End If

                ElseIf mPossession.PlayVersion = 4 Then

                    ' In version 4 player 1 ends on low block 12, and player 5 goes from 13 to 11
                    ' for three stages and then to 10 for three.
                    If mPossession.PlayStage = 1 Then

                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(6) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(3) = 4
                        mWorking.OffenseLocation(13) = 5

                    ElseIf mPossession.PlayStage = 2 Then

                        mWorking.OffenseLocation(4) = 1
                        mWorking.OffenseLocation(6) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(3) = 4
                        mWorking.OffenseLocation(11) = 5

                    ElseIf mPossession.PlayStage = 3 Then

                        mWorking.OffenseLocation(4) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(12) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(11) = 5

                    ElseIf mPossession.PlayStage = 4 Then

                        mWorking.OffenseLocation(4) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(5) = 4
                        mWorking.OffenseLocation(11) = 5

                    ElseIf mPossession.PlayStage = 5 Then

                        mWorking.OffenseLocation(2) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(10) = 5

                    ElseIf mPossession.PlayStage = 6 Then

                        mWorking.OffenseLocation(2) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(13) = 3
                        mWorking.OffenseLocation(5) = 4
                        mWorking.OffenseLocation(10) = 5

                    ElseIf mPossession.PlayStage = 7 Then

                        mWorking.OffenseLocation(12) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(7) = 3
                        mWorking.OffenseLocation(5) = 4
                        mWorking.OffenseLocation(10) = 5

                    End If

                End If

            ' Set 6 runs six stages in every version. Stage 1 is the same in all four versions.
            Case Is = 6

                ' Version 1 uses one layout for both stage 3 and stage 4, and version 2 does the
                ' same. In those versions one stage passes without anyone moving.
                If mPossession.PlayVersion = 1 Then

                    If mPossession.PlayStage = 1 Then

                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(12) = 5

                    ElseIf mPossession.PlayStage = 2 Then

                        mWorking.OffenseLocation(4) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(12) = 5

                    ElseIf mPossession.PlayStage = 3 Then

                        mWorking.OffenseLocation(2) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(4) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(12) = 5

                    ElseIf mPossession.PlayStage = 4 Then

                        mWorking.OffenseLocation(2) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(4) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(12) = 5

                    ElseIf mPossession.PlayStage = 5 Then

                        ' Stage 5 is the first stage of version 1 that moves players 4 and 5 off
                        ' spots 13 and 12, sending them to 11 and 15. Stage 6 keeps player 4 on 11
                        ' and returns player 5 to 12.
                        mWorking.OffenseLocation(2) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(4) = 3
                        mWorking.OffenseLocation(11) = 4
                        mWorking.OffenseLocation(15) = 5

                    ElseIf mPossession.PlayStage = 6 Then

                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(11) = 4
                        mWorking.OffenseLocation(12) = 5

                    End If

                ElseIf mPossession.PlayVersion = 2 Then

                    If mPossession.PlayStage = 1 Then

                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(12) = 5

                    ElseIf mPossession.PlayStage = 2 Then

                        mWorking.OffenseLocation(5) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(1) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(12) = 5

                    ElseIf mPossession.PlayStage = 3 Then

                        mWorking.OffenseLocation(3) = 1
                        mWorking.OffenseLocation(5) = 2
                        mWorking.OffenseLocation(1) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(12) = 5

                    ElseIf mPossession.PlayStage = 4 Then

                        mWorking.OffenseLocation(3) = 1
                        mWorking.OffenseLocation(5) = 2
                        mWorking.OffenseLocation(1) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(12) = 5

                    ElseIf mPossession.PlayStage = 5 Then

                        mWorking.OffenseLocation(3) = 1
                        mWorking.OffenseLocation(5) = 2
                        mWorking.OffenseLocation(1) = 3
                        mWorking.OffenseLocation(15) = 4
                        mWorking.OffenseLocation(10) = 5

                    ElseIf mPossession.PlayStage = 6 Then

                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(10) = 5

                    End If

                ElseIf mPossession.PlayVersion = 3 Then

                    ' Versions 3 and 4 end at stage 6 on the layout they opened with. Stage 2 of
                    ' version 3 equals stage 2 of version 1.
                    If mPossession.PlayStage = 1 Then

                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(12) = 5

                    ElseIf mPossession.PlayStage = 2 Then

                        mWorking.OffenseLocation(4) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(12) = 5

                    ElseIf mPossession.PlayStage = 3 Then

                        mWorking.OffenseLocation(3) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(6) = 3
                        mWorking.OffenseLocation(11) = 4
                        mWorking.OffenseLocation(12) = 5

                    ElseIf mPossession.PlayStage = 4 Then

                        mWorking.OffenseLocation(2) = 1
                        mWorking.OffenseLocation(5) = 2
                        mWorking.OffenseLocation(1) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(14) = 5

                    ElseIf mPossession.PlayStage = 5 Then

                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(14) = 5

                    ElseIf mPossession.PlayStage = 6 Then

                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(12) = 5

                    End If

                ElseIf mPossession.PlayVersion = 4 Then

                    ' Stage 2 of version 4 equals stage 2 of version 2. The four versions
                    ' therefore pair off in their first move before they part.
                    If mPossession.PlayStage = 1 Then

                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(12) = 5

                    ElseIf mPossession.PlayStage = 2 Then

                        mWorking.OffenseLocation(5) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(1) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(12) = 5

                    ElseIf mPossession.PlayStage = 3 Then

                        mWorking.OffenseLocation(2) = 1
                        mWorking.OffenseLocation(7) = 2
                        mWorking.OffenseLocation(1) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(10) = 5

                    ElseIf mPossession.PlayStage = 4 Then

                        mWorking.OffenseLocation(3) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(4) = 3
                        mWorking.OffenseLocation(14) = 4
                        mWorking.OffenseLocation(12) = 5

                    ElseIf mPossession.PlayStage = 5 Then

                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(14) = 4
                        mWorking.OffenseLocation(12) = 5

                    ElseIf mPossession.PlayStage = 6 Then

                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(12) = 5

                    End If

                End If

            ' Set 7 runs six stages in every version. Versions 1 and 2 share one opening layout,
            ' and versions 3 and 4 share another.
            Case Is = 7

                ' In version 1 player 1 moves to spot 3 at stage 2 and holds it through stage 5.
                ' He returns to spot 1 at stage 6.
                If mPossession.PlayVersion = 1 Then

                    If mPossession.PlayStage = 1 Then

                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(12) = 5

                    ElseIf mPossession.PlayStage = 2 Then

                        mWorking.OffenseLocation(3) = 1
                        mWorking.OffenseLocation(12) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(1) = 4
                        mWorking.OffenseLocation(4) = 5

                    ElseIf mPossession.PlayStage = 3 Then

                        mWorking.OffenseLocation(3) = 1
                        mWorking.OffenseLocation(6) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(1) = 4
                        mWorking.OffenseLocation(4) = 5

                    ElseIf mPossession.PlayStage = 4 Then

                        mWorking.OffenseLocation(3) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(13) = 3
                        mWorking.OffenseLocation(6) = 4
                        mWorking.OffenseLocation(2) = 5

                    ElseIf mPossession.PlayStage = 5 Then

                        mWorking.OffenseLocation(3) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(13) = 3
                        mWorking.OffenseLocation(4) = 4
                        mWorking.OffenseLocation(2) = 5

                    ElseIf mPossession.PlayStage = 6 Then

                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(12) = 3
                        mWorking.OffenseLocation(4) = 4
                        mWorking.OffenseLocation(2) = 5

                    End If

                ElseIf mPossession.PlayVersion = 2 Then

                    ' Version 2 does the same on spot 2: player 1 stands there from stage 2 to
                    ' stage 5 and is back on spot 1 at stage 6.
                    If mPossession.PlayStage = 1 Then

                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(12) = 5

                    ElseIf mPossession.PlayStage = 2 Then

                        mWorking.OffenseLocation(2) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(13) = 3
                        mWorking.OffenseLocation(5) = 4
                        mWorking.OffenseLocation(1) = 5

                    ElseIf mPossession.PlayStage = 3 Then

                        mWorking.OffenseLocation(2) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(7) = 3
                        mWorking.OffenseLocation(5) = 4
                        mWorking.OffenseLocation(1) = 5

                    ElseIf mPossession.PlayStage = 4 Then

                        mWorking.OffenseLocation(2) = 1
                        mWorking.OffenseLocation(12) = 2
                        mWorking.OffenseLocation(1) = 3
                        mWorking.OffenseLocation(3) = 4
                        mWorking.OffenseLocation(7) = 5

                    ElseIf mPossession.PlayStage = 5 Then

                        mWorking.OffenseLocation(2) = 1
                        mWorking.OffenseLocation(12) = 2
                        mWorking.OffenseLocation(1) = 3
                        mWorking.OffenseLocation(4) = 4
                        mWorking.OffenseLocation(5) = 5

                    ElseIf mPossession.PlayStage = 6 Then

                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(13) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(3) = 4
                        mWorking.OffenseLocation(5) = 5

                    End If

                ElseIf mPossession.PlayVersion = 3 Then

                    ' In version 3 player 1 alternates between spot 1 and low block 13 in the
                    ' rhythm 1, 13, 13, 1, 1, 13.
                    If mPossession.PlayStage = 1 Then

                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(10) = 2
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(2) = 4
                        mWorking.OffenseLocation(11) = 5

                    ElseIf mPossession.PlayStage = 2 Then

                        mWorking.OffenseLocation(13) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(10) = 4
                        mWorking.OffenseLocation(1) = 5

                    ElseIf mPossession.PlayStage = 3 Then

                        mWorking.OffenseLocation(13) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(9) = 3
                        mWorking.OffenseLocation(10) = 4
                        mWorking.OffenseLocation(1) = 5

                    ElseIf mPossession.PlayStage = 4 Then

                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(12) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(9) = 5

                    ElseIf mPossession.PlayStage = 5 Then

                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(10) = 3
                        mWorking.OffenseLocation(3) = 4
                        mWorking.OffenseLocation(11) = 5

                    ElseIf mPossession.PlayStage = 6 Then

                        mWorking.OffenseLocation(13) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(3) = 4
                        mWorking.OffenseLocation(11) = 5

                    End If

                ElseIf mPossession.PlayVersion = 4 Then

                    ' Version 4 follows the same rhythm with low block 12: player 1 goes 1, 12,
                    ' 12, 1, 1, 12.
                    If mPossession.PlayStage = 1 Then

                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(10) = 2
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(2) = 4
                        mWorking.OffenseLocation(11) = 5

                    ElseIf mPossession.PlayStage = 2 Then

                        mWorking.OffenseLocation(12) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(11) = 3
                        mWorking.OffenseLocation(2) = 4
                        mWorking.OffenseLocation(3) = 5

                    ElseIf mPossession.PlayStage = 3 Then

                        mWorking.OffenseLocation(12) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(11) = 3
                        mWorking.OffenseLocation(8) = 4
                        mWorking.OffenseLocation(3) = 5

                    ElseIf mPossession.PlayStage = 4 Then

                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(8) = 2
                        mWorking.OffenseLocation(12) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(3) = 5

                    ElseIf mPossession.PlayStage = 5 Then

                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(10) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(11) = 4
                        mWorking.OffenseLocation(3) = 5

                    ElseIf mPossession.PlayStage = 6 Then

                        mWorking.OffenseLocation(12) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(3) = 4
                        mWorking.OffenseLocation(10) = 5

                    End If

                End If

            ' From stage 2 on, sets 8 to 10 key the layout on where the ball is, not on the stage.
            ' BallPosition here still holds the spot found at the end of the previous call; it is
            ' only recomputed after this Select.
            Case Is = 8

                ' One draw serves the whole call. It is compared with a single player's PrefPerim
                ' to choose between a wing spot and a high-post spot. With PrefPerim 60, draws of
                ' 1 to 60 put him on the wing.
                rndnbr = RandomRange(1, 100)

                ' The test accepts 1 or 2, so these two versions run identical code, as 3 and 4 do
                ' below. A PlayVersion outside 1 to 4 matches neither branch and leaves the court
                ' empty.
                If mPossession.PlayVersion = 1 Or mPossession.PlayVersion = 2 Then

                    ' Only stage 1 is tested by number. Every later stage falls through to the
                    ' ball-spot tests, so one layout repeats for as long as the ball stays on one
                    ' spot.
                    If mPossession.PlayStage = 1 Then

                        ' If player 3 holds the ball, this stage ends with the ball on 3, and the
                        ' next stage then takes the ball-on-3 layout.
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(4) = 2
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(13) = 5

                    ElseIf mWorking.BallPosition = 2 Then

                        ' Player 1 is put on ball spot 2 whoever holds the ball, so the ball stays
                        ' on 2 only if player 1 has it. With player 3 holding it, the scan moves
                        ' the ball to spot 3.
                        mWorking.OffenseLocation(2) = 1

                        ' Player 2 goes to wing spot 4 on a perimeter draw and to high post 8
                        ' otherwise.
                        If rndnbr <= mInGame(mWorking.Possession, 2).Rating_PrefPerim Then
                            mWorking.OffenseLocation(4) = 2
                        Else
                            mWorking.OffenseLocation(8) = 2
                        End If

                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(10) = 5

                    ElseIf mWorking.BallPosition = 3 Then

                        mWorking.OffenseLocation(2) = 1

                        ' The same choice on the other side: wing spot 5 or high post 9.
                        If rndnbr <= mInGame(mWorking.Possession, 2).Rating_PrefPerim Then
                            mWorking.OffenseLocation(5) = 2
                        Else
                            mWorking.OffenseLocation(9) = 2
                        End If

                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(11) = 4
                        mWorking.OffenseLocation(13) = 5

                    ElseIf mWorking.BallPosition = 4 Or mWorking.BallPosition = 8 Or mWorking.BallPosition = 10 Then

                        ' If player 5 holds the ball on 10, he is put back on 10 and the ball
                        ' stays there. If player 2 holds it on 10, he goes to spot 4 and the ball
                        ' goes with him.
                        mWorking.OffenseLocation(2) = 1

                        ' A ball on 4 or 10 puts player 2 on spot 4, and a ball on 8 puts him on
                        ' spot 8. The other players keep one shared layout.
                        If mWorking.BallPosition = 4 Or mWorking.BallPosition = 10 Then
                            mWorking.OffenseLocation(4) = 2
                        ElseIf mWorking.BallPosition = 8 Then
                            mWorking.OffenseLocation(8) = 2
                        End If

                        mWorking.OffenseLocation(13) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(10) = 5

                    ElseIf mWorking.BallPosition = 5 Or mWorking.BallPosition = 9 Or mWorking.BallPosition = 11 Then

                        ' For ball spots 5, 9 and 11, player 1 drops to low block 12 instead of
                        ' taking spot 2. Player 2 follows the ball side: spot 5 for a ball on 5 or
                        ' 11, and spot 9 for a ball on 9.
                        mWorking.OffenseLocation(12) = 1

                        If mWorking.BallPosition = 5 Or mWorking.BallPosition = 11 Then
                            mWorking.OffenseLocation(5) = 2
                        ElseIf mWorking.BallPosition = 9 Then
                            mWorking.OffenseLocation(9) = 2
                        End If

                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(11) = 4
                        mWorking.OffenseLocation(13) = 5

                    ElseIf mWorking.BallPosition = 12 Then

                        ' On spot 12 only ball handlers 1, 2, 4 and 5 have a layout. Any other
                        ' handler matches nothing, and the spots stay empty.
                        If mWorking.PlayerWithBall = 1 Then

                            ' Player 1 holding the ball on 12 is left on 12, so the ball stays;
                            ' player 2 goes out to spot 1.
                            mWorking.OffenseLocation(12) = 1
                            mWorking.OffenseLocation(1) = 2
                            mWorking.OffenseLocation(3) = 3
                            mWorking.OffenseLocation(11) = 4
                            mWorking.OffenseLocation(13) = 5

                        ElseIf mWorking.PlayerWithBall = 2 Then

                            ' Player 2 holding the ball on 12 is likewise left there, and player 1
                            ' moves to spot 2.
                            mWorking.OffenseLocation(2) = 1
                            mWorking.OffenseLocation(12) = 2
                            mWorking.OffenseLocation(3) = 3
                            mWorking.OffenseLocation(11) = 4
                            mWorking.OffenseLocation(13) = 5

                        ElseIf mWorking.PlayerWithBall = 4 Then

                            ' This is the same layout as a ball on 4, 8 or 10 with player 2 on
                            ' spot 4. Player 4 stands on 12 in it, so the ball stays.
                            mWorking.OffenseLocation(2) = 1
                            mWorking.OffenseLocation(4) = 2
                            mWorking.OffenseLocation(13) = 3
                            mWorking.OffenseLocation(12) = 4
                            mWorking.OffenseLocation(10) = 5

                        ElseIf mWorking.PlayerWithBall = 5 Then

                            ' Compared with the player-4 layout, players 4 and 5 trade spots 10
                            ' and 12, so the holder is again the one left on 12.
                            mWorking.OffenseLocation(2) = 1
                            mWorking.OffenseLocation(4) = 2
                            mWorking.OffenseLocation(13) = 3
                            ' In this layout player 5 is on spot 12 and player 4 on spot 10.
                            mWorking.OffenseLocation(12) = 5
                            mWorking.OffenseLocation(10) = 4

                        End If

                    ElseIf mWorking.BallPosition = 13 Then

                        ' On spot 13 only ball handlers 3 and 5 have a layout.
                        If mWorking.PlayerWithBall = 3 Then

                            ' Player 3 holding the ball on 13 gets the same layout as player 4
                            ' holding it on 12. Player 3 is on 13 in it, so the ball stays.
                            mWorking.OffenseLocation(2) = 1
                            mWorking.OffenseLocation(4) = 2
                            mWorking.OffenseLocation(13) = 3
                            mWorking.OffenseLocation(12) = 4
                            mWorking.OffenseLocation(10) = 5

                        ElseIf mWorking.PlayerWithBall = 5 Then

                            ' Player 5 holding the ball on 13 gets the ball-on-5-or-11 layout, in
                            ' which he stands on 13.
                            mWorking.OffenseLocation(12) = 1
                            mWorking.OffenseLocation(5) = 2
                            mWorking.OffenseLocation(3) = 3
                            mWorking.OffenseLocation(11) = 4
                            mWorking.OffenseLocation(13) = 5

                        End If

                    Else

                        ' Reached for ball spots with no layout above, such as 1, 6, 7, 14, 15 or
                        ' 16. None of these is one of the default spots 2, 3, 4, 12 or 13, so the
                        ' ball handler and the others never overwrite each other.
                        mWorking.OffenseLocation(mWorking.BallPosition) = mWorking.PlayerWithBall
                        ' The holder's own default spot is left empty. With player 3 holding the
                        ' ball on 6, spot 3 stays empty and the others take 2, 4, 12 and 13.
                        For i = 1 To 5

                            If mWorking.PlayerWithBall <> i Then

                                If i = 1 Then
                                    mWorking.OffenseLocation(2) = i
                                ElseIf i = 2 Then
                                    mWorking.OffenseLocation(4) = i
                                ElseIf i = 3 Then
                                    mWorking.OffenseLocation(3) = i
                                ElseIf i = 4 Then
                                    mWorking.OffenseLocation(12) = i
                                ElseIf i = 5 Then
                                    mWorking.OffenseLocation(13) = i
                                End If

                            End If

                        Next

                    End If

                ElseIf mPossession.PlayVersion = 3 Or mPossession.PlayVersion = 4 Then

                    ' Versions 3 and 4 of set 8 open with player 5 on spot 14 instead of a low
                    ' block.
                    If mPossession.PlayStage = 1 Then

                        ' Stage 1 of versions 3 and 4 leaves spot 2 empty and puts player 2 on 3.
                        ' Every listed ball-spot layout after it puts player 1 on 2 and player 2
                        ' on 3.
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(13) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(14) = 5

                    ElseIf mWorking.BallPosition = 2 Then

                        ' Compared with the stage 1 layout of these versions, only two players
                        ' move: player 1 goes to ball spot 2, and player 4 leaves low block 12 for
                        ' wing 4 or high post 8.
                        mWorking.OffenseLocation(2) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(13) = 3

                        ' Here the draw is compared with player 4's PrefPerim: spot 4 on a
                        ' perimeter draw, high post 8 otherwise.
                        If rndnbr <= mInGame(mWorking.Possession, 4).Rating_PrefPerim Then
                            mWorking.OffenseLocation(4) = 4
                        Else
                            mWorking.OffenseLocation(8) = 4
                        End If

                        mWorking.OffenseLocation(14) = 5

                    ElseIf mWorking.BallPosition = 3 Then

                        mWorking.OffenseLocation(2) = 1
                        mWorking.OffenseLocation(3) = 2

                        ' On this side the draw uses player 3's PrefPerim: spot 5 or high post 9.
                        If rndnbr <= mInGame(mWorking.Possession, 3).Rating_PrefPerim Then
                            mWorking.OffenseLocation(5) = 3
                        Else
                            mWorking.OffenseLocation(9) = 3
                        End If

                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(14) = 5

                    ElseIf mWorking.BallPosition = 4 Then

                        ' With the ball on 4, player 4 stands on the ball spot and player 5 drops
                        ' from 14 to low block 12.
                        mWorking.OffenseLocation(2) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(13) = 3
                        mWorking.OffenseLocation(4) = 4
                        mWorking.OffenseLocation(12) = 5

                    ElseIf mWorking.BallPosition = 5 Then

                        ' With the ball on 5, player 3 moves onto the ball spot, player 4 takes 12
                        ' and player 5 takes 13.
                        mWorking.OffenseLocation(2) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(5) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(13) = 5

                    ElseIf mWorking.BallPosition = 8 Then

                        ' The same layout as a ball on 4, except that player 4 stands on high post
                        ' 8.
                        mWorking.OffenseLocation(2) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(13) = 3
                        mWorking.OffenseLocation(8) = 4
                        mWorking.OffenseLocation(12) = 5

                    ElseIf mWorking.BallPosition = 9 Then

                        ' The same layout as a ball on 5, except that player 3 stands on high post
                        ' 9.
                        mWorking.OffenseLocation(2) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(9) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(13) = 5

                    ElseIf mWorking.BallPosition = 12 Then

                        ' On spot 12 only ball handlers 4 and 5 have a layout.
                        If mWorking.PlayerWithBall = 4 Then
                            ' Player 4 holding the ball on 12 gets the ball-on-5 layout, in which
                            ' he stands on 12.
                            mWorking.OffenseLocation(2) = 1
                            mWorking.OffenseLocation(3) = 2
                            mWorking.OffenseLocation(5) = 3
                            mWorking.OffenseLocation(12) = 4
                            mWorking.OffenseLocation(13) = 5
                        ElseIf mWorking.PlayerWithBall = 5 Then
                            ' Player 5 holding the ball on 12 gets the ball-on-4 layout, in which
                            ' he stands on 12.
                            mWorking.OffenseLocation(2) = 1
                            mWorking.OffenseLocation(3) = 2
                            mWorking.OffenseLocation(13) = 3
                            mWorking.OffenseLocation(4) = 4
                            mWorking.OffenseLocation(12) = 5
                        End If

                    ElseIf mWorking.BallPosition = 13 Then

                        ' On spot 13 only ball handlers 3 and 5 have a layout.
                        If mWorking.PlayerWithBall = 3 Then
                            ' Player 3 holding the ball on 13 also gets the ball-on-4 layout,
                            ' where he stands on 13.
                            mWorking.OffenseLocation(2) = 1
                            mWorking.OffenseLocation(3) = 2
                            mWorking.OffenseLocation(13) = 3
                            mWorking.OffenseLocation(4) = 4
                            mWorking.OffenseLocation(12) = 5
                        ElseIf mWorking.PlayerWithBall = 5 Then
                            ' Player 5 holding the ball on 13 gets the ball-on-5 layout, where he
                            ' stands on 13.
                            mWorking.OffenseLocation(2) = 1
                            mWorking.OffenseLocation(3) = 2
                            mWorking.OffenseLocation(5) = 3
                            mWorking.OffenseLocation(12) = 4
                            mWorking.OffenseLocation(13) = 5
                        End If

                    ElseIf mWorking.BallPosition = 14 Then

                        ' A ball on 14 takes the stage 1 layout of these versions, with player 1
                        ' moved from spot 1 to spot 2.
                        mWorking.OffenseLocation(2) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(13) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(14) = 5

                    Else

                        ' Reached for ball spots 1, 6, 7, 10, 11, 15 or 16. None is a default
                        ' spot, so no player is overwritten.
                        mWorking.OffenseLocation(mWorking.BallPosition) = mWorking.PlayerWithBall
                        ' In these versions, ball spots 10 and 11 fall through to this branch,
                        ' while versions 1 and 2 give 10 and 11 their own layouts.
                        For i = 1 To 5

                            If mWorking.PlayerWithBall <> i Then

                                If i = 1 Then
                                    mWorking.OffenseLocation(2) = i
                                ElseIf i = 2 Then
                                    mWorking.OffenseLocation(4) = i
                                ElseIf i = 3 Then
                                    mWorking.OffenseLocation(3) = i
                                ElseIf i = 4 Then
                                    mWorking.OffenseLocation(12) = i
                                ElseIf i = 5 Then
                                    mWorking.OffenseLocation(13) = i
                                End If

                            End If

                        Next

                    End If

                End If

            ' Set 9 has no stage-1 layout of its own; every stage is keyed on BallPosition.
            Case Is = 9

                ' Drawn on every call, although only versions 1 and 2 read it, and only for a ball
                ' on 2 or 3.
                rndnbr = RandomRange(1, 100)

                If mPossession.PlayVersion = 1 Or mPossession.PlayVersion = 2 Then

                    ' With no stage test, the first call of set 9 uses whatever BallPosition the
                    ' possession already has. The ball-on-1 layout here is the same as the
                    ' fallback defaults below.
                    If mWorking.BallPosition = 1 Then

                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(14) = 5

                    ElseIf mWorking.BallPosition = 2 Then

                        ' With the ball on 2, player 3 cuts to 7 and player 5 to 10, while the
                        ' draw chooses player 4's spot.
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(7) = 3

                        ' The wing-or-high-post choice uses player 4's PrefPerim on both sides:
                        ' spot 4 or 8 here, and spot 5 or 9 for a ball on 3.
                        If rndnbr <= mInGame(mWorking.Possession, 4).Rating_PrefPerim Then
                            mWorking.OffenseLocation(4) = 4
                        Else
                            mWorking.OffenseLocation(8) = 4
                        End If

                        mWorking.OffenseLocation(10) = 5

                    ElseIf mWorking.BallPosition = 3 Then

                        ' A ball on 3 is the same move on the other side: player 2 cuts to 6 and
                        ' player 5 goes to 11, while player 3 stays on 3.
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(6) = 2
                        mWorking.OffenseLocation(3) = 3

                        If rndnbr <= mInGame(mWorking.Possession, 4).Rating_PrefPerim Then
                            mWorking.OffenseLocation(5) = 4
                        Else
                            mWorking.OffenseLocation(9) = 4
                        End If

                        mWorking.OffenseLocation(11) = 5

                    ElseIf mWorking.BallPosition = 4 Or mWorking.BallPosition = 12 Then

                        ' A ball on 4 and a ball on 12 take one layout, with player 4 on 4 and
                        ' player 5 on 12.
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(10) = 3
                        mWorking.OffenseLocation(4) = 4
                        mWorking.OffenseLocation(12) = 5

                    ElseIf mWorking.BallPosition = 5 Then

                        ' With the ball on 5, player 4 stands on the ball spot, player 2 goes to
                        ' 11 and player 5 to low block 13.
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(11) = 2
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(5) = 4
                        mWorking.OffenseLocation(13) = 5

                    ElseIf mWorking.BallPosition = 6 Or mWorking.BallPosition = 9 Then

                        ' A ball on 6 or 9 takes the ball-on-3 layout as it is when player 4 draws
                        ' high post 9.
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(6) = 2
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(9) = 4
                        mWorking.OffenseLocation(11) = 5

                    ElseIf mWorking.BallPosition = 7 Or mWorking.BallPosition = 8 Then

                        ' A ball on 7 or 8 takes the ball-on-2 layout as it is when player 4 draws
                        ' high post 8.
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(7) = 3
                        mWorking.OffenseLocation(8) = 4
                        mWorking.OffenseLocation(10) = 5

                    ElseIf mWorking.BallPosition = 10 Then

                        ' On spot 10 only ball handlers 3 and 5 have a layout.
                        If mWorking.PlayerWithBall = 3 Then
                            ' Player 3 holding the ball on 10 gets the ball-on-4 layout, in which
                            ' he stands on 10.
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(2) = 2
                            mWorking.OffenseLocation(10) = 3
                            mWorking.OffenseLocation(4) = 4
                            mWorking.OffenseLocation(12) = 5
                        ElseIf mWorking.PlayerWithBall = 5 Then
                            ' Player 5 holding the ball on 10 gets the ball-on-7-or-8 layout, in
                            ' which he stands on 10.
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(2) = 2
                            mWorking.OffenseLocation(7) = 3
                            mWorking.OffenseLocation(8) = 4
                            mWorking.OffenseLocation(10) = 5
                        End If

                    ElseIf mWorking.BallPosition = 11 Then

                        ' On spot 11 only ball handlers 2 and 5 have a layout.
                        If mWorking.PlayerWithBall = 2 Then
                            ' Player 2 holding the ball on 11 gets the ball-on-5 layout, where he
                            ' stands on 11.
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(11) = 2
                            mWorking.OffenseLocation(3) = 3
                            mWorking.OffenseLocation(5) = 4
                            mWorking.OffenseLocation(13) = 5
                        ElseIf mWorking.PlayerWithBall = 5 Then
                            ' Player 5 holding the ball on 11 gets the ball-on-6-or-9 layout,
                            ' where he stands on 11.
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(6) = 2
                            mWorking.OffenseLocation(3) = 3
                            mWorking.OffenseLocation(9) = 4
                            mWorking.OffenseLocation(11) = 5
                        End If

                    ElseIf mWorking.BallPosition = 13 Then

                        ' On spot 13 only ball handlers 4 and 5 have a layout.
                        If mWorking.PlayerWithBall = 4 Then
                            ' Player 4 holding the ball on 13 gets the ball-on-1 layout, where he
                            ' stands on 13.
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(2) = 2
                            mWorking.OffenseLocation(3) = 3
                            mWorking.OffenseLocation(13) = 4
                            mWorking.OffenseLocation(14) = 5
                        ElseIf mWorking.PlayerWithBall = 5 Then
                            ' Player 5 holding the ball on 13 gets the ball-on-5 layout, where he
                            ' stands on 13.
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(11) = 2
                            mWorking.OffenseLocation(3) = 3
                            mWorking.OffenseLocation(5) = 4
                            mWorking.OffenseLocation(13) = 5
                        End If

                    ElseIf mWorking.BallPosition = 14 Then

                        ' A ball on 14 takes the ball-on-1 layout again, in which player 5 stands
                        ' on 14.
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(14) = 5

                    Else

                        ' Versions 1 and 2 list ball spots 1 to 14, so this is reached only for
                        ' 15, 16 or an unset position. The default spots 1, 2, 3, 13 and 14 are
                        ' none of those.
                        mWorking.OffenseLocation(mWorking.BallPosition) = mWorking.PlayerWithBall
                        For i = 1 To 5

                            If mWorking.PlayerWithBall <> i Then

                                If i = 1 Then
                                    mWorking.OffenseLocation(1) = i
                                ElseIf i = 2 Then
                                    mWorking.OffenseLocation(2) = i
                                ElseIf i = 3 Then
                                    mWorking.OffenseLocation(3) = i
                                ElseIf i = 4 Then
                                    mWorking.OffenseLocation(13) = i
                                ElseIf i = 5 Then
                                    mWorking.OffenseLocation(14) = i
                                End If

                            End If

                        Next

                    End If

                ElseIf mPossession.PlayVersion = 3 Or mPossession.PlayVersion = 4 Then

                    ' A ball on 12 or 13 shares the base layout, so the ball ends on its holder's
                    ' spot in it. With player 2 holding, the ball moves to spot 2; with player 4
                    ' holding on 13, it stays.
                    If mWorking.BallPosition = 1 Or mWorking.BallPosition = 12 Or mWorking.BallPosition = 13 Then

                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(14) = 5

                    ElseIf mWorking.BallPosition = 2 Then

                        ' With the ball on 2, player 3 leaves spot 3 for 14 and player 5 drops
                        ' from 14 to 12.
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(14) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(12) = 5

                    ElseIf mWorking.BallPosition = 3 Then

                        ' With the ball on 3, player 2 leaves spot 2 for 14 and player 5 drops to
                        ' 12, the same move on the other side.
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(14) = 2
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(12) = 5

                    ElseIf mWorking.BallPosition = 14 Then

                        ' On spot 14, players 1 and 4 always take spots 1 and 13. Players 2, 3 and
                        ' 5 fill 2, 3, 12 and 14 according to who holds the ball. If player 1 or 4
                        ' holds it, only those two are placed.
                        mWorking.OffenseLocation(1) = 1
                        ' For example, with player 3 holding the ball: player 2 is on 2, player 3
                        ' on 14 and player 5 on 12, so the ball stays on 14.
                        If mWorking.PlayerWithBall = 2 Then
                            mWorking.OffenseLocation(14) = 2
                            mWorking.OffenseLocation(3) = 3
                            mWorking.OffenseLocation(12) = 5
                        ElseIf mWorking.PlayerWithBall = 3 Then
                            mWorking.OffenseLocation(2) = 2
                            mWorking.OffenseLocation(14) = 3
                            mWorking.OffenseLocation(12) = 5
                        ElseIf mWorking.PlayerWithBall = 5 Then
                            mWorking.OffenseLocation(2) = 2
                            mWorking.OffenseLocation(3) = 3
                            mWorking.OffenseLocation(14) = 5
                        End If
                        mWorking.OffenseLocation(13) = 4

                    Else

                        ' Reached for ball spots 4 to 11, 15 or 16. None of them is a default
                        ' spot, so no player is overwritten.
                        mWorking.OffenseLocation(mWorking.BallPosition) = mWorking.PlayerWithBall
                        For i = 1 To 5

                            If mWorking.PlayerWithBall <> i Then

                                If i = 1 Then
                                    mWorking.OffenseLocation(1) = i
                                ElseIf i = 2 Then
                                    mWorking.OffenseLocation(2) = i
                                ElseIf i = 3 Then
                                    mWorking.OffenseLocation(3) = i
                                ElseIf i = 4 Then
                                    mWorking.OffenseLocation(13) = i
                                ElseIf i = 5 Then
                                    mWorking.OffenseLocation(14) = i
                                End If

                            End If

                        Next

                    End If

                End If

            ' Set 10 tests no stage in either pair of versions, so its layout depends on
            ' BallPosition from its first call.
            Case Is = 10

                ' The draw is used only in versions 1 and 2, against player 2's PrefPerim.
                rndnbr = RandomRange(1, 100)

                If mPossession.PlayVersion = 1 Or mPossession.PlayVersion = 2 Then

                    ' A ball on 1 gives the same layout as the fallback defaults below: spots 1,
                    ' 2, 3, 12 and 13 for players 1 to 5.
                    If mWorking.BallPosition = 1 Then

                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(13) = 5

                    ElseIf mWorking.BallPosition = 2 Or mWorking.BallPosition = 12 Then

                        ' A ball on 2 and a ball on 12 take one layout. Player 1 moves onto spot
                        ' 2, and player 2 steps out to wing 4 or up to high post 8.
                        mWorking.OffenseLocation(2) = 1

                        If rndnbr <= mInGame(mWorking.Possession, 2).Rating_PrefPerim Then
                            mWorking.OffenseLocation(4) = 2
                        Else
                            mWorking.OffenseLocation(8) = 2
                        End If

                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(13) = 5

                    ElseIf mWorking.BallPosition = 3 Or mWorking.BallPosition = 13 Then

                        ' The same shape on the 3 side, but player 1 still goes to spot 2, because
                        ' player 3 keeps spot 3.
                        mWorking.OffenseLocation(2) = 1

                        If rndnbr <= mInGame(mWorking.Possession, 2).Rating_PrefPerim Then
                            mWorking.OffenseLocation(5) = 2
                        Else
                            mWorking.OffenseLocation(9) = 2
                        End If

                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(13) = 5

                    ElseIf mWorking.BallPosition = 4 Then

                        ' For a ball on 4, 5, 8 or 9, player 2 stands on the ball spot and the
                        ' rest keep the base spots 1, 3, 12 and 13.
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(4) = 2
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(13) = 5

                    ElseIf mWorking.BallPosition = 5 Then

                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(5) = 2
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(13) = 5

                    ElseIf mWorking.BallPosition = 8 Then

                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(8) = 2
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(13) = 5

                    ElseIf mWorking.BallPosition = 9 Then

                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(9) = 2
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(13) = 5

                    Else

                        ' Reached for ball spots 6, 7, 10, 11, 14, 15 or 16. None is a default
                        ' spot, so no player is overwritten.
                        mWorking.OffenseLocation(mWorking.BallPosition) = mWorking.PlayerWithBall
                        ' Ball spots 10 and 11 have their own layouts in set 9 but land here in
                        ' set 10.
                        For i = 1 To 5

                            If mWorking.PlayerWithBall <> i Then

                                If i = 1 Then
                                    mWorking.OffenseLocation(1) = i
                                ElseIf i = 2 Then
                                    mWorking.OffenseLocation(2) = i
                                ElseIf i = 3 Then
                                    mWorking.OffenseLocation(3) = i
                                ElseIf i = 4 Then
                                    mWorking.OffenseLocation(12) = i
                                ElseIf i = 5 Then
                                    mWorking.OffenseLocation(13) = i
                                End If

                            End If

                        Next

                    End If

                ElseIf mPossession.PlayVersion = 3 Or mPossession.PlayVersion = 4 Then

                    ' Versions 3 and 4 move player 1 to the wing on the ball side: spot 4 for a
                    ' ball on 2, 4 or 12, and spot 5 for a ball on 3, 5 or 13.
                    If mWorking.BallPosition = 1 Or mWorking.BallPosition = 14 Then

                        ' A ball on 1 or 14 takes the base layout of these versions, with player 5
                        ' on 14. It is the same as set 9's fallback defaults.
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(14) = 5

                    ElseIf mWorking.BallPosition = 2 Then

                        mWorking.OffenseLocation(4) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(14) = 5

                    ElseIf mWorking.BallPosition = 3 Then

                        mWorking.OffenseLocation(5) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(14) = 5

                    ElseIf mWorking.BallPosition = 4 Then

                        ' A ball on 4 and a ball on 12 share this layout, and a ball on 5 and a
                        ' ball on 13 share the next one. On these four spots player 5 moves from
                        ' 14 down to 12, while on 2 and 3 he stays on 14.
                        mWorking.OffenseLocation(4) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(12) = 5

                    ElseIf mWorking.BallPosition = 5 Then

                        mWorking.OffenseLocation(5) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(12) = 5

                    ElseIf mWorking.BallPosition = 12 Then

                        mWorking.OffenseLocation(4) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(12) = 5

                    ElseIf mWorking.BallPosition = 13 Then

                        mWorking.OffenseLocation(5) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(12) = 5

                    Else

                        ' Reached for ball spots 6 to 11, 15 and 16. The defaults here are 1, 2,
                        ' 3, 12 and 13, so spot 14 is left empty, unlike the base layout above.
                        mWorking.OffenseLocation(mWorking.BallPosition) = mWorking.PlayerWithBall
                        For i = 1 To 5

                            ' The empty Then skips the ball handler, who is already on
                            ' BallPosition.
                            If mWorking.PlayerWithBall = i Then

                            Else

                                If i = 1 Then
                                    mWorking.OffenseLocation(1) = i
                                ElseIf i = 2 Then
                                    mWorking.OffenseLocation(2) = i
                                ElseIf i = 3 Then
                                    mWorking.OffenseLocation(3) = i
                                ElseIf i = 4 Then
                                    mWorking.OffenseLocation(12) = i
                                ElseIf i = 5 Then
                                    mWorking.OffenseLocation(13) = i
                                End If

                            End If

                        Next

                    End If

                End If

            ' Set 11 is placed only away from stage 2. At stage 2 the clearing loop left the
            ' earlier layout in place. The two called players are placed first so they get their
            ' pick of spots, and the rest fill in around them.
            Case Is = 11 'Down 4 Shotgun

                ' Called players are found by comparing each PlayerID with PlayerCalled, so the
                ' slot they occupy does not matter.
                If mPossession.PlayStage <> 2 Then
                    ' Spot 1 is written without a free check. After the clearing loop it is empty,
                    ' and this is the first placement of the call.
                    For i = 1 To 5
                        ' The player whose PlayerID matches PlayerCalled(1) takes spot 1. If he is
                        ' not on the floor, spot 1 stays empty for now.
                        If mInGame(mWorking.Possession, i).PlayerID = mTeam(mWorking.Possession).PlayerCalled(1) Then
                            mWorking.OffenseLocation(1) = i
                        End If
                    Next i
                    For i = 1 To 5
                        If mInGame(mWorking.Possession, i).PlayerID = mTeam(mWorking.Possession).PlayerCalled(2) Then
                            rndnbr2 = RandomRange(1, 100)
                            opentest = False
                            ' The second called player is placed by preference. With PrefPost 20,
                            ' PrefDunk 10, PrefJumper 30 and PrefDrive 15, draws of 1 to 30 go
                            ' inside (8, 9, 12, 13, 15), 31 to 75 to the mid-range spots 6, 7, 10,
                            ' 11 or 14, and 76 to 100 to the perimeter spots 2 to 5.
                            If rndnbr2 <= mInGame(mWorking.Possession, i).Rating_PrefPost + mInGame(mWorking.Possession, i).Rating_PrefDunk Then
                                Do Until opentest = True
                                    ' Unlike the fixed post order of motion, the inside spot is
                                    ' drawn at random among 8, 9, 12, 13 and 15, and a taken spot
                                    ' is drawn again.
                                    j = RandomRange(1, 5)
                                    If j = 1 Then
                                        j = 8
                                    ElseIf j = 2 Then
                                        j = 9
                                    ElseIf j = 3 Then
                                        j = 12
                                    ElseIf j = 4 Then
                                        j = 13
                                    ElseIf j = 5 Then
                                        j = 15
                                    End If
                                    If mWorking.OffenseLocation(j) = 0 Then
                                        mWorking.OffenseLocation(j) = i
                                        opentest = True
                                    End If
                                Loop
                            ElseIf rndnbr2 <= mInGame(mWorking.Possession, i).Rating_PrefPost + mInGame(mWorking.Possession, i).Rating_PrefDunk + mInGame(mWorking.Possession, i).Rating_PrefJumper + mInGame(mWorking.Possession, i).Rating_PrefDrive Then
                                ' The mid-range group draws among 6, 7, 10, 11 and 14 in the same
                                ' way.
                                Do Until opentest = True
                                    j = RandomRange(1, 5)
                                    If j = 1 Then
                                        j = 6
                                    ElseIf j = 2 Then
                                        j = 7
                                    ElseIf j = 3 Then
                                        j = 10
                                    ElseIf j = 4 Then
                                        j = 11
                                    ElseIf j = 5 Then
                                        j = 14
                                    End If
                                    If mWorking.OffenseLocation(j) = 0 Then
                                        mWorking.OffenseLocation(j) = i
                                        opentest = True
                                    End If
                                Loop
                            Else
                                ' Spot 1 is left out of this perimeter draw because it belongs to
                                ' the first called player.
                                Do Until opentest = True
                                    j = RandomRange(2, 5)
                                    If mWorking.OffenseLocation(j) = 0 Then
                                        mWorking.OffenseLocation(j) = i
                                        opentest = True
                                    End If
                                Loop
                            End If
                        End If
                    Next i
                    For i = 1 To 5
                        ' Both called players are placed before these searches run, so their spots
                        ' already count as taken. Spot 1 lies outside every range drawn here. If
                        ' the first called player is not on the floor, spot 1 stays empty for the
                        ' whole call.
                        If mInGame(mWorking.Possession, i).PlayerID <> mTeam(mWorking.Possession).PlayerCalled(1) And mInGame(mWorking.Possession, i).PlayerID <> mTeam(mWorking.Possession).PlayerCalled(2) Then
                            rndnbr2 = RandomRange(1, 100)
                            opentest = False
                            ' The other players use the same three-way split, but over wider
                            ' ranges: 8 to 14 inside, 2 to 9 mid-range, and 2 to 5 perimeter.
                            ' These ranges overlap, so each draw repeats until it hits an empty
                            ' spot.
                            If rndnbr2 <= mInGame(mWorking.Possession, i).Rating_PrefPost + mInGame(mWorking.Possession, i).Rating_PrefDunk Then
                                Do Until opentest = True
                                    ' The range 8 to 14 includes 10, 11 and 14 as well as the
                                    ' inside spots, so a player who drew inside can end on a
                                    ' mid-range spot.
                                    j = RandomRange(8, 14)
                                    If mWorking.OffenseLocation(j) = 0 Then
                                        mWorking.OffenseLocation(j) = i
                                        opentest = True
                                    End If
                                Loop
                            ElseIf rndnbr2 <= mInGame(mWorking.Possession, i).Rating_PrefPost + mInGame(mWorking.Possession, i).Rating_PrefDunk + mInGame(mWorking.Possession, i).Rating_PrefJumper + mInGame(mWorking.Possession, i).Rating_PrefDrive Then
                                Do Until opentest = True
                                    ' The range 2 to 9 covers perimeter spots 2 to 5 and high
                                    ' posts 8 and 9, but not 10, 11 or 14.
                                    j = RandomRange(2, 9)
                                    If mWorking.OffenseLocation(j) = 0 Then
                                        mWorking.OffenseLocation(j) = i
                                        opentest = True
                                    End If
                                Loop
                            Else
                                Do Until opentest = True
                                    j = RandomRange(2, 5)
                                    If mWorking.OffenseLocation(j) = 0 Then
                                        mWorking.OffenseLocation(j) = i
                                        opentest = True
                                    End If
                                Loop
                            End If
                        End If
                    Next i
                End If

            ' Set 12 pairs the two called players: the first goes to spot 6 and the second to spot
            ' 10.
            Case Is = 12 '2 Screen and Roll

                ' Called players are matched by PlayerID, as in set 11, so their slot numbers do
                ' not matter.
                If mPossession.PlayStage <> 2 Then
                    For i = 1 To 5
                        If mInGame(mWorking.Possession, i).PlayerID = mTeam(mWorking.Possession).PlayerCalled(1) Then
                            mWorking.OffenseLocation(6) = i
                            ' The scan after this Select sets BallPosition again from the ball
                            ' handler's spot. This value therefore stays only if that scan finds
                            ' no match.
                            mWorking.BallPosition = 6
                        End If
                        If mInGame(mWorking.Possession, i).PlayerID = mTeam(mWorking.Possession).PlayerCalled(2) Then
                            ' If the second called player is not on the floor, spot 10 stays empty
                            ' for the call.
                            mWorking.OffenseLocation(10) = i
                        End If
                    Next i
                    ' Slot spots apply only to slots that are not called. If slots 2 and 4 are the
                    ' called players, spots 5 and 11 stay empty.
                    For i = 1 To 5
                        If mInGame(mWorking.Possession, i).PlayerID <> mTeam(mWorking.Possession).PlayerCalled(1) And mInGame(mWorking.Possession, i).PlayerID <> mTeam(mWorking.Possession).PlayerCalled(2) Then
                            ' The remaining players go by slot to spots 3, 5, 7, 11 and 13. None
                            ' of these is 6 or 10, so they never land on a called player.
                            If i = 1 Then
                                mWorking.OffenseLocation(3) = 1
                            ElseIf i = 2 Then
                                mWorking.OffenseLocation(5) = 2
                            ElseIf i = 3 Then
                                mWorking.OffenseLocation(7) = 3
                            ElseIf i = 4 Then
                                mWorking.OffenseLocation(11) = 4
                            ElseIf i = 5 Then
                                mWorking.OffenseLocation(13) = 5
                            End If
                        End If
                    Next i
                End If

            ' Set 13 puts the first called player on spot 1 and the second on spot 2 or 3 at
            ' random. The rest go by slot to 4, 5, 7, 14 and 13, which keeps spots 1 to 3 clear of
            ' them.
            Case Is = 13

                If mPossession.PlayStage <> 2 Then
                    For i = 1 To 5
                        If mInGame(mWorking.Possession, i).PlayerID = mTeam(mWorking.Possession).PlayerCalled(1) Then
                            mWorking.OffenseLocation(1) = i
                        End If
                        If mInGame(mWorking.Possession, i).PlayerID = mTeam(mWorking.Possession).PlayerCalled(2) Then
                            ' Whichever of 2 and 3 is not drawn stays empty, since no slot spot
                            ' below uses either one.
                            rndnbr = RandomRange(2, 3)
                            mWorking.OffenseLocation(rndnbr) = i
                        End If
                    Next i
                    ' For example, with slots 1 and 3 as the called players, slots 2, 4 and 5 take
                    ' 5, 14 and 13, and spots 4 and 7 stay empty.
                    For i = 1 To 5
                        If mInGame(mWorking.Possession, i).PlayerID <> mTeam(mWorking.Possession).PlayerCalled(1) And mInGame(mWorking.Possession, i).PlayerID <> mTeam(mWorking.Possession).PlayerCalled(2) Then
                            If i = 1 Then
                                mWorking.OffenseLocation(4) = 1
                            ElseIf i = 2 Then
                                mWorking.OffenseLocation(5) = 2
                            ElseIf i = 3 Then
                                mWorking.OffenseLocation(7) = 3
                            ElseIf i = 4 Then
                                mWorking.OffenseLocation(14) = 4
                            ElseIf i = 5 Then
                                mWorking.OffenseLocation(13) = 5
                            End If
                        End If
                    Next i
                End If

            ' A playbook play gives each player's spot through GetLocation. The stage is already
            ' known to be below TotalStages, because the check at the top sends a finished play to
            ' motion.
            Case Is > 13

                For i = 1 To 5
                    ' GetLocation must give a spot from 1 to 16 for each slot and stage. A 0
                    ' writes index 0, which no loop here reads, and a value above 16 falls outside
                    ' the array. If two slots get the same spot, the higher slot's write stands
                    ' and the lower slot is left off the court.
                    mWorking.OffenseLocation(PlayList.Item(mTeam(mWorking.Possession).PlayIDs(mPossession.OffenseSet - 13)).GetLocation(i, mPossession.PlayStage)) = i
                Next i

        End Select

        ' BallPosition is refound after every layout is written, because players may have moved
        ' with the ball. The defence below is keyed on it, so this scan must stay between the two
        ' Selects. If the ball handler is on no spot, BallPosition keeps its old value.
        For i = 1 To 16
            ' The scan runs over every spot and keeps the last match, so if the holder were on two
            ' spots, BallPosition would end on the higher one.
            If mWorking.PlayerWithBall = mWorking.OffenseLocation(i) Then mWorking.BallPosition = i
        Next i

        ' DefenseSet values outside 1 to 5 match no Case, and DefenseLocation stays as the
        ' clearing loop left it.
        Select Case mPossession.DefenseSet

            ' Man-to-man: every occupied spot gets the defender whom that attacker is DefendedBy.
            ' Empty spots stay at 0.
            Case Is = 1

                For i = 1 To 16
                    ' Only occupied spots get a defender, so a player left unplaced above draws no
                    ' defender. If two attackers have the same DefendedBy, that defender appears
                    ' on both spots.
                    If mWorking.OffenseLocation(i) > 0 Then
                        mWorking.DefenseLocation(i) = mInGame(mWorking.Possession, mWorking.OffenseLocation(i)).DefendedBy
                    End If
                Next i
                ' Called once the man-to-man layout is complete, and in no other defence.
                CheckForDoubleTeam()

            ' Fixed layouts for ball spots 1 to 5. Any other ball spot uses one of two layouts
            ' chosen by parity.
            Case Is = 2 'M2M Press

                ' The fixed defences place defender numbers 1 to 5 by BallPosition alone, so where
                ' the attackers stand has no effect on them.
                If mWorking.BallPosition = 1 Then

                    ' With the ball on 1, no defender stands on spot 1; defenders 1 and 2 wait on
                    ' 11 and 10.
                    mWorking.DefenseLocation(11) = 1
                    mWorking.DefenseLocation(10) = 2
                    mWorking.DefenseLocation(13) = 3
                    mWorking.DefenseLocation(12) = 4
                    mWorking.DefenseLocation(15) = 5

                ElseIf mWorking.BallPosition = 2 Then

                    ' For ball spots 2 to 5, one defender stands on the ball spot: defender 2 on
                    ' 2, defender 1 on 3, defender 4 on 4 and defender 3 on 5.
                    mWorking.DefenseLocation(10) = 1
                    mWorking.DefenseLocation(2) = 2
                    mWorking.DefenseLocation(15) = 3
                    mWorking.DefenseLocation(8) = 4
                    mWorking.DefenseLocation(12) = 5

                ElseIf mWorking.BallPosition = 3 Then

                    mWorking.DefenseLocation(3) = 1
                    mWorking.DefenseLocation(11) = 2
                    mWorking.DefenseLocation(9) = 3
                    mWorking.DefenseLocation(15) = 4
                    mWorking.DefenseLocation(13) = 5

                ElseIf mWorking.BallPosition = 4 Then

                    mWorking.DefenseLocation(10) = 1
                    mWorking.DefenseLocation(6) = 2
                    mWorking.DefenseLocation(15) = 3
                    mWorking.DefenseLocation(4) = 4
                    mWorking.DefenseLocation(12) = 5

                ElseIf mWorking.BallPosition = 5 Then

                    mWorking.DefenseLocation(7) = 1
                    mWorking.DefenseLocation(11) = 2
                    mWorking.DefenseLocation(5) = 3
                    mWorking.DefenseLocation(15) = 4
                    mWorking.DefenseLocation(13) = 5

                Else

                    ' Ball spots 6 to 16 split by parity. Even spots such as 8 or 12 take the
                    ' first layout, and odd spots such as 9 or 13 take the second.
                    If mWorking.BallPosition Mod 2 <> 1 Then

                        ' Any remainder other than 1 takes this layout. That covers the even spots
                        ' 6 to 16 and also a BallPosition of 0.
                        mWorking.DefenseLocation(14) = 1
                        mWorking.DefenseLocation(6) = 2
                        mWorking.DefenseLocation(15) = 3
                        mWorking.DefenseLocation(8) = 4
                        mWorking.DefenseLocation(12) = 5

                    Else

                        ' Odd spots 7 to 15 take this layout, with defender 1 on 7 and defender 3
                        ' on 9.
                        mWorking.DefenseLocation(7) = 1
                        mWorking.DefenseLocation(14) = 2
                        mWorking.DefenseLocation(9) = 3
                        mWorking.DefenseLocation(15) = 4
                        mWorking.DefenseLocation(13) = 5

                    End If

                End If

            ' Each ball spot from 1 to 11, plus 14, has its own zone shape.
            Case Is = 3 '2-3 Half

                ' Every layout listed in this zone puts one defender on the ball spot. For spots
                ' 4, 5, 8 and 9, that defender is number 4.
                If mWorking.BallPosition = 1 Then

                    mWorking.DefenseLocation(1) = 1
                    mWorking.DefenseLocation(2) = 2
                    mWorking.DefenseLocation(3) = 3
                    mWorking.DefenseLocation(15) = 4
                    mWorking.DefenseLocation(14) = 5

                ElseIf mWorking.BallPosition = 2 Then

                    mWorking.DefenseLocation(1) = 1
                    mWorking.DefenseLocation(2) = 2
                    mWorking.DefenseLocation(13) = 3
                    mWorking.DefenseLocation(12) = 4
                    mWorking.DefenseLocation(10) = 5

                ElseIf mWorking.BallPosition = 3 Then

                    mWorking.DefenseLocation(1) = 1
                    mWorking.DefenseLocation(12) = 2
                    mWorking.DefenseLocation(3) = 3
                    mWorking.DefenseLocation(13) = 4
                    mWorking.DefenseLocation(11) = 5

                ElseIf mWorking.BallPosition = 4 Then

                    ' A ball on 4 and a ball on 8 differ only in defender 4, who stands on the
                    ' ball spot. A ball on 5 and a ball on 9 differ in the same way.
                    mWorking.DefenseLocation(14) = 1
                    mWorking.DefenseLocation(6) = 2
                    mWorking.DefenseLocation(15) = 3
                    mWorking.DefenseLocation(4) = 4
                    mWorking.DefenseLocation(12) = 5

                ElseIf mWorking.BallPosition = 5 Then

                    mWorking.DefenseLocation(14) = 1
                    mWorking.DefenseLocation(15) = 2
                    mWorking.DefenseLocation(7) = 3
                    mWorking.DefenseLocation(5) = 4
                    mWorking.DefenseLocation(13) = 5

                ElseIf mWorking.BallPosition = 6 Then

                    ' A ball on 6 and a ball on 7 differ only in defender 4, who covers low block
                    ' 12 for a ball on 6 and 13 for a ball on 7.
                    mWorking.DefenseLocation(1) = 1
                    mWorking.DefenseLocation(6) = 2
                    mWorking.DefenseLocation(7) = 3
                    mWorking.DefenseLocation(12) = 4
                    mWorking.DefenseLocation(15) = 5

                ElseIf mWorking.BallPosition = 7 Then

                    mWorking.DefenseLocation(1) = 1
                    mWorking.DefenseLocation(6) = 2
                    mWorking.DefenseLocation(7) = 3
                    mWorking.DefenseLocation(13) = 4
                    mWorking.DefenseLocation(15) = 5

                ElseIf mWorking.BallPosition = 8 Then

                    mWorking.DefenseLocation(14) = 1
                    mWorking.DefenseLocation(6) = 2
                    mWorking.DefenseLocation(15) = 3
                    mWorking.DefenseLocation(8) = 4
                    mWorking.DefenseLocation(12) = 5

                ElseIf mWorking.BallPosition = 9 Then

                    mWorking.DefenseLocation(14) = 1
                    mWorking.DefenseLocation(15) = 2
                    mWorking.DefenseLocation(7) = 3
                    mWorking.DefenseLocation(9) = 4
                    mWorking.DefenseLocation(13) = 5

                ElseIf mWorking.BallPosition = 10 Then

                    ' For ball spots 10, 11 and 14, defender 5 stands on the ball spot.
                    mWorking.DefenseLocation(1) = 1
                    mWorking.DefenseLocation(2) = 2
                    mWorking.DefenseLocation(7) = 3
                    mWorking.DefenseLocation(12) = 4
                    mWorking.DefenseLocation(10) = 5

                ElseIf mWorking.BallPosition = 11 Then

                    mWorking.DefenseLocation(1) = 1
                    mWorking.DefenseLocation(6) = 2
                    mWorking.DefenseLocation(3) = 3
                    mWorking.DefenseLocation(13) = 4
                    mWorking.DefenseLocation(11) = 5

                ElseIf mWorking.BallPosition = 14 Then

                    mWorking.DefenseLocation(1) = 1
                    mWorking.DefenseLocation(6) = 2
                    mWorking.DefenseLocation(7) = 3
                    mWorking.DefenseLocation(15) = 4
                    mWorking.DefenseLocation(14) = 5

                Else

                    ' For a ball on 12, 13, 15 or 16 the zone holds the positions it had at the
                    ' start of this call. This depends on PrevDefense having been copied before
                    ' the clearing loop zeroed DefenseLocation.
                    For i = 1 To 16

                        ' If the previous call ran a different defence, that layout is the one
                        ' restored here, unchanged.
                        mWorking.DefenseLocation(i) = PrevDefense(i)

                    Next i

                End If

            ' Box and one: spots 1 to 5 have their own layouts, and every other spot splits by
            ' parity as in the press.
            Case Is = 4 'Box & One

                ' For ball spots 1 to 5, the defender with the same number stands on the ball
                ' spot: defender 1 on 1, defender 2 on 2, and so on up to 5.
                If mWorking.BallPosition = 1 Then

                    mWorking.DefenseLocation(1) = 1
                    mWorking.DefenseLocation(10) = 2
                    mWorking.DefenseLocation(11) = 3
                    mWorking.DefenseLocation(12) = 4
                    mWorking.DefenseLocation(13) = 5

                ElseIf mWorking.BallPosition = 2 Then

                    mWorking.DefenseLocation(1) = 1
                    mWorking.DefenseLocation(2) = 2
                    mWorking.DefenseLocation(14) = 3
                    mWorking.DefenseLocation(8) = 4
                    mWorking.DefenseLocation(15) = 5

                ElseIf mWorking.BallPosition = 3 Then

                    mWorking.DefenseLocation(1) = 1
                    mWorking.DefenseLocation(14) = 2
                    mWorking.DefenseLocation(3) = 3
                    mWorking.DefenseLocation(15) = 4
                    mWorking.DefenseLocation(9) = 5

                ElseIf mWorking.BallPosition = 4 Then

                    ' The ball-on-4 layout and the even-spot layout below are the same as the
                    ' press's. The odd-spot layout is not.
                    mWorking.DefenseLocation(10) = 1
                    mWorking.DefenseLocation(6) = 2
                    mWorking.DefenseLocation(15) = 3
                    mWorking.DefenseLocation(4) = 4
                    mWorking.DefenseLocation(12) = 5

                ElseIf mWorking.BallPosition = 5 Then

                    mWorking.DefenseLocation(11) = 1
                    mWorking.DefenseLocation(15) = 2
                    mWorking.DefenseLocation(7) = 3
                    mWorking.DefenseLocation(13) = 4
                    mWorking.DefenseLocation(5) = 5

                ElseIf mWorking.BallPosition Mod 2 <> 1 Then

                    mWorking.DefenseLocation(14) = 1
                    mWorking.DefenseLocation(6) = 2
                    mWorking.DefenseLocation(15) = 3
                    mWorking.DefenseLocation(8) = 4
                    mWorking.DefenseLocation(12) = 5

                Else

                    ' In the odd-spot layout defender 1 stays on 14 and defender 5 takes high post
                    ' 9, unlike the press's odd layout.
                    mWorking.DefenseLocation(14) = 1
                    mWorking.DefenseLocation(15) = 2
                    mWorking.DefenseLocation(7) = 3
                    mWorking.DefenseLocation(13) = 4
                    mWorking.DefenseLocation(9) = 5

                End If

            ' Diamond and one keeps the same structure: fixed layouts for spots 1 to 5, then the
            ' parity split.
            Case Is = 5 'Diamond & One

                ' Diamond and one matches box and one except for defender 1's spot. He stands on
                ' 14 for a ball on 1, 10 for a ball on 2 and 11 for a ball on 3, and on 10 or 11
                ' in the parity layouts. For a ball on 4 or 5 the two sets are identical.
                If mWorking.BallPosition = 1 Then

                    mWorking.DefenseLocation(14) = 1
                    mWorking.DefenseLocation(10) = 2
                    mWorking.DefenseLocation(11) = 3
                    mWorking.DefenseLocation(12) = 4
                    mWorking.DefenseLocation(13) = 5

                ElseIf mWorking.BallPosition = 2 Then

                    mWorking.DefenseLocation(10) = 1
                    mWorking.DefenseLocation(2) = 2
                    mWorking.DefenseLocation(14) = 3
                    mWorking.DefenseLocation(8) = 4
                    mWorking.DefenseLocation(15) = 5

                ElseIf mWorking.BallPosition = 3 Then

                    mWorking.DefenseLocation(11) = 1
                    mWorking.DefenseLocation(14) = 2
                    mWorking.DefenseLocation(3) = 3
                    mWorking.DefenseLocation(15) = 4
                    mWorking.DefenseLocation(9) = 5

                ElseIf mWorking.BallPosition = 4 Then

                    mWorking.DefenseLocation(10) = 1
                    mWorking.DefenseLocation(6) = 2
                    mWorking.DefenseLocation(15) = 3
                    mWorking.DefenseLocation(4) = 4
                    mWorking.DefenseLocation(12) = 5

                ElseIf mWorking.BallPosition = 5 Then

                    mWorking.DefenseLocation(11) = 1
                    mWorking.DefenseLocation(15) = 2
                    mWorking.DefenseLocation(7) = 3
                    mWorking.DefenseLocation(13) = 4
                    mWorking.DefenseLocation(5) = 5

                ElseIf mWorking.BallPosition Mod 2 <> 1 Then

                    ' Even spots put defender 1 on 10, where box and one uses 14.
                    mWorking.DefenseLocation(10) = 1
                    mWorking.DefenseLocation(6) = 2
                    mWorking.DefenseLocation(15) = 3
                    mWorking.DefenseLocation(8) = 4
                    mWorking.DefenseLocation(12) = 5

                Else

                    mWorking.DefenseLocation(11) = 1
                    mWorking.DefenseLocation(15) = 2
                    mWorking.DefenseLocation(7) = 3
                    mWorking.DefenseLocation(13) = 4
                    mWorking.DefenseLocation(9) = 5

                End If

        End Select

    End Sub

#End Region

End Class
